' Creates or upgrades MySQL tables, with one private routine per table; each takes an open
' connection, a database name and a table name. Each routine first looks up the pair in the shared
' _dataTable, a listing of existing tables with 데이터베이스 and 테이블명 columns. If the pair is absent,
' the routine builds and runs a CREATE TABLE IF NOT EXISTS statement. If it is present, some
' routines probe columns, column types or indexes through FieldExist, FieldTypeExist and
' IndexExist and issue ALTER TABLE statements, while the others simply return. Every statement
' runs through DB_EXECUTE, and CREATE statements are also passed to
' _dbEngineService.AppendEngineQuery first when WSREC.DBEtc is "4".
Option Strict Off
Option Explicit On

Imports ConvenientLib
Imports MySql.Data.MySqlClient
Imports System.Security.Cryptography
Imports System.Net.Mail
Imports pelnodexVarSetup


Partial Public Class clsConnection

#Region "DB 생성"

    ''' <summary>
    ''' Creates the mce table when it is not listed in _dataTable, or brings an existing one up to
    ''' the current column layout. The CREATE branch already contains every column the ALTER branch
    ''' adds, so a freshly created table needs no further migration.
    ''' </summary>
    Private Sub hMceCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim SqlQuery As String = ""

        ' With no table listing loaded there is no way to tell create from upgrade, so nothing is
        ' issued at all; an empty listing, unlike a missing one, leads to the CREATE branch.
        If _dataTable Is Nothing Then Exit Sub

        ' The filter is a DataTable expression, not SQL. For example, DbName "emr" and tbName
        ' "mce" give "데이터베이스 = 'emr' AND 테이블명 = 'mce'", and zero matching rows means the table is
        ' treated as new. The empty Then branch falls through to the CREATE code below.
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then

        Else

            ' mce_chamgo acts as the marker for a whole batch: if it is missing, all four columns
            ' (mce_chamgo, mce_etc4, mce_etc5, mce_etc6) are added in a single ALTER statement.
            If Not FieldExist(DbName, tbName, "mce_chamgo") Then

                SqlQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                SqlQuery += " ADD mce_chamgo TEXT, "
                SqlQuery += " ADD mce_etc4 VARCHAR(255) DEFAULT '', "
                SqlQuery += " ADD mce_etc5 VARCHAR(255) DEFAULT '', "
                SqlQuery += " ADD mce_etc6 VARCHAR(255) DEFAULT '' "

                DB_EXECUTE(myCon, SqlQuery, DbName)

            End If

            ' FieldTypeExist is asked about both name and type, so the MODIFY runs whenever
            ' mce_haesu is not VARCHAR(3). This matches the width and '0' default that the CREATE
            ' branch gives the column.
            If Not FieldTypeExist(DbName, tbName, "mce_haesu", "VARCHAR(3)") Then

                SqlQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                SqlQuery += " MODIFY mce_haesu  VARCHAR(3) DEFAULT '0' "

                DB_EXECUTE(myCon, SqlQuery, DbName)

            End If

            ' Only mce_code's type is checked, but both key columns are widened together to
            ' VARCHAR(20) NOT NULL, matching the CREATE layout. Unlike the statements above, this
            ' ALTER names the table without the DbName prefix.
            If Not FieldTypeExist(DbName, tbName, "mce_code", "VARCHAR(20)") Then

                SqlQuery = " ALTER TABLE " & tbName & " "
                SqlQuery += " MODIFY mce_code VARCHAR(20) NOT NULL, "
                SqlQuery += " MODIFY mce_yscode VARCHAR(20) NOT NULL "

                DB_EXECUTE(myCon, SqlQuery, DbName)

            End If

            ' The table already exists, so after any migrations the routine must not fall through
            ' to the CREATE statement below.
            Exit Sub

        End If

        ' IF NOT EXISTS keeps the statement harmless when the server already has the table even
        ' though _dataTable did not list it.
        SqlQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        SqlQuery += " mce_code  VARCHAR(20)  NOT NULL, "
        SqlQuery += " mce_index VARCHAR(1) NOT NULL, "
        SqlQuery += " mce_yscode VARCHAR(20) NOT NULL, "
        SqlQuery += " mce_dup INTEGER NOT NULL, "
        SqlQuery += " mce_basis VARCHAR(1) DEFAULT '', "
        SqlQuery += " mce_secode VARCHAR(8) DEFAULT '', "
        SqlQuery += " mce_yewe VARCHAR(2) DEFAULT '', "
        SqlQuery += " mce_gupyeo VARCHAR(1) DEFAULT '', "
        SqlQuery += " mce_ilto VARCHAR(8) DEFAULT '0',  "
        SqlQuery += " mce_chongto VARCHAR(3) DEFAULT '0', "
        SqlQuery += " mce_haesu VARCHAR(3) DEFAULT '0', "
        SqlQuery += " mce_yongbup VARCHAR(100) DEFAULT '', "
        SqlQuery += " mce_chim VARCHAR(1) DEFAULT '', "
        SqlQuery += " mce_hyul1 VARCHAR(9) DEFAULT '', "
        SqlQuery += " mce_hyul2 VARCHAR(9) DEFAULT '', "
        SqlQuery += " mce_hyul3 VARCHAR(9) DEFAULT '', "
        SqlQuery += " mce_username VARCHAR(20) DEFAULT '', "
        SqlQuery += " mce_etc1 VARCHAR(255) DEFAULT '', "
        SqlQuery += " mce_etc2 VARCHAR(255) DEFAULT '', "
        SqlQuery += " mce_etc3 VARCHAR(255) DEFAULT '', "
        SqlQuery += " mce_chamgo TEXT, "
        SqlQuery += " mce_etc4 VARCHAR(255) DEFAULT '', "
        SqlQuery += " mce_etc5 VARCHAR(255) DEFAULT '', "
        SqlQuery += " mce_etc6 VARCHAR(255) DEFAULT '', "
        ' A row is identified by the four-column key. Inserting a second row with the same code,
        ' index, yscode and dup is rejected by the server, so callers vary mce_dup to store
        ' repeats.
        SqlQuery += " PRIMARY KEY ( mce_code, mce_index, mce_yscode, mce_dup ))  "

        ' Only the CREATE statement is passed to the engine service; the ALTER statements in the
        ' upgrade branch are not. The statement is appended before DB_EXECUTE runs, so it is
        ' recorded even if execution then fails.
        If Me.WSREC.DBEtc = "4" Then

            _dbEngineService.AppendEngineQuery(SqlQuery)

        End If

        ' The schema-qualified name in the statement and the DbName argument both point at the
        ' same database.
        DB_EXECUTE(myCon, SqlQuery, DbName)

    End Sub

    ''' <summary>
    ''' Creates the mch table only when it is absent from _dataTable. An existing table is left
    ''' untouched, since this routine has no upgrade checks.
    ''' </summary>
    Private Sub HMchCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim SqlQuery As String = ""

        If _dataTable Is Nothing Then Exit Sub

        ' Same lookup as in hMceCreate; a match ends the routine immediately through the Else
        ' branch.
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then

        Else

            Exit Sub

        End If

        SqlQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        SqlQuery += " mch_code  VARCHAR(8)  NOT NULL, "
        SqlQuery += " mch_yscode VARCHAR(8) NOT NULL, "
        SqlQuery += " mch_hcode VARCHAR(9) DEFAULT '', "
        SqlQuery += " mch_hmyung VARCHAR(60) DEFAULT '', "
        ' The composite key allows one row per mch_code and mch_yscode pair; both columns are
        ' VARCHAR(8), narrower than the 20-character codes used in the mce table.
        SqlQuery += " PRIMARY KEY ( mch_code, mch_yscode ))  "

        If Me.WSREC.DBEtc = "4" Then

            _dbEngineService.AppendEngineQuery(SqlQuery)

        End If

        DB_EXECUTE(myCon, SqlQuery, DbName)

    End Sub

    ''' <summary>
    ''' Creates the notice table only when it is not yet listed. Once it exists, the routine returns
    ''' without checking or changing its columns.
    ''' </summary>
    Private Sub NoticeCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim SqlQuery As String = ""

        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then

        Else

            Exit Sub

        End If

        ' Rows are keyed by date and time strings (nt_ymd, nt_time), both VARCHAR(8). Two notices
        ' stored with the same date and time value conflict on the primary key.
        SqlQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        SqlQuery += " nt_ymd VARCHAR(8) NOT NULL, "
        SqlQuery += " nt_time VARCHAR(8) NOT NULL, "
        SqlQuery += " nt_title VARCHAR(255) DEFAULT '', "
        SqlQuery += " nt_neyong TEXT, "
        SqlQuery += " nt_gubun VARCHAR(1) DEFAULT '', "
        SqlQuery += " nt_exe VARCHAR(60) DEFAULT '', "
        SqlQuery += " nt_notice TEXT, "
        ' The column is created with the name nt_idnex; any query against this table has to use
        ' that exact spelling.
        SqlQuery += " nt_idnex VARCHAR(1) DEFAULT '0', "
        SqlQuery += " nt_filename VARCHAR(255) DEFAULT '', "
        SqlQuery += " nt_fileetc VARCHAR(255) DEFAULT '', "
        ' The three nt_etc columns have no DEFAULT clause, so rows inserted without them hold NULL
        ' rather than an empty string, unlike most other columns here.
        SqlQuery += " nt_etc1 VARCHAR(60), "
        SqlQuery += " nt_etc2 VARCHAR(60), "
        SqlQuery += " nt_etc3 VARCHAR(60), "
        SqlQuery += " PRIMARY KEY ( nt_ymd , nt_time )) "

        If Me.WSREC.DBEtc = "4" Then

            _dbEngineService.AppendEngineQuery(SqlQuery)

        End If

        DB_EXECUTE(myCon, SqlQuery, DbName)

    End Sub

    ''' <summary>
    ''' Creates the ysch table or upgrades an existing one. The upgrade adds a batch of newer
    ''' columns and widens the code column, so both paths end with the same layout.
    ''' </summary>
    Private Sub YsChCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim SqlQuery As String = ""

        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then

        Else

            ' ysch_bogu serves as the marker for nine columns that are added together. If it is
            ' absent, the whole set, from ysch_sungbun through ysch_nbogu, is added in one
            ' statement.
            If Not FieldExist(DbName, tbName, "ysch_bogu") Then

                SqlQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                SqlQuery += " ADD ysch_sungbun VARCHAR(9) DEFAULT '', "
                SqlQuery += " ADD ysch_bogu VARCHAR(1) DEFAULT '', "
                SqlQuery += " ADD ysch_nymd VARCHAR(8) DEFAULT '', "
                ' The newer price columns are DOUBLE with a default of 0, whereas the older price
                ' columns (ysch_bodanga and the rest) are VARCHAR(20) strings. Code reading both
                ' sets must convert accordingly.
                SqlQuery += " ADD ysch_nbodanga DOUBLE DEFAULT 0, "
                SqlQuery += " ADD ysch_njbdanga DOUBLE DEFAULT 0, "
                SqlQuery += " ADD ysch_nildanga DOUBLE DEFAULT 0, "
                SqlQuery += " ADD ysch_ntejang DOUBLE DEFAULT 0, "
                SqlQuery += " ADD ysch_nyewe VARCHAR(2) DEFAULT '', "
                SqlQuery += " ADD ysch_nbogu VARCHAR(1) DEFAULT '' "

                DB_EXECUTE(myCon, SqlQuery, DbName)

            End If

            ' Widens ysch_yscode to VARCHAR(20) NOT NULL whenever its current type differs,
            ' matching the CREATE layout; the ALTER uses the unqualified table name.
            If Not FieldTypeExist(DbName, tbName, "ysch_yscode", "VARCHAR(20)") Then

                SqlQuery = " ALTER TABLE " & tbName & " "
                SqlQuery += " MODIFY ysch_yscode VARCHAR(20) NOT NULL "

                DB_EXECUTE(myCon, SqlQuery, DbName)

            End If

            ' Prevents an existing table from reaching the CREATE statement after the upgrade
            ' checks.
            Exit Sub

        End If

        SqlQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        SqlQuery += " ysch_cymd VARCHAR(8) NOT NULL, "
        SqlQuery += " ysch_startym VARCHAR(8) NOT NULL, "
        SqlQuery += " ysch_endym VARCHAR(8) NOT NULL, "
        SqlQuery += " ysch_datagubun VARCHAR(1) NOT NULL, "
        ' ysch_gubun and the other NOT NULL columns are all part of the eight-column primary key,
        ' so every insert must supply them.
        SqlQuery += " ysch_gubun VARCHAR(1) NOT NULL, "   '보험[급여,비급여],비보험
        SqlQuery += " ysch_cnt VARCHAR(3) NOT NULL, " 'count
        SqlQuery += " ysch_jogun VARCHAR(1) NOT NULL, "
        SqlQuery += " ysch_yscode VARCHAR(20) NOT NULL, " '약품코드,처치코드,검사코드
        SqlQuery += " ysch_ycode VARCHAR(9) DEFAULT '', "
        SqlQuery += " ysch_kormyung VARCHAR(60) DEFAULT '', "
        SqlQuery += " ysch_hmcode VARCHAR(4) DEFAULT '', "
        SqlQuery += " ysch_yakgu VARCHAR(1) DEFAULT '', "
        SqlQuery += " ysch_ymd VARCHAR(8) DEFAULT '', "
        SqlQuery += " ysch_bodanga VARCHAR(20 ) DEFAULT '', "
        SqlQuery += " ysch_jbdanga VARCHAR(20) DEFAULT '', "
        SqlQuery += " ysch_ildanga VARCHAR(20) DEFAULT '', "
        SqlQuery += " ysch_tejang VARCHAR(20) DEFAULT '', "
        SqlQuery += " ysch_yewe VARCHAR(2) DEFAULT '', "
        SqlQuery += " ysch_bogasan VARCHAR(1) DEFAULT '', "
        SqlQuery += " ysch_jbgasan VARCHAR(1) DEFAULT '', "
        SqlQuery += " ysch_sjgasan VARCHAR(1) DEFAULT '', "
        SqlQuery += " ysch_bunryu VARCHAR(10) DEFAULT '', "
        SqlQuery += " ysch_dur VARCHAR(1) DEFAULT '', "
        SqlQuery += " ysch_nai VARCHAR(10) DEFAULT '', "
        SqlQuery += " ysch_naidanwi VARCHAR(3) DEFAULT '', "
        SqlQuery += " ysch_etc1 VARCHAR(60) DEFAULT '', "
        SqlQuery += " ysch_etc2 VARCHAR(60) DEFAULT '', "
        SqlQuery += " ysch_etc3 VARCHAR(60) DEFAULT '', "
        SqlQuery += " ysch_etc4 VARCHAR(60) DEFAULT '', "
        SqlQuery += " ysch_etc5 VARCHAR(60) DEFAULT '', "
        SqlQuery += " ysch_sungbun VARCHAR(9) DEFAULT '', "
        SqlQuery += " ysch_bogu VARCHAR(1) DEFAULT '', "
        SqlQuery += " ysch_nymd VARCHAR(8) DEFAULT '', "
        ' These columns repeat exactly what the upgrade branch adds, keeping freshly created and
        ' upgraded tables identical.
        SqlQuery += " ysch_nbodanga DOUBLE DEFAULT 0, "
        SqlQuery += " ysch_njbdanga DOUBLE DEFAULT 0, "
        SqlQuery += " ysch_nildanga DOUBLE DEFAULT 0, "
        SqlQuery += " ysch_ntejang DOUBLE DEFAULT 0, "
        SqlQuery += " ysch_nyewe VARCHAR(2) DEFAULT '', "
        SqlQuery += " ysch_nbogu VARCHAR(1) DEFAULT '', "
        ' The key spans eight columns, so the same code can appear in many rows that differ by
        ' date range, data type, category, count or condition.
        SqlQuery += " PRIMARY KEY ( ysch_cymd, ysch_startym, ysch_endym, ysch_datagubun, ysch_gubun, ysch_cnt, ysch_jogun, ysch_yscode )) "

        If Me.WSREC.DBEtc = "4" Then

            _dbEngineService.AppendEngineQuery(SqlQuery)

        End If

        DB_EXECUTE(myCon, SqlQuery, DbName)

    End Sub

    ''' <summary>
    ''' Creates the ak table or, if it exists, adds its two lookup indexes. The routine checks
    ''' indexes only; it never checks columns.
    ''' </summary>
    Private Sub AKCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim SqlQuery As String = ""

        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then

        Else

            ' Only emrakindex01 is probed, but the ALTER adds emrakindex01 and emrakindex02
            ' together, so the first index's presence is taken to mean both exist.
            If Not IndexExist(DbName, tbName, "emrakindex01") Then

                ' No trailing space follows tbName; the next fragment begins with a space, which
                ' keeps the concatenated SQL valid.
                SqlQuery = " ALTER TABLE " & DbName & "." & tbName
                SqlQuery += " ADD INDEX emrakindex01 ( ak_ymd, ak_AccessNumber ), "
                SqlQuery += " ADD INDEX emrakindex02 ( ak_linknumber ) "

                DB_EXECUTE(myCon, SqlQuery, DbName)

            End If

            ' An existing table stops here, whether or not indexes were just added.
            Exit Sub

        End If

        ' The CREATE statement defines all four indexes inline, including the two that the upgrade
        ' branch adds to older tables.
        SqlQuery = " CREATE TABLE IF NOT EXISTS  " & DbName & "." & tbName & " ( "
        ' ak_auto is assigned by the server on insert. It is the sole primary key, so none of the
        ' descriptive columns need to be unique.
        SqlQuery += " ak_auto BIGINT NOT NULL AUTO_INCREMENT, "
        SqlQuery += " ak_jrauto BIGINT DEFAULT 0, "
        SqlQuery += " ak_jyauto BIGINT DEFAULT 0, "
        SqlQuery += " ak_AccessNumber VARCHAR(16) DEFAULT '', "
        SqlQuery += " ak_saup VARCHAR(2) DEFAULT '', "
        SqlQuery += " ak_weibgu VARCHAR(1) DEFAULT '', "
        SqlQuery += " ak_chart VARCHAR(8) DEFAULT '', "
        SqlQuery += " ak_yuhyung VARCHAR(2) DEFAULT '', "
        SqlQuery += " ak_jinchal VARCHAR(2) DEFAULT '', "
        SqlQuery += " ak_ymd VARCHAR(8) DEFAULT '', "
        SqlQuery += " ak_dup VARCHAR(3) DEFAULT '', "
        SqlQuery += " ak_linknumber VARCHAR(10) DEFAULT '', "
        SqlQuery += " ak_etc1 VARCHAR(255) DEFAULT '', "
        SqlQuery += " ak_etc2 VARCHAR(255) DEFAULT '', "
        SqlQuery += " ak_etc3 VARCHAR(255) DEFAULT '', "
        SqlQuery += " ak_etc4 VARCHAR(255) DEFAULT '', "
        SqlQuery += " ak_etc5 VARCHAR(255) DEFAULT '', "
        SqlQuery += " PRIMARY KEY ( ak_auto ), "
        SqlQuery += " INDEX emrakindex ( ak_jrauto, ak_jyauto ), "
        ' This seven-column index follows the column order of the descriptive fields. Lookups
        ' benefit most when they filter on the leading columns, starting with ak_saup.
        SqlQuery += " INDEX emrakindex1 ( ak_saup, ak_weibgu, ak_chart, ak_yuhyung, ak_jinchal, ak_ymd, ak_dup ), "
        SqlQuery += " INDEX emrakindex01 ( ak_ymd, ak_AccessNumber ), "
        SqlQuery += " INDEX emrakindex02 ( ak_linknumber ) ) "

        If Me.WSREC.DBEtc = "4" Then

            _dbEngineService.AppendEngineQuery(SqlQuery)

        End If

        DB_EXECUTE(myCon, SqlQuery, DbName)

    End Sub

    ''' <summary>
    ''' Creates the order queue table only if it is not already listed, with no upgrade path for
    ''' existing tables.
    ''' </summary>
    Private Sub OrderQueueCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim SqlQuery As String = ""

        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then

        Else

            Exit Sub

        End If

        ' Column names are upper case, unlike the prefixed lower-case names of the other tables.
        ' Many columns omit NOT NULL and DEFAULT, so they stay NULL when not supplied.
        SqlQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        SqlQuery += " QUEUEID VARCHAR(18) NOT NULL, "
        SqlQuery += " FLAG VARCHAR(1) NOT NULL, "
        SqlQuery += " WORKTIME VARCHAR(8), "
        SqlQuery += " PATID VARCHAR(20) NOT NULL, "
        SqlQuery += " PATID2 VARCHAR(20), "
        SqlQuery += " PATID3 VARCHAR(20), "
        SqlQuery += " EVENTTYPE VARCHAR(2) NOT NULL, "
        SqlQuery += " HISORDERID VARCHAR(128) NOT NULL, "
        SqlQuery += " ACCESSIONNO VARCHAR(10), "
        SqlQuery += " EMERGENCY VARCHAR(1), "
        SqlQuery += " EXAMDATE VARCHAR(8), "
        SqlQuery += " EXAMTIME VARCHAR(8), "
        SqlQuery += " EXAMROOM VARCHAR(20), "
        SqlQuery += " EXAMROOMID VARCHAR(10), "
        SqlQuery += " EXAMCODE VARCHAR(15), "
        SqlQuery += " EXAMNAME VARCHAR(128), "
        SqlQuery += " ORDERDOC VARCHAR(20), "
        SqlQuery += " DISEASE TEXT, "
        SqlQuery += " REQUESTMEMO TEXT, "
        SqlQuery += " OPDEPT VARCHAR(30), "
        SqlQuery += " OPDEPTID VARCHAR(10), "
        SqlQuery += " OPDOC VARCHAR(20), "
        SqlQuery += " OPTECH VARCHAR(20), "
        SqlQuery += " ORDERFROM VARCHAR(10), "
        SqlQuery += " ORDERFROMID VARCHAR(30), "
        SqlQuery += " RECPTDATE VARCHAR(8), "
        SqlQuery += " RECPTTIME VARCHAR(6), "
        SqlQuery += " SPECIALREADING VARCHAR(20), "
        SqlQuery += " PATNAME VARCHAR(50), "
        SqlQuery += " PATNAME2 VARCHAR(50), "
        SqlQuery += " PATPERSONALID VARCHAR(14), "
        SqlQuery += " PATBIRTHDAY VARCHAR(8), "
        SqlQuery += " PATZIP VARCHAR(20), "
        SqlQuery += " PATADDRESS1 VARCHAR(100), "
        SqlQuery += " PATADDRESS2 VARCHAR(100), "
        SqlQuery += " PATTELNO1 VARCHAR(20), "
        SqlQuery += " PATTELNO2 VARCHAR(20), "
        SqlQuery += " PATATTENDDOC VARCHAR(12), "
        SqlQuery += " PATREFERDOC VARCHAR(20), "
        SqlQuery += " PATSEX VARCHAR(1), "
        SqlQuery += " PATDEPT VARCHAR(30), "
        SqlQuery += " PATDEPTID VARCHAR(10), "
        SqlQuery += " PATTYPE VARCHAR(1), "
        SqlQuery += " PATWARD VARCHAR(30), "
        SqlQuery += " PATWARDID VARCHAR(10), "
        SqlQuery += " PATROOMNO VARCHAR(30), "
        SqlQuery += " PATROOMNOID VARCHAR(10), "
        ' Uniqueness is per order ID and event type, so the same HISORDERID can be stored once for
        ' each EVENTTYPE value.
        SqlQuery += " PRIMARY KEY ( HISORDERID, EVENTTYPE )) "

        If Me.WSREC.DBEtc = "4" Then

            _dbEngineService.AppendEngineQuery(SqlQuery)

        End If

        DB_EXECUTE(myCon, SqlQuery, DbName)

    End Sub

    ''' <summary>
    ''' Creates the report queue table only when it is absent from _dataTable, and otherwise returns
    ''' without changes.
    ''' </summary>
    Private Sub REPORTQueueCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim SqlQuery As String = ""

        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then

        Else

            Exit Sub

        End If

        ' QUEUEID, FLAG, WORKTIME, READSTATUS, HISORDERID and PATID are declared NOT NULL, and
        ' every one of them except PATID is part of the primary key.
        SqlQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        SqlQuery += " QUEUEID VARCHAR(18) NOT NULL, "
        SqlQuery += " FLAG VARCHAR(1) NOT NULL, "
        SqlQuery += " WORKTIME VARCHAR(8) NOT NULL, "
        SqlQuery += " READSTATUS VARCHAR(1) NOT NULL, "
        SqlQuery += " HISORDERID VARCHAR(128) NOT NULL, "
        SqlQuery += " PATID VARCHAR(20) NOT NULL, "
        SqlQuery += " CONCLUSION TEXT, "
        SqlQuery += " READTEXT TEXT, "
        SqlQuery += " RECOMMAND TEXT, "
        SqlQuery += " ADDENDUM TEXT, "
        SqlQuery += " CONFDATE VARCHAR(8), "
        SqlQuery += " CONFTIME  VARCHAR(6), "
        SqlQuery += " CONFDR1 VARCHAR(12), "
        SqlQuery += " CONFDR2 VARCHAR(12), "
        SqlQuery += " CONFDR3 VARCHAR(12), "
        SqlQuery += " CONFDR4 VARCHAR(12), "
        SqlQuery += " READDR1 VARCHAR(12), "
        SqlQuery += " READDR2 VARCHAR(12), "
        SqlQuery += " READDR3 VARCHAR(12), "
        SqlQuery += " READDR4 VARCHAR(12), "
        SqlQuery += " TYPISTID VARCHAR(12), "
        SqlQuery += " EXTEND1 VARCHAR(30), "
        SqlQuery += " EXTEND2 VARCHAR(30), "
        SqlQuery += " EXTEND3 VARCHAR(30), "
        ' Because FLAG, WORKTIME and READSTATUS are in the key, one queue entry can hold several
        ' rows that differ only in status or work time.
        SqlQuery += " PRIMARY KEY ( QUEUEID, FLAG, WORKTIME, READSTATUS, HISORDERID )) "

        If Me.WSREC.DBEtc = "4" Then

            _dbEngineService.AppendEngineQuery(SqlQuery)

        End If

        DB_EXECUTE(myCon, SqlQuery, DbName)

    End Sub

    ''' <summary>
    ''' Creates the result-order table only if it is not already listed; existing tables are not
    ''' altered.
    ''' </summary>
    Private Sub ResOrderTabCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim SqlQuery As String = ""

        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then

        Else

            Exit Sub

        End If

        ' Date-time columns such as InsertDate and Orderdate are VARCHAR(14) strings, not
        ' DATETIME, so any ordering or comparison on them is textual.
        SqlQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        SqlQuery += " OrderClass VARCHAR(3) NOT NULL, "
        SqlQuery += " PatientID VARCHAR(64) NOT NULL, "
        SqlQuery += " AccessNumber VARCHAR(16) NOT NULL, "
        SqlQuery += " KPatientName VARCHAR(64), "
        SqlQuery += " EPatientName VARCHAR(64), "
        SqlQuery += " DateOfBirth VARCHAR(8),  "
        SqlQuery += " PatientSex VARCHAR(3), "
        SqlQuery += " PatientClass VARCHAR(1), "
        SqlQuery += " Modality VARCHAR(16), "
        SqlQuery += " ModalityCode VARCHAR(16), "
        SqlQuery += " ExamCode VARCHAR(16), "
        SqlQuery += " ExamDescription VARCHAR(200), "
        SqlQuery += " StationAE VARCHAR(16), "
        SqlQuery += " ReqPhysicianID VARCHAR(16) , "
        SqlQuery += " ReqPhysicianName VARCHAR(16), "
        SqlQuery += " PhysicianID VARCHAR(16), "
        SqlQuery += " PhysicianName VARCHAR(16), "
        SqlQuery += " OrderDept VARCHAR(16), "
        SqlQuery += " OrderWard VARCHAR(16), "
        SqlQuery += " InsertDate VARCHAR(14), "
        SqlQuery += " Orderdate VARCHAR(14), "
        SqlQuery += " StudyDate VARCHAR(14), "
        SqlQuery += " AdmitDate VARCHAR(14), "
        SqlQuery += " DisCHARgeDate VARCHAR(14), "
        SqlQuery += " SicknessName VARCHAR(200), "
        SqlQuery += " SicknessCode VARCHAR(16), "
        SqlQuery += " ClinicalComment VARCHAR(200), "
        SqlQuery += " ExamReason VARCHAR(200), "
        SqlQuery += " ProcDesc VARCHAR(64), "
        SqlQuery += " ReadCompTime VARCHAR(14) , "
        SqlQuery += " ResStatus VARCHAR(1), "
        SqlQuery += " ResStatusPolling VARCHAR(1), "
        ' The key combines order class, patient ID and access number, so the same access number
        ' can be stored once per patient and class.
        SqlQuery += " PRIMARY KEY( OrderClass , PatientID ,  AccessNumber ))   "

        If Me.WSREC.DBEtc = "4" Then

            _dbEngineService.AppendEngineQuery(SqlQuery)

        End If

        DB_EXECUTE(myCon, SqlQuery, DbName)

    End Sub

    ''' <summary>
    ''' Creates the result table only when it is missing from _dataTable, with no upgrade branch.
    ''' </summary>
    Private Sub ResResultTabCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim SqlQuery As String = ""

        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then

        Else

            Exit Sub

        End If

        ' The patient, exam and physician columns repeat those of the order table, while
        ' ResultStatus through ResManagerCode hold the reading outcome.
        SqlQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        SqlQuery += " PatientID VARCHAR(64) NOT NULL, "
        SqlQuery += " AccessNumber VARCHAR(16) NOT NULL, "
        SqlQuery += " KPatientName VARCHAR(64), "
        SqlQuery += " EPatientName VARCHAR(64), "
        SqlQuery += " DateOfBirth VARCHAR(8),  "
        SqlQuery += " PatientSex VARCHAR(3), "
        SqlQuery += " PatientClass VARCHAR(1), "
        SqlQuery += " Modality VARCHAR(16), "
        SqlQuery += " ModalityCode VARCHAR(16), "
        SqlQuery += " ExamCode VARCHAR(16), "
        SqlQuery += " ExamDescription VARCHAR(200), "
        SqlQuery += " ReqPhysicianID VARCHAR(16), "
        SqlQuery += " ReqPhysicianName VARCHAR(16), "
        SqlQuery += " PhysicianID VARCHAR(16), "
        SqlQuery += " PhysicianName VARCHAR(16), "
        SqlQuery += " OrderDept VARCHAR(16), "
        SqlQuery += " OrderWard VARCHAR(16), "
        SqlQuery += " InsertDate VARCHAR(14), "
        SqlQuery += " Orderdate VARCHAR(14), "
        SqlQuery += " StudyDate VARCHAR(14), "
        SqlQuery += " AdmitDate VARCHAR(14), "
        SqlQuery += " DisCHARgeDate VARCHAR(14), "
        SqlQuery += " ResultStatus VARCHAR(8), "
        SqlQuery += " ReadingDate VARCHAR(14),  "
        SqlQuery += " ReadingDoctor1 VARCHAR(16), "
        SqlQuery += " ReadingDoctor2 VARCHAR(16), "
        SqlQuery += " ConfirmDate VARCHAR(14), "
        SqlQuery += " SectionCode VARCHAR(8), "
        SqlQuery += " ReadingCode VARCHAR(8), "
        SqlQuery += " Opinion TEXT, "
        SqlQuery += " Result TEXT, "
        SqlQuery += " ResInsID VARCHAR(16), "
        SqlQuery += " ResInsName VARCHAR(16), "
        SqlQuery += " ResWorkID VARCHAR(16), "
        SqlQuery += " ResWorkName VARCHAR(16), "
        SqlQuery += " ResManagerCode VARCHAR(14), "
        SqlQuery += " ReadCompTime VARCHAR(14),  "
        SqlQuery += " ResStatus VARCHAR(1), "
        SqlQuery += " ResStatusPolling VARCHAR(1), "
        ' Unlike the order table, OrderClass is not part of this key, so only one row can exist
        ' per patient and access number.
        SqlQuery += " PRIMARY KEY( PatientID, AccessNumber )) "

        If Me.WSREC.DBEtc = "4" Then

            _dbEngineService.AppendEngineQuery(SqlQuery)

        End If

        DB_EXECUTE(myCon, SqlQuery, DbName)

    End Sub

    ''' <summary>
    ''' Creates the bre table or upgrades an existing one through three independent checks. Each
    ''' check runs its own ALTER, so a table missing several pieces receives several statements in
    ''' sequence.
    ''' </summary>
    Private Sub BReportCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim SqlQuery As String = ""

        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then

        Else

            ' Adds bre_rtf when it is missing, using the unqualified table name like the other
            ' ALTERs in this routine.
            If Not FieldExist(DbName, tbName, "bre_rtf") Then

                SqlQuery = " ALTER TABLE " & tbName & " "
                SqlQuery += " ADD bre_rtf TEXT "

                DB_EXECUTE(myCon, SqlQuery, DbName)

            End If

            ' Forces bre_yscode to VARCHAR(20) NOT NULL when its type differs. The CREATE branch
            ' declares this column nullable with an empty default, so the two paths differ in
            ' nullability.
            If Not FieldTypeExist(DbName, tbName, "bre_yscode", "VARCHAR(20)") Then

                SqlQuery = " ALTER TABLE " & tbName & " "
                SqlQuery += " MODIFY bre_yscode VARCHAR(20) NOT NULL "

                DB_EXECUTE(myCon, SqlQuery, DbName)

            End If

            ' The index is added separately from the column changes, so an older table can gain it
            ' even if both column checks already pass.
            If Not IndexExist(DbName, tbName, "emrbreindex_00") Then

                ' The interpolated string spans two source lines, so the SQL contains a line break
                ' and indentation, which MySQL treats as whitespace.
                SqlQuery = $" ALTER TABLE {tbName}
        ADD INDEX emrbreindex_00 ( bre_ymd, bre_jrauto, bre_jyauto ) "

                DB_EXECUTE(myCon, SqlQuery, DbName)

            End If

            ' Keeps existing tables from reaching the CREATE statement once the upgrade steps are
            ' done.
            Exit Sub

        End If

        ' Most identifying columns are NOT NULL without defaults, so inserts must supply every one
        ' of them from bre_gdauto through bre_dup.
        SqlQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        SqlQuery += " bre_auto BIGINT NOT NULL AUTO_INCREMENT, "
        SqlQuery += " bre_gdauto BIGINT NOT NULL, "
        SqlQuery += " bre_jrauto BIGINT NOT NULL, "
        SqlQuery += " bre_jyauto BIGINT NOT NULL, "
        SqlQuery += " bre_num VARCHAR(10) NOT NULL, "
        SqlQuery += " bre_saup VARCHAR(2) NOT NULL, "
        SqlQuery += " bre_weibgu VARCHAR(1) NOT NULL, "
        SqlQuery += " bre_chart VARCHAR(8) NOT NULL, "
        SqlQuery += " bre_yuhyung VARCHAR(2) NOT NULL, "
        SqlQuery += " bre_jinchal VARCHAR(2) NOT NULL, "
        SqlQuery += " bre_ymd VARCHAR(8) NOT NULL, "
        SqlQuery += " bre_gubun VARCHAR(2) NOT NULL, "
        SqlQuery += " bre_sebugubun VARCHAR(2) NOT NULL, "
        SqlQuery += " bre_dup INTEGER NOT NULL, "
        SqlQuery += " bre_yscode VARCHAR(20) DEFAULT '', "
        SqlQuery += " bre_myung VARCHAR(60) DEFAULT '', "
        SqlQuery += " bre_suname VARCHAR(50) DEFAULT '', "
        SqlQuery += " bre_jumin VARCHAR(48) DEFAULT '', "
        SqlQuery += " bre_tel VARCHAR(20) DEFAULT '', "
        SqlQuery += " bre_post VARCHAR(6) DEFAULT '', "
        SqlQuery += " bre_juso VARCHAR(100) DEFAULT '', "
        SqlQuery += " bre_result TEXT, "
        SqlQuery += " bre_balhangymd VARCHAR(8) DEFAULT '', "
        SqlQuery += " bre_pandokjinchal VARCHAR(2) DEFAULT '', "
        SqlQuery += " bre_meonheo VARCHAR(10) DEFAULT '', "
        SqlQuery += " bre_docname VARCHAR(10) DEFAULT '', "
        SqlQuery += " bre_username VARCHAR(20) DEFAULT '', "
        SqlQuery += " bre_etc1 VARCHAR(255) DEFAULT '', "
        SqlQuery += " bre_etc2 VARCHAR(255) DEFAULT '', "
        SqlQuery += " bre_etc3 VARCHAR(255) DEFAULT '', "
        SqlQuery += " bre_etc4 VARCHAR(255) DEFAULT '', "
        SqlQuery += " bre_etc5 VARCHAR(255) DEFAULT '', "
        ' bre_dc defaults to '0' and is the last column of the emrbreindex1 index, so rows of the
        ' same record can be separated by this flag.
        SqlQuery += " bre_dc VARCHAR(1) NOT NULL DEFAULT '0', "
        SqlQuery += " bre_indate VARCHAR(20) DEFAULT '', "
        SqlQuery += " bre_opdate VARCHAR(20) DEFAULT '', "
        SqlQuery += " bre_opuser VARCHAR(20) DEFAULT '', "
        ' bre_opsign is MEDIUMBLOB for binary data, while bre_opcert and the other long fields are
        ' TEXT.
        SqlQuery += " bre_opsign MEDIUMBLOB, "
        SqlQuery += " bre_opcert TEXT, "
        SqlQuery += " bre_rtf TEXT, "
        ' The auto-increment bre_auto is the only unique key, and the three secondary indexes
        ' serve lookups by linked IDs, by the full record path and by date.
        SqlQuery += " PRIMARY KEY( bre_auto ), "
        SqlQuery += " INDEX emrbreindex ( bre_gdauto, bre_jrauto, bre_jyauto ), "
        SqlQuery += " INDEX emrbreindex1 ( bre_saup, bre_weibgu, bre_chart, bre_yuhyung, bre_jinchal, bre_ymd, bre_gubun, bre_sebugubun, bre_dup, bre_dc ), "
        SqlQuery += " INDEX emrbreindex_00 ( bre_ymd, bre_jrauto, bre_jyauto )) "

        If Me.WSREC.DBEtc = "4" Then

            _dbEngineService.AppendEngineQuery(SqlQuery)

        End If

        DB_EXECUTE(myCon, SqlQuery, DbName)

    End Sub

#End Region

End Class
