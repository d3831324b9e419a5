' Creates seven MySQL table layouts when a table is missing and brings older copies of six of them
' up to the current columns and indexes. Every method reads the shared _dataTable to decide
' between the two paths, so _dataTable must be filled before any of them runs; when it is Nothing,
' a method does nothing. On the create path the full CREATE TABLE text is built and passed to
' DB_EXECUTE, and it is also handed to _dbEngineService when WSREC.DBEtc is "4". On the upgrade
' path, FieldExist, FieldTypeExist and IndexExist guard each ALTER, so only the missing pieces are
' applied.
Imports MySql.Data.MySqlClient
Imports ConvenientLib
Imports pelnodexVarSetup

Partial Public Class clsConnection

    ''' <summary>
    ''' Keyed by pcl_code, which is the only NOT NULL column. On an existing table it adds the two
    ''' pcl_ps columns and resizes pcl_code when they are out of date.
    ''' </summary>
    Private Sub PtCodeListCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim strSQL As String = ""

        ' With no table list there is no way to tell create from upgrade, so the method returns
        ' without touching the database.
        If _dataTable Is Nothing Then Exit Sub

        ' The filter matches on database and table name together. A row found means the table is
        ' already listed, which selects the upgrade branch below.
        Dim DR As DataRow() = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))

        ' A table missing from _dataTable takes this branch even if it exists on the server. IF
        ' NOT EXISTS then turns the CREATE into a no-op, and the upgrade checks in the Else branch
        ' do not run on that call.
        If DR.Length = 0 Then
            ' Every column except the key has a DEFAULT, so an INSERT only needs to supply
            ' pcl_code.
            strSQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            strSQL = strSQL + " pcl_code VARCHAR(20) NOT NULL, "
            strSQL = strSQL + " pcl_base VARCHAR(20) DEFAULT '', "
            strSQL = strSQL + " pcl_baseetc VARCHAR(20) DEFAULT '', "
            strSQL = strSQL + " pcl_name VARCHAR(255) DEFAULT '', "
            strSQL = strSQL + " pcl_term INTEGER DEFAULT 0, "
            strSQL = strSQL + " pcl_pspertime INTEGER DEFAULT 0, "
            strSQL = strSQL + " pcl_psperterm INTEGER DEFAULT 0, "
            strSQL = strSQL + " pcl_username VARCHAR(20) DEFAULT '', "
            strSQL = strSQL + " pcl_etc1 VARCHAR(255) DEFAULT '', "
            strSQL = strSQL + " pcl_etc2 VARCHAR(255) DEFAULT '', "
            strSQL = strSQL + " pcl_etc3 VARCHAR(255) DEFAULT '', "
            strSQL = strSQL + " PRIMARY KEY ( pcl_code )) "

            ' When DBEtc is "4", the same CREATE text also goes to the engine service before
            ' DB_EXECUTE runs it, so both see an identical definition.
            If WSREC.DBEtc = "4" Then
                _dbEngineService.AppendEngineQuery(strSQL)
            End If

            ' Runs the CREATE with DbName passed alongside the connection. The statement also
            ' names DbName explicitly in its table reference.
            Call DB_EXECUTE(myCon, strSQL, DbName)

        Else
            ' Only pcl_pspertime is checked, but both pcl_ps columns are added in one statement. A
            ' table that has one of them and not the other is outside what this check handles.
            If FieldExist(DbName, tbName, "pcl_pspertime") = False Then
                strSQL = " ALTER TABLE " & DbName & "." & tbName & " "
                ' Clauses in one ALTER apply in order. pcl_psperterm first lands after pcl_term,
                ' then pcl_pspertime is inserted after pcl_term ahead of it. The result is term,
                ' pspertime, psperterm, the same order as the CREATE.
                strSQL = strSQL & " ADD pcl_psperterm INTEGER DEFAULT 0 AFTER pcl_term, "
                strSQL = strSQL & " ADD pcl_pspertime INTEGER DEFAULT 0 AFTER pcl_term "

                Call DB_EXECUTE(myCon, strSQL, DbName)
            End If

            ' FieldTypeExist compares the column's declared type with the literal "VARCHAR(20)".
            ' Any other size or type triggers the MODIFY.
            If FieldTypeExist(DbName, tbName, "pcl_code", "VARCHAR(20)") = False Then
                strSQL = " ALTER TABLE " & tbName & " "
                ' MODIFY restates the whole column definition, so any attribute wanted on pcl_code
                ' must be written here. Existing values longer than 20 characters would not fit
                ' the new size.
                strSQL = strSQL & " MODIFY pcl_code VARCHAR(20) NOT NULL "

                Call DB_EXECUTE(myCon, strSQL, DbName)
            End If

        End If
    End Sub

    ''' <summary>
    ''' io_auto is an auto-increment DOUBLE primary key. The upgrade path adds the count, progress
    ''' and center columns to older tables, each behind its own existence check.
    ''' </summary>
    Private Sub InstrOrderCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim strSQL As String = ""

        If _dataTable Is Nothing Then Exit Sub

        Dim DR As DataRow() = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))

        ' Same create-or-upgrade decision as the other methods. Only the column list and index
        ' definitions differ.
        If DR.Length = 0 Then
            strSQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            strSQL = strSQL + " io_auto DOUBLE NOT NULL AUTO_INCREMENT, "
            strSQL = strSQL + " io_saup VARCHAR(2) DEFAULT '', "
            strSQL = strSQL + " io_weibgu VARCHAR(1) DEFAULT '', "
            strSQL = strSQL + " io_chart VARCHAR(8) DEFAULT '', "
            strSQL = strSQL + " io_yuhyung VARCHAR(2) DEFAULT '', "
            strSQL = strSQL + " io_jinchal VARCHAR(2) DEFAULT '', "
            strSQL = strSQL + " io_ymd VARCHAR(8) DEFAULT '', "
            ' io_center and io_centername are NOT NULL with no DEFAULT, so every INSERT must
            ' supply both.
            strSQL = strSQL + " io_center VARCHAR(10) NOT NULL, "
            strSQL = strSQL + " io_centername VARCHAR(100) NOT NULL, "
            strSQL = strSQL + " io_bcode VARCHAR(2) DEFAULT '', "
            strSQL = strSQL + " io_dup INTEGER DEFAULT 0, "
            strSQL = strSQL + " io_count INTEGER DEFAULT 0, "
            strSQL = strSQL + " io_lymd VARCHAR(8) DEFAULT '', "
            strSQL = strSQL + " io_chk VARCHAR(1) DEFAULT '0', "
            strSQL = strSQL + " io_suname VARCHAR(50) DEFAULT '', "
            strSQL = strSQL + " io_sex VARCHAR(1) DEFAULT '', "
            strSQL = strSQL + " io_age VARCHAR(3) DEFAULT '', "
            strSQL = strSQL + " io_bscode VARCHAR(20) DEFAULT '', "
            strSQL = strSQL + " io_orders TEXT, "
            strSQL = strSQL + " io_ordersrtf TEXT, "
            strSQL = strSQL + " io_progress TEXT, "
            strSQL = strSQL + " io_progressrtf TEXT, "
            strSQL = strSQL + " io_dc VARCHAR(1) NOT NULL DEFAULT '0', "
            strSQL = strSQL + " io_indate VARCHAR(20) DEFAULT '', "
            strSQL = strSQL + " io_update VARCHAR(20) DEFAULT '', "
            strSQL = strSQL + " io_dcdate VARCHAR(20) DEFAULT '', "
            strSQL = strSQL + " io_inuser VARCHAR(20) DEFAULT '', "
            strSQL = strSQL + " io_upuser VARCHAR(20) DEFAULT '', "
            strSQL = strSQL + " io_dcuser VARCHAR(20) DEFAULT '', "
            strSQL = strSQL + " io_insign MEDIUMBLOB, "
            strSQL = strSQL + " io_upsign MEDIUMBLOB, "
            strSQL = strSQL + " io_dcsign MEDIUMBLOB, "
            strSQL = strSQL + " io_incert TEXT, "
            strSQL = strSQL + " io_upcert TEXT, "
            strSQL = strSQL + " io_dccert TEXT, "
            strSQL = strSQL + " io_etc1 VARCHAR(255) DEFAULT '', "
            strSQL = strSQL + " io_etc2 VARCHAR(255) DEFAULT '', "
            strSQL = strSQL + " io_etc3 VARCHAR(255) DEFAULT '', "
            strSQL = strSQL + " io_etc4 VARCHAR(255) DEFAULT '', "
            strSQL = strSQL + " io_etc5 VARCHAR(255) DEFAULT '', "
            strSQL = strSQL + " PRIMARY KEY ( io_auto ), "
            ' emrioindex1 is a composite index whose leftmost columns are io_saup, io_weibgu and
            ' io_chart. Lookups benefit only when they filter on a leading prefix of this column
            ' list.
            strSQL = strSQL + " INDEX emrioindex1 ( io_saup, io_weibgu, io_chart, io_yuhyung, io_jinchal, io_ymd, io_center, io_bcode, io_dup, io_dc )) "

            If WSREC.DBEtc = "4" Then
                _dbEngineService.AppendEngineQuery(strSQL)
            End If

            Call DB_EXECUTE(myCon, strSQL, DbName)

        Else
            ' Each upgrade check stands alone, so a table at any older stage gets just the columns
            ' it lacks, and a second run changes nothing.
            If FieldExist(DbName, tbName, "io_count") = False Then
                strSQL = " ALTER TABLE " & DbName & "." & tbName & " "
                strSQL = strSQL & " ADD io_count INTEGER DEFAULT 0 AFTER io_dup "

                Call DB_EXECUTE(myCon, strSQL, DbName)
            End If
            ' Only io_progress is tested, yet io_progressrtf is added in the same statement.
            If FieldExist(DbName, tbName, "io_progress") = False Then
                strSQL = " ALTER TABLE " & DbName & "." & tbName & " "
                ' Applied in order, progressrtf goes after ordersrtf and then progress is placed
                ' between them. This gives ordersrtf, progress, progressrtf, matching the CREATE
                ' layout.
                strSQL = strSQL & " ADD io_progressrtf TEXT AFTER io_ordersrtf, "
                strSQL = strSQL & " ADD io_progress TEXT AFTER io_ordersrtf "

                Call DB_EXECUTE(myCon, strSQL, DbName)
            End If

            ' Adding the center columns also changes emrioindex1, so the index is dropped and
            ' re-added with io_center inside the same ALTER. The DROP assumes emrioindex1 already
            ' exists on the old table.
            If FieldExist(DbName, tbName, "io_center") = False Then
                strSQL = " ALTER TABLE " & DbName & "." & tbName & " "
                strSQL = strSQL & " DROP INDEX emrioindex1, "
                strSQL = strSQL & " ADD io_centername VARCHAR(100) NOT NULL AFTER io_ymd, "
                ' io_centername is added after io_ymd first, then io_center is slotted in front of
                ' it, giving ymd, center, centername as in the CREATE.
                strSQL = strSQL & " ADD io_center VARCHAR(10) NOT NULL AFTER io_ymd, "
                strSQL = strSQL & " ADD INDEX emrioindex1 ( io_saup, io_weibgu, io_chart, io_yuhyung, io_jinchal, io_ymd, io_center, io_bcode, io_dup, io_dc )"

                Call DB_EXECUTE(myCon, strSQL, DbName)

            End If
        End If
    End Sub

    ''' <summary>
    ''' A line-item table whose iol_ioauto has the same DOUBLE type as io_auto. No foreign key is
    ''' declared, so the database does not enforce that the two values match.
    ''' </summary>
    Private Sub InstrOrderListCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim strSQL As String = ""

        If _dataTable Is Nothing Then Exit Sub

        Dim DR As DataRow() = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))

        If DR.Length = 0 Then
            strSQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            strSQL = strSQL + " iol_auto DOUBLE NOT NULL AUTO_INCREMENT, "
            ' Defaults to 0 rather than NULL, so an item inserted without a parent value carries 0
            ' in this column.
            strSQL = strSQL + " iol_ioauto DOUBLE DEFAULT 0, "
            strSQL = strSQL + " iol_dup INTEGER DEFAULT 0, "
            strSQL = strSQL + " iol_ymd VARCHAR(8) DEFAULT '', "
            strSQL = strSQL + " iol_lymd VARCHAR(8) DEFAULT '', "
            strSQL = strSQL + " iol_center VARCHAR(10) NOT NULL, "
            strSQL = strSQL + " iol_centername VARCHAR(100) NOT NULL, "
            strSQL = strSQL + " iol_chk VARCHAR(1) DEFAULT '0', "
            strSQL = strSQL + " iol_base VARCHAR(20) DEFAULT '', "
            strSQL = strSQL + " iol_basename VARCHAR(255) DEFAULT '', "
            strSQL = strSQL + " iol_baseetc VARCHAR(20) DEFAULT '', "
            strSQL = strSQL + " iol_etcname VARCHAR(255) DEFAULT '', "
            strSQL = strSQL + " iol_ilto DOUBLE DEFAULT 0, "
            strSQL = strSQL + " iol_chamgo VARCHAR(255) DEFAULT '', "
            strSQL = strSQL + " iol_dc VARCHAR(1) NOT NULL DEFAULT '0', "
            strSQL = strSQL + " iol_indate VARCHAR(20) DEFAULT '', "
            strSQL = strSQL + " iol_update VARCHAR(20) DEFAULT '', "
            strSQL = strSQL + " iol_dcdate VARCHAR(20) DEFAULT '', "
            strSQL = strSQL + " iol_inuser VARCHAR(20) DEFAULT '', "
            strSQL = strSQL + " iol_upuser VARCHAR(20) DEFAULT '', "
            strSQL = strSQL + " iol_dcuser VARCHAR(20) DEFAULT '', "
            strSQL = strSQL + " iol_insign MEDIUMBLOB, "
            strSQL = strSQL + " iol_upsign MEDIUMBLOB, "
            strSQL = strSQL + " iol_dcsign MEDIUMBLOB, "
            strSQL = strSQL + " iol_incert TEXT, "
            strSQL = strSQL + " iol_upcert TEXT, "
            strSQL = strSQL + " iol_dccert TEXT, "
            strSQL = strSQL + " iol_etc1 VARCHAR(255) DEFAULT '', "
            strSQL = strSQL + " iol_etc2 VARCHAR(255) DEFAULT '', "
            strSQL = strSQL + " iol_etc3 VARCHAR(255) DEFAULT '', "
            strSQL = strSQL + " iol_etc4 VARCHAR(255) DEFAULT '', "
            strSQL = strSQL + " iol_etc5 VARCHAR(255) DEFAULT '', "
            strSQL = strSQL + " PRIMARY KEY ( iol_auto ), "
            ' emriolindex1 starts with the primary key iol_auto, so it serves lookups that filter
            ' on iol_auto plus the following columns in order.
            strSQL = strSQL + " INDEX emriolindex1 ( iol_auto, iol_dup, iol_ymd, iol_center, iol_chk, iol_baseetc, iol_dc ), "
            ' emriolindex2 leads with iol_ioauto, which lets all rows sharing one iol_ioauto value
            ' be read through this index.
            strSQL = strSQL + " INDEX emriolindex2 ( iol_ioauto, iol_center, iol_ymd, iol_chk, iol_base, iol_baseetc, iol_dc )) "

            If WSREC.DBEtc = "4" Then
                _dbEngineService.AppendEngineQuery(strSQL)
            End If

            Call DB_EXECUTE(myCon, strSQL, DbName)

        Else
            ' Same drop-and-rebuild pattern as the order table: emriolindex1 is recreated in the
            ' same statement that adds iol_center and iol_centername.
            If FieldExist(DbName, tbName, "iol_center") = False Then
                strSQL = " ALTER TABLE " & DbName & "." & tbName & " "
                strSQL = strSQL & " DROP INDEX emriolindex1, "
                strSQL = strSQL & " ADD iol_centername VARCHAR(100) NOT NULL AFTER iol_lymd, "
                strSQL = strSQL & " ADD iol_center VARCHAR(10) NOT NULL AFTER iol_lymd, "
                strSQL = strSQL & " ADD INDEX emriolindex1 ( iol_auto, iol_dup, iol_ymd, iol_center, iol_chk, iol_baseetc, iol_dc ) "

                Call DB_EXECUTE(myCon, strSQL, DbName)
            End If

            ' IndexExist checks by index name only. An index that exists under this name with
            ' different columns is left as it is.
            If IndexExist(DbName, tbName, "emriolindex2") = False Then
                strSQL = " ALTER TABLE " & DbName & "." & tbName & " "
                strSQL = strSQL & " ADD INDEX emriolindex2 ( iol_ioauto, iol_center, iol_ymd, iol_chk, iol_base, iol_baseetc, iol_dc ) "

                Call DB_EXECUTE(myCon, strSQL, DbName)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Carries both ps_ioauto and ps_iolauto as DOUBLE columns, the same type as the two auto keys
    ''' above. It holds the most upgrade steps of any method here, each guarded separately.
    ''' </summary>
    Private Sub PtScheduleCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim strSQL As String = ""

        If _dataTable Is Nothing Then Exit Sub

        Dim DR As DataRow() = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))

        ' A fresh table gets emrpsindex1 to 3 from the CREATE. Older tables receive missing
        ' columns and indexes through the checks in the Else branch.
        If DR.Length = 0 Then
            strSQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            strSQL = strSQL + " ps_auto DOUBLE NOT NULL AUTO_INCREMENT, "
            strSQL = strSQL + " ps_ioauto DOUBLE DEFAULT 0, "
            strSQL = strSQL + " ps_iolauto DOUBLE DEFAULT 0, "
            strSQL = strSQL + " ps_saup VARCHAR(2) DEFAULT '', "
            strSQL = strSQL + " ps_weibgu VARCHAR(1) DEFAULT '', "
            strSQL = strSQL + " ps_chart VARCHAR(8) DEFAULT '', "
            strSQL = strSQL + " ps_yuhyung VARCHAR(2) DEFAULT '', "
            strSQL = strSQL + " ps_jinchal VARCHAR(2) DEFAULT '', "
            strSQL = strSQL + " ps_ymd VARCHAR(8) DEFAULT '', "
            strSQL = strSQL + " ps_center VARCHAR(10) NOT NULL, "
            strSQL = strSQL + " ps_centername VARCHAR(100) NOT NULL, "
            strSQL = strSQL + " ps_bcode VARCHAR(2) DEFAULT '', "
            strSQL = strSQL + " ps_baseetc VARCHAR(20) DEFAULT '', "
            strSQL = strSQL + " ps_dup INTEGER DEFAULT 0, "
            strSQL = strSQL + " ps_etcname VARCHAR(255) DEFAULT '', "
            strSQL = strSQL + " ps_base VARCHAR(20) DEFAULT '', "
            strSQL = strSQL + " ps_basename VARCHAR(255) DEFAULT '', "
            strSQL = strSQL + " ps_operator VARCHAR(20) DEFAULT '', "
            strSQL = strSQL + " ps_opername VARCHAR(50) DEFAULT '', "
            strSQL = strSQL + " ps_stime VARCHAR(4) DEFAULT '', "
            strSQL = strSQL + " ps_etime VARCHAR(4) DEFAULT '', "
            ' ps_added defaults to '1' both here and in the ALTER below, so rows inserted without
            ' this column, and rows already present when it is added, start at '1'.
            strSQL = strSQL + " ps_added VARCHAR(1) DEFAULT '1', "
            strSQL = strSQL + " ps_chk VARCHAR(1) DEFAULT '0', "
            strSQL = strSQL + " ps_suname VARCHAR(50) DEFAULT '', "
            strSQL = strSQL + " ps_sex VARCHAR(1) DEFAULT '', "
            strSQL = strSQL + " ps_age VARCHAR(3) DEFAULT '', "
            strSQL = strSQL + " ps_bscode VARCHAR(20) DEFAULT '', "
            strSQL = strSQL + " ps_jyauto DOUBLE DEFAULT 0, "
            strSQL = strSQL + " ps_yscode VARCHAR(20) DEFAULT '', "
            strSQL = strSQL + " ps_ysmyung VARCHAR(255) DEFAULT '', "
            strSQL = strSQL + " ps_ilto DOUBLE DEFAULT 0, "
            strSQL = strSQL + " ps_chamgo VARCHAR(255) DEFAULT '', "
            strSQL = strSQL + " ps_dc VARCHAR(1) NOT NULL DEFAULT '0', "
            strSQL = strSQL + " ps_indate VARCHAR(20) DEFAULT '', "
            strSQL = strSQL + " ps_update VARCHAR(20) DEFAULT '', "
            strSQL = strSQL + " ps_addate VARCHAR(20) DEFAULT '', "
            strSQL = strSQL + " ps_dcdate VARCHAR(20) DEFAULT '', "
            strSQL = strSQL + " ps_inuser VARCHAR(20) DEFAULT '', "
            strSQL = strSQL + " ps_upuser VARCHAR(20) DEFAULT '', "
            strSQL = strSQL + " ps_aduser VARCHAR(20) DEFAULT '', "
            strSQL = strSQL + " ps_dcuser VARCHAR(20) DEFAULT '', "
            strSQL = strSQL + " ps_insign MEDIUMBLOB, "
            strSQL = strSQL + " ps_upsign MEDIUMBLOB, "
            strSQL = strSQL + " ps_adsign MEDIUMBLOB, "
            strSQL = strSQL + " ps_dcsign MEDIUMBLOB, "
            strSQL = strSQL + " ps_incert TEXT, "
            strSQL = strSQL + " ps_upcert TEXT, "
            strSQL = strSQL + " ps_adcert TEXT, "
            strSQL = strSQL + " ps_dccert TEXT, "
            strSQL = strSQL + " ps_etc1 VARCHAR(255) DEFAULT '', "
            strSQL = strSQL + " ps_etc2 VARCHAR(255) DEFAULT '', "
            strSQL = strSQL + " ps_etc3 VARCHAR(255) DEFAULT '', "
            strSQL = strSQL + " ps_etc4 VARCHAR(255) DEFAULT '', "
            strSQL = strSQL + " ps_etc5 VARCHAR(255) DEFAULT '', "
            strSQL = strSQL + " PRIMARY KEY ( ps_auto ), "
            strSQL = strSQL + " INDEX emrpsindex1 ( ps_ioauto, ps_iolauto, ps_saup, ps_weibgu, ps_chart, ps_yuhyung, ps_jinchal, ps_ymd, ps_center, ps_bcode, ps_baseetc, ps_dup, ps_operator, ps_dc ), "
            ' emrpsindex2 leads with ps_chart and ps_ymd. emrpsindex3 leads with ps_ymd and
            ' ps_weibgu, serving a different filter order over the same table.
            strSQL = strSQL + " INDEX emrpsindex2 ( ps_chart, ps_ymd, ps_jyauto, ps_yscode, ps_dc ), "
            strSQL = strSQL + " INDEX emrpsindex3 ( ps_ymd, ps_weibgu, ps_operator, ps_jyauto, ps_dc )) "

            If WSREC.DBEtc = "4" Then
                _dbEngineService.AppendEngineQuery(strSQL)
            End If

            Call DB_EXECUTE(myCon, strSQL, DbName)

        Else
            ' ps_added stands in for the whole group of five ad columns. If it is missing, all
            ' five are added in one ALTER, each placed after its up counterpart.
            If FieldExist(DbName, tbName, "ps_added") = False Then
                strSQL = " ALTER TABLE " & DbName & "." & tbName & " "
                ' Each AFTER names a different anchor column, so these clauses do not depend on
                ' each other's order.
                strSQL = strSQL & " ADD ps_added VARCHAR(1) DEFAULT '1' AFTER ps_etime, "
                strSQL = strSQL & " ADD ps_addate VARCHAR(20) DEFAULT '' AFTER ps_update, "
                strSQL = strSQL & " ADD ps_aduser VARCHAR(20) DEFAULT '' AFTER ps_upuser, "
                strSQL = strSQL & " ADD ps_adsign MEDIUMBLOB AFTER ps_upsign, "
                strSQL = strSQL & " ADD ps_adcert TEXT AFTER ps_upcert "

                Call DB_EXECUTE(myCon, strSQL, DbName)
            End If
            ' This runs before the center step below. Because emrpsindex2 does not include
            ' ps_center, the later index rebuild leaves it unaffected.
            If IndexExist(DbName, tbName, "emrpsindex2") = False Then
                strSQL = " ALTER TABLE " & DbName & "." & tbName & " "
                strSQL = strSQL & " ADD INDEX emrpsindex2 ( ps_chart, ps_ymd, ps_jyauto, ps_yscode, ps_dc ) "

                Call DB_EXECUTE(myCon, strSQL, DbName)
            End If

            ' emrpsindex1 is dropped and re-added in the same statement as the new center columns,
            ' so the rebuilt index includes ps_center between ps_ymd and ps_bcode.
            If FieldExist(DbName, tbName, "ps_center") = False Then
                strSQL = " ALTER TABLE " & DbName & "." & tbName & " "
                strSQL = strSQL & " DROP INDEX emrpsindex1, "
                strSQL = strSQL & " ADD ps_centername VARCHAR(100) NOT NULL AFTER ps_ymd, "
                strSQL = strSQL & " ADD ps_center VARCHAR(10) NOT NULL AFTER ps_ymd, "
                strSQL = strSQL & " ADD INDEX emrpsindex1 ( ps_ioauto, ps_iolauto, ps_saup, ps_weibgu, ps_chart, ps_yuhyung, ps_jinchal, ps_ymd, ps_center, ps_bcode, ps_baseetc, ps_dup, ps_operator, ps_dc ) "

                Call DB_EXECUTE(myCon, strSQL, DbName)
            End If

            ' Added only when absent by name. The column list matches the one in the CREATE.
            If IndexExist(DbName, tbName, "emrpsindex3") = False Then
                strSQL = " ALTER TABLE " & DbName & "." & tbName & " "
                strSQL = strSQL & " ADD INDEX emrpsindex3 ( ps_ymd, ps_weibgu, ps_operator, ps_jyauto, ps_dc ) "

                Call DB_EXECUTE(myCon, strSQL, DbName)
            End If
            ' emrpsindex5 leads with ps_operator and covers ps_chart, ps_ymd and ps_dc after it.
            If IndexExist(DbName, tbName, "emrpsindex5") = False Then
                strSQL = " ALTER TABLE " & DbName & "." & tbName & " "
                strSQL = strSQL & " ADD INDEX emrpsindex5 ( ps_operator, ps_chart, ps_ymd, ps_dc ) "

                Call DB_EXECUTE(myCon, strSQL, DbName)
            End If

            ' The type test is a literal string comparison against "VARCHAR(20)", just as in the
            ' other FieldTypeExist checks.
            If FieldTypeExist(DbName, tbName, "ps_yscode", "VARCHAR(20)") = False Then
                strSQL = " ALTER TABLE " & tbName & " "
                ' Written as a full column definition because MODIFY replaces it entirely,
                ' including nullability and default.
                strSQL = strSQL & " MODIFY ps_yscode VARCHAR(20) NOT NULL "

                Call DB_EXECUTE(myCon, strSQL, DbName)
            End If

        End If
    End Sub

    ''' <summary>
    ''' A header table keyed by di_auto. The only upgrade step adds di_gubun to older tables.
    ''' </summary>
    Private Sub DrugInCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim strSQL As String = ""

        If _dataTable Is Nothing Then Exit Sub

        Dim DR As DataRow() = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))

        If DR.Length = 0 Then
            strSQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            strSQL = strSQL + " di_auto DOUBLE NOT NULL AUTO_INCREMENT, "
            strSQL = strSQL + " di_saup VARCHAR(2) DEFAULT '', "
            strSQL = strSQL + " di_yoyangkiho VARCHAR(20) DEFAULT '', "
            strSQL = strSQL + " di_quarter VARCHAR(10) DEFAULT '', "
            strSQL = strSQL + " di_ymd VARCHAR(8) DEFAULT '', "
            ' di_gubun is CHAR(1), fixed width, unlike the VARCHAR(1) flag columns used elsewhere
            ' in this file.
            strSQL = strSQL + " di_gubun CHAR(1) DEFAULT '', "
            strSQL = strSQL + " di_hospital VARCHAR(255) DEFAULT '', "
            strSQL = strSQL + " di_operator VARCHAR(20) DEFAULT '', "
            strSQL = strSQL + " di_opername VARCHAR(50) DEFAULT '', "
            strSQL = strSQL + " di_dc VARCHAR(1) NOT NULL DEFAULT '0', "
            strSQL = strSQL + " di_indate VARCHAR(20) DEFAULT '', "
            strSQL = strSQL + " di_update VARCHAR(20) DEFAULT '', "
            strSQL = strSQL + " di_dcdate VARCHAR(20) DEFAULT '', "
            strSQL = strSQL + " di_inuser VARCHAR(20) DEFAULT '', "
            strSQL = strSQL + " di_upuser VARCHAR(20) DEFAULT '', "
            strSQL = strSQL + " di_dcuser VARCHAR(20) DEFAULT '', "
            strSQL = strSQL + " di_insign MEDIUMBLOB, "
            strSQL = strSQL + " di_upsign MEDIUMBLOB, "
            strSQL = strSQL + " di_dcsign MEDIUMBLOB, "
            strSQL = strSQL + " di_incert TEXT, "
            strSQL = strSQL + " di_upcert TEXT, "
            strSQL = strSQL + " di_dccert TEXT, "
            strSQL = strSQL + " di_etc1 VARCHAR(255) DEFAULT '', "
            strSQL = strSQL + " di_etc2 VARCHAR(255) DEFAULT '', "
            strSQL = strSQL + " di_etc3 VARCHAR(255) DEFAULT '', "
            strSQL = strSQL + " di_etc4 VARCHAR(255) DEFAULT '', "
            strSQL = strSQL + " di_etc5 VARCHAR(255) DEFAULT '', "
            strSQL = strSQL + " PRIMARY KEY ( di_auto ), "
            ' emrdiindex1 orders di_saup, di_yoyangkiho, di_quarter, di_ymd and then di_dc.
            strSQL = strSQL + " INDEX emrdiindex1 ( di_saup, di_yoyangkiho, di_quarter, di_ymd, di_dc )) "

            If WSREC.DBEtc = "4" Then
                _dbEngineService.AppendEngineQuery(strSQL)
            End If

            Call DB_EXECUTE(myCon, strSQL, DbName)

        Else
            ' Adds the single column directly after di_ymd, matching its position in the CREATE.
            If FieldExist(DbName, tbName, "di_gubun") = False Then
                strSQL = " ALTER TABLE " & DbName & "." & tbName & " "
                strSQL = strSQL & " ADD di_gubun CHAR(1) DEFAULT '' AFTER di_ymd "

                Call DB_EXECUTE(myCon, strSQL, DbName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Line rows whose dil_diauto has the same DOUBLE type as di_auto. Both the upgrade steps,
    ''' dil_gubun and the dil_yscode type, are checked independently.
    ''' </summary>
    Private Sub DrugInListCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim strSQL As String = ""

        If _dataTable Is Nothing Then Exit Sub

        Dim DR As DataRow() = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))

        If DR.Length = 0 Then
            strSQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            strSQL = strSQL + " dil_auto DOUBLE NOT NULL AUTO_INCREMENT, "
            ' dil_diauto and dil_dup are NOT NULL with DEFAULT 0, so an INSERT that omits them
            ' stores 0 instead of failing.
            strSQL = strSQL + " dil_diauto DOUBLE NOT NULL DEFAULT 0, "
            strSQL = strSQL + " dil_dup INTEGER NOT NULL DEFAULT 0, "
            strSQL = strSQL + " dil_saup VARCHAR(2) DEFAULT '', "
            strSQL = strSQL + " dil_yoyangkiho VARCHAR(20) DEFAULT '', "
            strSQL = strSQL + " dil_quarter VARCHAR(10) DEFAULT '', "
            strSQL = strSQL + " dil_ymd VARCHAR(8) DEFAULT '', "
            strSQL = strSQL + " dil_gubun CHAR(1) DEFAULT '', "
            strSQL = strSQL + " dil_hospital VARCHAR(255) DEFAULT '', "
            strSQL = strSQL + " dil_yscode VARCHAR(20) DEFAULT '', "
            strSQL = strSQL + " dil_ycode VARCHAR(10) DEFAULT '', "
            strSQL = strSQL + " dil_ysmyung VARCHAR(255) DEFAULT '', "
            ' dil_danga, dil_kumak, dil_mdanga and dil_adanga are DOUBLE, while dil_amount is
            ' INTEGER. Values written to dil_amount are held as whole numbers.
            strSQL = strSQL + " dil_danga DOUBLE DEFAULT 0, "
            strSQL = strSQL + " dil_amount INTEGER DEFAULT 0, "
            strSQL = strSQL + " dil_kumak DOUBLE DEFAULT 0, "
            strSQL = strSQL + " dil_mdanga DOUBLE DEFAULT 0, "
            strSQL = strSQL + " dil_adanga DOUBLE DEFAULT 0, "
            strSQL = strSQL + " dil_site VARCHAR(20) DEFAULT '', "
            strSQL = strSQL + " dil_siteno VARCHAR(20) DEFAULT '', "
            strSQL = strSQL + " dil_sitename VARCHAR(255) DEFAULT '', "
            strSQL = strSQL + " dil_operator VARCHAR(20) DEFAULT '', "
            strSQL = strSQL + " dil_opername VARCHAR(50) DEFAULT '', "
            strSQL = strSQL + " dil_dc VARCHAR(1) NOT NULL DEFAULT '0', "
            strSQL = strSQL + " dil_indate VARCHAR(20) DEFAULT '', "
            strSQL = strSQL + " dil_update VARCHAR(20) DEFAULT '', "
            strSQL = strSQL + " dil_dcdate VARCHAR(20) DEFAULT '', "
            strSQL = strSQL + " dil_inuser VARCHAR(20) DEFAULT '', "
            strSQL = strSQL + " dil_upuser VARCHAR(20) DEFAULT '', "
            strSQL = strSQL + " dil_dcuser VARCHAR(20) DEFAULT '', "
            strSQL = strSQL + " dil_insign MEDIUMBLOB, "
            strSQL = strSQL + " dil_upsign MEDIUMBLOB, "
            strSQL = strSQL + " dil_dcsign MEDIUMBLOB, "
            strSQL = strSQL + " dil_incert TEXT, "
            strSQL = strSQL + " dil_upcert TEXT, "
            strSQL = strSQL + " dil_dccert TEXT, "
            strSQL = strSQL + " dil_etc1 VARCHAR(255) DEFAULT '', "
            strSQL = strSQL + " dil_etc2 VARCHAR(255) DEFAULT '', "
            strSQL = strSQL + " dil_etc3 VARCHAR(255) DEFAULT '', "
            strSQL = strSQL + " dil_etc4 VARCHAR(255) DEFAULT '', "
            strSQL = strSQL + " dil_etc5 VARCHAR(255) DEFAULT '', "
            strSQL = strSQL + " PRIMARY KEY ( dil_auto ), "
            strSQL = strSQL + " INDEX emrdilindex1 ( dil_diauto, dil_saup, dil_yoyangkiho, dil_quarter, dil_ymd, dil_dc )) "

            If WSREC.DBEtc = "4" Then
                _dbEngineService.AppendEngineQuery(strSQL)
            End If

            Call DB_EXECUTE(myCon, strSQL, DbName)

        Else

            ' Mirrors the di_gubun step of DrugInCreate, placing the column after dil_ymd.
            If FieldExist(DbName, tbName, "dil_gubun") = False Then
                strSQL = " ALTER TABLE " & DbName & "." & tbName & " "
                strSQL = strSQL & " ADD dil_gubun CHAR(1) DEFAULT '' AFTER dil_ymd "

                Call DB_EXECUTE(myCon, strSQL, DbName)
            End If

            ' Resizes dil_yscode when its stored type text is anything other than "VARCHAR(20)".
            If FieldTypeExist(DbName, tbName, "dil_yscode", "VARCHAR(20)") = False Then
                strSQL = " ALTER TABLE " & tbName & " "
                strSQL = strSQL & " MODIFY dil_yscode VARCHAR(20) NOT NULL "

                Call DB_EXECUTE(myCon, strSQL, DbName)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Only creates the table. Once _dataTable lists it, the method makes no further changes to it.
    ''' </summary>
    Private Sub ElectronicPresListCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim strSQL As String = ""

        If _dataTable Is Nothing Then Exit Sub

        Dim DR As DataRow() = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))

        ' When the table is already listed, nothing is executed for it at all.
        If DR.Length = 0 Then
            strSQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            strSQL = strSQL + " epl_auto DOUBLE NOT NULL AUTO_INCREMENT, "
            strSQL = strSQL + " epl_saup VARCHAR(2) DEFAULT '', "
            strSQL = strSQL + " epl_weibgu VARCHAR(1) DEFAULT '', "
            strSQL = strSQL + " epl_chart VARCHAR(8) DEFAULT '', "
            strSQL = strSQL + " epl_yuhyung VARCHAR(2) DEFAULT '', "
            strSQL = strSQL + " epl_jinchal VARCHAR(2) DEFAULT '', "
            strSQL = strSQL + " epl_ymd VARCHAR(8) DEFAULT '', "
            strSQL = strSQL + " epl_gyobu INTEGER DEFAULT 0, "
            strSQL = strSQL + " epl_no VARCHAR(50) DEFAULT '', "
            strSQL = strSQL + " epl_message TEXT, "
            strSQL = strSQL + " epl_time VARCHAR(6) DEFAULT '', "
            strSQL = strSQL + " epl_suname VARCHAR(50) DEFAULT '', "
            ' epl_jumin is declared VARCHAR(48), so values written to it must fit within 48
            ' characters.
            strSQL = strSQL + " epl_jumin VARCHAR(48) DEFAULT '', "
            strSQL = strSQL + " epl_saupno VARCHAR(20) DEFAULT '', "
            strSQL = strSQL + " epl_dc VARCHAR(1) NOT NULL DEFAULT '0', "
            strSQL = strSQL + " epl_indate VARCHAR(20) DEFAULT '', "
            strSQL = strSQL + " epl_update VARCHAR(20) DEFAULT '', "
            strSQL = strSQL + " epl_dcdate VARCHAR(20) DEFAULT '', "
            strSQL = strSQL + " epl_inuser VARCHAR(20) DEFAULT '', "
            strSQL = strSQL + " epl_upuser VARCHAR(20) DEFAULT '', "
            strSQL = strSQL + " epl_dcuser VARCHAR(20) DEFAULT '', "
            strSQL = strSQL + " epl_insign MEDIUMBLOB, "
            strSQL = strSQL + " epl_upsign MEDIUMBLOB, "
            strSQL = strSQL + " epl_dcsign MEDIUMBLOB, "
            strSQL = strSQL + " epl_incert TEXT, "
            strSQL = strSQL + " epl_upcert TEXT, "
            strSQL = strSQL + " epl_dccert TEXT, "
            strSQL = strSQL + " epl_etc1 VARCHAR(255) DEFAULT '', "
            strSQL = strSQL + " epl_etc2 VARCHAR(255) DEFAULT '', "
            strSQL = strSQL + " epl_etc3 VARCHAR(255) DEFAULT '', "
            strSQL = strSQL + " epl_etc4 VARCHAR(255) DEFAULT '', "
            strSQL = strSQL + " epl_etc5 VARCHAR(255) DEFAULT '', "
            strSQL = strSQL + " PRIMARY KEY ( epl_auto ), "
            ' emrepsindex1 ends in epl_gyobu, not a dc flag, which sets it apart from the other
            ' tables' first indexes.
            strSQL = strSQL + " INDEX emrepsindex1 ( epl_saup, epl_weibgu, epl_chart, epl_yuhyung, epl_jinchal, epl_ymd, epl_gyobu )) "

            If WSREC.DBEtc = "4" Then
                _dbEngineService.AppendEngineQuery(strSQL)
            End If

            ' The last statement in this method. Any failure handling rests with DB_EXECUTE.
            Call DB_EXECUTE(myCon, strSQL, DbName)

        End If
    End Sub

End Class
