' Creates, and for a few tables upgrades, the MySQL tables this part of clsConnection manages.
' Each private routine takes a connection, a database name and a table name, and looks in the
' shared _dataTable catalogue for a row naming that database and table. If no row is found it
' builds a CREATE TABLE IF NOT EXISTS statement; if a row is found it either returns or runs an
' ALTER TABLE guarded by FieldExist or FieldTypeExist. _dataTable must be loaded before any
' routine runs; when it is Nothing each routine returns without issuing SQL. When WSREC.DBEtc is
' "4", every routine except EmployeeCreate hands its CREATE text to
' _dbEngineService.AppendEngineQuery before running it through DB_EXECUTE.
Option Strict Off
Option Explicit On

Imports pelnodexVarSetup
Imports MySql.Data.MySqlClient
Imports ConvenientLib

Partial Public Class clsConnection

#Region " Members "
#End Region

    ''' <summary>
    ''' Create-only routine: a table already listed in _dataTable is left with whatever columns it
    ''' has, because no ALTER path exists here.
    ''' </summary>
    Private Sub patientTripListCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim sSql As String = ""

        ' Without the catalogue the routine cannot tell whether the table exists, so it issues no
        ' DDL at all.
        If _dataTable Is Nothing Then Return

        ' The filter matches rows whose 데이터베이스 and 테이블명 columns equal DbName and tbName. Both
        ' values are wrapped in single quotes inside the expression, so a name containing a quote
        ' would break the filter. An empty result falls through to the create step; any match
        ' returns.
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            Return
        End If

        ' tbName is concatenated in as the identifier, so it must already be a valid MySQL table
        ' name. IF NOT EXISTS keeps the statement harmless when _dataTable was loaded before the
        ' table was created.
        sSql = " CREATE TABLE IF NOT EXISTS " & tbName & " ( "
        sSql = sSql & " ptl_ymd VARCHAR(8) NOT NULL , "
        sSql = sSql & " ptl_date VARCHAR(20) NOT NULL , "
        sSql = sSql & " ptl_chart VARCHAR(8) NOT NULL, "
        sSql = sSql & " ptl_suname VARCHAR(50) NOT NULL, "
        sSql = sSql & " ptl_gubun VARCHAR(2) NOT NULL, "
        sSql = sSql & " ptl_gubunname VARCHAR(100) NOT NULL, "
        sSql = sSql & " ptl_computername VARCHAR(100) NOT NULL, "
        sSql = sSql & " ptl_inuser VARCHAR(20) DEFAULT '', "
        sSql = sSql & " ptl_etc1 VARCHAR(255) DEFAULT '', "
        sSql = sSql & " ptl_etc2 VARCHAR(255) DEFAULT '', "
        sSql = sSql & " ptl_etc3 VARCHAR(255) DEFAULT '', "
        sSql = sSql & " ptl_etc4 VARCHAR(255) DEFAULT '', "
        sSql = sSql & " ptl_etc5 VARCHAR(255) DEFAULT '', "
        ' The key allows one row per chart for each ptl_date string within a ptl_ymd. A second
        ' insert with the same three values fails with a duplicate key error.
        sSql = sSql & " PRIMARY KEY ( ptl_ymd, ptl_date, ptl_chart )) "

        ' Only when WSREC.DBEtc is "4" is the statement also passed to _dbEngineService.
        ' DB_EXECUTE below runs in every case, after that append.
        If WSREC.DBEtc = "4" Then

            _dbEngineService.AppendEngineQuery(sSql)

        End If

        DB_EXECUTE(myCon, sSql, DbName)

    End Sub

    ''' <summary>
    ''' Uses the same catalogue check and create path as the other routines. The statement is only
    ''' executed here; it is not passed to _dbEngineService, even when WSREC.DBEtc is "4".
    ''' </summary>
    Private Sub EmployeeCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim sSql As String = ""

        If _dataTable Is Nothing Then Return

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            Return
        End If

        sSql = " CREATE TABLE IF NOT EXISTS " & tbName & " ( "
        sSql = sSql & " emp_bcode VARCHAR(2) NOT NULL , "
        sSql = sSql & " emp_code VARCHAR(20) NOT NULL , "
        sSql = sSql & " emp_ymd VARCHAR(8) NOT NULL , "
        sSql = sSql & " emp_eymd VARCHAR(8) NOT NULL , "
        sSql = sSql & " emp_userid VARCHAR(20) NOT NULL, "
        sSql = sSql & " emp_name VARCHAR(50) DEFAULT '', "
        sSql = sSql & " emp_ename VARCHAR(50) DEFAULT '', "
        sSql = sSql & " emp_position VARCHAR(20) NOT NULL, "
        sSql = sSql & " emp_meonheo VARCHAR(10) NOT NULL, "
        sSql = sSql & " emp_jumin VARCHAR(48) NOT NULL, "
        sSql = sSql & " emp_sex VARCHAR(1) NOT NULL, "
        sSql = sSql & " emp_birthday VARCHAR(8) NOT NULL, "
        sSql = sSql & " emp_tel VARCHAR(20) DEFAULT '', "
        sSql = sSql & " emp_hptel VARCHAR(20) DEFAULT '', "
        sSql = sSql & " emp_email VARCHAR(60) DEFAULT '', "
        sSql = sSql & " emp_post VARCHAR(6) DEFAULT '', "
        sSql = sSql & " emp_juso VARCHAR(255) DEFAULT '', "
        sSql = sSql & " emp_university VARCHAR(100) DEFAULT '', "
        sSql = sSql & " emp_hakbun VARCHAR(20) DEFAULT '', "
        sSql = sSql & " emp_chamgo VARCHAR(255) DEFAULT '', "
        ' emp_sign is nullable with no default, so rows inserted without a signature hold NULL
        ' rather than an empty value.
        sSql = sSql & " emp_sign MEDIUMBLOB, "
        ' emp_dc is NOT NULL but defaults to '0', so inserts may omit it.
        sSql = sSql & " emp_dc VARCHAR(1) NOT NULL DEFAULT '0', "
        sSql = sSql & " emp_inuser VARCHAR(20) DEFAULT '', "
        sSql = sSql & " emp_upuser VARCHAR(20) DEFAULT '', "
        sSql = sSql & " emp_dcuser VARCHAR(20) DEFAULT '', "
        sSql = sSql & " emp_indate VARCHAR(20) DEFAULT '', "
        sSql = sSql & " emp_update VARCHAR(20) DEFAULT '', "
        sSql = sSql & " emp_dcdate VARCHAR(20) DEFAULT '', "
        sSql = sSql & " emp_etc1 VARCHAR(255) DEFAULT '', "
        sSql = sSql & " emp_etc2 VARCHAR(255) DEFAULT '', "
        sSql = sSql & " emp_etc3 VARCHAR(255) DEFAULT '', "
        sSql = sSql & " emp_etc4 VARCHAR(255) DEFAULT '', "
        sSql = sSql & " emp_etc5 VARCHAR(255) DEFAULT '', "
        ' One emp_bcode and emp_code pair can have several rows, as long as each row has a
        ' different emp_ymd.
        sSql = sSql & " PRIMARY KEY ( emp_bcode, emp_code, emp_ymd )) "

        DB_EXECUTE(myCon, sSql, DbName)

    End Sub

    ''' <summary>
    ''' Unlike the create-only routines, a table already listed in _dataTable is upgraded in place
    ''' when it lacks nt_fileetc.
    ''' </summary>
    Private Sub ntCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim sSql As String = ""

        If _dataTable Is Nothing Then Return

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            ' nt_fileetc is the only column tested. When it exists the whole ALTER is skipped, so
            ' the other added columns and the index are not checked separately.
            If Not FieldExist(DbName, tbName, "nt_fileetc") Then
                sSql = " ALTER TABLE " & tbName
                ' nt_title is redefined in the same statement as VARCHAR(255) with a single-space
                ' default, which matches the create definition below.
                sSql = sSql & " MODIFY nt_title VARCHAR(255) DEFAULT ' ', "
                ' Every ADD is placed directly after nt_exe, so each later clause pushes the
                ' earlier ones to the right. Listed as fileetc, filename, index, notice, they end
                ' up as nt_exe, nt_notice, nt_index, nt_filename, nt_fileetc, the same order the
                ' CREATE below uses.
                sSql = sSql & " ADD nt_fileetc VARCHAR(255) DEFAULT ' ' AFTER nt_exe, "
                sSql = sSql & " ADD nt_filename VARCHAR(255) DEFAULT ' ' AFTER nt_exe, "
                sSql = sSql & " ADD nt_index VARCHAR(1) DEFAULT '0' AFTER nt_exe, "
                sSql = sSql & " ADD nt_notice TEXT AFTER nt_exe, "
                ' The index is added in the same ALTER, so an upgraded table gets ntIndex1 just as
                ' a freshly created one does.
                sSql = sSql & " ADD INDEX ntIndex1 ( nt_index, nt_ymd, nt_time ) "
                DB_EXECUTE(myCon, sSql, DbName)
            End If
            Return
        End If

        ' The CREATE names the table nt literally, so here tbName only takes part in the catalogue
        ' check.
        sSql = " CREATE TABLE IF NOT EXISTS nt ( "
        sSql = sSql & " nt_ymd VARCHAR(8) NOT NULL, "
        sSql = sSql & " nt_time VARCHAR(8) NOT NULL, "
        ' String columns of this table default to a single space rather than an empty string.
        sSql = sSql & " nt_title VARCHAR(255) DEFAULT ' ', "
        sSql = sSql & " nt_neyong TEXT, "
        sSql = sSql & " nt_gubun CHAR(1) DEFAULT ' ', "
        sSql = sSql & " nt_exe VARCHAR(60) DEFAULT ' ', "
        sSql = sSql & " nt_notice TEXT , "
        sSql = sSql & " nt_index VARCHAR(1) DEFAULT '0', "
        sSql = sSql & " nt_filename VARCHAR(255) DEFAULT ' ', "
        sSql = sSql & " nt_fileetc VARCHAR(255) DEFAULT ' ', "
        sSql = sSql & " nt_etc1 VARCHAR(60) DEFAULT ' ', "
        sSql = sSql & " nt_etc2 VARCHAR(60) DEFAULT ' ', "
        sSql = sSql & " nt_etc3 VARCHAR(60) DEFAULT ' ', "
        ' The key allows at most one row per nt_ymd and nt_time pair. ntIndex1 leads with
        ' nt_index, so queries filtering on nt_index and then on date and time can use it.
        sSql = sSql & " PRIMARY KEY ( nt_ymd , nt_time ), "
        sSql = sSql & " INDEX ntIndex1 ( nt_index, nt_ymd, nt_time ) )"

        If WSREC.DBEtc = "4" Then

            _dbEngineService.AppendEngineQuery(sSql)

        End If

        DB_EXECUTE(myCon, sSql, DbName)

    End Sub

    ''' <summary>
    ''' Creates the EMR list table, or upgrades a listed table that lacks el_mrfkind.
    ''' </summary>
    Private Sub EMRListCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim sSql As String = ""

        If _dataTable Is Nothing Then Return

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            ' el_mrfkind is the only column tested. When it is present the ALTER is skipped, so
            ' el_mrfetc2, el_mrfgubun and el_count are not checked on their own.
            If Not FieldExist(DbName, tbName, "el_mrfkind") Then
                sSql = " ALTER TABLE  " & tbName
                ' The AFTER chain depends on clause order: el_mrfetc2 goes after el_mrfkind and
                ' el_mrfgubun after el_mrfetc2. Each referenced column must be added earlier in
                ' the same statement, or MySQL rejects the ALTER with an unknown column.
                sSql = sSql & " ADD el_mrfkind VARCHAR(60) DEFAULT ' ' AFTER el_dc, "
                sSql = sSql & " ADD el_mrfetc2 VARCHAR(255) DEFAULT ' ' AFTER el_mrfkind, "
                sSql = sSql & " ADD el_mrfgubun CHAR(1) DEFAULT '0' AFTER el_mrfetc2, "
                ' Rows that already exist when el_count is added receive 0, whereas a table made
                ' by the CREATE below gives el_count a default of 1.
                sSql = sSql & " ADD el_count INTEGER DEFAULT 0 AFTER el_seq "
                DB_EXECUTE(myCon, sSql, DbName)
            End If
            Return
        End If

        sSql = " CREATE TABLE IF NOT EXISTS " & tbName & " ( "
        ' el_auto is a DOUBLE with AUTO_INCREMENT and is the whole primary key, so each row gets
        ' its own generated id. el_oauto is a separate DOUBLE that is NOT NULL with no default, so
        ' inserts must supply it.
        sSql = sSql & " el_auto DOUBLE NOT NULL AUTO_INCREMENT, "
        sSql = sSql & " el_saup VARCHAR(2) NOT NULL, "
        sSql = sSql & " el_weibgu VARCHAR(1) NOT NULL, "
        sSql = sSql & " el_chart VARCHAR(8) NOT NULL, "
        sSql = sSql & " el_yuhyung VARCHAR(2) NOT NULL, "
        sSql = sSql & " el_jinchal VARCHAR(2) NOT NULL, "
        sSql = sSql & " el_ymd VARCHAR(10) NOT NULL, "
        sSql = sSql & " el_inkey VARCHAR(100) NOT NULL, "
        sSql = sSql & " el_type VARCHAR(1) NOT NULL DEFAULT '0', "
        sSql = sSql & " el_index VARCHAR(10) NOT NULL, "
        sSql = sSql & " el_code VARCHAR(20) NOT NULL, "
        sSql = sSql & " el_seq INTEGER NOT NULL, "
        sSql = sSql & " el_count INTEGER DEFAULT 1, "
        sSql = sSql & " el_oauto DOUBLE NOT NULL, "
        sSql = sSql & " el_suname VARCHAR(50) NOT NULL, "
        sSql = sSql & " el_sex VARCHAR(1) NOT NULL, "
        sSql = sSql & " el_age VARCHAR(3) NOT NULL, "
        sSql = sSql & " el_bscode VARCHAR(20) NOT NULL, "
        sSql = sSql & " el_computer VARCHAR(50) NOT NULL, "
        sSql = sSql & " el_dc VARCHAR(1) NOT NULL DEFAULT '0', "
        sSql = sSql & " el_mrfkind VARCHAR(60) DEFAULT ' ', "
        sSql = sSql & " el_mrfetc2 VARCHAR(255) DEFAULT ' ', "
        sSql = sSql & " el_mrfgubun CHAR(1) DEFAULT '0',  "
        ' The user, date and etc columns from here on are NOT NULL with no default, so under
        ' strict SQL mode an insert must give each of them a value.
        sSql = sSql & " el_inuser VARCHAR(20) NOT NULL, "
        sSql = sSql & " el_upuser VARCHAR(20) NOT NULL, "
        sSql = sSql & " el_dcuser VARCHAR(20) NOT NULL, "
        sSql = sSql & " el_indate VARCHAR(20) NOT NULL, "
        sSql = sSql & " el_update VARCHAR(20) NOT NULL, "
        sSql = sSql & " el_dcdate VARCHAR(20) NOT NULL, "
        ' The three certificate columns are nullable TEXT and stay NULL until written.
        sSql = sSql & " el_incert TEXT, "
        sSql = sSql & " el_upcert TEXT, "
        sSql = sSql & " el_dccert TEXT, "
        sSql = sSql & " el_etc1 VARCHAR(255) NOT NULL, "
        sSql = sSql & " el_etc2 VARCHAR(255) NOT NULL, "
        sSql = sSql & " el_etc3 VARCHAR(255) NOT NULL, "
        sSql = sSql & " el_etc4 VARCHAR(255) NOT NULL, "
        sSql = sSql & " el_etc5 VARCHAR(255) NOT NULL, "
        sSql = sSql & " PRIMARY KEY ( el_auto ), "
        ' emrelindex covers ten columns beginning with el_index, el_code, el_chart and el_ymd, so
        ' queries filtering on that leading prefix can use it. emrelindex2 serves lookups by
        ' el_inkey together with el_dc.
        sSql = sSql & " INDEX emrelindex ( el_index, el_code, el_chart, el_ymd, el_weibgu, el_saup, el_yuhyung, el_jinchal, el_seq, el_dc ),"
        sSql = sSql & " INDEX emrelindex2 ( el_inkey, el_dc )) "

        If WSREC.DBEtc = "4" Then

            _dbEngineService.AppendEngineQuery(sSql)

        End If

        DB_EXECUTE(myCon, sSql, DbName)

    End Sub

    ''' <summary>
    ''' Create-only: a listed table returns at once, with no column check.
    ''' </summary>
    Private Sub EMRReadingDemandCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim sSql As String = ""

        If _dataTable Is Nothing Then Return

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            Return
        End If

        sSql = " CREATE TABLE IF NOT EXISTS " & tbName & " ( "
        ' erd_auto is the generated key, so the user, chart and date-range fields are plain
        ' columns and may repeat across requests.
        sSql = sSql & " erd_auto DOUBLE NOT NULL AUTO_INCREMENT, "
        sSql = sSql & " erd_user VARCHAR(20) DEFAULT '', "
        sSql = sSql & " erd_saup VARCHAR(2) DEFAULT '', "
        sSql = sSql & " erd_chart VARCHAR(8) DEFAULT '', "
        sSql = sSql & " erd_ymd VARCHAR(8) DEFAULT '', "
        sSql = sSql & " erd_symd VARCHAR(8) DEFAULT '', "
        sSql = sSql & " erd_eymd VARCHAR(8) DEFAULT '', "
        ' The patient details from erd_suname to erd_bscode are NOT NULL with no default, unlike
        ' the request fields above, which default to an empty string.
        sSql = sSql & " erd_suname VARCHAR(50) NOT NULL, "
        sSql = sSql & " erd_sex VARCHAR(1) NOT NULL, "
        sSql = sSql & " erd_age VARCHAR(3) NOT NULL, "
        sSql = sSql & " erd_birthday VARCHAR(8) NOT NULL, "
        sSql = sSql & " erd_ibymd VARCHAR(8) NOT NULL, "
        sSql = sSql & " erd_bscode VARCHAR(20) NOT NULL, "
        sSql = sSql & " erd_usetype VARCHAR(20) DEFAULT '', "
        sSql = sSql & " erd_reason TEXT, "
        ' erd_status, like erd_dc, starts at '0' when an insert omits it.
        sSql = sSql & " erd_status VARCHAR(1) DEFAULT '0', "
        sSql = sSql & " erd_acuser VARCHAR(20) DEFAULT '', "
        sSql = sSql & " erd_sdate VARCHAR(20) DEFAULT '', "
        sSql = sSql & " erd_edate VARCHAR(20) DEFAULT '', "
        sSql = sSql & " erd_refusereason TEXT, "
        sSql = sSql & " erd_dc VARCHAR(1) DEFAULT '0', "
        sSql = sSql & " erd_dcuser VARCHAR(20) DEFAULT '', "
        sSql = sSql & " erd_indate VARCHAR(20) DEFAULT '', "
        sSql = sSql & " erd_acdate VARCHAR(20) DEFAULT '', "
        sSql = sSql & " erd_dcdate VARCHAR(20) DEFAULT '', "
        ' The three signature BLOBs and the three certificate TEXT columns are nullable with no
        ' default and hold NULL until written.
        sSql = sSql & " erd_insign MEDIUMBLOB, "
        sSql = sSql & " erd_acsign MEDIUMBLOB, "
        sSql = sSql & " erd_dcsign MEDIUMBLOB, "
        sSql = sSql & " erd_incert TEXT, "
        sSql = sSql & " erd_accert TEXT, "
        sSql = sSql & " erd_dccert TEXT, "
        sSql = sSql & " erd_etc1 VARCHAR(255) DEFAULT '', "
        sSql = sSql & " erd_etc2 VARCHAR(255) DEFAULT '', "
        sSql = sSql & " erd_etc3 VARCHAR(255) DEFAULT '', "
        sSql = sSql & " erd_etc4 VARCHAR(255) DEFAULT '', "
        sSql = sSql & " erd_etc5 VARCHAR(255) DEFAULT '', "
        sSql = sSql & " PRIMARY KEY ( erd_auto ), "
        ' emrerdindex1 starts with erd_user, erd_saup and erd_chart, followed by the date range
        ' and erd_dc, so lookups by requester and chart can use it.
        sSql = sSql & " INDEX emrerdindex1 ( erd_user, erd_saup, erd_chart, erd_symd, erd_eymd, erd_dc )) "

        If WSREC.DBEtc = "4" Then

            _dbEngineService.AppendEngineQuery(sSql)

        End If

        DB_EXECUTE(myCon, sSql, DbName)

    End Sub


    ''' <summary>
    ''' Create-only routine. The CREATE names the table emrformlist literally, so tbName only takes
    ''' part in the catalogue check.
    ''' </summary>
    Private Sub EMRFormlistCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim sSql As String = ""

        If _dataTable Is Nothing Then Return

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            Return
        End If

        sSql = " CREATE TABLE IF NOT EXISTS emrformlist ( "
        sSql = sSql & " efl_index VARCHAR(10) NOT NULL, "
        sSql = sSql & " efl_code VARCHAR(20) NOT NULL, "
        sSql = sSql & " efl_name VARCHAR(255)  DEFAULT '', "
        sSql = sSql & " efl_essentiality CHAR(1) DEFAULT '0', "
        sSql = sSql & " efl_deficiency CHAR(1) DEFAULT '0', "
        sSql = sSql & " efl_fidelity CHAR(1) DEFAULT '0', "
        sSql = sSql & " efl_etc1 VARCHAR(255) DEFAULT ' ', "
        sSql = sSql & " efl_etc2 VARCHAR(255) DEFAULT ' ', "
        sSql = sSql & " efl_etc3 VARCHAR(255) DEFAULT ' ', "
        sSql = sSql & " efl_etc4 VARCHAR(255) DEFAULT ' ', "
        sSql = sSql & " efl_etc5 VARCHAR(255) DEFAULT ' ', "
        ' One row per efl_code within each efl_index; the three CHAR(1) flag columns default to
        ' '0'.
        sSql = sSql & " PRIMARY KEY ( efl_index, efl_code )) "
        ' The COMMENT clause comes after the closing parenthesis, so it sets a table option rather
        ' than a column comment.
        sSql = sSql & " COMMENT = 'EMR서식리스트' "

        If WSREC.DBEtc = "4" Then

            _dbEngineService.AppendEngineQuery(sSql)

        End If

        DB_EXECUTE(myCon, sSql, DbName)

    End Sub

    ''' <summary>
    ''' Create-only routine for the mapping list table; a listed table is left untouched.
    ''' </summary>
    Private Sub bizMappingListCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim sSql As String = ""

        If _dataTable Is Nothing Then Return

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            Return
        End If

        sSql = " CREATE TABLE IF NOT EXISTS " & tbName & " ( "
        sSql = sSql & " bml_sutakkiho VARCHAR(8) NOT NULL, "
        sSql = sSql & " bml_yoyangkiho VARCHAR(8) NOT NULL, "
        sSql = sSql & " bml_ymd VARCHAR(8) NOT NULL, "
        sSql = sSql & " bml_chasu INTEGER NOT NULL, "
        sSql = sSql & " bml_sutakname VARCHAR(100) DEFAULT '', "
        sSql = sSql & " bml_hosname VARCHAR(100) DEFAULT '', "
        sSql = sSql & " bml_indate VARCHAR(30) DEFAULT '', "
        sSql = sSql & " bml_rcdate VARCHAR(30) DEFAULT '', "
        sSql = sSql & " bml_inuser VARCHAR(30) DEFAULT '', "
        sSql = sSql & " bml_rcuser VARCHAR(30) DEFAULT '', "
        sSql = sSql & " bml_status INTEGER DEFAULT 0, "
        sSql = sSql & " bml_etc1 VARCHAR(255) DEFAULT '', "
        sSql = sSql & " bml_etc2 VARCHAR(255) DEFAULT '', "
        sSql = sSql & " bml_etc3 VARCHAR(255) DEFAULT '', "
        ' bml_chasu is part of the key, so the same bml_sutakkiho, bml_yoyangkiho and bml_ymd can
        ' have several rows, each numbered by bml_chasu.
        sSql = sSql & " PRIMARY KEY ( bml_sutakkiho, bml_yoyangkiho, bml_ymd, bml_chasu )) "
        sSql = sSql & " COMMENT = '비즈먼트위탁검사결과연동 맵핑리스트 테이블' "

        If WSREC.DBEtc = "4" Then

            _dbEngineService.AppendEngineQuery(sSql)

        End If

        DB_EXECUTE(myCon, sSql, DbName)

    End Sub

    ''' <summary>
    ''' Creates the mapping code table. For a listed table, it also makes sure bmc_yscode has the
    ''' expected column type.
    ''' </summary>
    Private Sub bizMappingCodeCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim sSql As String = ""

        If _dataTable Is Nothing Then Return

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            ' FieldTypeExist compares bmc_yscode with the type text VARCHAR(20). Any other type,
            ' for example VARCHAR(8), triggers a MODIFY that brings the column in line with the
            ' create definition below.
            If Not FieldTypeExist(DbName, tbName, "bmc_yscode", "VARCHAR(20)") Then

                sSql = " ALTER TABLE " & tbName & " "
                ' MODIFY replaces the whole column definition, so NOT NULL is restated; leaving it
                ' out would make the column nullable.
                sSql = sSql & " MODIFY bmc_yscode VARCHAR(20) NOT NULL "
                DB_EXECUTE(myCon, sSql, DbName)

            End If

            ' Returns whether or not the MODIFY ran, so a listed table never reaches the CREATE.
            Return

        End If
        sSql = " CREATE TABLE IF NOT EXISTS " & tbName & " ( "
        sSql = sSql & " bmc_sutakkiho VARCHAR(8) NOT NULL, "
        sSql = sSql & " bmc_yoyangkiho VARCHAR(8) NOT NULL, "
        sSql = sSql & " bmc_ymd VARCHAR(8) NOT NULL, "
        sSql = sSql & " bmc_chasu INTEGER NOT NULL, "
        sSql = sSql & " bmc_seq INTEGER NOT NULL, "
        sSql = sSql & " bmc_yscode VARCHAR(20) NOT NULL, "
        sSql = sSql & " bmc_subcode VARCHAR(8) NOT NULL, "
        sSql = sSql & " bmc_ycode VARCHAR(8) NOT NULL, "
        sSql = sSql & " bmc_ysname VARCHAR(50) DEFAULT '', "
        sSql = sSql & " bmc_subname VARCHAR(50) DEFAULT '', "
        sSql = sSql & " bmc_sampletype VARCHAR(150) DEFAULT '', "
        sSql = sSql & " bmc_remark TEXT, "
        sSql = sSql & " bmc_bizcode VARCHAR(30) NOT NULL, "
        sSql = sSql & " bmc_bizsubcode VARCHAR(30) NOT NULL, "
        sSql = sSql & " bmc_bizremark TEXT, "
        sSql = sSql & " bmc_indate VARCHAR(30) DEFAULT '', "
        sSql = sSql & " bmc_rcdate VARCHAR(30) DEFAULT '', "
        sSql = sSql & " bmc_status INTEGER DEFAULT 0, "
        sSql = sSql & " bmc_etc1 VARCHAR(255) DEFAULT '', "
        sSql = sSql & " bmc_etc2 VARCHAR(255) DEFAULT '', "
        sSql = sSql & " bmc_etc3 VARCHAR(255) DEFAULT '', "
        ' The key extends the list table's four columns with bmc_seq, so each sutakkiho,
        ' yoyangkiho, ymd and chasu combination can own several code rows numbered by bmc_seq.
        sSql = sSql & " PRIMARY KEY ( bmc_sutakkiho, bmc_yoyangkiho, bmc_ymd, bmc_chasu, bmc_seq )) "
        sSql = sSql & " COMMENT = '비즈먼트위탁검사결과연동 맵핑코드 테이블' "

        If WSREC.DBEtc = "4" Then

            _dbEngineService.AppendEngineQuery(sSql)

        End If

        DB_EXECUTE(myCon, sSql, DbName)

    End Sub

    ''' <summary>
    ''' Create-only routine for the site table; a listed table is left as it is.
    ''' </summary>
    Private Sub labSiteCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim sSql As String = ""

        If _dataTable Is Nothing Then Return

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            Return
        End If

        sSql = " CREATE TABLE IF NOT EXISTS " & tbName & " ( "
        sSql = sSql & " ls_site VARCHAR(8) NOT NULL, "
        sSql = sSql & " ls_ymd VARCHAR(8) NOT NULL, "
        sSql = sSql & " ls_sitename VARCHAR(200) NOT NULL, "
        ' The three grade columns are DOUBLE, NOT NULL and have no default, so every insert must
        ' supply all three.
        sSql = sSql & " ls_grade1 DOUBLE NOT NULL, "
        sSql = sSql & " ls_grade2 DOUBLE NOT NULL, "
        sSql = sSql & " ls_grade3 DOUBLE NOT NULL, "
        sSql = sSql & " ls_etc1 VARCHAR(255) DEFAULT '', "
        sSql = sSql & " ls_etc2 VARCHAR(255) DEFAULT '', "
        sSql = sSql & " ls_etc3 VARCHAR(255) DEFAULT '', "
        ' Keying on ls_site and ls_ymd keeps one row per site per date, which lets a site's values
        ' change over time without overwriting earlier rows.
        sSql = sSql & " PRIMARY KEY ( ls_site, ls_ymd )) "
        sSql = sSql & " COMMENT = '위탁검사 업체리스트' "

        If WSREC.DBEtc = "4" Then

            _dbEngineService.AppendEngineQuery(sSql)

        End If

        DB_EXECUTE(myCon, sSql, DbName)

    End Sub

    ''' <summary>
    ''' Create-only routine; a listed table returns without any check.
    ''' </summary>
    Private Sub lastNumberCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim sSql As String = ""

        If _dataTable Is Nothing Then Return

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            Return
        End If

        sSql = " CREATE TABLE IF NOT EXISTS " & tbName & " ( "
        sSql = sSql & " ln_index VARCHAR(2) NOT NULL, "
        sSql = sSql & " ln_ymd VARCHAR(8) NOT NULL, "
        sSql = sSql & " ln_number INTEGER NOT NULL, "
        sSql = sSql & " ln_etc1 VARCHAR(255) DEFAULT '', "
        sSql = sSql & " ln_etc2 VARCHAR(255) DEFAULT '', "
        sSql = sSql & " ln_etc3 VARCHAR(255) DEFAULT '', "
        ' ln_number is inside the key, so the table can hold many numbers for the same ln_index
        ' and ln_ymd. The current last number for a pair is not a single row, and reading it needs
        ' MAX or an ordering.
        sSql = sSql & " PRIMARY KEY ( ln_index, ln_ymd, ln_number )) "
        sSql = sSql & " COMMENT = '최종번호테이블' "

        If WSREC.DBEtc = "4" Then

            _dbEngineService.AppendEngineQuery(sSql)

        End If

        DB_EXECUTE(myCon, sSql, DbName)

    End Sub

    ''' <summary>
    ''' Creates the table, or adds PinJinCod to a listed table that lacks it.
    ''' </summary>
    Private Sub PinInfCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim sSql As String = ""

        If _dataTable Is Nothing Then Return

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else

            If Not FieldExist(DbName, tbName, "PinJinCod") Then

                ' The ALTER names pininf literally, not tbName. The embedded line break and
                ' padding inside the string are only whitespace to MySQL.
                sSql = "ALTER TABLE pininf" & vbCrLf & "                                    ADD PinJinCod VARCHAR(2) DEFAULT '' "

                ' This statement is run against WSREC.DBDir rather than the DbName parameter, so
                ' it acts on whichever database WSREC.DBDir names.
                DB_EXECUTE(myCon, sSql, WSREC.DBDir)

            End If

            Return
        End If

        sSql = " CREATE TABLE IF NOT EXISTS " & tbName & " ( "
        sSql = sSql & " PinAcpDte VARCHAR(8) NOT NULL, "
        ' The key pairs PinAcpDte with the DOUBLE PinExmNum, so one exam number can be reused on
        ' different acceptance dates.
        sSql = sSql & " PinExmNum DOUBLE NOT NULL, "
        sSql = sSql & " PinOcmNum VARCHAR(10) DEFAULT '', "
        sSql = sSql & " PinPatNam VARCHAR(30) DEFAULT '', "
        sSql = sSql & " PinResNum VARCHAR(48) DEFAULT '', "
        sSql = sSql & " PinZipCod VARCHAR(6) DEFAULT '', "
        sSql = sSql & " PinDtlAdr VARCHAR(200) DEFAULT '', "
        sSql = sSql & " PinPhnNum VARCHAR(18) DEFAULT '', "
        sSql = sSql & " PinAcpTim VARCHAR(4) DEFAULT '', "
        sSql = sSql & " PinMdcTyp VARCHAR(1) DEFAULT '', "
        sSql = sSql & " PinRefCmd VARCHAR(200) DEFAULT '', "
        sSql = sSql & " PinEmlAdr VARCHAR(30) DEFAULT '', "
        sSql = sSql & " PinHpnNum VARCHAR(18) DEFAULT '', "
        sSql = sSql & " PinInsCod VARCHAR(2) DEFAULT '', "
        sSql = sSql & " PinAssCod VARCHAR(13) DEFAULT '', "
        sSql = sSql & " PinInsNum VARCHAR(20) DEFAULT '', "
        sSql = sSql & " PinPasNam VARCHAR(30) DEFAULT '', "
        sSql = sSql & " PinPasRes VARCHAR(48) DEFAULT '', "
        sSql = sSql & " PinRelTyp VARCHAR(1) DEFAULT '', "
        sSql = sSql & " PinAdpDte VARCHAR(12) DEFAULT '', "
        sSql = sSql & " PinExpDte VARCHAR(12) DEFAULT '', "
        sSql = sSql & " PinEntNam VARCHAR(100) DEFAULT '', "
        sSql = sSql & " PinUpdDtm VARCHAR(12) DEFAULT '', "
        sSql = sSql & " PinUidCod VARCHAR(10) DEFAULT '', "
        sSql = sSql & " PinChkDte VARCHAR(8) DEFAULT '', "
        sSql = sSql & " PinTranFlg VARCHAR(1) DEFAULT '', "
        sSql = sSql & " PinTranDtm VARCHAR(14) DEFAULT '', "
        sSql = sSql & " PinDelFlg VARCHAR(1) DEFAULT '', "
        ' PinJinCod is declared here as well, so a newly created table already passes the
        ' FieldExist check above.
        sSql = sSql & " PinJinCod VARCHAR(2) DEFAULT '', "
        sSql = sSql & " PRIMARY KEY ( PinAcpDte, PinExmNum )) "
        If WSREC.DBEtc = "4" Then

            _dbEngineService.AppendEngineQuery(sSql)

        End If

        DB_EXECUTE(myCon, sSql, DbName)

    End Sub

    ''' <summary>
    ''' Create-only routine; a listed table is left unchanged.
    ''' </summary>
    Private Sub PslInfCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim sSql As String = ""

        If _dataTable Is Nothing Then Return

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            Return
        End If

        sSql = " CREATE TABLE IF NOT EXISTS " & tbName & " ( "
        sSql = sSql & " PslAcpDte VARCHAR(8) NOT NULL, "
        sSql = sSql & " PslExmNum DOUBLE NOT NULL, "
        sSql = sSql & " PslOdrNum DOUBLE NOT NULL, "
        sSql = sSql & " PslOdrCod VARCHAR(10) DEFAULT '', "
        ' Quantity, times and days are stored as strings defaulting to '0', so callers must
        ' convert them before doing arithmetic.
        sSql = sSql & " PslOdrQty VARCHAR(10) DEFAULT '0', "
        sSql = sSql & " PslOdrTms VARCHAR(5) DEFAULT '0', "
        sSql = sSql & " PslOdrDay VARCHAR(5) DEFAULT '0', "
        sSql = sSql & " PslSpcRem VARCHAR(200) DEFAULT '', "
        sSql = sSql & " PslChkDte VARCHAR(8) DEFAULT '', "
        sSql = sSql & " PslAcpDtm VARCHAR(12) DEFAULT '', "
        sSql = sSql & " PslGumCod VARCHAR(10) DEFAULT '', "
        sSql = sSql & " PslOcmNum VARCHAR(10) DEFAULT '', "
        sSql = sSql & " PslDelFlg VARCHAR(1) DEFAULT '', "
        sSql = sSql & " PslOcsOdrNum VARCHAR(4) DEFAULT '', "
        sSql = sSql & " PslTranFlg VARCHAR(1) DEFAULT '', "
        sSql = sSql & " PslTranDtm VARCHAR(14) DEFAULT '', "
        ' PslTranAuto is a DOUBLE that is NOT NULL with no default and no AUTO_INCREMENT, so every
        ' insert must supply it.
        sSql = sSql & " PslTranAuto DOUBLE NOT NULL, "
        ' Adding PslOdrNum to the acceptance date and exam number lets several order rows share
        ' one date and exam pair.
        sSql = sSql & " PRIMARY KEY ( PslAcpDte, PslExmNum, PslOdrNum )) "

        If WSREC.DBEtc = "4" Then

            _dbEngineService.AppendEngineQuery(sSql)

        End If

        DB_EXECUTE(myCon, sSql, DbName)

    End Sub

    ''' <summary>
    ''' Create-only routine; a listed table returns without changes.
    ''' </summary>
    Private Sub PrsInfCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim sSql As String = ""

        If _dataTable Is Nothing Then Return

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            Return
        End If

        sSql = " CREATE TABLE IF NOT EXISTS " & tbName & " ( "
        sSql = sSql & " PrsAcpDte VARCHAR(8) NOT NULL, "
        sSql = sSql & " PrsExmNum DOUBLE NOT NULL, "
        sSql = sSql & " PrsOcmNum VARCHAR(10) NOT NULL, "
        sSql = sSql & " PrsLabCod VARCHAR(10) NOT NULL, "
        sSql = sSql & " PrsLabSubCod VARCHAR(8) NOT NULL, "
        ' PrsMzhMnt is nullable TEXT, while every other non-key column defaults to an empty
        ' string.
        sSql = sSql & " PrsMzhMnt TEXT, "
        sSql = sSql & " PrsAcpCod VARCHAR(10) DEFAULT '', "
        sSql = sSql & " PrsAcpNum VARCHAR(10) DEFAULT '', "
        sSql = sSql & " PrsSpmCod VARCHAR(10) DEFAULT '', "
        sSql = sSql & " PrsChkDte VARCHAR(8) DEFAULT '', "
        sSql = sSql & " PrsTranFlg VARCHAR(1) DEFAULT '', "
        sSql = sSql & " PrsTranDtm VARCHAR(14) DEFAULT '', "
        ' The five-column key allows one result row per lab code and sub-code within each exam on
        ' a given date under one PrsOcmNum.
        sSql = sSql & " PRIMARY KEY ( PrsAcpDte, PrsExmNum, PrsOcmNum, PrsLabCod, PrsLabSubCod )) "


        If WSREC.DBEtc = "4" Then

            _dbEngineService.AppendEngineQuery(sSql)

        End If

        DB_EXECUTE(myCon, sSql, DbName)

    End Sub

End Class
