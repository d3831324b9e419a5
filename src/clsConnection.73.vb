' Creates MySQL tables for several groups of records and, for some of them, upgrades tables that
' already exist. All nine methods follow the same path. Each returns at once when _dataTable is
' Nothing. Otherwise it looks for a row matching DbName and tbName in _dataTable. With no match it
' builds a CREATE TABLE string, passes it to _dbEngineService.AppendEngineQuery when WSREC.DBEtc
' is "4", then runs it through DB_EXECUTE. With a match it either exits untouched or runs ALTER
' TABLE steps guarded by FieldExist or FieldTypeExist, so _dataTable must be filled before any of
' these methods is called.
Option Strict Off
Option Explicit On
Imports MySql.Data.MySqlClient
Imports ConvenientLib

Partial Public Class clsConnection

#Region "ZetaPACS"

#Region "ZettaPACS"
    ''' <summary>
    ''' Creates the report table keyed by REPORT_KEY when it is missing. When the table is already
    ''' listed, the only change it makes is to ensure REPORT_KEY is DOUBLE NOT NULL.
    ''' </summary>
    Private Sub ZettaPACSReportCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SqlStr As String ' The SQL string

        ' Without the cached table list there is nothing to compare DbName and tbName against, so
        ' the method returns without creating or altering anything; every method below starts with
        ' the same guard.
        If _dataTable Is Nothing Then
            Return
        End If

        ' A row in _dataTable whose 데이터베이스 equals DbName and whose 테이블명 equals tbName marks the
        ' table as present. Zero matches fall through the empty If branch to the CREATE code; one
        ' or more matches take the Else branch. For example, DbName "db1" and tbName "rpt" give
        ' the filter 데이터베이스 = 'db1' AND 테이블명 = 'rpt'.
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Count = 0 Then

        Else
            ' The MODIFY runs only when FieldTypeExist returns False for REPORT_KEY and "DOUBLE",
            ' so a later call on an already converted table issues no statement.
            If FieldTypeExist(DbName, tbName, "REPORT_KEY", "DOUBLE") = False Then
                '열 형식 변경
                SqlStr = " ALTER TABLE " & tbName & " "
                SqlStr = SqlStr & " MODIFY REPORT_KEY DOUBLE NOT NULL "
                ' The upgrade statement goes straight to DB_EXECUTE; unlike the CREATE path below
                ' it is never passed to AppendEngineQuery.
                DB_EXECUTE(myCon, SqlStr, DbName)
            End If

            ' Returning here keeps an existing table from ever reaching the CREATE statement
            ' below.
            Exit Sub
        End If

        ' Each fragment carries spaces at both ends so the concatenated pieces never run together
        ' into one token.
        SqlStr = " CREATE TABLE " & tbName & " ( "
        SqlStr = SqlStr & " REPORT_KEY DOUBLE NOT NULL, "
        ' Date-like columns are plain text of up to 14 characters; nothing in this method parses
        ' or checks their contents.
        SqlStr = SqlStr & " CREATE_DATE VARCHAR(14) DEFAULT '', "
        SqlStr = SqlStr & " FLAG VARCHAR(14) DEFAULT '', "
        SqlStr = SqlStr & " ACCESSION_NUM VARCHAR(32) DEFAULT '', "
        SqlStr = SqlStr & " REPORT_STAT INTEGER DEFAULT 0, "
        SqlStr = SqlStr & " DICTATE_DOC_ID VARCHAR(64) DEFAULT '', "
        SqlStr = SqlStr & " DICTATE_DOC_NAME VARCHAR(128) DEFAULT '', "
        SqlStr = SqlStr & " DICTATE_DATE VARCHAR(14) DEFAULT '', "
        SqlStr = SqlStr & " READ_DOC_ID VARCHAR(64) DEFAULT '', "
        SqlStr = SqlStr & " READ_DOC_NAME VARCHAR(128) DEFAULT '', "
        SqlStr = SqlStr & " READ_DATE VARCHAR(14) DEFAULT '', "
        SqlStr = SqlStr & " CONFIRM_DOC_ID VARCHAR(64) DEFAULT '', "
        SqlStr = SqlStr & " CONFIRM_DOC_NAME VARCHAR(128) DEFAULT '', "
        SqlStr = SqlStr & " CONFIRM_DATE VARCHAR(14) DEFAULT '', "
        SqlStr = SqlStr & " ADDCONFIRM_DOC_ID VARCHAR(32) DEFAULT '', "
        SqlStr = SqlStr & " ADDCONFIRM_DOC_NAME VARCHAR(64) DEFAULT '', "
        SqlStr = SqlStr & " ADDCONFIRM_DATE VARCHAR(14) DEFAULT '', "
        SqlStr = SqlStr & " REPORT_TEXT TEXT, "
        SqlStr = SqlStr & " CONCLUSION TEXT, "
        SqlStr = SqlStr & " REPORT_TYPE VARCHAR(1) DEFAULT '', "
        SqlStr = SqlStr & " EXTENSION1 VARCHAR(255) DEFAULT '', "
        SqlStr = SqlStr & " EXTENSION2 VARCHAR(255) DEFAULT '', "
        SqlStr = SqlStr & " EXTENSION3 VARCHAR(255) DEFAULT '', "
        ' REPORT_KEY is NOT NULL and the primary key, so every report row needs its own distinct
        ' key value.
        SqlStr = SqlStr & " PRIMARY KEY ( REPORT_KEY )) "

        ' The append happens before DB_EXECUTE, so it has already taken place even if executing
        ' the CREATE then fails.
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(SqlStr)
        End If

        DB_EXECUTE(myCon, SqlStr, DbName)
    End Sub
#End Region

#Region "emtechPACS"
    ''' <summary>
    ''' Creates the queue table only when it is missing; an existing table is left exactly as it is,
    ''' with no column upgrades.
    ''' </summary>
    Private Sub emtechPACSCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        If _dataTable Is Nothing Then
            Return
        End If

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Count = 0 Then

        Else
            Exit Sub
        End If

        Dim SqlStr As String ' The SQL string

        SqlStr = " CREATE TABLE " & tbName & " ( "
        ' QUEUE_ID is auto-numbered by the server when an insert omits it; MySQL requires an
        ' AUTO_INCREMENT column to be indexed, which the primary key on QUEUE_ID provides.
        SqlStr = SqlStr & " QUEUE_ID DOUBLE NOT NULL AUTO_INCREMENT, "
        ' A row inserted with only its data columns gets the current time in INSERT_DATE and 'N'
        ' in DONEFLAG.
        SqlStr = SqlStr & " INSERT_DATE DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP, "
        SqlStr = SqlStr & " DONEFLAG VARCHAR(1) DEFAULT 'N', "
        SqlStr = SqlStr & " CONTROL_CODE VARCHAR(2) DEFAULT '', "
        SqlStr = SqlStr & " PAT_ID VARCHAR(10) DEFAULT '', "
        SqlStr = SqlStr & " PAT_NAME VARCHAR(50) DEFAULT '', "
        ' The DATETIME default is written as the string '19990101', which MySQL reads as
        ' 1999-01-01 00:00:00.
        SqlStr = SqlStr & " PAT_BIRTH DATETIME DEFAULT '19990101', "
        SqlStr = SqlStr & " PAT_SEX VARCHAR(1) DEFAULT 'O', "
        SqlStr = SqlStr & " PAT_AGE VARCHAR(3) DEFAULT '', "
        SqlStr = SqlStr & " PAT_RACE VARCHAR(1) DEFAULT 'A', "
        SqlStr = SqlStr & " PAT_PREGNANCY VARCHAR(1) DEFAULT '', "
        SqlStr = SqlStr & " PAT_ADDRESS VARCHAR(255) DEFAULT '', "
        SqlStr = SqlStr & " PAT_STATUS VARCHAR(1) DEFAULT '', "
        SqlStr = SqlStr & " PAT_WARD VARCHAR(32) DEFAULT '', "
        SqlStr = SqlStr & " PAT_HEIGHT VARCHAR(3) DEFAULT '', "
        SqlStr = SqlStr & " PAT_WEIGHT VARCHAR(3) DEFAULT '', "
        SqlStr = SqlStr & " ACCESS_NO VARCHAR(16) DEFAULT '', "
        ' ORD_DATE has neither a default nor NOT NULL, so it is NULL whenever an insert leaves it
        ' out.
        SqlStr = SqlStr & " ORD_DATE DATETIME ,"
        SqlStr = SqlStr & " ORD_KIND VARCHAR(1) DEFAULT '', "
        SqlStr = SqlStr & " ORD_CODE VARCHAR(8) DEFAULT '', "
        SqlStr = SqlStr & " ORD_DESC VARCHAR(128) DEFAULT '', "
        SqlStr = SqlStr & " DEPARTMENT VARCHAR(32) DEFAULT '', "
        SqlStr = SqlStr & " DOC_ID VARCHAR(16) DEFAULT '', "
        SqlStr = SqlStr & " DOC_NAME VARCHAR(32) DEFAULT '', "
        SqlStr = SqlStr & " DOC_MSG VARCHAR(255) DEFAULT '', "
        SqlStr = SqlStr & " EMG_FLAG VARCHAR(1) DEFAULT 'N', "
        SqlStr = SqlStr & " EXAM_REASON VARCHAR(255) DEFAULT '', "
        SqlStr = SqlStr & " ROOM_ID VARCHAR(8) DEFAULT '', "
        SqlStr = SqlStr & " MODALITY VARCHAR(8) DEFAULT '', "
        SqlStr = SqlStr & " PRIMARY KEY ( QUEUE_ID )) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(SqlStr)
        End If

        DB_EXECUTE(myCon, SqlStr, DbName)

    End Sub
    ''' <summary>
    ''' Creates the report table keyed by ACCESSNO when it is missing; like emtechPACSCreate, it
    ''' does nothing to a table that already exists.
    ''' </summary>
    Private Sub emtechPACSReportCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        If _dataTable Is Nothing Then
            Return
        End If

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Count = 0 Then

        Else
            Exit Sub
        End If

        Dim SqlStr As String ' The SQL string

        SqlStr = " CREATE TABLE " & tbName & " ( "
        SqlStr = SqlStr & " ACCESSNO VARCHAR(16) NOT NULL, "
        SqlStr = SqlStr & " REPORT TEXT, "
        SqlStr = SqlStr & " RECOMMAND TEXT, "
        SqlStr = SqlStr & " FINDING TEXT, "
        SqlStr = SqlStr & " PATIENTID VARCHAR(128) DEFAULT '', "
        SqlStr = SqlStr & " DOCID VARCHAR(128) DEFAULT '', "
        SqlStr = SqlStr & " DOCNAME VARCHAR(128) DEFAULT '', "
        SqlStr = SqlStr & " REPORTDTTM DATETIME , "
        ' FLAG defaults to 'Y', so rows inserted without it start with that value.
        SqlStr = SqlStr & " FLAG VARCHAR(18) DEFAULT 'Y', "
        ' With ACCESSNO as the primary key, only one row can exist per accession string; a second
        ' insert with the same value is rejected by the server.
        SqlStr = SqlStr & " PRIMARY KEY ( ACCESSNO )) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(SqlStr)
        End If

        DB_EXECUTE(myCon, SqlStr, DbName)

    End Sub
#End Region

    ''' <summary>
    ''' Creates the table-check log table when it is missing and otherwise leaves the existing table
    ''' alone.
    ''' </summary>
    Private Sub TableCheckLogCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        If _dataTable Is Nothing Then
            Return
        End If

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Count = 0 Then

        Else
            Exit Sub
        End If

        Dim SqlStr As String ' The SQL string

        SqlStr = " CREATE TABLE " & tbName & " ( "

        ' kcl_date is filled with the insert time when an insert omits it, and it is also half of
        ' the primary key.
        SqlStr = SqlStr & " kcl_date timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, "
        SqlStr = SqlStr & " kcl_version VARCHAR(20) DEFAULT '', "
        SqlStr = SqlStr & " kcl_computer VARCHAR(50) DEFAULT '', "
        SqlStr = SqlStr & " kcl_user VARCHAR(50) DEFAULT '', "
        SqlStr = SqlStr & " kcl_etc1 VARCHAR(255) DEFAULT '', "
        SqlStr = SqlStr & " kcl_etc2 VARCHAR(255) DEFAULT '', "
        SqlStr = SqlStr & " kcl_etc3 VARCHAR(255) DEFAULT '', "
        SqlStr = SqlStr & " kcl_etc4 VARCHAR(255) DEFAULT '', "
        SqlStr = SqlStr & " kcl_etc5 VARCHAR(255) DEFAULT '', "
        ' The key pairs kcl_date with kcl_version, so rows for the same version must differ in
        ' time. Because this TIMESTAMP keeps whole seconds, two inserts of version "1.0" within
        ' the same second collide on the key and the second one fails.
        SqlStr = SqlStr & " PRIMARY KEY ( kcl_date, kcl_version )) "


        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(SqlStr)
        End If

        DB_EXECUTE(myCon, SqlStr, DbName)

    End Sub
    ''' <summary>
    ''' Creates the infection list table when it is missing; an existing table gets no upgrades.
    ''' </summary>
    Private Sub infectListCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        If _dataTable Is Nothing Then
            Return
        End If

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Count = 0 Then

        Else
            Exit Sub
        End If

        Dim SqlStr As String ' The SQL string

        SqlStr = " CREATE TABLE " & tbName & " ( "
        ' il_auto is the auto-numbered primary key, so inserts normally omit it and the server
        ' assigns the next number.
        SqlStr = SqlStr & " il_auto DOUBLE NOT NULL AUTO_INCREMENT, "
        SqlStr = SqlStr & " il_saup VARCHAR(2) NOT NULL, "
        SqlStr = SqlStr & " il_weibgu VARCHAR(1) NOT NULL, "
        SqlStr = SqlStr & " il_chart VARCHAR(8) NOT NULL, "
        SqlStr = SqlStr & " il_yuhyung VARCHAR(2) NOT NULL, "
        SqlStr = SqlStr & " il_jinchal VARCHAR(2) NOT NULL, "
        SqlStr = SqlStr & " il_ymd VARCHAR(10) NOT NULL, "
        SqlStr = SqlStr & " il_index VARCHAR(2) NOT NULL, "
        SqlStr = SqlStr & " il_infectgubun VARCHAR(2) NOT NULL, "
        SqlStr = SqlStr & " il_infectcode VARCHAR(10) NOT NULL, "
        SqlStr = SqlStr & " il_infectname VARCHAR(255) NOT NULL, "
        ' The three check flags and il_status start as '0' when an insert leaves them out.
        SqlStr = SqlStr & " il_check1 VARCHAR(1) NOT NULL DEFAULT '0', "
        SqlStr = SqlStr & " il_check2 VARCHAR(1) NOT NULL DEFAULT '0', "
        SqlStr = SqlStr & " il_check3 VARCHAR(1) NOT NULL DEFAULT '0', "
        SqlStr = SqlStr & " il_status VARCHAR(1) NOT NULL DEFAULT '0', "
        ' From here on, most columns are NOT NULL without a default, so inserts are expected to
        ' supply a value for each of them.
        SqlStr = SqlStr & " il_suname VARCHAR(50) NOT NULL, "
        SqlStr = SqlStr & " il_sex VARCHAR(1) NOT NULL, "
        SqlStr = SqlStr & " il_birthday VARCHAR(8) NOT NULL, "
        SqlStr = SqlStr & " il_jumin VARCHAR(13) NOT NULL, "
        SqlStr = SqlStr & " il_piboname VARCHAR(50) NOT NULL, "
        SqlStr = SqlStr & " il_tel VARCHAR(20) NOT NULL, "
        SqlStr = SqlStr & " il_hptel VARCHAR(20) NOT NULL, "
        SqlStr = SqlStr & " il_post VARCHAR(6) NOT NULL, "
        SqlStr = SqlStr & " il_juso VARCHAR(255) NOT NULL, "
        SqlStr = SqlStr & " il_bunji VARCHAR(255) NOT NULL, "
        SqlStr = SqlStr & " il_wekuk VARCHAR(1) NOT NULL, "
        SqlStr = SqlStr & " il_docname VARCHAR(50) NOT NULL, "
        SqlStr = SqlStr & " il_docmeonheo VARCHAR(10) NOT NULL, "
        SqlStr = SqlStr & " il_yoyangkiho VARCHAR(8) NOT NULL, "

        SqlStr = SqlStr & " il_dc VARCHAR(1) NOT NULL DEFAULT '0', "
        SqlStr = SqlStr & " il_inuser VARCHAR(20) NOT NULL, "
        SqlStr = SqlStr & " il_indate VARCHAR(20) NOT NULL, "

        SqlStr = SqlStr & " il_etc1 VARCHAR(255) NOT NULL, "
        SqlStr = SqlStr & " il_etc2 VARCHAR(255) NOT NULL, "
        SqlStr = SqlStr & " il_etc3 VARCHAR(255) NOT NULL, "
        SqlStr = SqlStr & " il_etc4 VARCHAR(255) NOT NULL, "
        SqlStr = SqlStr & " il_etc5 VARCHAR(255) NOT NULL, "
        SqlStr = SqlStr & " PRIMARY KEY ( il_auto ), "
        ' infectindex1 lists eight columns in this order. Queries filtering on a leading run of
        ' them (il_saup, then il_weibgu, then il_chart, and so on) can use it, while a filter on
        ' il_infectcode alone cannot.
        SqlStr = SqlStr & " INDEX infectindex1 ( il_saup, il_weibgu, il_chart, il_yuhyung, il_jinchal, il_ymd, il_infectgubun, il_infectcode )) "
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(SqlStr)
        End If

        DB_EXECUTE(myCon, SqlStr, DbName)

    End Sub
    ''' <summary>
    ''' Creates the notice table when it is missing and never alters an existing one.
    ''' </summary>
    Private Sub infectnoticeCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        If _dataTable Is Nothing Then
            Return
        End If

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Count = 0 Then

        Else
            Exit Sub
        End If

        Dim SqlStr As String ' The SQL string

        ' The statement is a single multi-line literal with tbName placed at {0} by String.Format.
        ' The embedded line breaks reach MySQL as ordinary whitespace. in_id, a string, is the
        ' primary key, so each notice id can occur once.
        SqlStr = String.Format(" CREATE TABLE {0} (
             in_id VARCHAR(20) NOT NULL,
             in_readyn CHAR(1) NOT NULL,
             in_title  VARCHAR(150) NOT NULL,
             in_msg  TEXT NOT NULL,
             in_gubun VARCHAR(10) NOT NULL,
             in_regymd VARCHAR(20) NOT NULL,
             in_regnm VARCHAR(50) NOT NULL,
             in_etc1 VARCHAR(255) NOT NULL,
             in_etc2 VARCHAR(255) NOT NULL,
             in_etc3 VARCHAR(255) NOT NULL,
             PRIMARY KEY (in_id)) ", tbName)

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(SqlStr)
        End If

        DB_EXECUTE(myCon, SqlStr, DbName)

    End Sub
    ''' <summary>
    ''' Creates the chart table or its log variant, or upgrades an existing table one column group
    ''' at a time. The Log flag only shapes a newly created table; the upgrade path ignores it and
    ''' adds the same columns to either kind.
    ''' </summary>
    Private Sub FirstChartCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String, Optional ByVal Log As Boolean = False)
        If _dataTable Is Nothing Then
            Return
        End If

        Dim SqlStr As String ' The SQL string

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Count = 0 Then

        Else

            ' Each upgrade block is keyed on a single column. If that column is absent, the whole
            ' group is added in one ALTER; if it is present, no other column of the group is
            ' checked.
            If FieldExist(DbName, tbName, "fc_plan") = False Then
                SqlStr = " ALTER TABLE " & tbName
                ' fc_plan goes after fc_ros. Later blocks position columns after fc_plan, so this
                ' block has to run before them.
                SqlStr = SqlStr & vbCrLf & " ADD fc_plan TEXT AFTER fc_ros"

                DB_EXECUTE(myCon, SqlStr, DbName)

            End If


            ' fc_time is inserted after fc_fymd, and the audit columns are chained after fc_plan
            ' one behind another. Each AFTER names either an existing column or one added by an
            ' earlier clause of this same statement.
            If FieldExist(DbName, tbName, "fc_time") = False Then
                SqlStr = " ALTER TABLE " & tbName
                SqlStr = SqlStr & " ADD COLUMN fc_time VARCHAR(6) NOT NULL AFTER fc_fymd, "
                SqlStr = SqlStr & " ADD COLUMN fc_inuser VARCHAR(20) NOT NULL AFTER fc_plan, "
                SqlStr = SqlStr & " ADD COLUMN fc_indate VARCHAR(14) NOT NULL AFTER fc_inuser, "
                SqlStr = SqlStr & " ADD COLUMN fc_insign VARCHAR(20) NOT NULL AFTER fc_indate, "
                SqlStr = SqlStr & " ADD COLUMN fc_upuser VARCHAR(20) NOT NULL AFTER fc_insign, "
                SqlStr = SqlStr & " ADD COLUMN fc_update VARCHAR(14) NOT NULL AFTER fc_upuser, "
                SqlStr = SqlStr & " ADD COLUMN fc_upsign VARCHAR(20) NOT NULL AFTER fc_update, "
                SqlStr = SqlStr & " ADD COLUMN fc_dcuser VARCHAR(20) NOT NULL AFTER fc_upsign, "
                SqlStr = SqlStr & " ADD COLUMN fc_dcdate VARCHAR(14) NOT NULL AFTER fc_dcuser, "
                SqlStr = SqlStr & " ADD COLUMN fc_dcsign VARCHAR(20) NOT NULL AFTER fc_dcdate "

                DB_EXECUTE(myCon, SqlStr, DbName)

            End If


            ' fc_se, fc_lab and fc_diag are chained after fc_plan, which the first block
            ' guarantees.
            If FieldExist(DbName, tbName, "fc_se") = False Then
                SqlStr = " ALTER TABLE " & tbName
                SqlStr = SqlStr & vbCrLf & " ADD fc_se TEXT AFTER fc_plan, "
                SqlStr = SqlStr & vbCrLf & " ADD fc_lab TEXT AFTER fc_se, "
                SqlStr = SqlStr & vbCrLf & " ADD fc_diag TEXT AFTER fc_lab"
                DB_EXECUTE(myCon, SqlStr, DbName)

            End If

            ' The ten rtf columns start after fc_diag, which the previous block supplies. This is
            ' why these blocks keep their current order.
            If FieldExist(DbName, tbName, "fc_ccrtf") = False Then
                SqlStr = " ALTER TABLE " & tbName
                SqlStr = SqlStr & vbCrLf & " ADD fc_ccrtf TEXT AFTER fc_diag, "
                SqlStr = SqlStr & vbCrLf & " ADD fc_pirtf TEXT AFTER fc_ccrtf, "
                SqlStr = SqlStr & vbCrLf & " ADD fc_phxrtf TEXT AFTER fc_pirtf, "
                SqlStr = SqlStr & vbCrLf & " ADD fc_shxrtf TEXT AFTER fc_phxrtf, "
                SqlStr = SqlStr & vbCrLf & " ADD fc_fhxrtf TEXT AFTER fc_shxrtf, "
                SqlStr = SqlStr & vbCrLf & " ADD fc_rosrtf TEXT AFTER fc_fhxrtf, "
                SqlStr = SqlStr & vbCrLf & " ADD fc_planrtf TEXT AFTER fc_rosrtf, "
                SqlStr = SqlStr & vbCrLf & " ADD fc_sertf TEXT AFTER fc_planrtf, "
                SqlStr = SqlStr & vbCrLf & " ADD fc_labrtf TEXT AFTER fc_sertf, "
                SqlStr = SqlStr & vbCrLf & " ADD fc_diagrtf TEXT AFTER fc_labrtf "
                DB_EXECUTE(myCon, SqlStr, DbName)

            End If

            ' An existing table, upgraded or not, never reaches the CREATE statement below.
            Exit Sub
        End If

        SqlStr = " CREATE TABLE " & tbName & " ( "
        ' With Log True, the table begins with its own auto-numbered fc_logauto and the log
        ' fields, and fc_auto becomes a plain INT. With Log False, fc_auto itself is
        ' auto-numbered.
        If Log = True Then
            SqlStr = SqlStr & " fc_logauto int(11) NOT NULL AUTO_INCREMENT,"
            SqlStr = SqlStr & " fc_logdatetime DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP,"
            SqlStr = SqlStr & " fc_loggubun VARCHAR(1) NOT NULL,"
            SqlStr = SqlStr & " fc_loguser VARCHAR(20) NOT NULL,"
            SqlStr = SqlStr & " fc_logcomputer VARCHAR(30) NOT NULL,"
            SqlStr = SqlStr & " fc_logsign VARCHAR(20) NOT NULL DEFAULT '',"
            SqlStr = SqlStr & " fc_auto INT(11) NOT NULL, "
        Else
            SqlStr = SqlStr & " fc_auto INT(11) NOT NULL AUTO_INCREMENT, "
        End If

        SqlStr = SqlStr & " fc_saup VARCHAR(2) NOT NULL, "
        SqlStr = SqlStr & " fc_chart VARCHAR(8) NOT NULL, "
        SqlStr = SqlStr & " fc_suname VARCHAR(50) NOT NULL, "
        SqlStr = SqlStr & " fc_weibgu VARCHAR(1) NOT NULL, "
        SqlStr = SqlStr & " fc_yuhyung VARCHAR(2) NOT NULL, "
        SqlStr = SqlStr & " fc_jinchal VARCHAR(2) NOT NULL, "
        SqlStr = SqlStr & " fc_fymd VARCHAR(8) NOT NULL , "
        SqlStr = SqlStr & " fc_time VARCHAR(6) NOT NULL, "
        SqlStr = SqlStr & " fc_sex VARCHAR(1) NOT NULL, "
        SqlStr = SqlStr & " fc_age VARCHAR(3) NOT NULL, "
        SqlStr = SqlStr & " fc_cc TEXT NOT NULL, "
        SqlStr = SqlStr & " fc_pi  TEXT NOT NULL, "
        SqlStr = SqlStr & " fc_phx  TEXT NOT NULL, "
        SqlStr = SqlStr & " fc_shx TEXT NOT NULL, "
        SqlStr = SqlStr & " fc_fhx  TEXT NOT NULL, "
        SqlStr = SqlStr & " fc_ros  TEXT NOT NULL, "
        SqlStr = SqlStr & " fc_plan  TEXT NOT NULL, "


        SqlStr = SqlStr & " fc_inuser VARCHAR(20) NOT NULL, "
        SqlStr = SqlStr & " fc_indate VARCHAR(14) NOT NULL, "
        SqlStr = SqlStr & " fc_insign VARCHAR(20) NOT NULL, "
        SqlStr = SqlStr & " fc_upuser VARCHAR(20) NOT NULL, "
        SqlStr = SqlStr & " fc_update VARCHAR(14) NOT NULL, "
        SqlStr = SqlStr & " fc_upsign VARCHAR(20) NOT NULL, "
        SqlStr = SqlStr & " fc_dcuser VARCHAR(20) NOT NULL, "
        SqlStr = SqlStr & " fc_dcdate VARCHAR(14) NOT NULL, "
        SqlStr = SqlStr & " fc_dcsign VARCHAR(20) NOT NULL, "

        SqlStr = SqlStr & " fc_dc  VARCHAR(1) NOT NULL DEFAULT '0', "
        SqlStr = SqlStr & " fc_etc1 VARCHAR(255) NOT NULL, "
        SqlStr = SqlStr & " fc_etc2 VARCHAR(255) NOT NULL, "
        SqlStr = SqlStr & " fc_etc3 VARCHAR(255) NOT NULL, "
        SqlStr = SqlStr & " fc_etc4 VARCHAR(255) NOT NULL, "
        SqlStr = SqlStr & " fc_etc5 VARCHAR(255) NOT NULL, "

        ' The primary key follows the same switch. For a log table, one fc_auto can appear in many
        ' rows: three log rows for fc_auto 17 could carry fc_logauto 1, 2 and 3. For the main
        ' table, each fc_auto is unique.
        If Log = True Then
            SqlStr = SqlStr & " PRIMARY KEY ( fc_logauto),"
        Else
            SqlStr = SqlStr & " PRIMARY KEY ( fc_auto),"
        End If

        ' firstchartIdx1 ends with fc_dc, so lookups by site, chart, visit fields and date that
        ' also filter on fc_dc can be served entirely from the index.
        SqlStr = SqlStr & " INDEX firstchartIdx1 ( fc_saup, fc_chart,  fc_weibgu, fc_yuhyung, fc_jinchal, fc_fymd, fc_dc) ) "
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(SqlStr)
        End If

        DB_EXECUTE(myCon, SqlStr, DbName)

    End Sub
#Region "처방서"
    ''' <summary>
    ''' Creates the cd_ table when it is missing. Otherwise it upgrades the table in five guarded
    ''' steps, each run only when its check column is absent or not of the expected type.
    ''' </summary>
    Private Sub hCheopDataCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        If _dataTable Is Nothing Then
            Return
        End If

        Dim SqlStr As String ' The SQL string

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Count = 0 Then

        Else
            ' cd_syscode is added after cd_byscode. In the same statement, cd_yscode and
            ' cd_byscode are set to the VARCHAR(20) NOT NULL type the CREATE below uses.
            If FieldExist(DbName, tbName, "cd_syscode") = False Then
                SqlStr = String.Format("
                ALTER TABLE {0}
                ADD COLUMN cd_syscode VARCHAR(20) NOT NULL AFTER cd_byscode,
                MODIFY COLUMN cd_yscode VARCHAR(20) NOT NULL,
                MODIFY COLUMN cd_byscode VARCHAR(20) NOT NULL ", tbName)

                DB_EXECUTE(myCon, SqlStr, DbName)

            End If

            ' This step is keyed on cd_status but adds twenty-one columns at once, appended at the
            ' end of the table. Their names, the Hangul ones included, must match the CREATE list
            ' exactly so upgraded and new tables hold the same columns.
            If FieldExist(DbName, tbName, "cd_status") = False Then
                SqlStr = String.Format("
                ALTER TABLE {0}
                ADD cd_status VARCHAR(1) NOT NULL DEFAULT '0', 
                ADD cd_acceptno VARCHAR(30) NOT NULL, 
                ADD cd_skcode VARCHAR(6) NOT NULL, 
                ADD cd_skgubun VARCHAR(1) NOT NULL, 
                ADD cd_skname VARCHAR(255) NOT NULL, 
                ADD cd_탕전유형 VARCHAR(2) NOT NULL, 
                ADD cd_탕전기관 VARCHAR(8) NOT NULL, 
                ADD cd_탕전기관기호 VARCHAR(8) NOT NULL, 
                ADD cd_탕전기관명칭 VARCHAR(100) NOT NULL, 
                ADD cd_처방방제분류 VARCHAR(20) NOT NULL, 
                ADD cd_변증코드 VARCHAR(20) NOT NULL, 
                ADD cd_환자동의여부 VARCHAR(1) NOT NULL, 
                ADD cd_reason VARCHAR(255) NOT NULL, 
                ADD cd_inuser VARCHAR(20) NOT NULL, 
                ADD cd_upuser VARCHAR(20) NOT NULL, 
                ADD cd_dcuser VARCHAR(20) NOT NULL, 
                ADD cd_acuser VARCHAR(20) NOT NULL, 
                ADD cd_indate VARCHAR(20) NOT NULL, 
                ADD cd_update VARCHAR(20) NOT NULL, 
                ADD cd_dcdate VARCHAR(20) NOT NULL, 
                ADD cd_acdate VARCHAR(20) NOT NULL ", tbName)

                DB_EXECUTE(myCon, SqlStr, DbName)

            End If

            ' cd_notsubmit and the five cd_etc columns arrive together, all keyed on cd_notsubmit
            ' alone.
            If FieldExist(DbName, tbName, "cd_notsubmit") = False Then
                SqlStr = String.Format("
                ALTER TABLE {0}
                ADD cd_notsubmit VARCHAR(1) NOT NULL DEFAULT '0', 
                ADD cd_etc1 VARCHAR(60) NOT NULL, 
                ADD cd_etc2 VARCHAR(60) NOT NULL, 
                ADD cd_etc3 VARCHAR(60) NOT NULL, 
                ADD cd_etc4 VARCHAR(60) NOT NULL, 
                ADD cd_etc5 VARCHAR(60) NOT NULL ", tbName)

                DB_EXECUTE(myCon, SqlStr, DbName)
            End If
            ' cd_tyscode is appended last, matching its position at the end of the CREATE column
            ' list.
            If FieldExist(DbName, tbName, "cd_tyscode") = False Then
                SqlStr = String.Format("
                ALTER TABLE {0}
                ADD cd_tyscode VARCHAR(20) NOT NULL ", tbName)

                DB_EXECUTE(myCon, SqlStr, DbName)
            End If

            ' When FieldTypeExist does not report cd_cheop as DOUBLE, the column is redefined as
            ' DOUBLE NOT NULL, and MySQL converts the stored values during the MODIFY.
            If FieldTypeExist(DbName, tbName, "cd_cheop", "DOUBLE") = False Then
                SqlStr = String.Format("
                ALTER TABLE {0}
                MODIFY cd_cheop DOUBLE NOT NULL ", tbName)

                DB_EXECUTE(myCon, SqlStr, DbName)

            End If


            Exit Sub
        End If

        ' IF NOT EXISTS makes the server skip this statement without error when a table of that
        ' name is already present, even if _dataTable did not list it.
        SqlStr = " CREATE TABLE IF NOT EXISTS hcheopdata( "

        SqlStr = SqlStr & " cd_auto INT NOT NULL AUTO_INCREMENT, "
        SqlStr = SqlStr & " cd_jrauto INT NOT NULL DEFAULT 0, "
        SqlStr = SqlStr & " cd_jyauto INT NOT NULL DEFAULT 0, "
        SqlStr = SqlStr & " cd_index INT(1) NOT NULL DEFAULT '0', "
        SqlStr = SqlStr & " cd_ymd VARCHAR(8) NOT NULL DEFAULT '', "
        SqlStr = SqlStr & " cd_saup VARCHAR(2) NOT NULL DEFAULT '', "
        SqlStr = SqlStr & " cd_chart VARCHAR(8) NOT NULL DEFAULT '',"
        SqlStr = SqlStr & " cd_suname VARCHAR(50) NOT NULL DEFAULT '', "
        SqlStr = SqlStr & " cd_yscode VARCHAR(20) NOT NULL DEFAULT '', "
        SqlStr = SqlStr & " cd_byscode VARCHAR(20) NOT NULL DEFAULT '', "
        SqlStr = SqlStr & " cd_syscode VARCHAR(20) NOT NULL DEFAULT '', "
        SqlStr = SqlStr & " cd_chcode VARCHAR(20) NOT NULL DEFAULT '', "
        SqlStr = SqlStr & " cd_gubun VARCHAR(10) NOT NULL DEFAULT '', "
        SqlStr = SqlStr & " cd_bunryu1 VARCHAR(50) NOT NULL DEFAULT '', "
        SqlStr = SqlStr & " cd_jujung VARCHAR(255) NOT NULL DEFAULT '', "
        SqlStr = SqlStr & " cd_myung VARCHAR(50) NOT NULL DEFAULT '', "
        SqlStr = SqlStr & " cd_hanja VARCHAR(50) NOT NULL DEFAULT '', "
        SqlStr = SqlStr & " cd_chamgo TEXT NOT NULL , "
        SqlStr = SqlStr & " cd_orderchamgo TEXT NOT NULL , "
        SqlStr = SqlStr & " cd_haesu INT(3) NOT NULL DEFAULT 0, "
        SqlStr = SqlStr & " cd_chongto INT(3) NOT NULL DEFAULT 0, "
        SqlStr = SqlStr & " cd_cc INT(5) NOT NULL DEFAULT 0, "
        SqlStr = SqlStr & " cd_cheop DOUBLE NOT NULL DEFAULT 0, "
        SqlStr = SqlStr & " cd_pack INT(3) NOT NULL DEFAULT 0, "
        SqlStr = SqlStr & " cd_kumak DOUBLE NOT NULL DEFAULT 0, "
        SqlStr = SqlStr & " cd_seq INT NOT NULL DEFAULT 0, "
        SqlStr = SqlStr & " cd_bseq INT NOT NULL DEFAULT 0, "
        SqlStr = SqlStr & " cd_user VARCHAR(50) NOT NULL DEFAULT '', "
        SqlStr = SqlStr & " cd_dc CHAR(1) NOT NULL DEFAULT '0', "
        SqlStr = SqlStr & " cd_status VARCHAR(1) NOT NULL DEFAULT '0', "
        SqlStr = SqlStr & " cd_acceptno VARCHAR(30) NOT NULL, "
        SqlStr = SqlStr & " cd_skcode VARCHAR(6) NOT NULL, "
        SqlStr = SqlStr & " cd_skgubun VARCHAR(1) NOT NULL, "
        SqlStr = SqlStr & " cd_skname VARCHAR(255) NOT NULL, "
        SqlStr = SqlStr & " cd_탕전유형 VARCHAR(2) NOT NULL, "
        SqlStr = SqlStr & " cd_탕전기관 VARCHAR(8) NOT NULL, "
        SqlStr = SqlStr & " cd_탕전기관기호 VARCHAR(8) NOT NULL, "
        SqlStr = SqlStr & " cd_탕전기관명칭 VARCHAR(100) NOT NULL, "
        SqlStr = SqlStr & " cd_처방방제분류 VARCHAR(20) NOT NULL, "
        SqlStr = SqlStr & " cd_변증코드 VARCHAR(20) NOT NULL, "
        SqlStr = SqlStr & " cd_환자동의여부 VARCHAR(1) NOT NULL, "
        SqlStr = SqlStr & " cd_reason VARCHAR(255) NOT NULL, "
        SqlStr = SqlStr & " cd_inuser VARCHAR(20) NOT NULL, "
        SqlStr = SqlStr & " cd_upuser VARCHAR(20) NOT NULL, "
        SqlStr = SqlStr & " cd_dcuser VARCHAR(20) NOT NULL, "
        SqlStr = SqlStr & " cd_acuser VARCHAR(20) NOT NULL, "
        SqlStr = SqlStr & " cd_indate VARCHAR(20) NOT NULL, "
        SqlStr = SqlStr & " cd_update VARCHAR(20) NOT NULL, "
        SqlStr = SqlStr & " cd_dcdate VARCHAR(20) NOT NULL, "
        SqlStr = SqlStr & " cd_acdate VARCHAR(20) NOT NULL, "
        SqlStr = SqlStr & " cd_notsubmit VARCHAR(1) NOT NULL DEFAULT '0', "

        SqlStr = SqlStr & " cd_etc1 VARCHAR(60) NOT NULL, "
        SqlStr = SqlStr & " cd_etc2 VARCHAR(60) NOT NULL, "
        SqlStr = SqlStr & " cd_etc3 VARCHAR(60) NOT NULL, "
        SqlStr = SqlStr & " cd_etc4 VARCHAR(60) NOT NULL, "
        SqlStr = SqlStr & " cd_etc5 VARCHAR(60) NOT NULL, "
        SqlStr = SqlStr & " cd_tyscode VARCHAR(20) NOT NULL, "

        ' cdindex2 and cdindex3 hold the same two columns in opposite order. One serves queries
        ' led by cd_ymd, the other queries led by cd_chart.
        SqlStr = SqlStr & " PRIMARY KEY (cd_auto),"
        SqlStr = SqlStr & " INDEX cdindex1(cd_jyauto, cd_jrauto), "
        SqlStr = SqlStr & " INDEX cdindex2(cd_ymd, cd_chart), "
        SqlStr = SqlStr & " INDEX cdindex3(cd_chart, cd_ymd), "
        SqlStr = SqlStr & " INDEX cdindex4(cd_index, cd_user, cd_chcode), "
        SqlStr = SqlStr & " INDEX cdindex5(cd_index, cd_user, cd_myung) "

        '20170726 CD_ORDERCHAMGO TEXT NOT NULL 추가

        SqlStr = SqlStr & " )"

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(SqlStr)
        End If

        DB_EXECUTE(myCon, SqlStr, DbName)

    End Sub
    ''' <summary>
    ''' Creates the item table keyed on (cdl_cdauto, cdl_dup) or upgrades an existing one. The
    ''' upgrade has two guarded steps: a DOUBLE check on cdl_volumn, then adding cdl_sungbun.
    ''' </summary>
    Private Sub hCheopDataListCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        If _dataTable Is Nothing Then
            Return
        End If

        Dim SqlStr As String ' The SQL string

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Count = 0 Then

        Else
            ' cdl_volumn is redefined as DOUBLE NOT NULL DEFAULT 0 only when FieldTypeExist does
            ' not already report it as DOUBLE.
            If FieldTypeExist(DbName, tbName, "cdl_volumn", "DOUBLE") = False Then
                SqlStr = " ALTER TABLE " & tbName
                SqlStr = SqlStr & " MODIFY COLUMN cdl_volumn DOUBLE NOT NULL DEFAULT 0 "

                DB_EXECUTE(myCon, SqlStr, DbName)

            End If

            ' When cdl_sungbun is missing, the column and the composite primary key are added in
            ' one statement, so both come with the same upgrade.
            If FieldExist(DbName, tbName, "cdl_sungbun") = False Then
                SqlStr = " ALTER TABLE " & tbName
                SqlStr = SqlStr & " ADD cdl_sungbun VARCHAR(20) NOT NULL, "
                SqlStr = SqlStr & " ADD PRIMARY KEY ( cdl_cdauto, cdl_dup ) "

                DB_EXECUTE(myCon, SqlStr, DbName)

            End If

            Exit Sub
        End If

        SqlStr = " CREATE TABLE IF NOT EXISTS " & tbName & " ( "

        SqlStr = SqlStr & " cdl_cdauto INT NOT NULL DEFAULT 0, "
        SqlStr = SqlStr & " cdl_code VARCHAR(8) NOT NULL DEFAULT '', "
        ' The numeric default 0 on this VARCHAR column is stored as the text '0'.
        SqlStr = SqlStr & " cdl_yakje VARCHAR(255) NOT NULL DEFAULT 0, "
        SqlStr = SqlStr & " cdl_volumn DOUBLE NOT NULL DEFAULT 0, "
        SqlStr = SqlStr & " cdl_danwi VARCHAR(10) NOT NULL DEFAULT '',"
        SqlStr = SqlStr & " cdl_dup INTEGER NOT NULL DEFAULT 0, "
        SqlStr = SqlStr & " cdl_sungbun VARCHAR(20) NOT NULL, "

        ' The composite key allows several rows per cdl_cdauto, told apart by cdl_dup. For
        ' example, cdl_cdauto 42 with cdl_dup 0, 1 and 2 gives three rows, and a second (42, 1) is
        ' rejected. cdlindex1 covers lookups by cdl_cdauto alone.
        SqlStr = SqlStr & " PRIMARY KEY ( cdl_cdauto, cdl_dup ), "
        SqlStr = SqlStr & " INDEX cdlindex1 ( cdl_cdauto )) "
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(SqlStr)
        End If

        DB_EXECUTE(myCon, SqlStr, DbName)

    End Sub

#End Region
#End Region
End Class
