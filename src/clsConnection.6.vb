' Makes sure a group of MySQL tables exists with the expected columns, using one private Sub per
' table. Each Sub takes an open connection, a database name and a table name, and first looks the
' table up in _dataTable by its 데이터베이스 and 테이블명 columns. If _dataTable is Nothing, the Sub does
' nothing. If the table is not listed, the Sub builds and runs a CREATE TABLE statement. If it is
' listed, the Sub either returns or, for DpCreate, GsmCreate, GcjCreate and SJcCreate, runs ALTER
' statements gated by FieldExist, FieldTypeExist and IndexExist. CREATE text also goes to
' _dbEngineService.AppendEngineQuery when WSREC.DBEtc is "4", but ALTER text only goes to
' DB_EXECUTE, so _dataTable must be loaded before any of these Subs is called.
Option Strict Off
Option Explicit On

Imports MySql.Data.MySqlClient
Imports cspVarSetup.clsVarSetup


Partial Public Class clsConnection

    ''' <summary>
    ''' Creates the sung table only when _dataTable does not list it, and never changes an existing
    ''' one.
    ''' </summary>
    Private Sub SungCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim SQL As String
        SQL = ""

        ' Without the table listing, existing tables cannot be told apart from missing ones, so
        ' the Sub leaves the database untouched.
        If _dataTable Is Nothing Then Exit Sub

        ' With DbName "x" and tbName "sung", the filter becomes 데이터베이스 = 'x' AND 테이블명 = 'sung'.
        ' Any matching row counts as "already exists" and ends the Sub, whatever columns that
        ' table really has.
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length > 0 Then Exit Sub

        ' IF NOT EXISTS keeps the statement from failing when the table was created after
        ' _dataTable was read. In that case the statement does nothing and the existing columns
        ' are not compared.
        SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        SQL = SQL & " sung_code VARCHAR(10) NOT NULL, "
        SQL = SQL & " sung_dup INTEGER NOT NULL, "
        SQL = SQL & " sung_myung VARCHAR(255) DEFAULT '', "
        SQL = SQL & " sung_yang VARCHAR(20) DEFAULT '', "
        SQL = SQL & " sung_danwi VARCHAR(30) DEFAULT '', "
        SQL = SQL & " sung_etc1 VARCHAR(100) DEFAULT '', "
        SQL = SQL & " sung_etc2 VARCHAR(100) DEFAULT '', "
        SQL = SQL & " sung_etc3 VARCHAR(100) DEFAULT '', "
        SQL = SQL & " sung_etc4 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " sung_etc5 VARCHAR(255) DEFAULT '', "
        ' The key is sung_code plus sung_dup, so one code can hold several rows numbered by
        ' sung_dup. Inserting the same pair twice is rejected.
        SQL = SQL & " PRIMARY KEY ( sung_code, sung_dup ))  "

        ' The statement is handed to AppendEngineQuery before DB_EXECUTE runs, so it is passed
        ' along even if execution then fails. Any WSREC.DBEtc value other than "4" skips this
        ' step.
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(SQL)

        DB_EXECUTE(myCon, SQL, DbName)

    End Sub

    ''' <summary>
    ''' Creates the sbs table when it is not listed, using the same lookup, CREATE and optional
    ''' AppendEngineQuery sequence as SungCreate.
    ''' </summary>
    Private Sub SBSCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim SQL As String
        SQL = ""

        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length > 0 Then Exit Sub

        SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        ' All nine NOT NULL columns from sbs_saup to sbs_stime form the primary key, so each row
        ' must supply every one of them. The remaining columns fall back to '' or 0.
        SQL = SQL & " sbs_saup VARCHAR(2) NOT NULL, "
        SQL = SQL & " sbs_ymd VARCHAR(8) NOT NULL, "
        SQL = SQL & " sbs_weibgu VARCHAR(2) NOT NULL, "
        SQL = SQL & " sbs_yuhyung VARCHAR(2) NOT NULL, "
        SQL = SQL & " sbs_saupkiho VARCHAR(11) NOT NULL, "
        SQL = SQL & " sbs_chart VARCHAR(8) NOT NULL, "
        SQL = SQL & " sbs_gubun VARCHAR(1) NOT NULL, "
        SQL = SQL & " sbs_symd VARCHAR(8) NOT NULL, "
        SQL = SQL & " sbs_stime VARCHAR(8) NOT NULL, "
        SQL = SQL & " sbs_startymd  VARCHAR(8) DEFAULT '', "
        SQL = SQL & " sbs_endymd VARCHAR(8) DEFAULT '', "
        SQL = SQL & " sbs_kumak DOUBLE DEFAULT 0, "
        SQL = SQL & " sbs_damdang VARCHAR(2) DEFAULT '', "
        SQL = SQL & " sbs_bank VARCHAR(2) DEFAULT '', "
        SQL = SQL & " sbs_suname VARCHAR(50) DEFAULT '', "
        SQL = SQL & " sbs_username VARCHAR(20) DEFAULT '', "
        SQL = SQL & " sbs_etc1 VARCHAR(100) DEFAULT '', "
        SQL = SQL & " sbs_etc2 VARCHAR(100) DEFAULT '', "
        SQL = SQL & " sbs_etc3 VARCHAR(100) DEFAULT '', "
        ' A row is unique only across all nine key columns together. Two rows that differ only in
        ' sbs_stime, for example, are both allowed.
        SQL = SQL & " PRIMARY KEY ( sbs_saup, sbs_ymd, sbs_weibgu, sbs_yuhyung, sbs_saupkiho, sbs_chart, sbs_gubun, sbs_symd, sbs_stime )) "

        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(SQL)

        DB_EXECUTE(myCon, SQL, DbName)

    End Sub

    ''' <summary>
    ''' Creates the bank table keyed by the two-character bank_code alone, so at most one row exists
    ''' per code.
    ''' </summary>
    Private Sub BankCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim SQL As String
        SQL = ""

        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length > 0 Then Exit Sub

        SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        SQL = SQL & " bank_code VARCHAR(2) NOT NULL, "
        SQL = SQL & " bank_name VARCHAR(50) DEFAULT '', "
        SQL = SQL & " bank_num VARCHAR(30) DEFAULT '', "
        SQL = SQL & " bank_master VARCHAR(10) DEFAULT '', "
        SQL = SQL & " bank_etc1 VARCHAR(60) DEFAULT '', "
        SQL = SQL & " bank_etc2 VARCHAR(60) DEFAULT '', "
        SQL = SQL & " PRIMARY KEY ( bank_code )) "

        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(SQL)

        DB_EXECUTE(myCon, SQL, DbName)

    End Sub

    ''' <summary>
    ''' Creates the sbd table keyed by sbd_saupkiho plus sbd_code. The same two-character sbd_code
    ''' can therefore repeat under different sbd_saupkiho values.
    ''' </summary>
    Private Sub SbdCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim SQL As String
        SQL = ""

        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length > 0 Then Exit Sub

        SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        ' sbd_saupkiho uses VARCHAR(11), the same width as sbs_saupkiho in SBSCreate.
        SQL = SQL & " sbd_saupkiho VARCHAR(11) NOT NULL, "
        SQL = SQL & " sbd_code VARCHAR(2) NOT NULL, "
        SQL = SQL & " sbd_name VARCHAR(50) DEFAULT '', "
        SQL = SQL & " sbd_tel VARCHAR(20) DEFAULT '', "
        SQL = SQL & " sbd_ctel VARCHAR(20) DEFAULT '', "
        SQL = SQL & " sbd_etc1 VARCHAR(60) DEFAULT '', "
        SQL = SQL & " sbd_etc2 VARCHAR(60) DEFAULT '', "
        SQL = SQL & " PRIMARY KEY ( sbd_saupkiho, sbd_code )) "

        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(SQL)

        DB_EXECUTE(myCon, SQL, DbName)

    End Sub

    ''' <summary>
    ''' Creates the se table keyed by the three-character se_code. An existing se table is never
    ''' altered.
    ''' </summary>
    Private Sub SeCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim SQL As String
        SQL = ""

        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length > 0 Then Exit Sub

        SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        SQL = SQL & " se_code VARCHAR(3) NOT NULL, "
        SQL = SQL & " se_name VARCHAR(12) DEFAULT '', "
        SQL = SQL & " se_email VARCHAR(255) DEFAULT '', "
        SQL = SQL & " PRIMARY KEY ( se_code )) "

        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(SQL)

        DB_EXECUTE(myCon, SQL, DbName)

    End Sub

    ''' <summary>
    ''' Unlike the create-only Subs, an existing dp table is upgraded in place, and the CREATE
    ''' statement runs only when the table is not listed.
    ''' </summary>
    Private Sub DpCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim SQL As String
        SQL = ""

        If _dataTable Is Nothing Then Exit Sub

        ' When the table is listed, both upgrade checks run and the Sub exits afterward, so the
        ' CREATE statement is never reached for a listed table.
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length > 0 Then

            'dp_code 필드 변경 추가
            If FieldTypeExist(DbName, tbName, "dp_code", "VARCHAR(5)") = False Then
                ' Runs when FieldTypeExist reports that dp_code is not VARCHAR(5). CHANGE with the
                ' same old and new name only redefines the column, and NOT NULL is restated
                ' because CHANGE replaces the whole column definition.
                SQL = " ALTER TABLE " & tbName
                SQL = SQL & " CHANGE dp_code dp_code VARCHAR(5) NOT NULL "

                DB_EXECUTE(myCon, SQL, DbName)
            End If

            ' Only dp_hostype is checked, and its absence adds all eight columns in one statement.
            ' If dp_hostype exists but a dp_etc4 to dp_etc10 column is missing, nothing is added.
            If FieldExist(DbName, tbName, "dp_hostype") = False Then

                ' dp_hostype is NOT NULL with no DEFAULT, so the values existing rows receive come
                ' from the server's implicit default for the column.
                SQL = String.Format("
                ALTER TABLE {0} 
                ADD dp_hostype VARCHAR(1) NOT NULL, 
                ADD dp_etc4 VARCHAR(60) DEFAULT '', 
                ADD dp_etc5 VARCHAR(60) DEFAULT '', 
                ADD dp_etc6 VARCHAR(60) DEFAULT '', 
                ADD dp_etc7 VARCHAR(60) DEFAULT '', 
                ADD dp_etc8 VARCHAR(60) DEFAULT '', 
                ADD dp_etc9 VARCHAR(60) DEFAULT '', 
                ADD dp_etc10 VARCHAR(60) DEFAULT '' ", tbName)

                DB_EXECUTE(myCon, SQL, DbName)

            End If

            Exit Sub

        End If

        ' The new-table definition already contains dp_code as VARCHAR(5) and every column the
        ' upgrade path adds. A table created here therefore passes both checks on later calls and
        ' gets no ALTER.
        SQL = " 
                CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( 
                dp_gubun VARCHAR(2) NOT NULL, 
                dp_code VARCHAR(5) NOT NULL, 
                dp_yoyangkiho VARCHAR(8)  DEFAULT '', 
                dp_myung VARCHAR(100) DEFAULT '', 
                dp_chamgo VARCHAR(255) DEFAULT '', 
                dp_autoseek VARCHAR(1) DEFAULT '0', 
                dp_homepage VARCHAR(255) DEFAULT '', 
                dp_id VARCHAR(30) DEFAULT '', 
                dp_password VARCHAR(30) DEFAULT '', 
                dp_etc1 VARCHAR(255) DEFAULT '', 
                dp_etc2 VARCHAR(255) DEFAULT '', 
                dp_etc3 VARCHAR(255) DEFAULT '', 
                dp_hostype VARCHAR(1) NOT NULL, 
                dp_etc4 VARCHAR(60) DEFAULT '', 
                dp_etc5 VARCHAR(60) DEFAULT '', 
                dp_etc6 VARCHAR(60) DEFAULT '', 
                dp_etc7 VARCHAR(60) DEFAULT '', 
                dp_etc8 VARCHAR(60) DEFAULT '', 
                dp_etc9 VARCHAR(60) DEFAULT '', 
                dp_etc10 VARCHAR(60) DEFAULT '',
                PRIMARY KEY( dp_gubun, dp_code ))  "

        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(SQL)

        DB_EXECUTE(myCon, SQL, DbName)

    End Sub

    Private Sub EChartCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim SQL As String
        SQL = ""

        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length > 0 Then Exit Sub

        SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        SQL = SQL & " echart_chart VARCHAR(8) NOT NULL, "
        SQL = SQL & " PRIMARY KEY ( echart_chart)) "

        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(SQL)

        DB_EXECUTE(myCon, SQL, DbName)

    End Sub

    ''' <summary>
    ''' Creates the gsm table or, when it is listed, adds the date-range columns and re-keys the
    ''' table on gsm_symd. It then widens gsm_code if needed.
    ''' </summary>
    Private Sub GsmCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim SQL As String
        SQL = ""

        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length > 0 Then

            ' gsm_symd's absence triggers four ALTER statements in a fixed order. Existing rows
            ' receive gsm_symd '19950101' and gsm_eymd '99991231' from the column defaults.
            If FieldExist(DbName, tbName, "gsm_symd") = False Then

                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                ' gsm_eymd is placed AFTER gsm_symd, which is added earlier in the same statement.
                ' gsm_indanga is placed after the existing gsm_danga.
                SQL = SQL & " ADD gsm_symd VARCHAR(8) DEFAULT '19950101' NOT NULL AFTER gsm_code, "
                SQL = SQL & " ADD gsm_eymd VARCHAR(8) DEFAULT '99991231' NOT NULL AFTER gsm_symd, "
                SQL = SQL & " ADD gsm_jungji VARCHAR(8) DEFAULT '' AFTER gsm_eymd, "
                SQL = SQL & " ADD gsm_indanga DOUBLE DEFAULT 0 AFTER gsm_danga "

                DB_EXECUTE(myCon, SQL, DbName)

                ' Redefines gsm_myung as VARCHAR(40) with an empty default, matching the new-table
                ' definition.
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                SQL = SQL & " MODIFY gsm_myung VARCHAR(40) DEFAULT '' "

                DB_EXECUTE(myCon, SQL, DbName)

                ' The old primary key must be dropped before the next statement, because a table
                ' can hold only one primary key. The new key also needs gsm_symd, which the first
                ' ALTER created.
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                SQL = SQL & " DROP PRIMARY KEY "

                DB_EXECUTE(myCon, SQL, DbName)

                ' Every pre-existing row carries the same gsm_symd, so this key stays unique only
                ' if the existing gsm_code and gsm_gubun pairs were unique. After this, one code
                ' and gubun can hold one row per start date.
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                SQL = SQL & " ADD CONSTRAINT PRIMARY KEY (gsm_code, gsm_gubun, gsm_symd) "

                DB_EXECUTE(myCon, SQL, DbName)

            End If

            ' Checked whether or not the gsm_symd upgrade ran, so a table that already has the
            ' date columns still has gsm_code widened to VARCHAR(20).
            If FieldTypeExist(DbName, tbName, "gsm_code", "VARCHAR(20)") = False Then

                SQL = " ALTER TABLE " & tbName & " "
                SQL = SQL & " MODIFY gsm_code VARCHAR(20) NOT NULL "

                DB_EXECUTE(myCon, SQL, DbName)

            End If

            Exit Sub
        End If

        ' The new table starts with the upgraded layout: the date columns, gsm_indanga,
        ' VARCHAR(20) gsm_code and the three-column key. On later calls, both upgrade checks find
        ' nothing to change.
        SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        SQL = SQL & " gsm_code VARCHAR(20) NOT NULL, "
        SQL = SQL & " gsm_symd VARCHAR(8) DEFAULT '19950101' NOT NULL, "
        SQL = SQL & " gsm_eymd VARCHAR(8) DEFAULT '99991231' NOT NULL, "
        SQL = SQL & " gsm_jungji VARCHAR(8) DEFAULT '', "
        SQL = SQL & " gsm_myung VARCHAR(40) DEFAULT '', "
        SQL = SQL & " gsm_su INTEGER DEFAULT 0, "
        SQL = SQL & " gsm_danga DOUBLE DEFAULT 0, "
        SQL = SQL & " gsm_indanga DOUBLE DEFAULT 0, "
        SQL = SQL & " gsm_chamgo VARCHAR(255) DEFAULT '', "
        SQL = SQL & " gsm_username VARCHAR(20) DEFAULT '', "
        SQL = SQL & " gsm_gubun VARCHAR(10) NOT NULL, "
        SQL = SQL & " PRIMARY KEY ( gsm_code, gsm_gubun, gsm_symd )) "

        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(SQL)

        DB_EXECUTE(myCon, SQL, DbName)

    End Sub

    ''' <summary>
    ''' Creates the gcj table or, when it is listed, applies four independent upgrades, each gated
    ''' by its own existence or type check.
    ''' </summary>
    Private Sub GcjCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim SQL As String
        SQL = ""

        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length > 0 Then

            ' Adds gcj_sunapgubun right after gcj_ingubun, the same position it has in the
            ' new-table column order.
            If FieldExist(DbName, tbName, "gcj_sunapgubun") = False Then

                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                SQL = SQL & " ADD gcj_sunapgubun VARCHAR(3) DEFAULT '' AFTER gcj_ingubun "

                DB_EXECUTE(myCon, SQL, DbName)

            End If

            'gcj_indanga 필드 변경 추가
            If FieldExist(DbName, tbName, "gcj_indanga") = False Then

                ' gcj_indanga's absence alone adds all sixteen columns. Several AFTER clauses
                ' refer to columns added earlier in this same statement (gcj_etc5 after gcj_etc4,
                ' for example), so the clause order has to stay as written.
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                SQL = SQL & " ADD `gcj_indanga` DOUBLE DEFAULT 0 AFTER `gcj_danga`, "
                SQL = SQL & " ADD `gcj_codegubun` VARCHAR(10) DEFAULT '' AFTER `gcj_myung`, "
                SQL = SQL & " ADD `gcj_etc4` VARCHAR(255) DEFAULT '' AFTER `gcj_etc3`, "
                SQL = SQL & " ADD `gcj_etc5` VARCHAR(255) DEFAULT '' AFTER `gcj_etc4`, "
                SQL = SQL & " ADD `gcj_dc` CHAR(1) DEFAULT '0' AFTER `gcj_etc5`, "
                SQL = SQL & " ADD `gcj_indate` VARCHAR(20) DEFAULT '' AFTER `gcj_dc`, "
                SQL = SQL & " ADD `gcj_update` VARCHAR(20) DEFAULT '' AFTER `gcj_indate`, "
                SQL = SQL & " ADD `gcj_dcdate` VARCHAR(20) DEFAULT '' AFTER `gcj_update`, "
                SQL = SQL & " ADD `gcj_inuser` VARCHAR(20) DEFAULT '' AFTER `gcj_dcdate`, "
                SQL = SQL & " ADD `gcj_upuser` VARCHAR(20) DEFAULT '' AFTER `gcj_inuser`, "
                SQL = SQL & " ADD `gcj_dcuser` VARCHAR(20) DEFAULT '' AFTER `gcj_upuser`, "
                SQL = SQL & " ADD `gcj_boho1` VARCHAR(20) DEFAULT '' AFTER `gcj_dcuser`, "
                SQL = SQL & " ADD `gcj_bohotel1` VARCHAR(20) DEFAULT '' AFTER `gcj_boho1`, "
                SQL = SQL & " ADD `gcj_boho2` VARCHAR(20) DEFAULT '' AFTER `gcj_bohotel1`, "
                SQL = SQL & " ADD `gcj_bohotel2` VARCHAR(20) DEFAULT '' AFTER `gcj_boho2` "

                DB_EXECUTE(myCon, SQL, DbName)

            End If

            ' Only gcjindex0 is checked, so all three indexes are added together when it is
            ' missing. They are the same three that the CREATE statement defines inline.
            If IndexExist(DbName, tbName, "gcjindex0") = False Then

                SQL = " ALTER TABLE gcj "
                SQL = SQL & " ADD INDEX gcjindex0(gcj_ymd), "
                SQL = SQL & " ADD INDEX gcjindex1(gcj_gubun), "
                SQL = SQL & " ADD INDEX gcjindex2(gcj_num) "

                DB_EXECUTE(myCon, SQL, DbName)

            End If

            'gcj_code 필드 변경 추가
            If FieldTypeExist(DbName, tbName, "gcj_code", "VARCHAR(20)") = False Then

                ' Widens gcj_code to VARCHAR(20) NOT NULL when its type differs. On a freshly
                ' created table the column is nullable with an empty default, so FieldTypeExist
                ' decides whether this runs there.
                SQL = " ALTER TABLE " & tbName & " "
                SQL = SQL & " MODIFY gcj_code VARCHAR(20) NOT NULL "

                DB_EXECUTE(myCon, SQL, DbName)
            End If

            Exit Sub

        End If

        ' The new table includes every upgrade column and the three indexes, so the existence
        ' checks above find nothing to add on later calls.
        SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ("

        SQL = SQL & " gcj_chart VARCHAR(8) NOT NULL, "
        SQL = SQL & " gcj_ibymd VARCHAR(8) NOT NULL, "
        SQL = SQL & " gcj_gubun  CHAR(1) NOT NULL, "
        SQL = SQL & " gcj_ymd VARCHAR(8) NOT NULL, "
        SQL = SQL & " gcj_num VARCHAR(5) NOT NULL, "
        SQL = SQL & " gcj_dup INTEGER NOT NULL, "
        SQL = SQL & " gcj_code VARCHAR(20) DEFAULT '', "
        SQL = SQL & " gcj_myung VARCHAR(40) DEFAULT '', "
        SQL = SQL & " gcj_codegubun VARCHAR(10) DEFAULT '', "
        SQL = SQL & " gcj_su INTEGER DEFAULT 0, "
        SQL = SQL & " gcj_danga DOUBLE DEFAULT 0, "
        SQL = SQL & " gcj_indanga DOUBLE DEFAULT 0, "
        SQL = SQL & " gcj_kumak DOUBLE DEFAULT 0, "
        SQL = SQL & " gcj_kwange VARCHAR(2) DEFAULT '', "
        SQL = SQL & " gcj_bohoja VARCHAR(20) DEFAULT '',  "
        SQL = SQL & " gcj_suname VARCHAR(50) DEFAULT '', "
        SQL = SQL & " gcj_username VARCHAR(20) DEFAULT '', "
        SQL = SQL & " gcj_ingubun CHAR(2) DEFAULT '', "
        SQL = SQL & " gcj_sunapgubun VARCHAR(3) DEFAULT '', "
        SQL = SQL & " gcj_etc1 VARCHAR(60) DEFAULT '', "
        SQL = SQL & " gcj_etc2 VARCHAR(60) DEFAULT '', "
        SQL = SQL & " gcj_etc3 VARCHAR(60) DEFAULT '', "
        SQL = SQL & " gcj_etc4 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " gcj_etc5 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " gcj_dc CHAR(1) DEFAULT '0', "
        SQL = SQL & " gcj_indate VARCHAR(20) DEFAULT '', "
        SQL = SQL & " gcj_update VARCHAR(20) DEFAULT '', "
        SQL = SQL & " gcj_dcdate VARCHAR(20) DEFAULT '', "
        SQL = SQL & " gcj_inuser VARCHAR(20) DEFAULT '', "
        SQL = SQL & " gcj_upuser VARCHAR(20) DEFAULT '', "
        SQL = SQL & " gcj_dcuser VARCHAR(20) DEFAULT '', "
        SQL = SQL & " gcj_boho1 VARCHAR(20) DEFAULT '', "
        SQL = SQL & " gcj_bohotel1 VARCHAR(20) DEFAULT '', "
        SQL = SQL & " gcj_boho2 VARCHAR(20) DEFAULT '', "
        SQL = SQL & " gcj_bohotel2 VARCHAR(20) DEFAULT '', "
        ' Rows are unique by chart, gcj_ibymd, gubun, date, gcj_dup and number. gcjindex0 to
        ' gcjindex2 give single-column lookups on date, gubun and number, which the composite key
        ' alone serves only from its leftmost column.
        SQL = SQL & " PRIMARY KEY ( gcj_chart, gcj_ibymd, gcj_gubun, gcj_ymd, gcj_dup, gcj_num ), "
        SQL = SQL & " INDEX gcjindex0(gcj_ymd), "
        SQL = SQL & " INDEX gcjindex1(gcj_gubun), "
        SQL = SQL & " INDEX gcjindex2(gcj_num) "
        SQL = SQL & " ) "

        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(SQL)

        DB_EXECUTE(myCon, SQL, DbName)

    End Sub

    ''' <summary>
    ''' Creates the gcjm table keyed by date, gubun and number. An existing gcjm table is never
    ''' altered.
    ''' </summary>
    Private Sub GcjmCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim SQL As String
        SQL = ""

        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length > 0 Then Exit Sub

        SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ("
        SQL = SQL & " gcjm_ymd VARCHAR(8) NOT NULL, "
        SQL = SQL & " gcjm_gubun CHAR(1) NOT NULL, "
        SQL = SQL & " gcjm_num VARCHAR(5) NOT NULL, "
        SQL = SQL & " gcjm_chart VARCHAR(8) NOT NULL, "
        SQL = SQL & " gcjm_ibymd VARCHAR(8) NOT NULL, "
        SQL = SQL & " gcjm_suname VARCHAR(50) DEFAULT '', "
        SQL = SQL & " gcjm_sex CHAR(1) DEFAULT '', "
        SQL = SQL & " gcjm_nai VARCHAR(3) DEFAULT '', "
        SQL = SQL & " gcjm_birthday VARCHAR(8) DEFAULT '', "
        SQL = SQL & " gcjm_bscode VARCHAR(9) DEFAULT '', "
        ' gcjm_chamgo is TEXT with no default, so rows that omit it store NULL, unlike the ''
        ' defaults on the VARCHAR columns.
        SQL = SQL & " gcjm_chamgo TEXT , "
        SQL = SQL & " gcjm_dc CHAR(1) DEFAULT '0', "
        SQL = SQL & " gcjm_indate VARCHAR(20) DEFAULT '', "
        SQL = SQL & " gcjm_update VARCHAR(20) DEFAULT '', "
        SQL = SQL & " gcjm_dcdate VARCHAR(20) DEFAULT '', "
        SQL = SQL & " gcjm_inuser VARCHAR(20) DEFAULT '', "
        SQL = SQL & " gcjm_upuser VARCHAR(20) DEFAULT '', "
        SQL = SQL & " gcjm_dcuser VARCHAR(20) DEFAULT '', "
        SQL = SQL & " gcjm_etc1 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " gcjm_etc2 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " gcjm_etc3 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " gcjm_etc4 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " gcjm_etc5 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " PRIMARY KEY ( gcjm_ymd, gcjm_gubun, gcjm_num ))  "

        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(SQL)

        DB_EXECUTE(myCon, SQL, DbName)

    End Sub

    ''' <summary>
    ''' Creates the po table with one row per chart, po_ibymd, date and po_itgubun. An existing po
    ''' table is never altered.
    ''' </summary>
    Private Sub PoCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim SQL As String
        SQL = ""

        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length > 0 Then Exit Sub

        SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        SQL = SQL & " po_chart VARCHAR(8) NOT NULL, "
        SQL = SQL & " po_ibymd VARCHAR(8) NOT NULL, "
        SQL = SQL & " po_ymd VARCHAR(8) NOT NULL, "
        SQL = SQL & " po_itgubun VARCHAR(1) NOT NULL, "
        SQL = SQL & " po_susulymd VARCHAR(8) DEFAULT '', "
        SQL = SQL & " po_remark TEXT, "
        SQL = SQL & " po_operation VARCHAR(255) DEFAULT '', "
        SQL = SQL & " po_username VARCHAR(20) DEFAULT '', "
        SQL = SQL & " po_upuser VARCHAR(20) DEFAULT '', "
        SQL = SQL & " po_indate VARCHAR(20) DEFAULT '', "
        SQL = SQL & " po_update VARCHAR(20) DEFAULT '', "
        SQL = SQL & " po_etc1 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " po_etc2 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " po_etc3 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " PRIMARY KEY (po_chart, po_ibymd, po_ymd, po_itgubun ))  "

        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(SQL)

        DB_EXECUTE(myCon, SQL, DbName)

    End Sub

    ''' <summary>
    ''' Creates the sjc table or, when it is listed without sjc_index, re-keys it so one chart can
    ''' hold a row per sjc_index value.
    ''' </summary>
    Private Sub SJcCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim SQL As String
        SQL = ""

        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length > 0 Then

            ' sjc_index's absence triggers the single combined ALTER below. If sjc_index exists,
            ' nothing else is checked.
            If FieldExist(DbName, tbName, "sjc_index") = False Then

                ' Dropping the old key and adding the new one in the same ALTER means the table is
                ' never left without a primary key between statements. FIRST puts sjc_index at the
                ' front of the column list.
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                SQL = SQL & " DROP PRIMARY KEY, "
                SQL = SQL & " ADD sjc_index VARCHAR(1) DEFAULT '0' NOT NULL FIRST, "
                SQL = SQL & " ADD sjc_rtf TEXT, "
                SQL = SQL & " ADD sjc_etc1 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD sjc_etc2 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD sjc_etc3 VARCHAR(255) DEFAULT '', "
                ' Each existing row gets sjc_index '0', so the new key stays unique only if the
                ' existing sjc_chart values are distinct.
                SQL = SQL & " ADD PRIMARY KEY ( sjc_index, sjc_chart ) "

                DB_EXECUTE(myCon, SQL, DbName)

            End If

            Exit Sub

        End If

        ' A new table starts in the re-keyed layout with sjc_index defaulting to '0', so rows
        ' inserted without an index land in the '0' slot for their chart.
        SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        SQL = SQL & " sjc_index VARCHAR(1) DEFAULT '0' NOT NULL, "
        SQL = SQL & " sjc_chart VARCHAR(8) NOT NULL, "
        SQL = SQL & " sjc_jc TEXT, "
        SQL = SQL & " sjc_rtf TEXT, "
        SQL = SQL & " sjc_etc1 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " sjc_etc2 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " sjc_etc3 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " PRIMARY KEY ( sjc_index, sjc_chart )) "

        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(SQL)

        DB_EXECUTE(myCon, SQL, DbName)

    End Sub

End Class
