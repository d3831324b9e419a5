' Keeps a set of MySQL tables in step with the column layouts written into this code, and hands
' view creation to clsViewCreate. Each private creator looks its table up in the shared _dataTable
' catalog by database and table name. If the table is not listed, it builds and runs a CREATE
' TABLE statement. If the table is listed, it runs guarded ALTER TABLE steps chosen by FieldExist
' or FieldTypeExist checks. When WSREC.DBEtc is "4", the CREATE statement is first passed to
' _dbEngineService.AppendEngineQuery, and every statement runs through DB_EXECUTE with the
' connection and database name.
Option Explicit On


Imports ConvenientLib.clsConvenientLib
Imports MySql.Data.MySqlClient
Imports System.Data.SqlClient
Imports MySql.Data
Imports System.Data
Imports ConvenientLib
Imports MySql.Data.Types
Imports MySqlX.XDevAPI.Relational
Imports pelnodexVarSetup.clsVarSetup

Partial Public Class clsConnection
   '=========================================================================================================================
   '   VIEW를 생성하고 변경함
   Public Sub ViewCreate(tWSREC As pelnodexVarSetup.clsVarSetup.SuRec, ByRef oConn As MySqlConnection, database As String, viewTable As String, selectTable As String, Optional DataDir As String = "")
      ' All view work is delegated: a clsViewCreate is built from the arguments plus this class's
      ' _dataTable catalog, and its ViewCreate does the job; the helper object is local and
      ' dropped when the call ends.
      Dim o As New clsViewCreate(tWSREC, _dataTable, oConn, database, viewTable, selectTable, DataDir)
      o.ViewCreate()
   End Sub
   '=========================================================================================================================
   '   건강검진상병테이블 생성
   Private Sub HSugaCreate(myCon As MySqlConnection, DbName As String, tbName As String)
      Dim Qry As String = ""
      ' Without the catalog there is no way to tell create from upgrade, so the method does
      ' nothing at all, neither CREATE nor ALTER; the same guard opens every creator below.
      If _dataTable Is Nothing Then Exit Sub
      ' DataTable.Select filters the catalog on its 데이터베이스 and 테이블명 columns; for DbName "db1" and
      ' tbName "t1" the filter reads 데이터베이스 = 'db1' AND 테이블명 = 't1', and a zero-length result
      ' means the table is not listed.
      Dim drs() As DataRow = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))
      If drs.Length = 0 Then
         ' The name is qualified with DbName, and IF NOT EXISTS makes the statement a no-op if the
         ' table exists even though the catalog did not list it.
         Qry = " CREATE TABLE IF NOT EXISTS  " + DbName + "." + tbName + " ( "
         Qry = Qry + " su_code VARCHAR(9) NOT NULL, "
         Qry = Qry + " su_ymd VARCHAR(8) NOT NULL, "
         Qry = Qry + " su_bunryu VARCHAR(100) DEFAULT '', "
         Qry = Qry + " su_kormyung VARCHAR(255) DEFAULT '', "
         Qry = Qry + " su_engmyung VARCHAR(255) DEFAULT '', "
         Qry = Qry + " su_gasan VARCHAR(1) DEFAULT '', "
         Qry = Qry + " su_susul VARCHAR(1) DEFAULT '', "
         Qry = Qry + " su_ldanga DOUBLE DEFAULT 0, "
         Qry = Qry + " su_danga DOUBLE DEFAULT 0, "
         Qry = Qry + " su_jumsu DOUBLE DEFAULT 0, "
         Qry = Qry + " su_sanmyung VARCHAR(255) DEFAULT '', "
         Qry = Qry + " su_jang VARCHAR(50) DEFAULT '', "
         Qry = Qry + " su_gu VARCHAR(1) DEFAULT '0', "
         Qry = Qry + " su_jungji VARCHAR(8) DEFAULT '', "
         ' The key pairs code with su_ymd, so one su_code can hold several rows that differ only
         ' in su_ymd, but never two rows with the same pair.
         Qry = Qry + " PRIMARY KEY ( su_code, su_ymd)) "
         ' The engine hook only ever sees the CREATE statement; the ALTER steps in the else branch
         ' never pass through it.
         If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(Qry)
         End If
         DB_EXECUTE(myCon, Qry, DbName)
      Else
         ' Upgrade path: each ALTER runs only when its check fails, so running this again on an
         ' up-to-date table issues no statements.
         If Not FieldTypeExist(DbName, tbName, "su_jumsu", "DOUBLE") Then
            Qry = " ALTER TABLE " + DbName + "." + tbName + " "
            Qry = Qry + " MODIFY su_jumsu DOUBLE DEFAULT 0 "
            DB_EXECUTE(myCon, Qry, DbName)
         End If
         If Not FieldTypeExist(DbName, tbName, "su_code", "VARCHAR(9)") Then
            ' This ALTER names the table without DbName, so it resolves against the database the
            ' statement runs in, unlike the qualified ALTER just above.
            Qry = " ALTER TABLE " + tbName + " "
            Qry = Qry + " MODIFY su_code VARCHAR(9) NOT NULL "
            DB_EXECUTE(myCon, Qry, DbName)
         End If
      End If
   End Sub
   '=========================================================================================================================
   '   한방약수가별진료실코드
   Private Sub HYsqueryCreate(myCon As MySqlConnection, DbName As String, tbName As String)
      Dim Qry As String = ""
      If _dataTable Is Nothing Then Exit Sub
      Dim drs() As DataRow = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))
      If drs.Length = 0 Then
         Qry = " CREATE TABLE IF NOT EXISTS " + DbName + "." + tbName + " ( "
         Qry = Qry + " ys_jinchal VARCHAR(2) NOT NULL, "
         Qry = Qry + " ys_code VARCHAR(20)  NOT NULL, "
         Qry = Qry + " ys_myung VARCHAR(40), "
         Qry = Qry + " ys_hmcode VARCHAR(4), "
         ' The key is the pair of ys_jinchal and ys_code, so the same ys_code may appear once per
         ' ys_jinchal value.
         Qry = Qry + " PRIMARY KEY ( ys_jinchal, ys_code )) "
         If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(Qry)
         End If
         ' The COMMENT clause is appended after the engine hook has been called, so the hook
         ' receives the statement without it.
         Qry = Qry + " COMMENT = '한방진료실별약수가' "
         DB_EXECUTE(myCon, Qry, DbName)
      Else
         ' Only ys_code is checked and widened here; an existing table gets no other column
         ' changes from this method.
         If Not FieldTypeExist(DbName, tbName, "ys_code", "VARCHAR(20)") Then
            Qry = " ALTER TABLE " + tbName + " "
            Qry = Qry + " MODIFY ys_code VARCHAR(20) NOT NULL "
            DB_EXECUTE(myCon, Qry, DbName)
         End If
      End If
   End Sub
   '=========================================================================================================================
   '   한방의사코드
   Private Sub hDoctorCreate(myCon As MySqlConnection, DbName As String, tbName As String)
      Dim Qry As String = ""
      If _dataTable Is Nothing Then Exit Sub
      Dim drs() As DataRow = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))
      ' Table-comment placement follows the same order as the previous method: the engine hook
      ' first, then COMMENT.
      If drs.Length = 0 Then
         Qry = " CREATE TABLE IF NOT EXISTS " + DbName + "." + tbName + " ( "
         Qry = Qry + " doctor_code VARCHAR(2) NOT NULL, "
         Qry = Qry + " doctor_name VARCHAR(50) DEFAULT '', "
         Qry = Qry + " doctor_meonheo VARCHAR(10) DEFAULT '', "
         Qry = Qry + " doctor_kwamok VARCHAR(4) DEFAULT '', "
         Qry = Qry + " doctor_jong VARCHAR(10) DEFAULT '', "
         Qry = Qry + " doctor_user VARCHAR(10) DEFAULT '', "
         Qry = Qry + " PRIMARY KEY ( doctor_code )) "
         If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(Qry)
         End If
         Qry = Qry + " COMMENT = '한방의사코드' "
         DB_EXECUTE(myCon, Qry, DbName)
      Else
         ' An existing table is left as it is; this creator has no upgrade steps.
         Exit Sub
      End If
   End Sub
   ''' <summary>
   ''' Creates the kt_ table keyed by kt_code, or adds kt_seq to an existing one; it uses the same
   ''' catalog lookup and engine hook as the other creators.
   ''' </summary>
   Private Sub hKtCreate(myCon As MySqlConnection, DbName As String, tbName As String)
      Dim Qry As String = ""
      If _dataTable Is Nothing Then Exit Sub
      Dim drs() As DataRow = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))
      If drs.Length = 0 Then
         Qry = " CREATE TABLE IF NOT EXISTS " + DbName + "." + tbName + " ( "
         Qry = Qry + " kt_code  VARCHAR(4) NOT NULL, "
         Qry = Qry + " kt_myung VARCHAR(100) DEFAULT '', "
         Qry = Qry + " kt_kita VARCHAR(4) DEFAULT '', "
         ' Unlike the other text columns in these tables, kt_username defaults to a single space
         ' rather than an empty string.
         Qry = Qry + " kt_username VARCHAR(20)DEFAULT ' ', "
         Qry = Qry + " kt_seq INTEGER NOT NULL DEFAULT 0, "
         Qry = Qry + " PRIMARY KEY ( kt_code )) "
         If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(Qry)
         End If
         Qry = Qry + " COMMENT = '한방기타코드' "
         DB_EXECUTE(myCon, Qry, DbName)
      Else
         ' kt_seq is placed right after kt_username, so an upgraded table ends up with the same
         ' column order as a newly created one.
         If Not FieldExist(DbName, tbName, "kt_seq") Then
            ' The multi-line string literal carries its line breaks into the SQL, where MySQL
            ' treats them as ordinary whitespace.
            Qry = String.Format(" ALTER TABLE {0}
               ADD COLUMN kt_seq INTEGER NOT NULL DEFAULT 0 AFTER kt_username ", tbName)
            DB_EXECUTE(myCon, Qry, DbName)
         End If

      End If
   End Sub
   ''' <summary>
   ''' Creates the sk_ table keyed by code and sk_ymd, with two name-search indexes, or brings an
   ''' existing table forward through three independent checks.
   ''' </summary>
   Private Sub hSkCreate(myCon As MySqlConnection, DbName As String, tbName As String)
      Dim Qry As String = ""
      If _dataTable Is Nothing Then Exit Sub
      Dim drs() As DataRow = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))
      If drs.Length = 0 Then
         Qry = " CREATE TABLE IF NOT EXISTS " + DbName + "." + tbName + " ( "
         Qry = Qry + " sk_code VARCHAR(6) NOT NULL, "
         Qry = Qry + " sk_ymd VARCHAR(8) NOT NULL, "
         Qry = Qry + " sk_kormyung VARCHAR(255) DEFAULT '', "
         Qry = Qry + " sk_engmyung VARCHAR(255) DEFAULT '', "
         Qry = Qry + " sk_chcode VARCHAR(6) DEFAULT '', "
         Qry = Qry + " sk_kwamok VARCHAR(2) DEFAULT '', "
         Qry = Qry + " sk_mansung VARCHAR(1) DEFAULT '', "
         Qry = Qry + " sk_jungji VARCHAR(8) DEFAULT '', "
         Qry = Qry + " sk_username VARCHAR(20) DEFAULT '', "
         Qry = Qry + " sk_imperfect VARCHAR(1) DEFAULT '0', "
         Qry = Qry + " sk_sex VARCHAR(1) DEFAULT '', "
         Qry = Qry + " sk_etc1 VARCHAR(255) DEFAULT '', "
         Qry = Qry + " sk_etc2 VARCHAR(255) DEFAULT '', "
         Qry = Qry + " sk_etc3 VARCHAR(255) DEFAULT '', "
         Qry = Qry + " sk_agemax VARCHAR(3) DEFAULT '', "
         Qry = Qry + " sk_agemin VARCHAR(3) DEFAULT '', "
         Qry = Qry + " sk_notmain VARCHAR(1) DEFAULT '0', "
         Qry = Qry + " sk_etc4 VARCHAR(255) DEFAULT '', "
         Qry = Qry + " sk_etc5 VARCHAR(255) DEFAULT '', "
         Qry = Qry + " sk_etc6 VARCHAR(255) DEFAULT '', "
         Qry = Qry + " PRIMARY KEY ( sk_code, sk_ymd ), "
         ' Each index leads with a name column and then repeats the key, so lookups by Korean or
         ' English name can be served from the index alone.
         Qry = Qry + " INDEX skIndex1 ( sk_kormyung, sk_code, sk_ymd ), "
         Qry = Qry + " INDEX skIndex2 ( sk_engmyung, sk_code, sk_ymd )) "
         If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(Qry)
         End If
         Qry = Qry + " COMMENT = '한방상병코드' "
         DB_EXECUTE(myCon, Qry, DbName)
      Else
         ' sk_agemax stands for the pair: sk_agemin is added in the same statement, so the
         ' presence of one column is taken to mean both exist.
         If Not FieldExist(DbName, tbName, "sk_agemax") Then
            ' This step qualifies the table with DbName; the two steps after it use the bare table
            ' name.
            Qry = " ALTER TABLE " + DbName + "." + tbName + " "
            Qry = Qry + " ADD sk_agemax VARCHAR(3) DEFAULT '', "
            Qry = Qry + " ADD sk_agemin VARCHAR(3) DEFAULT '' "
            DB_EXECUTE(myCon, Qry, DbName)
         End If
         ' Only sk_kormyung's type is tested, but both name columns are set to VARCHAR(255) in the
         ' same statement.
         If Not FieldTypeExist(DbName, tbName, "sk_kormyung", "VARCHAR(255)") Then
            Qry = " ALTER TABLE " + tbName + " "
            Qry = Qry + " MODIFY sk_kormyung VARCHAR(255) DEFAULT '', "
            Qry = Qry + " MODIFY sk_engmyung VARCHAR(255) DEFAULT '' "
            DB_EXECUTE(myCon, Qry, DbName)
         End If
         ' sk_notmain stands for the whole group: sk_etc4 to sk_etc6 are added with it in one
         ' ALTER, so none of the four are checked separately.
         If Not FieldExist(DbName, tbName, "sk_notmain") Then
            Qry = " ALTER TABLE " + tbName + " "
            Qry = Qry + " ADD sk_notmain VARCHAR(1) DEFAULT '0', "
            Qry = Qry + " ADD sk_etc4 VARCHAR(255) DEFAULT '', "
            Qry = Qry + " ADD sk_etc5 VARCHAR(255) DEFAULT '', "
            Qry = Qry + " ADD sk_etc6 VARCHAR(255) DEFAULT '' "
            DB_EXECUTE(myCon, Qry, DbName)
         End If
      End If
   End Sub
   '=========================================================================================================================
   '한방진료실별상병
   Private Sub hSkQueryCreate(myCon As MySqlConnection, DbName As String, tbName As String)
      Dim Qry As String = ""
      If _dataTable Is Nothing Then Exit Sub
      Dim drs() As DataRow = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))
      ' Keyed by code and sk_jinchal, so one diagnosis code can appear once per sk_jinchal value;
      ' an existing table is never altered.
      If drs.Length = 0 Then
         Qry = " CREATE TABLE IF NOT EXISTS " + DbName + "." + tbName + " ( "
         Qry = Qry + " sk_code VARCHAR(6) NOT NULL, "
         Qry = Qry + " sk_jinchal VARCHAR(2) NOT NULL, "
         Qry = Qry + " sk_kormyung VARCHAR(255) DEFAULT '', "
         Qry = Qry + " sk_engmyung VARCHAR(255) DEFAULT '', "
         Qry = Qry + " sk_chcode VARCHAR(6) DEFAULT '', "
         Qry = Qry + " sk_kwamok VARCHAR(2) DEFAULT '', "
         Qry = Qry + " sk_username VARCHAR(20) DEFAULT '', "
         Qry = Qry + " PRIMARY KEY ( sk_code, sk_jinchal ), "
         ' These are the same name-leading index shapes as the sk_ table, with sk_jinchal in place
         ' of the date column.
         Qry = Qry + " INDEX skIndex1 ( sk_kormyung, sk_code, sk_jinchal ), "
         Qry = Qry + " INDEX skIndex2 ( sk_engmyung, sk_code, sk_jinchal )) "
         If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(Qry)
         End If
         Qry = Qry + " COMMENT = '한방진료실별상병' "
         DB_EXECUTE(myCon, Qry, DbName)
      Else
         Exit Sub
      End If
   End Sub
   '=========================================================================================================================
   '한방심평원약가
   Private Sub hYakgaCreate(myCon As MySqlConnection, DbName As String, tbName As String)
      Dim Qry As String = ""
      If _dataTable Is Nothing Then Exit Sub
      Dim drs() As DataRow = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))
      ' Keyed by ya_code and ya_ymd, so one code may carry several rows that differ in ya_ymd.
      If drs.Length = 0 Then
         Qry = " CREATE TABLE IF NOT EXISTS " + DbName + "." + tbName + " ( "
         Qry = Qry + " ya_code VARCHAR(9) NOT NULL, "
         Qry = Qry + " ya_ymd VARCHAR(10) NOT NULL, "
         Qry = Qry + " ya_myung VARCHAR(255) DEFAULT '', "
         Qry = Qry + " ya_sitecode VARCHAR(10) DEFAULT '', "
         Qry = Qry + " ya_site VARCHAR(100) DEFAULT '', "
         Qry = Qry + " ya_danwi VARCHAR(20) DEFAULT '', "
         Qry = Qry + " ya_content VARCHAR(10) DEFAULT '', "
         ' ya_danga has no DEFAULT, so rows that omit it store NULL.
         Qry = Qry + " ya_danga DOUBLE, "
         Qry = Qry + " ya_ocode VARCHAR(9) DEFAULT '', "
         Qry = Qry + " ya_gubun VARCHAR(1) DEFAULT '', "
         Qry = Qry + " ya_sungbun VARCHAR(9) DEFAULT '', "
         Qry = Qry + " ya_etc1 VARCHAR(255) DEFAULT '', "
         Qry = Qry + " ya_etc2 VARCHAR(255) DEFAULT '', "
         Qry = Qry + " ya_etc3 VARCHAR(255) DEFAULT '', "
         Qry = Qry + " ya_etc4 VARCHAR(255) DEFAULT '', "
         Qry = Qry + " ya_etc5 VARCHAR(255) DEFAULT '', "
         Qry = Qry + " ya_cymd VARCHAR(10) DEFAULT '', "
         Qry = Qry + " PRIMARY KEY ( ya_code, ya_ymd ), "
         Qry = Qry + " INDEX name ( ya_code, ya_ymd )) "
         If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(Qry)
         End If
         Qry = Qry + " COMMENT = '한방심평원약가' "
         DB_EXECUTE(myCon, Qry, DbName)
      Else
         ' AFTER ya_gubun puts the added column where a new table has it; ya_cymd below has no
         ' AFTER and lands at the end, which also matches a new table.
         If Not FieldExist(DbName, tbName, "ya_sungbun") Then
            Qry = " ALTER TABLE " + tbName + " "
            Qry = Qry + " ADD ya_sungbun VARCHAR(9) DEFAULT '' AFTER ya_gubun "
            DB_EXECUTE(myCon, Qry, DbName)
         End If
         If Not FieldExist(DbName, tbName, "ya_cymd") Then
            Qry = " ALTER TABLE " + tbName + " "
            Qry = Qry + " ADD ya_cymd VARCHAR(10) DEFAULT ''"
            DB_EXECUTE(myCon, Qry, DbName)
         End If
      End If
   End Sub
   '=========================================================================================================================
   '   한방약수가 코드
   Private Sub hYsCreate(myCon As MySqlConnection, DbName As String, tbName As String, Log As Boolean)
      ' The Log flag selects between two layouts from the same column list: a log form with four
      ' leading log columns and plain indexes, or a master form keyed on ys_code.
      Dim Qry As String = ""
      If _dataTable Is Nothing Then Exit Sub
      Dim drs() As DataRow = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))
      If drs.Length = 0 Then      '  만들기
         ' Unlike the other creators, the statement has neither IF NOT EXISTS nor the DbName
         ' prefix, so it relies on the catalog lookup and on the database the statement runs in.
         Qry = " CREATE TABLE " + tbName + " ( "
         If Log Then
            ' The log columns come first; ys_logdatetime is filled with CURRENT_TIMESTAMP when an
            ' insert does not supply it.
            Qry = Qry + " ys_logdatetime DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP,"
            Qry = Qry + " ys_loggubun VARCHAR(1) NOT NULL,"
            Qry = Qry + " ys_loguser VARCHAR(20) NOT NULL,"
            Qry = Qry + " ys_logcomputer VARCHAR(30) NOT NULL,"
         End If
         Qry = Qry + " ys_code VARCHAR(20) NOT NULL, "
         Qry = Qry + " ys_hmcode VARCHAR(4) DEFAULT '', "
         Qry = Qry + " ys_yakgu VARCHAR(1) DEFAULT '', "
         Qry = Qry + " ys_sutakgu VARCHAR(5) DEFAULT '', "
         Qry = Qry + " ys_yoyangno VARCHAR(8) DEFAULT '', "
         Qry = Qry + " ys_bunryu VARCHAR(30) DEFAULT '', "
         Qry = Qry + " ys_danwi VARCHAR(10) DEFAULT '', "
         Qry = Qry + " ys_dcode VARCHAR(20) DEFAULT '', "
         Qry = Qry + " ys_haesu VARCHAR(3) DEFAULT '0',  "
         Qry = Qry + " ys_ilto VARCHAR(8) DEFAULT '0', "
         Qry = Qry + " ys_day VARCHAR(3) DEFAULT '0', "
         Qry = Qry + " ys_bucode VARCHAR(2) DEFAULT '', "
         ' ys_bubcode is NOT NULL with no default, as are ys_etc11 to ys_etc30 below.
         Qry = Qry + " ys_bubcode VARCHAR(2) NOT NULL, "
         Qry = Qry + " ys_skcode VARCHAR(6) DEFAULT '', "
         Qry = Qry + " ys_jungji VARCHAR(8) DEFAULT '', "
         Qry = Qry + " ys_yewe VARCHAR(2) DEFAULT '', "
         Qry = Qry + " ys_gmcode VARCHAR(5) DEFAULT '', "
         Qry = Qry + " ys_amp VARCHAR(1) DEFAULT '', "
         Qry = Qry + " ys_daycheck VARCHAR(50) DEFAULT '0', "
         Qry = Qry + " ys_haesucheck VARCHAR(2) DEFAULT '0', "
         Qry = Qry + " ys_yongbup VARCHAR(10) DEFAULT '', "
         Qry = Qry + " ys_jobang VARCHAR(255) DEFAULT '', "
         Qry = Qry + " ys_chamgo VARCHAR(255) DEFAULT '', "
         Qry = Qry + " ys_sungbun VARCHAR(9) DEFAULT '', "
         Qry = Qry + " ys_username VARCHAR(20) DEFAULT '', "
         Qry = Qry + " ys_minwg VARCHAR(3) DEFAULT '0', "
         Qry = Qry + " ys_maxwg VARCHAR(3) DEFAULT '0', "
         Qry = Qry + " ys_addwg VARCHAR(3) DEFAULT '0', "
         Qry = Qry + " ys_minilto VARCHAR(8) DEFAULT '0', "
         Qry = Qry + " ys_addilto VARCHAR(8) DEFAULT '0', "
         Qry = Qry + " ys_wechk VARCHAR(1) DEFAULT '', "
         Qry = Qry + " ys_spcode VARCHAR(10) DEFAULT '', "
         Qry = Qry + " ys_hchk VARCHAR(1) DEFAULT '0', "
         Qry = Qry + " ys_notldrg VARCHAR(1) DEFAULT '0', "
         Qry = Qry + " ys_bigup VARCHAR(1) DEFAULT '0', "
         Qry = Qry + " ys_bohoon VARCHAR(1) DEFAULT '0', "
         Qry = Qry + " ys_jinchal VARCHAR(2) DEFAULT '', "
         Qry = Qry + " ys_maxilto FLOAT DEFAULT 0, "
         Qry = Qry + " ys_notjumsu VARCHAR(1) DEFAULT '0', "
         Qry = Qry + " ys_childilto1 FLOAT DEFAULT 0, "
         Qry = Qry + " ys_childilto2 FLOAT DEFAULT 0, "
         Qry = Qry + " ys_childilto3 FLOAT DEFAULT 0, "
         Qry = Qry + " ys_childilto4 FLOAT DEFAULT 0, "
         Qry = Qry + " ys_subchk VARCHAR(1) DEFAULT '0', "
         Qry = Qry + " ys_basis VARCHAR(1) DEFAULT '', "
         Qry = Qry + " ys_jabocntchk VARCHAR(1) DEFAULT '0', "
         Qry = Qry + " ys_class VARCHAR(100) DEFAULT '', "
         Qry = Qry + " ys_lclass VARCHAR(100) DEFAULT '', "
         Qry = Qry + " ys_mclass VARCHAR(100) DEFAULT '', "
         Qry = Qry + " ys_sclass VARCHAR(100) DEFAULT '', "
         Qry = Qry + " ys_etc1 VARCHAR(255) DEFAULT '', "
         Qry = Qry + " ys_etc2 VARCHAR(255) DEFAULT '', "
         Qry = Qry + " ys_etc3 VARCHAR(255) DEFAULT '', "
         Qry = Qry + " ys_etc4 VARCHAR(255) DEFAULT '', "
         Qry = Qry + " ys_etc5 VARCHAR(255) DEFAULT '', "
         Qry = Qry + " ys_acctdept VARCHAR(20) DEFAULT '', "
         Qry = Qry + " ys_acctmyung VARCHAR(255) DEFAULT '', "
         Qry = Qry + " ys_etc6 VARCHAR(255) DEFAULT '', "
         Qry = Qry + " ys_etc7 TEXT, "
         Qry = Qry + " ys_etc8 VARCHAR(255) DEFAULT'', "
         Qry = Qry + " ys_etc9 VARCHAR(255) DEFAULT '', "
         Qry = Qry + " ys_etc10 VARCHAR(255) DEFAULT '', "
         Qry = Qry + " ys_etc11 VARCHAR(50) NOT NULL, "
         Qry = Qry + " ys_etc12 VARCHAR(50) NOT NULL, "
         Qry = Qry + " ys_etc13 VARCHAR(50) NOT NULL, "
         Qry = Qry + " ys_etc14 VARCHAR(50) NOT NULL, "
         Qry = Qry + " ys_etc15 VARCHAR(50) NOT NULL, "
         Qry = Qry + " ys_etc16 VARCHAR(50) NOT NULL, "
         Qry = Qry + " ys_etc17 VARCHAR(50) NOT NULL, "
         Qry = Qry + " ys_etc18 VARCHAR(50) NOT NULL, "
         Qry = Qry + " ys_etc19 VARCHAR(50) NOT NULL, "
         Qry = Qry + " ys_etc20 VARCHAR(50) NOT NULL, "
         ' The column list ends in a trailing comma, so both branches below must append a key or
         ' index clause and the closing parenthesis.
         Qry = Qry + " ys_notacting VARCHAR(1) DEFAULT '0', 
                                 ys_etc21 VARCHAR(50) NOT NULL,
                                 ys_etc22 VARCHAR(50) NOT NULL,
                                 ys_etc23 VARCHAR(50) NOT NULL,
                                 ys_etc24 VARCHAR(50) NOT NULL,
                                 ys_etc25 VARCHAR(255) NOT NULL,
                                 ys_etc26 VARCHAR(255) NOT NULL,
                                 ys_etc27 VARCHAR(255) NOT NULL,
                                 ys_etc28 VARCHAR(255) NOT NULL,
                                 ys_etc29 VARCHAR(255) NOT NULL,
                                 ys_etc30 VARCHAR(255) NOT NULL,
                                 ys_cgmcode VARCHAR(5) DEFAULT '',
                                 ys_cgmmyung VARCHAR(255) DEFAULT '', "
         ' Log form: there is no primary key, so the same ys_code can be stored any number of
         ' times, one row per logged change, with indexes on the log columns and the main codes.
         If Log Then
            Qry = Qry + " INDEX yslogindex1(ys_logdatetime), "
            Qry = Qry + " INDEX yslogindex2(ys_loggubun), "
            Qry = Qry + " INDEX yslogindex3(ys_loguser), "
            Qry = Qry + " INDEX ysindex1(ys_code), "
            Qry = Qry + " INDEX ysindex2(ys_hmcode), "
            Qry = Qry + " INDEX ysindex3(ys_yakgu), "
            Qry = Qry + " INDEX ysindex4(ys_dcode), "
            Qry = Qry + " INDEX ysindex5(ys_bucode), "
            Qry = Qry + " INDEX ysindex6(ys_skcode), "
            Qry = Qry + " INDEX ysindex7(ys_jungji), "
            Qry = Qry + " INDEX ysindex8(ys_gmcode)) "
         Else
            ' Master form: ys_code is unique, and the combined index that follows leads with the
            ' same column.
            Qry = Qry + " PRIMARY KEY (ys_code), "
            Qry = Qry + " INDEX name ( ys_code, ys_hmcode, ys_yakgu, ys_dcode, ys_bucode, ys_skcode, ys_jungji, ys_gmcode)) "
            ' Only the master form gets a table COMMENT; the log form's statement ends at the
            ' index list.
            Qry = Qry + " COMMENT = '한방약수가코드' "
         End If
         ' Here the engine hook is called after the COMMENT has been added, so for the master form
         ' it receives the commented statement.
         If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(Qry)
         End If
         DB_EXECUTE(myCon, Qry, DbName)
      Else
         ' Upgrade steps run in this order, and each is guarded by one sentinel column or column
         ' type; a group added in one statement is treated as present once its sentinel exists.
         If Not FieldExist(DbName, tbName, "ys_acctdept") Then
            Qry = " ALTER TABLE " + tbName + " "
            Qry = Qry + " ADD ys_acctdept VARCHAR(20) DEFAULT '', "
            Qry = Qry + " ADD ys_acctmyung VARCHAR(255) DEFAULT '', "
            Qry = Qry + " ADD ys_etc6 VARCHAR(255) DEFAULT '', "
            Qry = Qry + " ADD ys_etc7 TEXT, "
            Qry = Qry + " ADD ys_etc8 VARCHAR(255) DEFAULT'', "
            Qry = Qry + " ADD ys_etc9 VARCHAR(255) DEFAULT '', "
            Qry = Qry + " ADD ys_etc10 VARCHAR(255) DEFAULT '' "
            DB_EXECUTE(myCon, Qry, DbName)
         End If
         If Not FieldTypeExist(DbName, tbName, "ys_sutakgu", "VARCHAR(5)") Then
            Qry = " ALTER TABLE " + tbName
            ' CHANGE with the same old and new name only retypes the column: an existing
            ' ys_sutakgu becomes VARCHAR(5) with an empty-string default.
            Qry = Qry + " CHANGE ys_sutakgu ys_sutakgu VARCHAR(5)  DEFAULT '' "
            DB_EXECUTE(myCon, Qry, DbName)
         End If
         ' Only ys_code's type is tested, but ys_dcode is also set to VARCHAR(20) NOT NULL in the
         ' same statement.
         If Not FieldTypeExist(DbName, tbName, "ys_code", "VARCHAR(20)") Then
            Qry = " ALTER TABLE " + tbName + " "
            Qry = Qry + " MODIFY ys_code VARCHAR(20) NOT NULL, "
            Qry = Qry + " MODIFY ys_dcode VARCHAR(20) NOT NULL "
            DB_EXECUTE(myCon, Qry, DbName)
         End If
         ' ys_notacting is the sentinel for ys_etc11 to ys_etc20, which are added together with
         ' it; the new NOT NULL columns have no default.
         If Not FieldExist(DbName, tbName, "ys_notacting") Then
            Qry = " ALTER TABLE " + tbName + " "
            Qry = Qry + " ADD ys_etc11 VARCHAR(50) NOT NULL, "
            Qry = Qry + " ADD ys_etc12 VARCHAR(50) NOT NULL, "
            Qry = Qry + " ADD ys_etc13 VARCHAR(50) NOT NULL, "
            Qry = Qry + " ADD ys_etc14 VARCHAR(50) NOT NULL, "
            Qry = Qry + " ADD ys_etc15 VARCHAR(50) NOT NULL, "
            Qry = Qry + " ADD ys_etc16 VARCHAR(50) NOT NULL, "
            Qry = Qry + " ADD ys_etc17 VARCHAR(50) NOT NULL, "
            Qry = Qry + " ADD ys_etc18 VARCHAR(50) NOT NULL, "
            Qry = Qry + " ADD ys_etc19 VARCHAR(50) NOT NULL, "
            Qry = Qry + " ADD ys_etc20 VARCHAR(50) NOT NULL, "
            Qry = Qry + " ADD ys_notacting VARCHAR(1) DEFAULT '0' "
            DB_EXECUTE(myCon, Qry, DbName)
         End If
         ' This also changes ys_daycheck to NOT NULL with no default, while a newly created table
         ' defines it with DEFAULT '0'.
         If Not FieldTypeExist(DbName, tbName, "ys_daycheck", "VARCHAR(50)") Then
            Qry = " ALTER TABLE " + tbName + " "
            Qry = Qry + " MODIFY COLUMN ys_daycheck VARCHAR(50) NOT NULL "
            DB_EXECUTE(myCon, Qry, DbName)
         End If
         ' ys_bubcode is placed after ys_bucode as in the CREATE layout; ys_etc25 is added here at
         ' VARCHAR(50), which the next step checks for.
         If Not FieldExist(DbName, tbName, "ys_bubcode") Then
            Qry = String.Format("
                            ALTER TABLE {0}
                            ADD COLUMN ys_bubcode VARCHAR(2) NOT NULL AFTER ys_bucode,
                            ADD COLUMN ys_etc21 VARCHAR(50) NOT NULL,
                            ADD COLUMN ys_etc22 VARCHAR(50) NOT NULL,
                            ADD COLUMN ys_etc23 VARCHAR(50) NOT NULL,
                            ADD COLUMN ys_etc24 VARCHAR(50) NOT NULL,
                            ADD COLUMN ys_etc25 VARCHAR(50) NOT NULL", tbName)
            DB_EXECUTE(myCon, Qry, DbName)
         End If
         ' This step comes after the one that adds ys_etc25 at VARCHAR(50), so a table upgraded
         ' through that step is then brought to the VARCHAR(255) used by the CREATE layout; moving
         ' it earlier would test a column that may not exist yet.
         If Not FieldTypeExist(DbName, tbName, "ys_etc25", "VARCHAR(255)") Then
            Qry = " ALTER TABLE " + tbName + " "
            Qry = Qry + " MODIFY ys_etc25 VARCHAR(255) NOT NULL "
            DB_EXECUTE(myCon, Qry, DbName)
         End If
         ' ys_jabocntchk goes after ys_basis, and ys_etc26 to ys_etc30 come with it; the sentinel
         ' is ys_jabocntchk alone.
         If Not FieldExist(DbName, tbName, "ys_jabocntchk") Then
            Qry = String.Format("
                            ALTER TABLE {0}
                            ADD COLUMN ys_jabocntchk VARCHAR(1) DEFAULT '0' AFTER ys_basis,
                            ADD COLUMN ys_etc26 VARCHAR(255) NOT NULL,
                            ADD COLUMN ys_etc27 VARCHAR(255) NOT NULL,
                            ADD COLUMN ys_etc28 VARCHAR(255) NOT NULL,
                            ADD COLUMN ys_etc29 VARCHAR(255) NOT NULL,
                            ADD COLUMN ys_etc30 VARCHAR(255) NOT NULL", tbName)
            DB_EXECUTE(myCon, Qry, DbName)
         End If
         ' The AFTER clauses chain the four columns in order, so they appear as ys_class,
         ' ys_lclass, ys_mclass and ys_sclass right after ys_jabocntchk, matching the CREATE
         ' layout.
         If Not FieldExist(DbName, tbName, "ys_class") Then
            Qry = String.Format("
                            ALTER TABLE {0}
                            ADD COLUMN ys_class VARCHAR(100) DEFAULT '' AFTER ys_jabocntchk,
                            ADD COLUMN ys_lclass VARCHAR(100) DEFAULT '' AFTER ys_class,
                            ADD COLUMN ys_mclass VARCHAR(100) DEFAULT '' AFTER ys_lclass,
                            ADD COLUMN ys_sclass VARCHAR(100) DEFAULT '' AFTER ys_mclass", tbName)
            DB_EXECUTE(myCon, Qry, DbName)
         End If
         ' This is the last step and the most recent pair in the layout; ys_cgmcode stands for
         ' both, and both columns are added at the end of the table.
         If Not FieldExist(DbName, tbName, "ys_cgmcode") Then
            Qry = String.Format("
                            ALTER TABLE {0}
                            ADD COLUMN ys_cgmcode VARCHAR(5) DEFAULT '',
                            ADD COLUMN ys_cgmmyung VARCHAR(255) DEFAULT ''  ", tbName)
            DB_EXECUTE(myCon, Qry, DbName)
         End If
      End If
   End Sub
End Class
