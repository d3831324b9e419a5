' Each method makes sure one MySQL table exists with the expected columns, keys and indexes. It
' looks up DbName and tbName in the cached table list `_dataTable`. If there is no matching row,
' it runs a `CREATE TABLE IF NOT EXISTS` statement built by string concatenation. Otherwise it
' runs `ALTER` steps, each guarded by `FieldExist`, `IndexExist`, `PrimaryKeyExist` or
' `FieldTypeExist`, so that only missing columns, keys or indexes are added. Every statement goes
' through `DB_EXECUTE` with the caller's connection and DbName. When `WSREC.DBEtc` is "4", each
' `CREATE` statement is first passed to `_dbEngineService.AppendEngineQuery`. Within a method the
' upgrade steps are ordered, because later steps rely on columns that earlier steps add.
Imports MySql.Data.MySqlClient
Imports System.Windows.Forms
Imports CS = ConvenientLib.CommonService

Partial Public Class clsConnection

    ''' <summary>
    ''' Builds a table with a four-column primary key, so each combination of pi_saup,
    ''' pi_yoyangkiho, pi_jumin and pi_ymd can hold only one row. For a table that is already
    ''' listed, it walks an older layout forward one guarded step at a time, so calling it again on
    ''' an up-to-date table changes nothing.
    ''' </summary>
    Public Sub PIInformationCreate(myCon As MySqlConnection,
                                DbName As String, tbName As String)

        Dim SQL As String = ""
        ' Without the cached table list, the method returns before any statement is built or run.
        If _dataTable Is Nothing Then Exit Sub

        ' DbName and tbName are placed inside quotes in the `DataTable.Select` filter. Zero
        ' matching rows means the table is treated as absent and the `CREATE` branch runs. Any
        ' match sends control to the upgrade branch instead.
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL += " pi_saup VARCHAR(2) NOT NULL, "
            SQL += " pi_yoyangkiho VARCHAR(10) NOT NULL, "
            ' pi_jumin is 48 characters wide, the same width the pi_enctype upgrade step gives
            ' older tables.
            SQL += " pi_jumin VARCHAR(48) NOT NULL, "
            SQL += " pi_ymd VARCHAR(8) NOT NULL, "
            SQL += " pi_suname VARCHAR(50) NOT NULL, "
            SQL += " pi_relationship VARCHAR(20) NOT NULL, "
            SQL += " pi_username VARCHAR(50) NOT NULL, "
            SQL += " pi_indate VARCHAR(20) NOT NULL, "
            SQL += " pi_sign MEDIUMBLOB, "
            SQL += " pi_hospital VARCHAR(255) NOT NULL, "
            SQL += " pi_etc1 VARCHAR(255) NOT NULL, "
            SQL += " pi_etc2 VARCHAR(255) NOT NULL, "
            SQL += " pi_etc3 VARCHAR(20) NOT NULL, "
            SQL += " pi_etc4 VARCHAR(10) NOT NULL, "
            SQL += " pi_etc5 VARCHAR(255) NOT NULL, "
            SQL += " pi_chk1 CHAR(1) DEFAULT '', "
            SQL += " pi_chk2 CHAR(1) DEFAULT '', "
            SQL += " pi_form MEDIUMBLOB, "
            SQL += " pi_xml TEXT, "
            ' New rows get pi_enctype 'Y' unless the insert supplies a value; older tables receive
            ' the same default in the upgrade step.
            SQL += " pi_enctype VARCHAR(1) DEFAULT 'Y', "
            SQL += " pi_guardsign MEDIUMBLOB, "
            SQL += " pi_etc6 VARCHAR(255) NOT NULL, "
            SQL += " pi_etc7 VARCHAR(255) NOT NULL, "
            SQL += " pi_etc8 VARCHAR(255) NOT NULL, "
            SQL += " pi_etc9 VARCHAR(255) NOT NULL, "
            SQL += " pi_etc10 VARCHAR(255) NOT NULL, "
            SQL += " PRIMARY KEY ( pi_saup, pi_yoyangkiho, pi_jumin, pi_ymd ), "
            SQL += " INDEX piindex ( pi_yoyangkiho, pi_jumin, pi_ymd,  pi_chk1 ), "
            ' `MAX_ROWS` is a MySQL table option. The column list closes here, so everything
            ' appended afterwards is a table option rather than a column.
            SQL += " INDEX piindex2 ( pi_etc3, pi_etc4 )) MAX_ROWS=999999999 "
            ' `AppendEngineQuery` is called while SQL still ends at the table options, before the
            ' `COMMENT` clause is appended.
            If WSREC.DBEtc = "4" Then
                Call _dbEngineService.AppendEngineQuery(SQL)
            End If
            ' The table comment is added last, after the engine step.
            SQL += " COMMENT = '개인정보수집동의' "
            Call DB_EXECUTE(myCon, SQL, DbName)
        Else
            '키값 변경 
            If FieldExist(DbName, tbName, "pi_yoyangkiho") = False Then
                ' A missing pi_yoyangkiho marks the oldest layout. The key is dropped and rebuilt
                ' in the same statement so the new NOT NULL column becomes part of it. This key
                ' has only three columns; the four-column key check further down replaces it
                ' during the same call.
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                SQL += " DROP PRIMARY KEY,"
                SQL += " ADD pi_yoyangkiho VARCHAR(10) NOT NULL AFTER pi_saup, "
                SQL += " ADD PRIMARY KEY ( pi_saup, pi_yoyangkiho, pi_jumin ) "
                Call DB_EXECUTE(myCon, SQL, DbName)
            End If

            ' pi_chk1 stands for a group of four columns added together, so a table that already
            ' has pi_chk1 is assumed to have pi_chk2, pi_form and pi_xml as well.
            If FieldExist(DbName, tbName, "pi_chk1") = False Then
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                SQL += " ADD pi_chk1 CHAR(1) DEFAULT '', "
                SQL += " ADD pi_chk2 CHAR(1) DEFAULT '', "
                SQL += " ADD pi_form MEDIUMBLOB, "
                SQL += " ADD pi_xml TEXT "
                Call DB_EXECUTE(myCon, SQL, DbName)
            End If

            ' On this path piindex is built on (pi_yoyangkiho, pi_jumin, pi_chk1) without pi_ymd.
            ' It comes after the pi_chk1 step because the index needs that column.
            If IndexExist(DbName, tbName, "piindex") = False Then
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                SQL += " ADD INDEX piindex ( pi_yoyangkiho, pi_jumin, pi_chk1 ) "
                Call DB_EXECUTE(myCon, SQL, DbName)
            End If

            ' pi_jumin is widened to 48 characters in the same statement that adds pi_enctype, so
            ' both changes are applied together.
            If FieldExist(DbName, tbName, "pi_enctype") = False Then
                SQL = " ALTER TABLE " & tbName & " "
                SQL += " ADD pi_enctype VARCHAR(1) DEFAULT 'Y', "
                SQL += " MODIFY pi_jumin VARCHAR(48) NOT NULL "
                Call DB_EXECUTE(myCon, SQL, DbName)
            End If

            ' This runs after the pi_yoyangkiho step, so the three-column key that step may have
            ' just created is replaced by the four-column key. PrimaryKeyExist receives the
            ' expected key columns as an array.
            If PrimaryKeyExist(DbName, tbName, New String() {"pi_saup", "pi_yoyangkiho", "pi_jumin", "pi_ymd"}) = False Then
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                SQL += " DROP PRIMARY KEY,"
                SQL += " ADD PRIMARY KEY ( pi_saup,  pi_yoyangkiho, pi_jumin, pi_ymd ) "
                Call DB_EXECUTE(myCon, SQL, DbName)
            End If

            ' pi_guardsign stands for its group: pi_etc6 through pi_etc10 are added in the same
            ' statement, after the last existing column.
            If FieldExist(DbName, tbName, "pi_guardsign") = False Then
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                SQL += " ADD pi_guardsign MEDIUMBLOB, "
                SQL += " ADD pi_etc6 VARCHAR(255) NOT NULL, "
                SQL += " ADD pi_etc7 VARCHAR(255) NOT NULL, "
                SQL += " ADD pi_etc8 VARCHAR(255) NOT NULL, "
                SQL += " ADD pi_etc9 VARCHAR(255) NOT NULL, "
                SQL += " ADD pi_etc10 VARCHAR(255) NOT NULL "
                Call DB_EXECUTE(myCon, SQL, DbName)
            End If

            ' pi_etc3 and pi_etc4 are resized and given an empty-string default before the index
            ' on them is added, all in one statement.
            If IndexExist(DbName, tbName, "piindex2") = False Then
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                SQL += " MODIFY pi_etc3 VARCHAR(20) NOT NULL DEFAULT '', "
                SQL += " MODIFY pi_etc4 VARCHAR(10) NOT NULL DEFAULT '', "
                SQL += " ADD INDEX piindex2 ( pi_etc3, pi_etc4 ) "
                Call DB_EXECUTE(myCon, SQL, DbName)
            End If
            If IndexExist(DbName, tbName, "piindex3") = False Then
                ' The embedded line break is only whitespace to MySQL; the statement still adds a
                ' single index on (pi_jumin, pi_chk2).
                SQL = $" ALTER TABLE {DbName}.{tbName}" & vbCrLf & "               ADD INDEX piindex3(pi_jumin, pi_chk2) "
                Call DB_EXECUTE(myCon, SQL, DbName)
            End If

        End If

    End Sub
    ''' <summary>
    ''' Only creates the table. When `_dataTable` already lists it, the empty Else branch leaves the
    ''' table as it is. es_auto is an auto-increment DOUBLE and is the sole primary key.
    ''' </summary>
    Private Sub EMRSignCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim SQL As String = ""
        If _dataTable Is Nothing Then Exit Sub

        ' Uses the same lookup as the other methods: no cached row for DbName and tbName means the
        ' table gets created.
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL += " es_auto DOUBLE NOT NULL AUTO_INCREMENT, "
            SQL += " es_date VARCHAR(20) NOT NULL, "
            SQL += " es_program VARCHAR(30) NOT NULL, "
            SQL += " es_user VARCHAR(20) NOT NULL, "
            SQL += " es_computer VARCHAR(50) NOT NULL, "
            SQL += " es_usernmae VARCHAR(50) NOT NULL, "
            SQL += " es_sign MEDIUMBLOB, "
            SQL += " es_cert TEXT, "
            SQL += " es_etc1 VARCHAR(255) NOT NULL, "
            SQL += " es_etc2 VARCHAR(255) NOT NULL, "
            SQL += " es_etc3 VARCHAR(255) NOT NULL, "
            SQL += " es_etc4 VARCHAR(255) NOT NULL, "
            SQL += " es_etc5 VARCHAR(255) NOT NULL, "
            SQL += " PRIMARY KEY ( es_auto ), "
            ' The secondary index covers es_date, es_program, es_user and es_computer in that
            ' order, so queries filtering on es_date first can use it.
            SQL += " INDEX emrsignindex ( es_date, es_program, es_user, es_computer )) "
            If WSREC.DBEtc = "4" Then
                Call _dbEngineService.AppendEngineQuery(SQL)
            End If
            ' The `COMMENT` is appended after the engine step, in the same order as the other
            ' create methods.
            SQL += " COMMENT = 'EMR사인저장테이블(emrsignyyyy)' "
            Call DB_EXECUTE(myCon, SQL, DbName)
        Else

        End If

    End Sub

    ''' <summary>
    ''' Create-only, like the EMR sign table: an existing listed table is not altered. cs_auto is
    ''' the auto-increment key, and consultindex orders rows by cs_chart, then cs_ymd, then cs_dup.
    ''' </summary>
    Private Sub CounselCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim SQL As String = ""
        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL += " cs_auto DOUBLE NOT NULL AUTO_INCREMENT, "
            SQL += " cs_ymd VARCHAR(8) NOT NULL, "
            SQL += " cs_dup INTEGER DEFAULT 0, "
            SQL += " cs_chart VARCHAR(8) NOT NULL, "
            SQL += " cs_suname VARCHAR(50) NOT NULL, "
            SQL += " cs_sex VARCHAR(13) NOT NULL, "
            SQL += " cs_nai VARCHAR(13) NOT NULL, "
            SQL += " cs_neayong TEXT, "
            SQL += " cs_rtf TEXT, "
            ' cs_dc defaults to '0', while the user, date and sign audit columns default to empty
            ' strings.
            SQL += " cs_dc VARCHAR(1) NOT NULL DEFAULT '0', "
            SQL += " cs_username VARCHAR(50) DEFAULT '', "
            SQL += " cs_indate VARCHAR(20) DEFAULT '', "
            SQL += " cs_inuser VARCHAR(50) DEFAULT '', "
            SQL += " cs_insign VARCHAR(20) DEFAULT '', "
            SQL += " cs_update VARCHAR(20) DEFAULT '', "
            SQL += " cs_upuser VARCHAR(50) DEFAULT '', "
            SQL += " cs_upsign VARCHAR(20) DEFAULT '', "
            SQL += " cs_dcdate VARCHAR(20) DEFAULT '', "
            SQL += " cs_dcuser VARCHAR(50) DEFAULT '', "
            SQL += " cs_dcsign VARCHAR(20) DEFAULT '', "
            SQL += " cs_etc1 VARCHAR(255) NOT NULL, "
            SQL += " cs_etc2 VARCHAR(255) NOT NULL, "
            SQL += " cs_etc3 VARCHAR(255) NOT NULL, "
            SQL += " cs_etc4 VARCHAR(255) NOT NULL, "
            SQL += " cs_etc5 VARCHAR(255) NOT NULL, "
            SQL += " PRIMARY KEY ( cs_auto ), "
            ' The closing double parenthesis ends both the index and the column list.
            SQL += " INDEX consultindex ( cs_chart, cs_ymd, cs_dup )) "
            If WSREC.DBEtc = "4" Then
                Call _dbEngineService.AppendEngineQuery(SQL)
            End If
            SQL += " COMMENT = '사회사업실 상담기록' "
            Call DB_EXECUTE(myCon, SQL, DbName)
        Else

        End If

    End Sub

    ''' <summary>
    ''' The `CREATE` statement here has no table comment and defines five secondary indexes. The
    ''' upgrade branch adds missing columns and indexes to older tables.
    ''' </summary>
    Public Sub ptProgressCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim SQL As String = ""
        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL += " pp_auto BIGINT NOT NULL AUTO_INCREMENT, "
            SQL += " pp_ymd VARCHAR(8) NOT NULL, "
            SQL += " pp_chauto BIGINT NOT NULL, "
            SQL += " pp_plauto BIGINT NOT NULL, "
            SQL += " pp_psauto BIGINT NOT NULL, "
            SQL += " pp_saup VARCHAR(2) NOT NULL, "
            '2023-02-08
            SQL += " pp_weibgu VARCHAR(1) NOT NULL, "
            SQL += " pp_chart VARCHAR(8) NOT NULL, "
            SQL += " pp_jcode VARCHAR(2) NOT NULL, "
            SQL += " pp_progress TEXT, "
            SQL += " pp_progressrtf TEXT, "
            '2020-08-11
            SQL += " pp_yscode VARCHAR(20) NOT NULL, "
            SQL += " pp_ysmyung VARCHAR(255) NOT NULL, "
            SQL += " pp_base VARCHAR(20) NOT NULL, "
            SQL += " pp_basename VARCHAR(255) NOT NULL, "
            SQL += " pp_baseetc VARCHAR(20) NOT NULL, "
            SQL += " pp_etcname VARCHAR(255) NOT NULL, "
            SQL += " pp_operator VARCHAR(20) NOT NULL, "
            SQL += " pp_opername VARCHAR(50) NOT NULL, "
            '20220731
            SQL += " pp_suname VARCHAR(50) DEFAULT '', "
            SQL += " pp_sex VARCHAR(1) DEFAULT '', "
            SQL += " pp_age VARCHAR(3) DEFAULT '', "
            SQL += " pp_bscode VARCHAR(20) DEFAULT '', "

            SQL += " pp_dc VARCHAR(1) NOT NULL DEFAULT '0', "
            SQL += " pp_indate VARCHAR(20) NOT NULL, "
            SQL += " pp_update VARCHAR(20) NOT NULL, "
            SQL += " pp_dcdate VARCHAR(20) NOT NULL, "
            SQL += " pp_inuser VARCHAR(20) NOT NULL, "
            SQL += " pp_upuser VARCHAR(20) NOT NULL, "
            SQL += " pp_dcuser VARCHAR(20) NOT NULL, "
            SQL += " pp_insign MEDIUMBLOB, "
            SQL += " pp_upsign MEDIUMBLOB, "
            SQL += " pp_dcsign MEDIUMBLOB, "
            SQL += " pp_incert TEXT, "
            SQL += " pp_upcert TEXT, "
            SQL += " pp_dccert TEXT, "
            SQL += " pp_etc1 VARCHAR(255) NOT NULL, "
            SQL += " pp_etc2 VARCHAR(255) NOT NULL, "
            SQL += " pp_etc3 VARCHAR(255) NOT NULL, "
            SQL += " pp_etc4 VARCHAR(255) NOT NULL, "
            SQL += " pp_etc5 VARCHAR(255) NOT NULL, "
            SQL += " PRIMARY KEY ( pp_auto ), "
            SQL += " INDEX EMRPPIndex ( pp_ymd, pp_chauto, pp_plauto, pp_psauto, pp_chart, pp_dc ), "
            SQL += " INDEX EMRPPIndex2 ( pp_ymd, pp_yscode, pp_base, pp_baseetc ), "
            ' This string continues across source lines with vbCrLf separators and closes the
            ' column list after emrppindex06.
            SQL += " INDEX EMRPPIndex3 ( pp_jcode, pp_saup, pp_weibgu, pp_chart, pp_ymd, pp_plauto )," &
                   vbCrLf & "             INDEX emrppindex05 ( pp_chart, pp_yscode )," &
                   vbCrLf & "             INDEX emrppindex06 ( pp_chart, pp_ymd ) ) "
            ' No `COMMENT` follows, so `AppendEngineQuery` is called on the complete statement.
            If WSREC.DBEtc = "4" Then
                Call _dbEngineService.AppendEngineQuery(SQL)
            End If

            Call DB_EXECUTE(myCon, SQL, DbName)
        Else

            ' A missing pp_saup marks the older layout. Five columns and EMRPPIndex3 are added in
            ' one statement, and the index comes after the columns because it refers to pp_jcode,
            ' pp_saup and pp_weibgu.
            If FieldExist(DbName, tbName, "pp_saup") = False Then
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                '2023-02-08
                SQL += " ADD pp_weibgu VARCHAR(1) NOT NULL AFTER pp_psauto, "
                SQL += " ADD pp_saup VARCHAR(2) NOT NULL AFTER pp_psauto, "
                SQL += " ADD pp_jcode VARCHAR(2) NOT NULL AFTER pp_chart, "

                SQL += " ADD pp_opername VARCHAR(50) NOT NULL AFTER pp_etcname, "
                SQL += " ADD pp_operator VARCHAR(20) NOT NULL AFTER pp_etcname, "
                SQL += " ADD INDEX EMRPPIndex3 ( pp_jcode, pp_saup, pp_weibgu, pp_chart, pp_ymd, pp_plauto ) "
                Call DB_EXECUTE(myCon, SQL, DbName)
            End If


            ' EMRPPIndex4 does not appear in the `CREATE` statement, so a table made there gets
            ' this index only on a later call through the upgrade branch.
            If IndexExist(DbName, tbName, "EMRPPIndex4") = False Then
                SQL = "ALTER TABLE ptprogress ADD INDEX EMRPPIndex4(pp_chart, pp_dc, pp_ymd, pp_plauto)"
                Call DB_EXECUTE(myCon, SQL, DbName)

            End If
            ' When FieldTypeExist does not report VARCHAR(20) for pp_yscode, the column is set to
            ' VARCHAR(20) NOT NULL to match the created layout.
            If FieldTypeExist(DbName, tbName, "pp_yscode", "VARCHAR(20)") = False Then
                SQL = " ALTER TABLE " & tbName & " "
                SQL += " MODIFY pp_yscode VARCHAR(20) NOT NULL "
                Call DB_EXECUTE(myCon, SQL, DbName)

            End If
            ' emrppindex05 and emrppindex06 are already part of the `CREATE` statement; these two
            ' steps add them to older tables.
            If IndexExist(DbName, tbName, "emrppindex05") = False Then
                SQL = "ALTER TABLE ptprogress " & vbCrLf & "             ADD INDEX emrppindex05 ( pp_chart, pp_yscode ) "
                Call DB_EXECUTE(myCon, SQL, DbName)
            End If
            If IndexExist(DbName, tbName, "emrppindex06") = False Then
                SQL = "ALTER TABLE ptprogress " & vbCrLf & "             ADD INDEX emrppindex06 ( pp_chart, pp_ymd ) "
                Call DB_EXECUTE(myCon, SQL, DbName)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Serves both ysformula and its log table, switching on bLog. The two tables share their
    ''' columns but differ in primary key and in the upgrade steps.
    ''' </summary>
    Private Sub YsFormulaCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        ' Comparing in lower case makes "YsFormulaLog" count as the log table. A Nothing tbName
        ' gives Nothing, which does not equal the literal, so bLog is False.
        Dim bLog As Boolean = tbName?.ToLower() = "ysformulalog"
        Dim SQL As String = ""
        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
            ' The Logs instance built with prefix "yf" supplies the leading column text and, for
            ' the log table, the primary key text spliced in below.
            Dim ysformulalog = New Logs("yf", bLog)
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL += ysformulalog.NonAutoHeaderText
            SQL += " yf_index VARCHAR(1) NOT NULL DEFAULT '0', "
            SQL += " yf_yscode VARCHAR(20) NOT NULL, "
            SQL += " yf_fixed DOUBLE NOT NULL, "
            SQL += " yf_basedose DOUBLE NOT NULL, "
            SQL += " yf_formula VARCHAR(255) NOT NULL, "
            ' Dates are stored as eight-character yyyymmdd text, which sorts in date order. The
            ' defaults 19950101 and 29991231 give a new row an open-ended validity range.
            SQL += " yf_symd VARCHAR(8) NOT NULL DEFAULT '19950101', "
            SQL += " yf_eymd VARCHAR(8) NOT NULL DEFAULT '29991231', "
            SQL += " yf_user VARCHAR(20) NOT NULL DEFAULT '', "
            SQL += " yf_etc1 VARCHAR(255) NOT NULL, "
            SQL += " yf_etc2 VARCHAR(255) NOT NULL, "
            SQL += " yf_etc3 VARCHAR(255) NOT NULL, "
            SQL += " yf_etc4 VARCHAR(255) NOT NULL, "
            SQL += " yf_etc5 VARCHAR(255) NOT NULL, "
            ' The log table takes its key text from Logs, followed by the ysformula01 index on
            ' (yf_index, yf_yscode). The main table's key includes yf_symd, so one yf_index and
            ' yf_yscode pair can hold several rows that differ by start date.
            SQL += If(bLog,
                      ysformulalog.NonAutoPrimaryKeyText + ",Index ysformula01 (yf_index, yf_yscode))",
                      " PRIMARY KEY ( yf_index, yf_yscode, yf_symd )) ")
            ' The statement is complete up to the closing parenthesis here; the `COMMENT` is
            ' appended only after the engine step.
            If WSREC.DBEtc = "4" Then
                Call _dbEngineService.AppendEngineQuery(SQL)
            End If
            SQL += " COMMENT = '약수가수식' "

            Call DB_EXECUTE(myCon, SQL, DbName)
        Else
            ' yf_yscode is widened to VARCHAR(20) in step with pp_yscode in the progress table.
            If FieldTypeExist(DbName, tbName, "yf_yscode", "VARCHAR(20)") = False Then
                SQL = " ALTER TABLE " & tbName & " "
                SQL += " MODIFY yf_yscode VARCHAR(20) NOT NULL "
                Call DB_EXECUTE(myCon, SQL, DbName)
            End If

            ' yf_symd and yf_eymd are added together with their defaults, so existing rows get the
            ' full 19950101 to 29991231 range.
            If FieldExist(DbName, tbName, "yf_symd") = False Then
                SQL = " ALTER TABLE " & tbName & " "
                SQL += " ADD COLUMN yf_symd VARCHAR(8) NOT NULL DEFAULT '19950101' AFTER yf_formula,"
                SQL += " ADD COLUMN yf_eymd VARCHAR(8) NOT NULL DEFAULT '29991231' AFTER yf_symd "
                Call DB_EXECUTE(myCon, SQL, DbName)
            End If

            ' Only the main table gets yf_user. Right after that, its primary key is rebuilt to
            ' include yf_symd, using two separate statements, so the table has no primary key
            ' between them.
            If FieldExist(DbName, tbName, "yf_user") = False AndAlso Not bLog Then
                SQL = " ALTER TABLE " & tbName & " "
                SQL += " ADD COLUMN yf_user VARCHAR(20) NOT NULL DEFAULT '' AFTER yf_eymd;"
                Call DB_EXECUTE(myCon, SQL, DbName)

                SQL = "ALTER TABLE ysformula DROP PRIMARY KEY"
                Call DB_EXECUTE(myCon, SQL, DbName)
                SQL = "ALTER TABLE ysformula ADD PRIMARY KEY (yf_index, yf_yscode, yf_symd)"
                Call DB_EXECUTE(myCon, SQL, DbName)

            End If

            ' The type of yf_etc5 decides whether this step runs, and the step itself changes that
            ' type. Example: a row ending 19991231 is rewritten to end 29991231, while rows with
            ' any other end date are left as they are.
            If FieldTypeExist(DbName, tbName, "yf_etc5", "VARCHAR(60)") = False Then
                SQL = $"ALTER TABLE {tbName} MODIFY COLUMN yf_eymd VARCHAR(8) NOT NULL DEFAULT '29991231', "
                SQL += $"MODIFY COLUMN yf_etc5 VARCHAR(60) NOT NULL "
                Call DB_EXECUTE(myCon, SQL, DbName)

                SQL = $"UPDATE {tbName} SET yf_eymd = '29991231' WHERE yf_eymd = '19991231'"
                Call DB_EXECUTE(myCon, SQL, DbName)

            End If

        End If

    End Sub

    ''' <summary>
    ''' Creates the table with one auto-increment key and three secondary indexes. For older tables
    ''' it adds missing column groups at fixed positions using AFTER clauses.
    ''' </summary>
    Public Sub nsIOSheetCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim SQL As String = ""
        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL += " io_auto BIGINT NOT NULL AUTO_INCREMENT, "
            SQL += " io_itauto BIGINT NOT NULL, "
            SQL += " io_ibymd VARCHAR(8) NOT NULL, "
            SQL += " io_ymd VARCHAR(8) NOT NULL, "
            SQL += " io_check VARCHAR(1) NOT NULL, "
            SQL += " io_saup VARCHAR(2) NOT NULL, "
            SQL += " io_chart VARCHAR(8) NOT NULL, "
            SQL += " io_yuhyung CHAR(2) NOT NULL, "
            SQL += " io_jinchal VARCHAR(2) NOT NULL, "
            SQL += " io_bscode VARCHAR(13) NOT NULL, "
            SQL += " io_suname VARCHAR(50) NOT NULL, "
            SQL += " io_nai VARCHAR(3) NOT NULL, "
            SQL += " io_sex VARCHAR(1) NOT NULL, "
            SQL += " io_jumin VARCHAR(48) NOT NULL, "
            SQL += " io_ibterm INTEGER NOT NULL, "
            SQL += " io_shift VARCHAR(1) NOT NULL DEFAULT '0', "
            SQL += " io_time VARCHAR(20) NOT NULL, "
            SQL += " io_nurse VARCHAR(50) NOT NULL, "
            SQL += " io_batch VARCHAR(1) NOT NULL DEFAULT '0', "
            SQL += " io_batchtime VARCHAR(20) NOT NULL, "

            SQL += " io_in_index VARCHAR(1) NOT NULL DEFAULT '0', "
            ' The intake columns are DOUBLE NOT NULL with no default, so inserts must supply every
            ' one of them.
            SQL += " io_in_dietg DOUBLE NOT NULL, "
            '20220902
            SQL += " io_in_dietcc DOUBLE NOT NULL, "
            SQL += " io_in_dietcal DOUBLE NOT NULL, "
            SQL += " io_in_water DOUBLE NOT NULL, "
            SQL += " io_in_etc VARCHAR(50) NOT NULL, "
            '2022-03-19 다른 수액인경우 추가로 입력되는 수액내역을 기록한다.
            SQL += " io_in_etccc DOUBLE NOT NULL, "
            SQL += " io_in_etccal DOUBLE NOT NULL, "
            SQL += " io_in_fluidname VARCHAR(50) NOT NULL, "
            '2022-02-03
            SQL += " io_in_fluidtime VARCHAR(20) NOT NULL, "
            SQL += " io_in_fluidcc DOUBLE NOT NULL, "
            SQL += " io_in_fluid DOUBLE NOT NULL, "
            SQL += " io_in_totalcc DOUBLE NOT NULL, "
            SQL += " io_in_totalcal DOUBLE NOT NULL, "
            SQL += " io_in_spare1 DOUBLE NOT NULL, "
            SQL += " io_in_spare2 DOUBLE NOT NULL, "
            SQL += " io_in_spare3 DOUBLE NOT NULL, "
            SQL += " io_in_spare4 DOUBLE NOT NULL, "
            SQL += " io_in_spare5 DOUBLE NOT NULL, "

            SQL += " io_out_urinefreq INTEGER NOT NULL, "   '2023-06-16
            SQL += " io_out_urine DOUBLE NOT NULL, "
            SQL += " io_out_stool DOUBLE NOT NULL, "
            SQL += " io_out_vomit DOUBLE NOT NULL, "
            SQL += " io_out_etc DOUBLE NOT NULL, "
            SQL += " io_out_total DOUBLE NOT NULL, "
            SQL += " io_out_spare1 DOUBLE NOT NULL, "
            SQL += " io_out_spare2 DOUBLE NOT NULL, "
            SQL += " io_out_spare3 DOUBLE NOT NULL, "
            SQL += " io_out_spare4 DOUBLE NOT NULL, "
            SQL += " io_out_spare5 DOUBLE NOT NULL, "
            SQL += " io_dc VARCHAR(1) NOT NULL DEFAULT '0', "
            SQL += " io_indate VARCHAR(20) DEFAULT '', "
            SQL += " io_update VARCHAR(20) DEFAULT '', "
            SQL += " io_dcdate VARCHAR(20) DEFAULT '', "
            SQL += " io_inuser VARCHAR(20) DEFAULT '', "
            SQL += " io_upuser VARCHAR(20) DEFAULT '', "
            SQL += " io_dcuser VARCHAR(20) DEFAULT '', "
            SQL += " io_insign TEXT, "
            SQL += " io_upsign TEXT, "
            SQL += " io_dcsign TEXT, "
            SQL += " io_incert TEXT, "
            SQL += " io_upcert TEXT, "
            SQL += " io_dccert TEXT, "
            SQL += " io_etc1 VARCHAR(255) DEFAULT '', "
            SQL += " io_etc2 VARCHAR(255) DEFAULT '', "
            '2024-03-25
            SQL += " io_etc3 VARCHAR(255) DEFAULT '', "
            SQL += " io_etc4 VARCHAR(255) DEFAULT '', "
            SQL += " io_etc5 VARCHAR(255) DEFAULT '', "
            ' emrioindex leads with io_itauto, while emrioindex2 and emrioindex01 lead with io_ymd
            ' and io_chart respectively.
            SQL += " PRIMARY KEY ( io_auto ), "
            SQL += " INDEX emrioindex ( io_itauto, io_ibymd, io_ymd, io_check, io_time, io_dc ), "
            SQL += " INDEX emrioindex2 ( io_ymd, io_chart, io_saup, io_yuhyung, io_jinchal, io_shift, io_time, io_batch, io_batchtime ), "
            SQL += " INDEX emrioindex01 ( io_chart, io_ymd )) "
            ' No `COMMENT` is appended afterwards, so `AppendEngineQuery` receives the finished
            ' statement.
            If WSREC.DBEtc = "4" Then
                Call _dbEngineService.AppendEngineQuery(SQL)
            End If

            Call DB_EXECUTE(myCon, SQL, DbName)
        Else

            ' A missing io_in_index stands for three columns added in one statement. Their AFTER
            ' clauses require io_batchtime, io_in_water and io_in_fluidtime to exist already.
            If FieldExist(DbName, tbName, "io_in_index") = False Then
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                SQL += " ADD io_in_index VARCHAR(1) NOT NULL DEFAULT '0' AFTER io_batchtime, "

                SQL += " ADD io_in_etc VARCHAR(50) NOT NULL AFTER io_in_water, "
                SQL += " ADD io_in_fluidcc DOUBLE NOT NULL AFTER io_in_fluidtime "
                Call DB_EXECUTE(myCon, SQL, DbName)
            End If

            ' This step runs after the io_in_index group and depends on io_in_etccal and
            ' io_in_spare5 being present for its AFTER positions.
            If FieldExist(DbName, tbName, "io_in_fluidname") = False Then
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                SQL += " ADD io_in_fluidname VARCHAR(50) NOT NULL AFTER io_in_etccal, "
                SQL += " ADD io_out_urinefreq INTEGER NOT NULL AFTER io_in_spare5 "
                Call DB_EXECUTE(myCon, SQL, DbName)
            End If

            If IndexExist(DbName, tbName, "emrioindex01") = False Then
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                SQL += " ADD INDEX emrioindex01 ( io_chart, io_ymd ) "
                Call DB_EXECUTE(myCon, SQL, DbName)
            End If
            ' io_in_dietcc is placed after io_in_dietg, which matches the column order in the
            ' `CREATE` statement.
            If FieldExist(DbName, tbName, "io_in_dietcc") = False Then
                SQL = $" ALTER TABLE {DbName}.{tbName}" & vbCrLf & "               ADD io_in_dietcc DOUBLE NOT NULL AFTER io_in_dietg "
                Call DB_EXECUTE(myCon, SQL, DbName)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Unlike the other methods, the `CREATE` statement runs on every call that gets past the null
    ''' check. For a table that is already listed, the only upgrade is adding ctl_jinchal.
    ''' </summary>
    Private Sub catheterlistCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim bLog As Boolean = tbName?.ToLower() = "catheterlistlog"
        Dim SQL As String = ""
        If _dataTable Is Nothing Then Exit Sub

        ' The empty first branch means an unlisted table goes straight to the `CREATE` below, with
        ' no `ALTER`.
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
        ElseIf FieldExist(DbName, tbName, "ctl_jinchal") = False Then
            ' ctl_jinchal is placed after ctl_chart, its position in the created layout.
            SQL = " ALTER TABLE " & DbName & "." & tbName & " "
            SQL += " ADD ctl_jinchal VARCHAR(2) NOT NULL AFTER ctl_chart "
            Call DB_EXECUTE(myCon, SQL, DbName)
        End If

        ' The Logs instance built with prefix "ctl" supplies the leading column text through
        ' GetField_NonText and the key text through GetPrimary, both chosen by bLog.
        Dim _logs = New Logs("ctl", bLog)
        ' On a table that already exists, `CREATE TABLE IF NOT EXISTS` makes no change in MySQL,
        ' so running it after the upgrade step leaves that table as it is.
        SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        SQL += _logs.GetField_NonText
        SQL += " ctl_saup CHAR(2) NOT NULL," & vbCrLf &
            "            ctl_weibgu CHAR(1) NOT NULL," & vbCrLf &
            "            ctl_chart VARCHAR(8) NOT NULL," & vbCrLf &
            "            ctl_jinchal VARCHAR(2) NOT NULL," & vbCrLf &
            "            ctl_ibymd VARCHAR(8) NOT NULL," & vbCrLf &
            "            ctl_insertymd VARCHAR(8) NOT NULL," & vbCrLf &
            "            ctl_inserttime VARCHAR(8) NOT NULL," & vbCrLf &
            "            ctl_removeymd VARCHAR(8) NOT NULL," & vbCrLf &
            "            ctl_removetime VARCHAR(8) NOT NULL," & vbCrLf &
            "            ctl_suname VARCHAR(50) NOT NULL," & vbCrLf &
            "            ctl_gender CHAR(1) NOT NULL," & vbCrLf &
            "            ctl_age CHAR(3) NOT NULL," & vbCrLf &
            "            ctl_bscode VARCHAR(20) NOT NULL," & vbCrLf &
            "            ctl_dc CHAR(1) NOT NULL," & vbCrLf &
            "            ctl_indate VARCHAR(20) NOT NULL," & vbCrLf &
            "            ctl_update VARCHAR(20) NOT NULL," & vbCrLf &
            "            ctl_dcdate VARCHAR(20) NOT NULL," & vbCrLf &
            "            ctl_inuser VARCHAR(20) NOT NULL," & vbCrLf &
            "            ctl_upuser VARCHAR(20) NOT NULL," & vbCrLf &
            "            ctl_dcuser VARCHAR(20) NOT NULL," & vbCrLf &
            "            ctl_insign VARCHAR(60) NOT NULL," & vbCrLf &
            "            ctl_upsign VARCHAR(60) NOT NULL," & vbCrLf &
            "            ctl_dcsign VARCHAR(60) NOT NULL," & vbCrLf &
            "            ctl_etc1 VARCHAR(255) DEFAULT ''," & vbCrLf &
            "            ctl_etc2 VARCHAR(255) DEFAULT ''," & vbCrLf &
            "            ctl_etc3 VARCHAR(255) DEFAULT ''," & vbCrLf &
            "            ctl_etc4 VARCHAR(255) DEFAULT ''," & vbCrLf &
            "            ctl_etc5 VARCHAR(255) DEFAULT '', "
        ' GetPrimary's text sits between the last column and the ctlindex clause. It has to end in
        ' a form that lets the " Index" clause follow directly for the statement to parse.
        SQL += _logs.GetPrimary
        SQL += " Index ctlindex (ctl_chart, ctl_insertymd, ctl_inserttime, ctl_removeymd, ctl_removetime, ctl_dc)) "
        ' There is no table comment here, so the engine step sees the full statement before it is
        ' executed.
        If WSREC.DBEtc = "4" Then
            Call _dbEngineService.AppendEngineQuery(SQL)
        End If

        Call DB_EXECUTE(myCon, SQL, DbName)

    End Sub

End Class
