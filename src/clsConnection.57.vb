' Creates MySQL tables on demand, and for the two card tables also adds or widens columns in
' place. Each method takes an open connection plus a database and table name and first checks the
' in-memory table list _dataTable. It returns early when that list is missing or already has a row
' for the pair, then concatenates a CREATE TABLE IF NOT EXISTS statement. When WSREC.DBEtc equals
' "4" the statement is also handed to _dbEngineService.AppendEngineQuery, and in every case
' DB_EXECUTE then runs it on the connection. The two card methods instead probe an already-listed
' table with FieldExist or FieldTypeExist, issue ALTER TABLE statements, and stop.
Imports MySql.Data.MySqlClient

Partial Public Class clsConnection

    ''' <summary>
    ''' Builds the chart-form table. Unlike its siblings, it does not write its leading columns or
    ''' its primary key itself; both come from a Logs object whose behaviour depends on whether
    ''' DbName is the log database.
    ''' </summary>
    Public Sub EMRChartFormsCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        ' The match ignores case through ToLower: "EMRLog" gives True and "emrlog2" gives False. A
        ' Nothing DbName makes the left side Nothing, which VB string comparison treats as empty,
        ' so the result is False.
        Dim isLogDb As Boolean = DbName?.ToLower() = "emrlog"
        'Log 테이블인경우
        Dim strSql As String = ""

        ' With no table list there is nothing to check against, so the method sends no SQL at all;
        ' the same guard opens every method in this class.
        If _dataTable Is Nothing Then Exit Sub
        ' The filter matches rows whose database column equals DbName and whose table-name column
        ' equals tbName. For DbName "emr" and tbName "chartform" it reads 데이터베이스 = 'emr' AND 테이블명
        ' = 'chartform'. Any match means the table is already known, so no SQL is sent.
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length <> 0 Then Exit Sub

        ' Logs gets the column prefix "ecf" and the log flag. Its GetField_NonText and GetPrimary
        ' fragments are spliced into the column list below, so each must fit a comma-separated
        ' list: the first is followed directly by ecf_saup and the second by the INDEX clause.
        Dim log As New Logs("ecf", isLogDb)

        ' The table is written as DbName.tbName, so it is created in the named database whatever
        ' the connection's default database is; for "emr" and "chartform" this gives
        ' emr.chartform.
        strSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        strSql += log.GetField_NonText
        strSql += " ecf_saup VARCHAR(2) NOT NULL, "
        strSql += " ecf_weibgu VARCHAR(1) NOT NULL, "
        strSql += " ecf_chart VARCHAR(8) NOT NULL, "
        strSql += " ecf_yuhyung VARCHAR(2) NOT NULL, "
        strSql += " ecf_jinchal VARCHAR(2) NOT NULL, "
        strSql += " ecf_ymd VARCHAR(8) NOT NULL, "
        strSql += " ecf_mrfcode VARCHAR(10) NOT NULL, "
        strSql += " ecf_mrfname VARCHAR(100) DEFAULT '', "
        strSql += " ecf_mrflclass VARCHAR(60) DEFAULT '', "
        strSql += " ecf_mrfmclass VARCHAR(60) DEFAULT '', "
        strSql += " ecf_mrfsclass VARCHAR(60) DEFAULT '', "
        strSql += " ecf_suname VARCHAR(50) DEFAULT '', "
        strSql += " ecf_sex VARCHAR(1) DEFAULT '', "
        strSql += " ecf_nai VARCHAR(3) DEFAULT '', "
        strSql += " ecf_ibymd VARCHAR(10) DEFAULT '', "
        strSql += " ecf_bscode VARCHAR(9) DEFAULT '', "
        strSql += " ecf_username VARCHAR(20) DEFAULT '', "
        strSql += " ecf_insertdate VARCHAR(14) DEFAULT '', "
        ' The two BLOB signature columns carry no DEFAULT, so rows inserted without them hold NULL
        ' there, while the VARCHAR columns fall back to an empty string.
        strSql += " ecf_usersign BlOB, "
        strSql += " ecf_updateuser VARCHAR(20) DEFAULT '', "
        strSql += " ecf_updatedate VARCHAR(14) DEFAULT '', "
        strSql += " ecf_updatesign BlOB, "
        strSql += " ecf_esign VARCHAR(100) DEFAULT '', "
        strSql += " ecf_esignkey VARCHAR(255) DEFAULT '', "
        strSql += " ecf_esignpath VARCHAR(255) DEFAULT '', "
        strSql += " ecf_signdate VARCHAR(14) DEFAULT '', "
        strSql += " ecf_etc1 VARCHAR(255) DEFAULT '', "
        strSql += " ecf_etc2 VARCHAR(255) DEFAULT '', "
        strSql += " ecf_etc3 VARCHAR(255) DEFAULT '', "
        strSql += " ecf_etc4 VARCHAR(255) DEFAULT '', "
        strSql += " ecf_etc5 VARCHAR(255) DEFAULT '', "
        ' No PRIMARY KEY clause appears anywhere else in this statement, so whatever key the table
        ' gets comes from this fragment.
        strSql += log.GetPrimary
        ' The index lists the seven NOT NULL columns from ecf_saup to ecf_mrfcode in that order,
        ' so only queries that filter on a leading run of them can use it. The double closing
        ' parenthesis ends both the index list and the column list.
        strSql += " INDEX mcfindex ( ecf_saup, ecf_weibgu, ecf_chart, ecf_yuhyung, ecf_jinchal, ecf_ymd, ecf_mrfcode )) "

        ' The statement is also passed to AppendEngineQuery only when DBEtc is exactly the string
        ' "4". It is still executed on myCon right after, whatever DBEtc holds.
        If Me.WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(strSql)
        End If

        ' DB_EXECUTE receives DbName alongside the statement, even though the SQL already names
        ' the database.
        Me.DB_EXECUTE(myCon, strSql, DbName)
    End Sub

    ''' <summary>
    ''' Builds the scan table, which keys each row by an auto-increment number. ecs_dup separates
    ''' several rows that share the same ecs_saup, ecs_weibgu, ecs_chart, ecs_ymd and ecs_mrfcode
    ''' values.
    ''' </summary>
    Public Sub EMRChartScanCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim strSql As String = ""
        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length <> 0 Then Exit Sub

        strSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        ' MySQL requires an AUTO_INCREMENT column to be indexed; the PRIMARY KEY clause on
        ' ecs_auto below provides that.
        strSql += " ecs_auto BIGINT NOT NULL AUTO_INCREMENT, "
        strSql += " ecs_saup VARCHAR(2) NOT NULL, "
        strSql += " ecs_weibgu VARCHAR(1) NOT NULL, "
        strSql += " ecs_chart VARCHAR(8) NOT NULL, "
        strSql += " ecs_ymd VARCHAR(8) NOT NULL, "
        strSql += " ecs_mrfcode VARCHAR(10) NOT NULL, "
        strSql += " ecs_dup INTEGER NOT NULL, "
        strSql += " ecs_mrfname VARCHAR(100) DEFAULT '', "
        strSql += " ecs_savedate VARCHAR(14) DEFAULT '', "
        strSql += " ecs_esign VARCHAR(100) DEFAULT '', "
        strSql += " ecs_esignkey VARCHAR(255) DEFAULT '', "
        strSql += " ecs_esignpath VARCHAR(255) DEFAULT '', "
        strSql += " ecs_signdate VARCHAR(14) DEFAULT '', "
        strSql += " ecs_username VARCHAR(20) DEFAULT '', "
        strSql += " ecs_usersign BlOB, "
        strSql += " ecs_imagepath VARCHAR(255) DEFAULT '', "
        ' A MEDIUMBLOB holds up to 16 MB. ecs_imagepath sits beside it as a separate text column,
        ' so the table can carry the image bytes, a path, or both.
        strSql += " ecs_image MEDIUMBLOB, "
        strSql += " ecs_etc1 VARCHAR(255) DEFAULT '', "
        strSql += " ecs_etc2 VARCHAR(255) DEFAULT '', "
        strSql += " ecs_etc3 VARCHAR(255) DEFAULT '', "
        strSql += " ecs_etc4 VARCHAR(255) DEFAULT '', "
        strSql += " ecs_etc5 VARCHAR(255) DEFAULT '', "
        strSql += " PRIMARY KEY ( ecs_auto ), "
        ' The key is the surrogate ecs_auto and this index is not unique, so two rows may share
        ' all six indexed values.
        strSql += " INDEX mcfindex ( ecs_saup, ecs_weibgu, ecs_chart, ecs_ymd, ecs_mrfcode, ecs_dup )) "

        If Me.WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(strSql)
        End If

        Me.DB_EXECUTE(myCon, strSql, DbName)
    End Sub

    ''' <summary>
    ''' Builds the order table, which has a surrogate auto-increment key and a composite lookup
    ''' index.
    ''' </summary>
    Public Sub EMROrderCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim strSql As String = ""

        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length <> 0 Then Exit Sub

        strSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        strSql += " eo_auto BIGINT NOT NULL AUTO_INCREMENT, "
        ' eo_gubun is fixed-width CHAR(2), unlike the VARCHAR code columns, and it leads the index
        ' below.
        strSql += " eo_gubun CHAR(2) NOT NULL, "
        strSql += " eo_saup VARCHAR(2) NOT NULL, "
        strSql += " eo_weibgu VARCHAR(1) NOT NULL, "
        strSql += " eo_chart VARCHAR(8) NOT NULL, "
        strSql += " eo_yuhyung VARCHAR(2) NOT NULL, "
        strSql += " eo_jinchal VARCHAR(2) NOT NULL, "
        strSql += " eo_ymd VARCHAR(8) NOT NULL, "
        strSql += " eo_dup INTEGER NOT NULL, "
        strSql += " eo_time VARCHAR(6) DEFAULT '', "
        ' eo_progress and eo_rtf are TEXT columns with no default, each limited to 64 KB, so
        ' inserts that omit them store NULL.
        strSql += " eo_progress TEXT, "
        strSql += " eo_rtf TEXT, "
        strSql += " eo_image MEDIUMBLOB, "
        strSql += " eo_username VARCHAR(20) DEFAULT '', "
        strSql += " eo_insertdate VARCHAR(14) DEFAULT '', "
        strSql += " eo_updatedate VARCHAR(14) DEFAULT '', "
        strSql += " eo_etc1 VARCHAR(255) DEFAULT '', "
        strSql += " eo_etc2 VARCHAR(255) DEFAULT '', "
        strSql += " eo_etc3 VARCHAR(255) DEFAULT '', "
        strSql += " eo_etc4 VARCHAR(255) DEFAULT '', "
        strSql += " eo_etc5 VARCHAR(255) DEFAULT '', "
        strSql += " PRIMARY KEY ( eo_auto ), "
        ' eo_gubun comes first in this index, so a query that does not filter on eo_gubun cannot
        ' use it. A query fixing eo_gubun and eo_saup can.
        strSql += " INDEX progindex ( eo_gubun, eo_saup, eo_weibgu, eo_chart, eo_yuhyung, eo_jinchal, eo_ymd, eo_dup )) "

        If Me.WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(strSql)
        End If

        Me.DB_EXECUTE(myCon, strSql, DbName)
    End Sub

    ''' <summary>
    ''' Builds the form-content table, whose columns and key differ between the log database and any
    ''' other database.
    ''' </summary>
    Public Sub EMRFormTableCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim isLogDb As Boolean = DbName?.ToLower() = "emrlog"
        Dim strSql As String = ""

        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length <> 0 Then Exit Sub

        strSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        ' For the log database six bookkeeping columns are placed first, and emrf_logdatetime
        ' fills itself with the insert time through CURRENT_TIMESTAMP. The literal spans several
        ' source lines, so its line breaks end up in the SQL, where MySQL treats them as
        ' whitespace.
        If isLogDb Then
            strSql += "emrf_logauto BIGINT NOT NULL AUTO_INCREMENT,
                emrf_logdatetime DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP,
                emrf_loggubun VARCHAR(1) NOT NULL,
                emrf_loguser VARCHAR(20) NOT NULL,
                emrf_logcomputer VARCHAR(30) NOT NULL,
                emrf_logsign VARCHAR(20) NOT NULL DEFAULT '',"

        Else
        End If

        ' In the non-log table emrf_ecfauto and emrf_dup together form the primary key, so each
        ' pair can be stored only once.
        strSql += " emrf_ecfauto BIGINT NOT NULL, "
        strSql += " emrf_dup INTEGER NOT NULL, "
        strSql += " emrf_saup VARCHAR(2) NOT NULL, "
        strSql += " emrf_chart VARCHAR(8) NOT NULL, "
        strSql += " emrf_ymd VARCHAR(8) NOT NULL, "
        strSql += " emrf_status VARCHAR(1) DEFAULT '0', "
        ' emrf_image and emrf_file are LONGBLOB (up to 4 GB each), larger than the MEDIUMBLOB used
        ' for emrf_sign and in the other tables here.
        strSql += " emrf_image LONGBLOB, "
        strSql += " emrf_file LONGBLOB, "
        strSql += " emrf_html TEXT, "
        strSql += " emrf_xml TEXT, "
        strSql += " emrf_username VARCHAR(20) DEFAULT '', "
        strSql += " emrf_sign MEDIUMBLOB, "
        strSql += " emrf_insertdate VARCHAR(14) DEFAULT '', "
        strSql += " emrf_updatedate VARCHAR(14) DEFAULT '', "
        strSql += " emrf_etc1 VARCHAR(255) DEFAULT '', "
        strSql += " emrf_etc2 VARCHAR(255) DEFAULT '', "
        strSql += " emrf_etc3 VARCHAR(255) DEFAULT '', "
        strSql += " emrf_etc4 VARCHAR(255) DEFAULT '', "
        strSql += " emrf_etc5 VARCHAR(255) DEFAULT '', "

        ' In the log database the key moves to emrf_logauto, which also gives that AUTO_INCREMENT
        ' column the index MySQL requires. The same emrf_ecfauto and emrf_dup pair may then appear
        ' in many rows.
        If isLogDb Then
            strSql += " PRIMARY KEY ( emrf_logauto ), "
        Else
            strSql += " PRIMARY KEY ( emrf_ecfauto, emrf_dup ), "
        End If
        strSql += " INDEX progindex ( emrf_saup, emrf_chart, emrf_ymd ), "
        ' MAX_ROWS comes after the closing parenthesis, so it is a table option (a sizing hint to
        ' MySQL), not a column setting. emrfindex serves queries by emrf_ymd, optionally narrowed
        ' by emrf_etc1.
        strSql += " INDEX emrfindex ( emrf_ymd, emrf_etc1 )) MAX_ROWS=999999999 "

        If Me.WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(strSql)
        End If

        Me.DB_EXECUTE(myCon, strSql, DbName)
    End Sub

    ''' <summary>
    ''' Builds the image table, keyed by an auto-increment number and indexed by chart, date and
    ''' duplicate counter.
    ''' </summary>
    Public Sub EMRImageCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim strSql As String = ""
        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length <> 0 Then Exit Sub

        strSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        strSql += " ei_auto BIGINT NOT NULL AUTO_INCREMENT, "
        strSql += " ei_chart VARCHAR(8) NOT NULL, "
        strSql += " ei_ymd VARCHAR(8) NOT NULL, "
        strSql += " ei_dup INTEGER NOT NULL, "
        strSql += " ei_image MEDIUMBLOB, "
        strSql += " ei_username VARCHAR(20) DEFAULT '', "
        strSql += " ei_insertdate VARCHAR(14) DEFAULT '', "
        strSql += " ei_updateuser VARCHAR(20) DEFAULT '', "
        strSql += " ei_updatedate VARCHAR(14) DEFAULT '', "
        strSql += " ei_etc1 VARCHAR(255) DEFAULT '', "
        strSql += " ei_etc2 VARCHAR(255) DEFAULT '', "
        strSql += " ei_etc3 VARCHAR(255) DEFAULT '', "
        strSql += " ei_etc4 VARCHAR(255) DEFAULT '', "
        strSql += " ei_etc5 VARCHAR(255) DEFAULT '', "
        strSql += " PRIMARY KEY ( ei_auto ), "
        ' This table reuses the index name mcfindex from the tables above; MySQL only requires
        ' index names to be unique within one table.
        strSql += " INDEX mcfindex ( ei_chart, ei_ymd, ei_dup )) "

        If Me.WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(strSql)
        End If

        Me.DB_EXECUTE(myCon, strSql, DbName)
    End Sub

    ''' <summary>
    ''' Builds the exam table. It declares no primary key and no index, so duplicate
    ''' PLACER_ORDER_NUMBER values are accepted and lookups by order number have no index to use.
    ''' </summary>
    Public Sub T_HL_EXAMCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim strSql As String = ""

        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length <> 0 Then Exit Sub

        strSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        strSql += " PLACER_ORDER_NUMBER VARCHAR(75) NOT NULL, "
        strSql += " SEND_APP VARCHAR(50) DEFAULT '', "
        strSql += " SEND_FAC VARCHAR(50) DEFAULT '', "
        strSql += " PATIENT_ID VARCHAR(50) DEFAULT '', "
        strSql += " PATIENT_NAME VARCHAR(50) DEFAULT '', "
        strSql += " BIRTHDAY VARCHAR(8) DEFAULT '', "
        strSql += " SEX VARCHAR(1) DEFAULT '', "
        strSql += " PATIENT_CLASS VARCHAR(1) DEFAULT '', "
        strSql += " DOCTOR_ID VARCHAR(50) DEFAULT '', "
        strSql += " DOCTOR_name VARCHAR(50) DEFAULT '', "
        strSql += " ORDER_STAT VARCHAR(2) DEFAULT '', "
        strSql += " ORDER_TIME VARCHAR(14) DEFAULT '', "
        strSql += " ORDER_CODE VARCHAR(50) DEFAULT '', "
        strSql += " ORDER_KOR_DESC VARCHAR(100) DEFAULT '', "
        strSql += " ORDER_ENG_DESC VARCHAR(100) DEFAULT '', "
        strSql += " MODALITY VARCHAR(10) DEFAULT '', "
        ' REC_DATE is a real DATETIME with no default and is NULL unless supplied, unlike the
        ' VARCHAR(14) timestamp strings used elsewhere.
        strSql += " REC_DATE DATETIME, "
        strSql += " REC_STAT VARCHAR(1) DEFAULT '' ) "

        If Me.WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(strSql)
        End If

        Me.DB_EXECUTE(myCon, strSql, DbName)
    End Sub

    ''' <summary>
    ''' Builds the report table. It repeats the exam table's PLACER_ORDER_NUMBER, REC_DATE and
    ''' REC_STAT definitions, again with no key or index.
    ''' </summary>
    Public Sub T_HL_REPORTCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim strSql As String = ""

        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length <> 0 Then Exit Sub

        strSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        strSql += " PLACER_ORDER_NUMBER VARCHAR(75) NOT NULL, "
        strSql += " REPORT_STRING TEXT, "
        strSql += " REC_DATE DATETIME, "
        strSql += " REC_STAT VARCHAR(1) DEFAULT '' ) "

        If Me.WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(strSql)
        End If

        Me.DB_EXECUTE(myCon, strSql, DbName)
    End Sub

    ''' <summary>
    ''' Creates the card table, or upgrades its columns when the table is already listed.
    ''' </summary>
    Private Sub CardCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim strSql As String = ""

        If _dataTable Is Nothing Then Exit Sub

        ' For an already-listed table the method runs three separate column checks, each issuing
        ' its own ALTER, and then exits, so the CREATE below is never reached for a known table.
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length <> 0 Then
            ' ca_accttype alone stands for the whole batch of sixteen added columns: if it is
            ' missing all sixteen are added in one ALTER, and if it exists none is. The same
            ' statement widens ca_resmsg to 255, wider than the 200 a fresh table gets.
            If Not Me.FieldExist(DbName, tbName, "ca_accttype") Then
                strSql = " ALTER TABLE " & DbName & "." & tbName & " "
                strSql += " MODIFY ca_resmsg VARCHAR(255) DEFAULT '',  "
                strSql += " ADD ca_accttype VARCHAR(1) DEFAULT '', "
                strSql += " ADD ca_smcode VARCHAR(2) DEFAULT '', "
                strSql += " ADD ca_custid VARCHAR(2) DEFAULT '', "
                strSql += " ADD ca_draft VARCHAR(1) DEFAULT '', "
                strSql += " ADD ca_tax VARCHAR(10) DEFAULT '', "
                strSql += " ADD ca_servfee VARCHAR(10) DEFAULT '', "
                strSql += " ADD ca_track21 VARCHAR(39) DEFAULT '', "
                strSql += " ADD ca_track22 VARCHAR(39) DEFAULT '', "
                strSql += " ADD ca_cardinfo VARCHAR(24) DEFAULT '', "
                strSql += " ADD ca_msg1 VARCHAR(50) DEFAULT '', "
                strSql += " ADD ca_customname VARCHAR(20) DEFAULT '', "
                strSql += " ADD ca_msg2 VARCHAR(50) DEFAULT '', "
                ' ca_trackdata is added here at 40 characters. The third check below then widens
                ' it to 128, which works because this step runs earlier in the same call.
                strSql += " ADD ca_trackdata VARCHAR(40) DEFAULT '', "
                strSql += " ADD ca_gift VARCHAR(40) DEFAULT '',  "
                strSql += " ADD ca_junmun VARCHAR(3) DEFAULT '', "
                strSql += " ADD ca_sugi VARCHAR(1) DEFAULT '' "
                Me.DB_EXECUTE(myCon, strSql, DbName)
            End If

            If Not Me.FieldExist(DbName, tbName, "ca_enctype") Then
                ' This ALTER names only tbName, without the DbName prefix used above, so MySQL
                ' resolves it against the connection's current default database.
                strSql = " ALTER TABLE " & tbName & " "
                strSql += " ADD ca_enctype VARCHAR(1) DEFAULT 'Y' "
                Me.DB_EXECUTE(myCon, strSql, DbName)

            End If

            ' When ca_cardno is not found with the type "VARCHAR(128)", one statement sets
            ' ca_cardno, ca_endterm and ca_trackdata all to 128 characters with empty defaults.
            ' Like the one before it, this statement has no database prefix.
            If Not Me.FieldTypeExist(DbName, tbName, "ca_cardno", "VARCHAR(128)") Then
                strSql = String.Format("ALTER TABLE {0}
                                    MODIFY ca_cardno VARCHAR(128) DEFAULT '', 
                                    MODIFY ca_endterm VARCHAR(128) DEFAULT '', 
                                    MODIFY ca_trackdata VARCHAR(128) DEFAULT '' ", tbName)
                ' None of the upgrade statements goes to AppendEngineQuery; only the CREATE path
                ' below reaches it.
                Me.DB_EXECUTE(myCon, strSql, DbName)
            End If

            Exit Sub
        End If

        ' A fresh table already has every column the upgrade path adds, with ca_cardno, ca_endterm
        ' and ca_trackdata at 128 and ca_enctype defaulting to 'Y'.
        strSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "

        strSql += " ca_ymd VARCHAR(8) NOT NULL, "
        strSql += " ca_number DOUBLE NOT NULL, "
        strSql += " ca_cancel VARCHAR(1) NOT NULL, "
        strSql += " ca_sunapgu VARCHAR(1) NOT NULL, "
        strSql += " ca_saup VARCHAR(2), "
        strSql += " ca_weibgu VARCHAR(2), "
        strSql += " ca_chart VARCHAR(8) NOT NULL, "
        strSql += " ca_yuhyung VARCHAR(2), "
        strSql += " ca_jinchal VARCHAR(2), "
        strSql += " ca_suname VARCHAR(50), "
        strSql += " ca_amount DOUBLE, "
        strSql += " ca_authdate VARCHAR(14), "
        strSql += " ca_authnum VARCHAR(15) NOT NULL, "
        strSql += " ca_vat DOUBLE, "
        strSql += " ca_svckumak DOUBLE, "
        strSql += " ca_cardno VARCHAR(128), "
        strSql += " ca_endterm VARCHAR(128), "
        strSql += " ca_halbu VARCHAR(2), "
        strSql += " ca_membernum VARCHAR(20), "
        strSql += " ca_ddcflag VARCHAR(1), "
        strSql += " ca_ddcnumber VARCHAR(10), "

        strSql += " ca_resmsg VARCHAR(200), "

        strSql += " ca_cardnm VARCHAR(40), "
        strSql += " ca_balgub VARCHAR(2), "
        strSql += " ca_balgubmyung VARCHAR(8), "
        strSql += " ca_meaib VARCHAR(2), "
        strSql += " ca_meaibmyung VARCHAR(8), "
        strSql += " ca_notice VARCHAR(20), "
        strSql += " ca_ocbrescode VARCHAR(4), "
        strSql += " ca_boradmsg VARCHAR(120), "
        strSql += " ca_prevauthnum VARCHAR(15), "
        strSql += " ca_prevokymd VARCHAR(14), "
        strSql += " ca_username VARCHAR(20), "
        strSql += " ca_etc1 VARCHAR(20), "
        strSql += " ca_etc2 VARCHAR(20), "
        strSql += " ca_etc3 VARCHAR(20), "
        strSql += " ca_etc4 VARCHAR(20), "
        strSql += " ca_etc5 VARCHAR(20), "
        strSql += " ca_accttype VARCHAR(1) DEFAULT '', "
        strSql += " ca_smcode VARCHAR(2) DEFAULT '', "
        strSql += " ca_custid VARCHAR(2) DEFAULT '', "
        strSql += " ca_draft VARCHAR(1) DEFAULT '', "
        strSql += " ca_tax VARCHAR(10) DEFAULT '', "
        strSql += " ca_servfee VARCHAR(10) DEFAULT '', "
        strSql += " ca_track21 VARCHAR(39) DEFAULT '', "
        strSql += " ca_track22 VARCHAR(39) DEFAULT '', "
        strSql += " ca_cardinfo VARCHAR(24) DEFAULT '', "
        strSql += " ca_msg1 VARCHAR(50) DEFAULT '', "
        strSql += " ca_customname VARCHAR(20) DEFAULT '', "
        strSql += " ca_msg2 VARCHAR(50) DEFAULT '', "
        strSql += " ca_trackdata VARCHAR(128) DEFAULT '' , "
        strSql += " ca_gift VARCHAR(40) DEFAULT '',   "
        strSql += " ca_junmun VARCHAR(3) DEFAULT '', "
        strSql += " ca_sugi VARCHAR(1) DEFAULT '', "
        strSql += " ca_enctype VARCHAR(1) DEFAULT 'Y', "
        ' A row is identified by five columns together. A second row equal in all five is rejected
        ' as a duplicate key, but one that differs only in ca_cancel, say 'Y' against 'N', is
        ' accepted.
        strSql += " PRIMARY KEY ( ca_ymd , ca_number, ca_cancel, ca_sunapgu, ca_authnum ), "
        ' SnIndex starts from the ca_saup through ca_jinchal columns and ends with ca_number and
        ' ca_authnum, so lookups by those visit columns avoid a full scan.
        strSql += " INDEX SnIndex (ca_saup, ca_weibgu, ca_chart, ca_yuhyung, ca_jinchal, ca_number, ca_authnum ))  "

        If Me.WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(strSql)
        End If

        Me.DB_EXECUTE(myCon, strSql, DbName)
    End Sub

    ''' <summary>
    ''' Creates the card-log table, or for an already-listed table brings its card columns up to the
    ''' log widths.
    ''' </summary>
    Private Sub CardLogCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim strSql As String = ""

        If _dataTable Is Nothing Then Exit Sub

        ' The only upgrade check is for ca_enctype. If it is missing, one ALTER adds it with
        ' default 'Y' and sets ca_cardno, ca_endterm and ca_trackdata to 96, 48 and 96. If it is
        ' present nothing changes, whatever those widths currently are.
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length <> 0 Then
            If Not Me.FieldExist(DbName, tbName, "ca_enctype") Then
                ' As in the card table's later ALTERs, the table is named without its database, so
                ' the connection's default database decides where it is found.
                strSql = " ALTER TABLE " & tbName & " "
                strSql += " ADD ca_enctype VARCHAR(1) DEFAULT 'Y', "
                strSql += " MODIFY ca_cardno VARCHAR(96) DEFAULT '', "
                strSql += " MODIFY ca_endterm VARCHAR(48) DEFAULT '', "
                strSql += " MODIFY ca_trackdata VARCHAR(96) DEFAULT '' "
                Me.DB_EXECUTE(myCon, strSql, DbName)
            End If

            Exit Sub
        End If

        strSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "

        ' ca_van is NOT NULL but not part of the primary key below, so two rows that differ only
        ' in ca_van collide.
        strSql += " ca_van VARCHAR(2) NOT NULL, "
        strSql += " ca_ymd VARCHAR(8) NOT NULL, "
        strSql += " ca_number DOUBLE NOT NULL, "
        strSql += " ca_cancel VARCHAR(1) NOT NULL, "
        strSql += " ca_sunapgu VARCHAR(1) NOT NULL, "
        strSql += " ca_saup VARCHAR(2), "
        strSql += " ca_weibgu VARCHAR(2), "
        strSql += " ca_chart VARCHAR(8) NOT NULL, "
        strSql += " ca_yuhyung VARCHAR(2), "
        strSql += " ca_jinchal VARCHAR(2), "
        strSql += " ca_suname VARCHAR(50), "
        strSql += " ca_amount DOUBLE, "
        strSql += " ca_authdate VARCHAR(14), "
        strSql += " ca_authnum VARCHAR(15) NOT NULL, "
        strSql += " ca_vat DOUBLE, "
        strSql += " ca_svckumak DOUBLE, "
        ' Fresh log tables get the widths 96, 48 and 96 for cardno, endterm and trackdata.
        strSql += " ca_cardno VARCHAR(96), "
        strSql += " ca_endterm VARCHAR(48), "
        strSql += " ca_halbu VARCHAR(2), "
        strSql += " ca_membernum VARCHAR(20), "
        strSql += " ca_ddcflag VARCHAR(1), "
        strSql += " ca_ddcnumber VARCHAR(10), "
        ' ca_resmsg is 40 characters here, narrower than the 200 of a fresh card table, so a
        ' longer message that fits there may not fit here.
        strSql += " ca_resmsg VARCHAR(40), "
        strSql += " ca_cardnm VARCHAR(40), "
        strSql += " ca_balgub VARCHAR(2), "
        strSql += " ca_balgubmyung VARCHAR(8), "
        strSql += " ca_meaib VARCHAR(2), "
        strSql += " ca_meaibmyung VARCHAR(8), "
        strSql += " ca_notice VARCHAR(20), "
        strSql += " ca_ocbrescode VARCHAR(4), "
        strSql += " ca_boradmsg VARCHAR(120), "
        strSql += " ca_prevauthnum VARCHAR(15), "
        strSql += " ca_prevokymd VARCHAR(14), "
        strSql += " ca_username VARCHAR(20), "
        strSql += " ca_etc1 VARCHAR(20), "
        strSql += " ca_etc2 VARCHAR(20), "
        strSql += " ca_etc3 VARCHAR(20), "
        strSql += " ca_etc4 VARCHAR(20), "
        strSql += " ca_etc5 VARCHAR(20), "
        strSql += " ca_accttype VARCHAR(1) DEFAULT '', "
        strSql += " ca_smcode VARCHAR(2) DEFAULT '', "
        strSql += " ca_custid VARCHAR(2) DEFAULT '', "
        strSql += " ca_draft VARCHAR(1) DEFAULT '', "
        strSql += " ca_tax VARCHAR(10) DEFAULT '', "
        strSql += " ca_servfee VARCHAR(10) DEFAULT '', "
        strSql += " ca_track21 VARCHAR(39) DEFAULT '', "
        strSql += " ca_track22 VARCHAR(39) DEFAULT '', "
        strSql += " ca_cardinfo VARCHAR(24) DEFAULT '', "
        strSql += " ca_msg1 VARCHAR(50) DEFAULT '', "
        strSql += " ca_customname VARCHAR(20) DEFAULT '', "
        strSql += " ca_msg2 VARCHAR(50) DEFAULT '', "
        strSql += " ca_junmun VARCHAR(3) DEFAULT '', "
        strSql += " ca_trackdata VARCHAR(96) DEFAULT '', "
        strSql += " ca_gift VARCHAR(40) DEFAULT '',  "
        ' ca_sysdate and ca_comname exist only in the log table; both default to an empty string.
        strSql += " ca_sysdate VARCHAR(14) DEFAULT '', "
        strSql += " ca_comname VARCHAR(50) DEFAULT '', "
        strSql += " ca_enctype VARCHAR(1) DEFAULT 'Y', "

        ' The key is the same five columns as in the card table, so at most one log row can hold
        ' each such combination.
        strSql += " PRIMARY KEY ( ca_ymd , ca_number, ca_cancel, ca_sunapgu, ca_authnum ), "
        strSql += " INDEX SnIndex (ca_saup, ca_weibgu, ca_chart, ca_yuhyung, ca_jinchal, ca_number, ca_authnum ))  "

        If Me.WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(strSql)
        End If

        Me.DB_EXECUTE(myCon, strSql, DbName)
    End Sub

    ''' <summary>
    ''' Creates a table whose rows combine person details with an entry identified by vcncode, vdate
    ''' and vkind. No upgrade step runs for an already-listed table.
    ''' </summary>
    Private Sub IrinfoCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim strSql As String = ""
        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length <> 0 Then Exit Sub


        strSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        strSql += " Chart VARCHAR(8) NOT NULL, "
        strSql += " jDate VARCHAR(8) NOT NULL, "
        strSql += " Jinchal VARCHAR(2) NOT NULL, "
        strSql += " pperid VARCHAR(13) NOT NULL, "
        strSql += " pname VARCHAR(20) NOT NULL, "
        strSql += " babygubun VARCHAR(1) NOT NULL, "
        strSql += " hperid VARCHAR(13) , "
        strSql += " hname VARCHAR(20) , "
        strSql += " rela VARCHAR(10) , "
        strSql += " ptelno1 VARCHAR(4) , "
        strSql += " ptelno2 VARCHAR(4) , "
        strSql += " ptelno3 VARCHAR(4) , "
        strSql += " plno VARCHAR(6) , "
        strSql += " padd1 VARCHAR(100) , "
        strSql += " padd2 VARCHAR(50) , "
        strSql += " email VARCHAR(50) , "
        strSql += " write_gcode VARCHAR(8) , "
        strSql += " mphone1 VARCHAR(3) , "
        strSql += " mphone2 VARCHAR(4) , "
        strSql += " mphone3 VARCHAR(4) , "
        strSql += " hospi_name VARCHAR(50) , "
        strSql += " birthday VARCHAR(8) , "
        strSql += " last_update VARCHAR(8) , "
        strSql += " pinfousedyon VARCHAR(1) , "
        strSql += " aname VARCHAR(20) , "
        strSql += " doctor_name VARCHAR(50) , "
        strSql += " vcncode VARCHAR(4) NOT NULL, "
        strSql += " vdate VARCHAR(8) NOT NULL, "
        strSql += " vkind VARCHAR(20) NOT NULL, "
        strSql += " vacode VARCHAR(3) , "
        strSql += " vendorcode VARCHAR(8) , "
        strSql += " lotno VARCHAR(30) , "
        strSql += " lopperid VARCHAR(8) , "
        strSql += " amethod VARCHAR(20) , "
        strSql += " apart VARCHAR(20) , "
        ' volumn is a single-precision FLOAT, so stored amounts are approximate; p_age and p_month
        ' are nullable integers.
        strSql += " volumn FlOAT , "
        strSql += " p_age INT , "
        strSql += " p_month INT , "
        strSql += " billyon VARCHAR(1) , "
        strSql += " vaname VARCHAR(50) , "
        strSql += " vendorname VARCHAR(50) , "
        strSql += " unit VARCHAR(50) , "
        strSql += " sendyon VARCHAR(1) , "
        strSql += " revcnyon VARCHAR(1) , "
        ' The prev_ columns repeat the widths of pperid, babygubun and hperid (13, 1 and 13), so
        ' the former values always fit.
        strSql += " prev_pperid VARCHAR(13), "
        strSql += " prev_babygubun VARCHAR(1), "
        strSql += " prev_hperid VARCHAR(13) , "
        strSql += " Gubun VARCHAR(1), "
        strSql += " IUD_ymd VARCHAR(14), "
        strSql += " IUD_user VARCHAR(255), "
        strSql += " etc1 VARCHAR(255) DEFAULT '', "
        strSql += " etc2 VARCHAR(255) DEFAULT '', "
        strSql += " etc3 VARCHAR(255) DEFAULT '', "
        ' etc4 and etc5 are INT columns defaulting to 0, unlike the VARCHAR etc columns in every
        ' other table here.
        strSql += " etc4 INT DEFAULT 0, "
        strSql += " etc5 INT DEFAULT 0, "
        ' The primary key spans eight columns, all declared NOT NULL above. Inserting a row whose
        ' eight values all match an existing row is rejected, while a change in any one of them,
        ' such as vdate, makes a new row.
        strSql += " PRIMARY KEY ( Chart, jDate, Jinchal, pperid, babygubun, vcncode, vdate, vkind ) )"

        If Me.WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(strSql)
        End If

        Me.DB_EXECUTE(myCon, strSql, DbName)
    End Sub

End Class
