' These routines create, and in some cases upgrade, MySQL tables and one view, using _dataTable as
' a catalogue of tables that already exist. Each routine first looks up DbName and tbName in the
' catalogue's 데이터베이스 and 테이블명 columns, and does nothing at all when _dataTable is Nothing. If no
' row matches, it builds a CREATE statement, hands the text to _dbEngineService.AppendEngineQuery
' and then runs it with DB_EXECUTE on myCon against DbName. If a row matches, some routines probe
' columns with FieldExist or FieldTypeExist and run ALTER TABLE statements through DB_EXECUTE
' alone, then return without creating anything. The catalogue must therefore be loaded before
' these run, and nothing here adds a newly created table to it.
Imports MySql.Data.MySqlClient
Imports System.Net.Mail
Imports ConvenientLib
Imports System.Security.Cryptography
Imports System.IO.Ports
Imports System.Security.Cryptography.X509Certificates
Imports System.Runtime.CompilerServices
Imports System.Data.SqlClient
Imports pelnodexVarSetup

Partial Public Class clsConnection
    ''' <summary>
    ''' 한방상용구
    ''' </summary>
    ''' <param name="myCon"></param>
    ''' <param name="DbName"></param>
    ''' <param name="tbName"></param>
    Private Sub hCheopCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        ' When _dataTable is unset, the routine returns without touching the database. This means
        ' neither creation nor upgrade happens until the catalogue is loaded.
        If _dataTable Is Nothing Then Exit Sub
        ' Any matching catalogue row counts as "exists". For example, DbName db1 and tbName hcheop
        ' give the filter 데이터베이스 = 'db1' AND 테이블명 = 'hcheop'. The filter is a DataTable
        ' expression, so a name containing a single quote breaks its syntax and makes Select
        ' throw.
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length > 0 Then Exit Sub

        ' The statement is built from fragments that each end in a comma, up to the last index
        ' line. Any column added must keep that comma pattern ahead of the PRIMARY KEY line.
        Dim sqlQuery As String = " CREATE TABLE IF NOT EXISTS hcheop("
        sqlQuery &= " ch_gubun VARCHAR(10) NOT NULL DEFAULT '',"
        sqlQuery &= " ch_code VARCHAR(20) NOT NULL DEFAULT '',"
        sqlQuery &= " ch_myung VARCHAR(100) NOT NULL DEFAULT '',"
        sqlQuery &= " ch_hanja VARCHAR(100) NOT NULL DEFAULT '', "
        sqlQuery &= " ch_chejil VARCHAR(100) NOT NULL DEFAULT '', "
        sqlQuery &= " ch_page VARCHAR(10) NOT NULL DEFAULT '', "
        sqlQuery &= " ch_chamgo TEXT NOT NULL DEFAULT '',"
        ' The composite key lets the same ch_code appear under different ch_gubun values, but each
        ' pair may appear only once.
        sqlQuery &= " PRIMARY KEY(ch_gubun, ch_code), "
        sqlQuery &= " INDEX cheopidx1(ch_myung), "
        sqlQuery &= " INDEX cheopidx2(ch_chejil) "
        sqlQuery &= " ) "
        ' The text is handed to the engine service before it is executed. Only table-creation
        ' statements in this file take that path; the ALTER statements and the view do not.
        _dbEngineService.AppendEngineQuery(sqlQuery)
        DB_EXECUTE(myCon, sqlQuery, DbName)
    End Sub
    ''' <summary>
    ''' 한방상용구 분류
    ''' </summary>
    ''' <param name="myCon"></param>
    ''' <param name="DbName"></param>
    ''' <param name="tbName"></param>
    Private Sub hCheopBunryuCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length > 0 Then Exit Sub

        Dim sqlQuery As String = " CREATE TABLE IF NOT EXISTS hcheopbunryu("
        sqlQuery &= " chb_chcode VARCHAR(20) NOT NULL DEFAULT '', "
        sqlQuery &= " chb_bunryu1 VARCHAR(50) NOT NULL DEFAULT '', "
        sqlQuery &= " chb_bunryu2 VARCHAR(50) NOT NULL DEFAULT '', "
        sqlQuery &= " chb_bunryu3 VARCHAR(50) NOT NULL DEFAULT '', "
        sqlQuery &= " chb_memo TEXT NOT NULL DEFAULT '', "
        ' chb_bunryu3 is outside the key, so two rows that differ only in chb_bunryu3 collide on
        ' insert.
        sqlQuery &= " PRIMARY KEY(chb_chcode, chb_bunryu1, chb_bunryu2), "
        ' chbidx1 leads with chb_bunryu1, so lookups on chb_bunryu2 alone rely on chbidx2 instead.
        sqlQuery &= " INDEX chbidx1(chb_bunryu1, chb_bunryu2), "
        sqlQuery &= " INDEX chbidx2(chb_bunryu2), "
        sqlQuery &= " INDEX chbidx3(chb_bunryu3) "
        sqlQuery &= " ) "
        _dbEngineService.AppendEngineQuery(sqlQuery)
        DB_EXECUTE(myCon, sqlQuery, DbName)
    End Sub
    ''' <summary>
    ''' 한방상용구 약제사항
    ''' </summary>
    ''' <param name="myCon"></param>
    ''' <param name="DbName"></param>
    ''' <param name="tbName"></param>
    Private Sub hCheopListCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        If _dataTable Is Nothing Then Exit Sub
        Dim sqlQuery As String
        ' An existing table is not skipped outright here. It is first brought to the DOUBLE type
        ' for chl_volumn, and only then does the routine return.
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length > 0 Then
            '2018-06-27
            If FieldTypeExist(DbName, tbName, "chl_volumn", "DOUBLE") = False Then
                ' MODIFY COLUMN replaces the whole column definition and converts stored values to
                ' DOUBLE. NOT NULL and DEFAULT 0 are restated so the column matches the CREATE
                ' below.
                sqlQuery = " ALTER TABLE " & tbName
                sqlQuery &= " MODIFY COLUMN chl_volumn DOUBLE NOT NULL DEFAULT 0 "
                DB_EXECUTE(myCon, sqlQuery, DbName)
            End If
            Exit Sub
        End If

        ' IF NOT EXISTS keeps this statement from failing when the table exists in MySQL but is
        ' missing from the catalogue.
        sqlQuery = " CREATE TABLE IF NOT EXISTS " & tbName & "("
        sqlQuery &= " chl_chcode VARCHAR(20) NOT NULL DEFAULT '', "
        sqlQuery &= " chl_yakjecode VARCHAR(8) NOT NULL DEFAULT '', "
        sqlQuery &= " chl_yakje VARCHAR(30) NOT NULL DEFAULT '', "
        sqlQuery &= " chl_volumn DOUBLE NOT NULL DEFAULT 0, "
        sqlQuery &= " chl_danwi VARCHAR(10) NOT NULL DEFAULT '', "
        ' There is one row per chl_chcode and chl_yakjecode pair. Because the key leads with
        ' chl_chcode, chlidx1 serves lookups by chl_yakjecode alone.
        sqlQuery &= " PRIMARY KEY(chl_chcode, chl_yakjecode), "
        sqlQuery &= " INDEX chlidx1(chl_yakjecode) "
        sqlQuery &= " ) "
        _dbEngineService.AppendEngineQuery(sqlQuery)
        DB_EXECUTE(myCon, sqlQuery, DbName)
    End Sub
    ''' <summary>
    ''' 한방상용구 증상
    ''' </summary>
    ''' <param name="myCon"></param>
    ''' <param name="DbName"></param>
    ''' <param name="tbName"></param>
    Private Sub hCheopSymptomCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length > 0 Then Exit Sub

        Dim sqlQuery As String = " CREATE TABLE IF NOT EXISTS hcheopsymptom("
        sqlQuery &= " chs_chcode VARCHAR(20) NOT NULL DEFAULT '', "
        sqlQuery &= " chs_symptom VARCHAR(255) NOT NULL DEFAULT '', "
        sqlQuery &= " chs_symptomhanja VARCHAR(255) NOT NULL DEFAULT '', "
        ' A chs_chcode may carry many symptoms, but each chs_chcode and chs_symptom pair only
        ' once. chsidx1 covers searches by chs_symptom alone.
        sqlQuery &= " PRIMARY KEY(chs_chcode, chs_symptom), "
        sqlQuery &= " INDEX chsidx1(chs_symptom) "
        sqlQuery &= " ) "
        _dbEngineService.AppendEngineQuery(sqlQuery)
        DB_EXECUTE(myCon, sqlQuery, DbName)
    End Sub
    ''' <summary>
    ''' 원무조회(view)
    ''' </summary>
    ''' <param name="myCon"></param>
    ''' <param name="DbName"></param>
    ''' <param name="tbName"></param>
    Private Sub viewWjCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        If _dataTable Is Nothing Then Exit Sub
        ' The view is dropped and rebuilt only when its name is missing from the catalogue.
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length > 0 Then Exit Sub

        ' Both statements travel to DB_EXECUTE in one string. MySQL expands SELECT * into the
        ' columns wj has at creation time, so columns added to wj later do not show in the view
        ' until it is rebuilt.
        Dim query As String = $"
DROP VIEW IF EXISTS {tbName}; 
CREATE VIEW {tbName} AS SELECT * FROM wj;"
        DB_EXECUTE(myCon, query, DbName)
    End Sub
    ''' <summary>
    ''' 2012년 9월 20일 추가(청구리스트)
    ''' </summary>
    ''' <param name="myCon"></param>
    ''' <param name="DbName"></param>
    ''' <param name="tbName"></param>
    Private Sub chunaListCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        If _dataTable Is Nothing Then Exit Sub
        ' For an existing table, the three checks below run independently and in order. A table
        ' missing several changes therefore receives each ALTER in a single call.
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length > 0 Then

            ' Only cl_sdate is probed, yet cl_edate is added alongside it. MySQL applies the
            ' clauses of one ALTER in order, which lets cl_edate be placed AFTER the cl_sdate
            ' added just before it.
            If FieldExist(DbName, tbName, "cl_sdate") = False Then
                Dim sqlQuery As String

                sqlQuery = " ALTER TABLE " & tbName & " "
                ' These columns are NOT NULL without a DEFAULT, so rows already in the table
                ' receive the type's implicit empty value.
                sqlQuery &= " ADD cl_sdate VARCHAR(20) NOT NULL AFTER cl_doclicense, "
                sqlQuery &= " ADD cl_edate VARCHAR(20) NOT NULL AFTER cl_sdate "

                DB_EXECUTE(myCon, sqlQuery, DbName)
            End If

            ' AFTER cl_gongsang needs that column to exist already. The CREATE below puts
            ' cl_acceptno in the same position, so upgraded and new tables share one column order.
            If FieldExist(DbName, tbName, "cl_acceptno") = False Then
                Dim sqlQuery As String

                sqlQuery = " ALTER TABLE " & tbName & " "
                sqlQuery &= " ADD cl_acceptno VARCHAR(30) NOT NULL AFTER cl_gongsang "

                DB_EXECUTE(myCon, sqlQuery, DbName)
            End If

            '2018-05-08 yscode field 수정.
            If FieldTypeExist(DbName, tbName, "cl_yscode", "VARCHAR(20)") = False Then
                Dim sqlQuery As String
                ' This MODIFY gives cl_yscode no explicit default, the same definition the CREATE
                ' below uses.
                sqlQuery = " ALTER TABLE " & tbName & " "
                sqlQuery &= " MODIFY cl_yscode VARCHAR(20) NOT NULL "
                DB_EXECUTE(myCon, sqlQuery, DbName)
            End If

            Exit Sub
        End If


        Dim sqlQuery1 As String
        ' This is a plain CREATE TABLE without IF NOT EXISTS. If the table exists in MySQL but not
        ' in the catalogue, MySQL rejects the statement, so the catalogue must be current.
        sqlQuery1 = " CREATE TABLE " & tbName & " ( "
        ' cl_auto is the single-column key and is generated by the server, so inserts leave it
        ' out.
        sqlQuery1 &= " cl_auto DOUBLE NOT NULL AUTO_INCREMENT, "
        sqlQuery1 &= " cl_jrauto DOUBLE NOT NULL, "  ''2016-10-07 추가.
        sqlQuery1 &= " cl_jyauto DOUBLE NOT NULL, "
        sqlQuery1 &= " cl_saup VARCHAR(2) NOT NULL, "
        sqlQuery1 &= " cl_weibgu VARCHAR(1) NOT NULL, "
        sqlQuery1 &= " cl_chart VARCHAR(8) NOT NULL, "
        sqlQuery1 &= " cl_yuhyung VARCHAR(2) NOT NULL, "
        sqlQuery1 &= " cl_jinchal VARCHAR(2) NOT NULL, "
        sqlQuery1 &= " cl_ymd VARCHAR(10) NOT NULL, "
        sqlQuery1 &= " cl_seq INTEGER NOT NULL, "
        sqlQuery1 &= " cl_status VARCHAR(1) NOT NULL DEFAULT '0', "
        ' Most columns here are NOT NULL with no DEFAULT. Whether an insert that omits one of them
        ' succeeds depends on the server's SQL mode.
        sqlQuery1 &= " cl_suname VARCHAR(50) NOT NULL, "
        sqlQuery1 &= " cl_sex VARCHAR(1) NOT NULL, "
        sqlQuery1 &= " cl_birthday VARCHAR(8) NOT NULL, "
        sqlQuery1 &= " cl_jongbl VARCHAR(1) NOT NULL, "
        sqlQuery1 &= " cl_gongsang VARCHAR(1) NOT NULL, "
        sqlQuery1 &= " cl_acceptno VARCHAR(30) NOT NULL, "
        sqlQuery1 &= " cl_yoyangkiho VARCHAR(8) NOT NULL, "
        sqlQuery1 &= " cl_skcode VARCHAR(255) NOT NULL, "
        sqlQuery1 &= " cl_yscode VARCHAR(20) NOT NULL, "
        sqlQuery1 &= " cl_ycode VARCHAR(9) NOT NULL, "
        sqlQuery1 &= " cl_ysmyung VARCHAR(255) NOT NULL, "
        sqlQuery1 &= " cl_ilto DOUBLE NOT NULL, "
        sqlQuery1 &= " cl_docname VARCHAR(50) NOT NULL, "
        sqlQuery1 &= " cl_doclicense VARCHAR(10) NOT NULL, "
        sqlQuery1 &= " cl_sdate VARCHAR(20) NOT NULL, "
        sqlQuery1 &= " cl_edate VARCHAR(20) NOT NULL, "
        sqlQuery1 &= " cl_dc VARCHAR(1) NOT NULL DEFAULT '0', "
        sqlQuery1 &= " cl_inuser VARCHAR(20) NOT NULL, "
        sqlQuery1 &= " cl_upuser VARCHAR(20) NOT NULL, "
        sqlQuery1 &= " cl_acuser VARCHAR(20) NOT NULL, "
        sqlQuery1 &= " cl_dcuser VARCHAR(20) NOT NULL, "
        sqlQuery1 &= " cl_indate VARCHAR(20) NOT NULL, "
        sqlQuery1 &= " cl_update VARCHAR(20) NOT NULL, "
        sqlQuery1 &= " cl_acdate VARCHAR(20) NOT NULL, "
        sqlQuery1 &= " cl_dcdate VARCHAR(20) NOT NULL, "
        sqlQuery1 &= " cl_etc1 VARCHAR(255) NOT NULL, "
        sqlQuery1 &= " cl_etc2 VARCHAR(255) NOT NULL, "
        sqlQuery1 &= " cl_etc3 VARCHAR(255) NOT NULL, "
        sqlQuery1 &= " cl_etc4 VARCHAR(255) NOT NULL, "
        sqlQuery1 &= " cl_etc5 VARCHAR(255) NOT NULL, "
        ' Each of the eleven single-column indexes after the key adds work to every insert and
        ' update on this table.
        sqlQuery1 &= " PRIMARY KEY ( cl_auto ), "
        sqlQuery1 &= " INDEX chunaindex1 ( cl_jrauto ), "
        sqlQuery1 &= " INDEX chunaindex2 ( cl_jyauto ), "
        sqlQuery1 &= " INDEX chunaindex3 ( cl_saup ), "
        sqlQuery1 &= " INDEX chunaindex4 ( cl_weibgu ), "
        sqlQuery1 &= " INDEX chunaindex5 ( cl_chart ), "
        sqlQuery1 &= " INDEX chunaindex6 ( cl_yuhyung ), "
        sqlQuery1 &= " INDEX chunaindex7 ( cl_jinchal ), "
        sqlQuery1 &= " INDEX chunaindex8 ( cl_ymd ), "
        sqlQuery1 &= " INDEX chunaindex9 ( cl_seq ), "
        sqlQuery1 &= " INDEX chunaindex10 ( cl_status ), "
        sqlQuery1 &= " INDEX chunaindex11 ( cl_yscode )) ;"


        _dbEngineService.AppendEngineQuery(sqlQuery1)

        DB_EXECUTE(myCon, sqlQuery1, DbName)
    End Sub
    ''' <summary>
    ''' 약품조제리스트
    ''' </summary>
    ''' <param name="myCon"></param>
    ''' <param name="DbName"></param>
    ''' <param name="tbName"></param>
    Private Sub DrugJojeListCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        If _dataTable Is Nothing Then Exit Sub

        ' An existing table gets up to two upgrades before returning: first the djl_gdgubun column
        ' with its index, then the djl_yscode type.
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length > 0 Then
            If FieldExist(DbName, tbName, "djl_gdgubun") = False Then
                Dim sqlQuery As String
                sqlQuery = " ALTER TABLE " & tbName & " "
                ' DEFAULT '01' fills every existing row with '01'. The index added in the same
                ' statement uses the name djlindex12 from the CREATE below, so upgraded and new
                ' tables end up with the same indexes.
                sqlQuery &= " ADD COLUMN djl_gdgubun VARCHAR(2) NOT NULL DEFAULT '01' AFTER djl_gubun, "
                sqlQuery &= " ADD INDEX djlindex12(djl_gdgubun) "
                DB_EXECUTE(myCon, sqlQuery, DbName)
            End If

            If FieldTypeExist(DbName, tbName, "djl_yscode", "VARCHAR(20)") = False Then
                Dim sqlQuery As String
                sqlQuery = " ALTER TABLE " & tbName & " "
                ' MODIFY COLUMN replaces the full definition, so NOT NULL DEFAULT '' must be
                ' repeated. Without them, the column would lose its empty default.
                sqlQuery &= " MODIFY COLUMN djl_yscode VARCHAR(20) NOT NULL DEFAULT ''"
                DB_EXECUTE(myCon, sqlQuery, DbName)
            End If

            Exit Sub
        End If


        Dim sqlQuery1 As String
        sqlQuery1 = " CREATE TABLE IF NOT EXISTS `drugjojelist`( "
        sqlQuery1 &= " djl_auto    INT NOT NULL AUTO_INCREMENT, "
        sqlQuery1 &= " djl_jojeymd VARCHAR(8) NOT NULL DEFAULT '',"
        sqlQuery1 &= " djl_jojeno  VARCHAR(5) NOT NULL DEFAULT '',"
        sqlQuery1 &= " djl_gubun   VARCHAR(1) NOT NULL DEFAULT '', "
        ' djl_gdgubun sits after djl_gubun here, the same place the upgrade branch gives it.
        sqlQuery1 &= " djl_gdgubun VARCHAR(2) NOT NULL DEFAULT '01', "
        sqlQuery1 &= " djl_gdauto  INT NOT NULL DEFAULT 0,"
        sqlQuery1 &= " djl_chauto  INT NOT NULL DEFAULT 0,"
        sqlQuery1 &= " djl_saup    VARCHAR(2) NOT NULL DEFAULT '', "
        sqlQuery1 &= " djl_ymd     VARCHAR(8) NOT NULL DEFAULT '', "
        sqlQuery1 &= " djl_chart   VARCHAR(8) NOT NULL DEFAULT '', "
        sqlQuery1 &= " djl_suname  VARCHAR(100) NOT NULL DEFAULT '', "
        sqlQuery1 &= " djl_yuhyung VARCHAR(2) NOT NULL DEFAULT '', "
        sqlQuery1 &= " djl_jinchal VARCHAR(2) NOT NULL DEFAULT '', "
        sqlQuery1 &= " djl_weibgu  VARCHAR(1) NOT NULL DEFAULT '', "
        sqlQuery1 &= " djl_yscode  VARCHAR(20) NOT NULL DEFAULT '', "
        sqlQuery1 &= " djl_myung   VARCHAR(200) NOT NULL DEFAULT '', "
        sqlQuery1 &= " djl_ilto    DOUBLE NOT NULL DEFAULT 0,"
        sqlQuery1 &= " djl_haesu   INT(3) NOT NULL DEFAULT 0,"
        sqlQuery1 &= " djl_chongto INT(3) NOT NULL DEFAULT 0,"
        sqlQuery1 &= " djl_chk     VARCHAR(1) NOT NULL DEFAULT '0', "

        sqlQuery1 &= " djl_userno  VARCHAR(22) NOT NULL DEFAULT '', "
        sqlQuery1 &= " djl_refuserno VARCHAR(22) NOT NULL DEFAULT '', "
        sqlQuery1 &= " djl_dc      VARCHAR(1) NOT NULL DEFAULT '0', "
        sqlQuery1 &= " djl_dcuser  VARCHAR(50) NOT NULL DEFAULT '', "
        sqlQuery1 &= " djl_dcdate  VARCHAR(14) NOT NULL DEFAULT '', "
        sqlQuery1 &= " djl_dcchk  VARCHAR(1) NOT NULL DEFAULT '0', "
        sqlQuery1 &= " djl_dcgubun VARCHAR(10) NOT NULL DEFAULT '', "
        ' djl_memo is NOT NULL with no DEFAULT, so inserts must supply a value for it.
        sqlQuery1 &= " djl_memo TEXT NOT NULL, "
        sqlQuery1 &= " PRIMARY KEY(djl_auto),"
        sqlQuery1 &= " INDEX djlindex1(djl_jojeymd), "
        sqlQuery1 &= " INDEX djlindex2(djl_jojeno), "
        sqlQuery1 &= " INDEX djlindex3(djl_gubun), "
        sqlQuery1 &= " INDEX djlindex4(djl_saup), "
        sqlQuery1 &= " INDEX djlindex5(djl_chart), "
        sqlQuery1 &= " INDEX djlindex6(djl_yuhyung), "
        sqlQuery1 &= " INDEX djlindex7(djl_gdauto), "
        sqlQuery1 &= " INDEX djlindex8(djl_chauto), "
        sqlQuery1 &= " INDEX djlindex9(djl_chk), "
        sqlQuery1 &= " INDEX djlindex10(djl_dc), "
        sqlQuery1 &= " INDEX djlindex11(djl_dcchk), "
        sqlQuery1 &= " INDEX djlindex12(djl_gdgubun) "

        sqlQuery1 &= " )"

        _dbEngineService.AppendEngineQuery(sqlQuery1)
        DB_EXECUTE(myCon, sqlQuery1, DbName)
    End Sub
    ''' <summary>
    ''' 약품조제리스트
    ''' </summary>
    ''' <param name="myCon"></param>
    ''' <param name="DbName"></param>
    ''' <param name="tbName"></param>
    Private Sub DrugJojeOutCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        If _dataTable Is Nothing Then Exit Sub
        ' Existing tables are left as they are; this routine has no upgrade steps.
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length > 0 Then
            Exit Sub
        End If

        Dim sqlQuery As String

        ' KEY is MySQL's synonym for INDEX, so djoindex01 and djoindex02 are ordinary secondary
        ' indexes. The numeric and djo_etc columns have no DEFAULT and must be given on insert.
        sqlQuery = "
                CREATE TABLE IF NOT EXISTS drugjojeout (
                  djo_auto bigint(20) NOT NULL AUTO_INCREMENT,
                  djo_djlauto bigint(20) NOT NULL,
                  djo_chauto bigint(20) NOT NULL,
                  djo_ilto double NOT NULL,
                  djo_haesu int(11) NOT NULL,
                  djo_chongto int(11) NOT NULL,
                  djo_chk varchar(1) NOT NULL DEFAULT '0',
                  djo_etc1 varchar(50) NOT NULL,
                  djo_etc2 varchar(50) NOT NULL,
                  djo_etc3 varchar(50) NOT NULL,
                  djo_etc4 varchar(50) NOT NULL,
                  djo_etc5 varchar(50) NOT NULL,
                  PRIMARY KEY (djo_auto),
                  KEY djoindex01 (djo_djlauto),
                  KEY djoindex02 (djo_chauto)
                )"

        _dbEngineService.AppendEngineQuery(sqlQuery)
        DB_EXECUTE(myCon, sqlQuery, DbName)
    End Sub
    ''' <summary>
    ''' 즐겨찾기
    ''' </summary>
    ''' <param name="myCon"></param>
    ''' <param name="DbName"></param>
    ''' <param name="tbName"></param>
    Private Sub FavoritCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length > 0 Then
            '2018-05-08
            If FieldTypeExist(DbName, tbName, "fv_code", "VARCHAR(20)") = False Then
                Dim sqlQuery As String
                ' Only the type of fv_code is checked, yet fv_code and fv_code1 are redefined in
                ' one ALTER, so the two always change together. Both are in the primary key, so
                ' they stay NOT NULL.
                sqlQuery = $"
ALTER TABLE {tbName}
MODIFY COLUMN fv_code VARCHAR(20) NOT NULL,
MODIFY COLUMN fv_code1 VARCHAR(20) NOT NULL"
                DB_EXECUTE(myCon, sqlQuery, DbName)
            End If
            Exit Sub
        End If

        Dim sqlQuery1 As String
        ' Each fragment is prefixed with vbLf, which only breaks the SQL into lines and does not
        ' change its meaning.
        sqlQuery1 = " CREATE TABLE IF NOT EXISTS favorit("
        sqlQuery1 &= vbLf & " fv_gubun VARCHAR(5) NOT NULL DEFAULT '', "
        sqlQuery1 &= vbLf & " fv_saup VARCHAR(2) NOT NULL DEFAULT '', "
        sqlQuery1 &= vbLf & " fv_code VARCHAR(20) NOT NULL DEFAULT '', "
        sqlQuery1 &= vbLf & " fv_myung VARCHAR(255) NOT NULL DEFAULT '', "
        sqlQuery1 &= vbLf & " fv_code1 VARCHAR(20) NOT NULL DEFAULT '', "
        ' From fv_myung1 on, the columns omit NOT NULL and so accept NULL. Their DEFAULT applies
        ' only when an insert leaves them out.
        sqlQuery1 &= vbLf & " fv_myung1 VARCHAR(255)  DEFAULT '', "
        sqlQuery1 &= vbLf & " fv_dc VARCHAR(1)  DEFAULT '0', "
        sqlQuery1 &= vbLf & " fv_user VARCHAR(50)  DEFAULT '', "
        sqlQuery1 &= vbLf & " fv_dcuser VARCHAR(50)  DEFAULT '', "
        sqlQuery1 &= vbLf & " fv_indate VARCHAR(20)  DEFAULT '', "
        sqlQuery1 &= vbLf & " fv_dcdate VARCHAR(20)  DEFAULT '', "
        sqlQuery1 &= vbLf & " fv_etc1 VARCHAR(255)  DEFAULT '', "
        sqlQuery1 &= vbLf & " fv_etc2 VARCHAR(255)  DEFAULT '', "
        sqlQuery1 &= vbLf & " fv_etc3 VARCHAR(255)  DEFAULT '', "
        sqlQuery1 &= vbLf & " fv_etc4 VARCHAR(255)  DEFAULT '', "
        sqlQuery1 &= vbLf & " fv_etc5 VARCHAR(255)  DEFAULT '', "
        ' There is one row per combination of fv_gubun, fv_saup, fv_code and fv_code1. An insert
        ' that repeats all four values fails.
        sqlQuery1 &= vbLf & " PRIMARY KEY(fv_gubun, fv_saup, fv_code, fv_code1) "
        sqlQuery1 &= vbLf & " ) "

        _dbEngineService.AppendEngineQuery(sqlQuery1)
        DB_EXECUTE(myCon, sqlQuery1, DbName)
    End Sub
    ''' <summary>
    ''' 발행리스트
    ''' </summary>
    ''' <param name="myCon"></param>
    ''' <param name="DbName"></param>
    ''' <param name="tbName"></param>
    Private Sub BalhangListCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        If _dataTable Is Nothing Then Exit Sub
        ' There is no upgrade path: an existing table is left unchanged.
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length > 0 Then Exit Sub

        Dim sqlQuery1 As String
        sqlQuery1 = " CREATE TABLE IF NOT EXISTS balhanglist("
        sqlQuery1 &= vbLf & " bhl_ymd VARCHAR(8) NOT NULL DEFAULT '', "
        sqlQuery1 &= vbLf & " bhl_num VARCHAR(11) NOT NULL DEFAULT '', "

        '--00 : 접수번호, 01: 파일번호
        sqlQuery1 &= vbLf & " bhl_weibgu VARCHAR(1) DEFAULT '', "
        sqlQuery1 &= vbLf & " bhl_chart VARCHAR(8) DEFAULT '', "

        sqlQuery1 &= vbLf & " bhl_suname VARCHAR(50) DEFAULT '', "
        sqlQuery1 &= vbLf & " bhl_birthday VARCHAR(10)  DEFAULT '', "

        ' Unlike the NOT NULL key columns above, the remaining columns accept NULL. bhl_sex
        ' defaults to '0' rather than to an empty string.
        sqlQuery1 &= vbLf & " bhl_sex VARCHAR(2)  DEFAULT '0', "
        sqlQuery1 &= vbLf & " bhl_age VARCHAR(3)  DEFAULT '', "
        sqlQuery1 &= vbLf & " bhl_yuhyung VARCHAR(2)  DEFAULT '', "
        sqlQuery1 &= vbLf & " bhl_symd VARCHAR(8)  DEFAULT '', "
        sqlQuery1 &= vbLf & " bhl_eymd VARCHAR(8)  DEFAULT '', "

        sqlQuery1 &= vbLf & " bhl_cover VARCHAR(1)  DEFAULT '', "
        sqlQuery1 &= vbLf & " bhl_sknotprint VARCHAR(1)  DEFAULT '', "
        sqlQuery1 &= vbLf & " bhl_jujungnotprint VARCHAR(1)  DEFAULT '', "

        sqlQuery1 &= vbLf & " bhl_indate VARCHAR(20)  DEFAULT '', "
        sqlQuery1 &= vbLf & " bhl_inuser VARCHAR(50)  DEFAULT '', "


        ' Rows are unique per bhl_ymd and bhl_num pair, so the same bhl_num may recur under a
        ' different bhl_ymd.
        sqlQuery1 &= vbLf & " PRIMARY KEY (bhl_ymd, bhl_num ) "
        sqlQuery1 &= vbLf & " ) "


        _dbEngineService.AppendEngineQuery(sqlQuery1)
        DB_EXECUTE(myCon, sqlQuery1, DbName)
    End Sub
    ''' <summary>
    ''' 발행리스트Detail
    ''' </summary>
    ''' <param name="myCon"></param>
    ''' <param name="DbName"></param>
    ''' <param name="tbName"></param>
    Private Sub BalhangListDetailCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length > 0 Then Exit Sub

        Dim sqlQuery1 As String
        sqlQuery1 = " CREATE TABLE IF NOT EXISTS balhanglistDetail("
        ' bhld_num has the same VARCHAR(11) width as bhl_num in the list table created by
        ' BalhangListCreate.
        sqlQuery1 &= vbLf & " bhld_num VARCHAR(11) NOT NULL DEFAULT '', "
        sqlQuery1 &= vbLf & " bhld_saup VARCHAR(2) NOT NULL DEFAULT '', "
        sqlQuery1 &= vbLf & " bhld_weibgu VARCHAR(1) NOT NULL DEFAULT '', "
        sqlQuery1 &= vbLf & " bhld_chart VARCHAR(8) NOT NULL DEFAULT '', "
        sqlQuery1 &= vbLf & " bhld_index VARCHAR(10) NOT NULL DEFAULT '', "
        sqlQuery1 &= vbLf & " bhld_code VARCHAR(20)  NOT NULL DEFAULT '', "
        sqlQuery1 &= vbLf & " bhld_suname VARCHAR(50)  DEFAULT '', "
        sqlQuery1 &= vbLf & " bhld_birthday VARCHAR(10)  DEFAULT '', "
        sqlQuery1 &= vbLf & " bhld_sex VARCHAR(2)  DEFAULT '', "
        sqlQuery1 &= vbLf & " bhld_age VARCHAR(3)  DEFAULT '', "
        sqlQuery1 &= vbLf & " bhld_yuhyung VARCHAR(2)  DEFAULT '', "
        sqlQuery1 &= vbLf & " bhld_symd VARCHAR(8)  DEFAULT '', "
        sqlQuery1 &= vbLf & " bhld_eymd VARCHAR(8)  DEFAULT '', "
        ' bhld_xml is the only column with neither NOT NULL nor a DEFAULT, so it is NULL when an
        ' insert omits it.
        sqlQuery1 &= vbLf & " bhld_xml TEXT, "
        sqlQuery1 &= vbLf & " bhld_indate VARCHAR(20)  DEFAULT '', "
        ' A row is a duplicate only when all six key columns match. Their VARCHAR widths add up to
        ' 11+2+1+8+10+20 = 52 characters.
        sqlQuery1 &= vbLf & " PRIMARY KEY (bhld_num, bhld_saup, bhld_weibgu, bhld_chart, bhld_index, bhld_code ) "
        sqlQuery1 &= vbLf & " ) "


        _dbEngineService.AppendEngineQuery(sqlQuery1)
        DB_EXECUTE(myCon, sqlQuery1, DbName)
    End Sub
    ''' <summary>
    ''' 인슐린
    ''' </summary>
    ''' <param name="myCon"></param>
    ''' <param name="DbName"></param>
    ''' <param name="tbName"></param>
    Private Sub InsulinCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        If _dataTable Is Nothing Then Exit Sub

        ' An existing table only gets the is_yscode type check before the routine returns.
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length > 0 Then
            '2018-05-04 yscode field 수정.
            If FieldTypeExist(DbName, tbName, "is_yscode", "VARCHAR(20)") = False Then
                Dim sqlQuery As String
                ' MODIFY COLUMN restates NOT NULL DEFAULT '' so the redefined column keeps the
                ' attributes it has in the CREATE below.
                sqlQuery = $"
                ALTER TABLE {tbName}
                MODIFY COLUMN is_yscode VARCHAR(20) NOT NULL DEFAULT '' "
                DB_EXECUTE(myCon, sqlQuery, DbName)
            End If
            Exit Sub
        End If

        Dim sqlQuery1 As String
        sqlQuery1 = " CREATE TABLE IF NOT EXISTS insulin( "
        ' Apart from is_auto and is_memo, every column has a DEFAULT, so inserts may leave those
        ' columns out.
        sqlQuery1 &= " is_auto INT NOT NULL AUTO_INCREMENT, "
        sqlQuery1 &= " is_ymd VARCHAR(8) NOT NULL DEFAULT '', "
        sqlQuery1 &= " is_time VARCHAR(4) NOT NULL DEFAULT '',"
        sqlQuery1 &= " is_chart VARCHAR(8) NOT NULL DEFAULT '', "
        sqlQuery1 &= " is_ibymd VARCHAR(8) NOT NULL DEFAULT '',"
        sqlQuery1 &= " is_blood VARCHAR(16) NOT NULL DEFAULT '',"
        sqlQuery1 &= " is_urine VARCHAR(16) NOT NULL DEFAULT '',"
        sqlQuery1 &= " is_yscode VARCHAR(20) NOT NULL DEFAULT '', "
        sqlQuery1 &= " is_myung VARCHAR(200) NOT NULL DEFAULT '',"
        sqlQuery1 &= " is_volume DOUBLE NOT NULL DEFAULT 0, "
        sqlQuery1 &= " is_part VARCHAR(3) NOT NULL DEFAULT '', "
        sqlQuery1 &= " is_nurse VARCHAR(30) NOT NULL DEFAULT '', "
        sqlQuery1 &= " is_dc VARCHAR(1) NOT NULL DEFAULT '0', "
        sqlQuery1 &= " is_inuser VARCHAR(10) NOT NULL DEFAULT '', "
        sqlQuery1 &= " is_indate VARCHAR(14) NOT NULL DEFAULT '', "
        sqlQuery1 &= " is_insign VARCHAR(30) NOT NULL DEFAULT '', "
        sqlQuery1 &= " is_upuser VARCHAR(10) NOT NULL DEFAULT '', "
        sqlQuery1 &= " is_update VARCHAR(14) NOT NULL DEFAULT '', "
        sqlQuery1 &= " is_upsign VARCHAR(30) NOT NULL DEFAULT '', "
        sqlQuery1 &= " is_dcuser VARCHAR(10) NOT NULL DEFAULT '', "
        sqlQuery1 &= " is_dcdate VARCHAR(14) NOT NULL DEFAULT '', "
        sqlQuery1 &= " is_dcsign VARCHAR(30) NOT NULL DEFAULT '', "
        ' is_memo is the one NOT NULL column without a default, so every insert must supply it.
        sqlQuery1 &= " is_memo TEXT NOT NULL, "
        sqlQuery1 &= " PRIMARY KEY (is_auto), "
        sqlQuery1 &= " INDEX isidx1(is_ymd), "
        sqlQuery1 &= " INDEX isidx2(is_ibymd),"
        sqlQuery1 &= " INDEX isidx3(is_time),"
        sqlQuery1 &= " INDEX isidx4(is_chart), "
        sqlQuery1 &= " INDEX isidx5(is_yscode), "
        ' The closing parenthesis ends the table definition directly after the last index, with no
        ' trailing comma.
        sqlQuery1 &= " INDEX isidx6(is_dc)) "

        _dbEngineService.AppendEngineQuery(sqlQuery1)
        DB_EXECUTE(myCon, sqlQuery1, DbName)
    End Sub
    ''' <summary>
    ''' EMR 전자문서 처방전달
    ''' </summary>
    ''' <param name="myCon"></param>
    ''' <param name="DbName"></param>
    ''' <param name="tbName"></param>
    Private Sub emrDesListCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        If _dataTable Is Nothing Then Exit Sub
        ' There is no upgrade branch; an existing table returns untouched.
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length > 0 Then
            Exit Sub
        End If

        Dim sqlQuery As String
        ' This is built from tbName with a plain CREATE TABLE. A table present in MySQL but absent
        ' from the catalogue therefore makes this statement fail.
        sqlQuery = " CREATE TABLE " & tbName & " ( "
        ' edl_auto is DOUBLE, the same type emrDesSubListCreate gives edsl_edlauto.
        sqlQuery &= " edl_auto DOUBLE NOT NULL AUTO_INCREMENT, "
        sqlQuery &= " edl_ymd VARCHAR(8) NOT NULL, "
        sqlQuery &= " edl_gubun VARCHAR(5) NOT NULL, "
        sqlQuery &= " edl_symd VARCHAR(8) NOT NULL, "
        sqlQuery &= " edl_eymd VARCHAR(8) NOT NULL,"
        sqlQuery &= " edl_gubunname VARCHAR(255) NOT NULL, "
        sqlQuery &= " edl_count INTEGER NOT NULL, "
        ' edl_reason is the only column here that may be NULL.
        sqlQuery &= " edl_reason TEXT, "
        sqlQuery &= " edl_operator VARCHAR(50) NOT NULL, "
        sqlQuery &= " edl_username VARCHAR(20) NOT NULL, "
        sqlQuery &= " edl_desdate VARCHAR(20) NOT NULL, "
        sqlQuery &= " edl_computer VARCHAR(255) NOT NULL, "
        sqlQuery &= " edl_etc1 VARCHAR(255) NOT NULL, "
        sqlQuery &= " edl_etc2 VARCHAR(255) NOT NULL, "
        sqlQuery &= " edl_etc3 VARCHAR(255) NOT NULL, "
        sqlQuery &= " edl_etc4 VARCHAR(255) NOT NULL, "
        sqlQuery &= " edl_etc5 VARCHAR(255) NOT NULL, "
        sqlQuery &= " PRIMARY KEY ( edl_auto ), "
        sqlQuery &= " INDEX edlIndex1 ( edl_ymd ), "
        sqlQuery &= " INDEX edlIndex2 ( edl_gubun ), "
        sqlQuery &= " INDEX edlIndex3 ( edl_symd ), "
        sqlQuery &= " INDEX edlIndex4 ( edl_eymd )) "


        _dbEngineService.AppendEngineQuery(sqlQuery)
        DB_EXECUTE(myCon, sqlQuery, DbName)
    End Sub
    ''' <summary>
    ''' EMR 처방전달 서브
    ''' </summary>
    ''' <param name="myCon"></param>
    ''' <param name="dbName"></param>
    ''' <param name="tbName"></param>
    Private Sub emrDesSubListCreate(myCon As MySqlConnection, dbName As String, tbName As String)
        If _dataTable Is Nothing Then Exit Sub
        ' This uses the same catalogue check as the other routines, under the lowercase parameter
        ' dbName.
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", dbName, tbName)).Length > 0 Then
            Exit Sub
        End If

        Dim sqlQuery As String
        ' This is also a plain CREATE TABLE without IF NOT EXISTS, so it depends on the catalogue
        ' being current.
        sqlQuery = " CREATE TABLE " & tbName & " ( "
        sqlQuery &= " edsl_auto DOUBLE NOT NULL AUTO_INCREMENT, "
        ' edsl_edlauto is DOUBLE like edl_auto in emrDesListCreate, and edslIndex1 indexes it on
        ' its own.
        sqlQuery &= " edsl_edlauto DOUBLE NOT NULL, "
        sqlQuery &= " edsl_chart VARCHAR(8) NOT NULL, "
        sqlQuery &= " edsl_gubun VARCHAR(5) NOT NULL, "
        sqlQuery &= " edsl_kind VARCHAR(10) NOT NULL, "
        sqlQuery &= " edsl_symd VARCHAR(8) NOT NULL, "
        sqlQuery &= " edsl_eymd VARCHAR(8) NOT NULL,"
        sqlQuery &= " edsl_count INTEGER NOT NULL, "
        sqlQuery &= " edsl_gubunname VARCHAR(255) NOT NULL, "
        sqlQuery &= " edsl_kindname VARCHAR(255) NOT NULL,"
        sqlQuery &= " edsl_databasename VARCHAR(255) NOT NULL, "
        sqlQuery &= " edsl_tablename VARCHAR(255) NOT NULL, "
        sqlQuery &= " edsl_suname VARCHAR(50) NOT NULL, "
        sqlQuery &= " edsl_sex VARCHAR(1) NOT NULL, "
        sqlQuery &= " edsl_birthday VARCHAR(8) NOT NULL, "
        ' Every column here is NOT NULL with no DEFAULT, so inserts must give each one except
        ' edsl_auto a value or depend on the server's SQL mode.
        sqlQuery &= " edsl_etc1 VARCHAR(255) NOT NULL, "
        sqlQuery &= " edsl_etc2 VARCHAR(255) NOT NULL, "
        sqlQuery &= " edsl_etc3 VARCHAR(255) NOT NULL, "
        sqlQuery &= " edsl_etc4 VARCHAR(255) NOT NULL, "
        sqlQuery &= " edsl_etc5 VARCHAR(255) NOT NULL, "
        sqlQuery &= " PRIMARY KEY ( edsl_auto ), "
        sqlQuery &= " INDEX edslIndex1 ( edsl_edlauto ), "
        sqlQuery &= " INDEX edslIndex2 ( edsl_chart ), "
        sqlQuery &= " INDEX edslIndex3 ( edsl_gubun ), "
        sqlQuery &= " INDEX edslIndex4 ( edsl_kind ), "
        sqlQuery &= " INDEX edslIndex5 ( edsl_symd ), "
        sqlQuery &= " INDEX edslIndex6 ( edsl_eymd )) "

        ' As elsewhere, the CREATE text goes to the engine service first and is then executed on
        ' myCon against dbName.
        _dbEngineService.AppendEngineQuery(sqlQuery)
        DB_EXECUTE(myCon, sqlQuery, dbName)
    End Sub

End Class
