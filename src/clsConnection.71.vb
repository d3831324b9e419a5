' Creates or upgrades a set of MySQL tables, one private routine per table, each taking a
' connection, a database name and a table name. Every routine first searches _dataTable on its
' 데이터베이스 and 테이블명 columns. A match means the table is already there, so the routine either returns
' or runs a one-time ALTER guarded by FieldExist or FieldTypeExist. With no match it builds a
' CREATE TABLE statement by concatenation, passes it to _dbEngineService.AppendEngineQuery when
' WSREC.DBEtc is "4", and runs it through DB_EXECUTE. If _dataTable is Nothing, every routine
' returns without touching the database, so it must be filled before any of them is called.
Option Strict Off
Option Explicit On

Imports MySql.Data.MySqlClient

Partial Public Class clsConnection

    ''' <summary>
    ''' Ensures the code table keyed by (CodCodFlg, CodLabCod, CodLabSeq) exists. An existing table
    ''' that lacks CodCodFlg is migrated to that key instead of being recreated.
    ''' </summary>
    Private Sub CodInfCreate(myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strSql As String = ""

        ' Without the catalog there is no way to tell "create" from "upgrade", so nothing is done
        ' rather than risking a CREATE against an existing table.
        If _dataTable Is Nothing Then Exit Sub
        ' Example: DbName "emr" and tbName "codinf" give the filter 데이터베이스 = 'emr' AND 테이블명 =
        ' 'codinf'. Any returned row means the table is recorded as present.
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length <> 0 Then
            ' The column check makes the migration run once; after it succeeds, CodCodFlg exists
            ' and later calls fall through to Exit Sub.
            If Not FieldExist(DbName, tbName, "CodCodFlg") Then
                strSql = " ALTER TABLE " & tbName & " "
                ' The old primary key must be dropped in the same statement, because a table has
                ' only one primary key and the new key needs the new column.
                strSql += " DROP PRIMARY KEY, "
                ' FIRST puts the flag at column position one. Existing rows receive '0' from the
                ' default, which lets NOT NULL hold for data already in the table.
                strSql += " ADD CodCodFlg VARCHAR(1) NOT NULL DEFAULT '0' FIRST, "
                strSql += " ADD CodCodGub VARCHAR(1) DEFAULT '' AFTER CodExmCod, "
                ' The rebuilt key only succeeds if (CodLabCod, CodLabSeq) pairs are unique among
                ' existing rows, since every one of those rows has the same flag value '0'.
                strSql += " ADD PRIMARY KEY ( CodCodFlg, CodLabCod, CodLabSeq ) "
                DB_EXECUTE(myCon, strSql, DbName)
            End If
            ' An existing table is never recreated, whether or not the ALTER ran.
            Exit Sub
        End If

        ' This layout matches what the ALTER branch produces, with CodCodFlg first and CodCodGub
        ' after CodExmCod, so new and migrated tables have the same columns in the same order.
        strSql = " CREATE TABLE IF NOT EXISTS " & tbName & " ( "
        strSql += " CodCodFlg VARCHAR(1) NOT NULL DEFAULT '0', "
        strSql += " CodLabCod VARCHAR(10) NOT NULL, "
        strSql += " CodLabSeq INTEGER NOT NULL, "
        strSql += " CodLabSubCod VARCHAR(10) DEFAULT '', "
        strSql += " CodEleCod VARCHAR(9) DEFAULT '', "
        strSql += " CodExmCod VARCHAR(20) DEFAULT '', "
        strSql += " CodCodGub VARCHAR(1) DEFAULT '', "
        strSql += " CodNam VARCHAR(200) DEFAULT '', "
        strSql += " CodSubCodNam VARCHAR(200) DEFAULT '', "
        strSql += " PRIMARY KEY ( CodCodFlg, CodLabCod, CodLabSeq )) "

        ' Only the CREATE path reaches the engine service. The ALTER statements in this file go to
        ' DB_EXECUTE alone.
        If (WSREC.DBEtc = "4") Then _dbEngineService.AppendEngineQuery(strSql)

        DB_EXECUTE(myCon, strSql, DbName)
    End Sub

    ''' <summary>
    ''' Creates the list table whose rows carry an auto-numbered hl_auto key and a hl_jrauto value.
    ''' There is no upgrade path, so an existing table is left untouched.
    ''' </summary>
    Private Sub hcsListCreate(myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strSql As String = ""

        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length <> 0 Then
            Exit Sub
        End If

        strSql = " CREATE TABLE IF NOT EXISTS " & tbName & " ( "
        ' AUTO_INCREMENT requires the column to be a key; the PRIMARY KEY clause below satisfies
        ' this within the same statement.
        strSql += " hl_auto DOUBLE NOT NULL AUTO_INCREMENT, "
        strSql += " hl_jrauto DOUBLE NOT NULL, "
        strSql += " hl_saup VARCHAR(2) NOT NULL, "
        strSql += " hl_insorgmrk VARCHAR(8) DEFAULT '', "
        strSql += " hl_acpno VARCHAR(40) DEFAULT '', "
        strSql += " hl_ptssno VARCHAR(13) DEFAULT '', "
        strSql += " hl_ptname VARCHAR(40) DEFAULT '', "
        strSql += " hl_inscatcls VARCHAR(1) DEFAULT '', "
        strSql += " hl_rdscls VARCHAR(1) DEFAULT '', "
        strSql += " hl_deptcd VARCHAR(2) DEFAULT '', "
        strSql += " hl_medcls VARCHAR(2) DEFAULT '', "
        strSql += " hl_discd VARCHAR(10) DEFAULT '', "
        strSql += " hl_medfromdate VARCHAR(8) DEFAULT '', "
        strSql += " hl_medtime VARCHAR(6) DEFAULT '', "
        strSql += " hl_medtotaldate VARCHAR(8) DEFAULT '', "
        strSql += " hl_medtotaldays INTEGER DEFAULT 0, "
        strSql += " hl_dc VARCHAR(1) NOT NULL DEFAULT '0', "
        strSql += " PRIMARY KEY ( hl_auto ), "
        ' Composite index column order matters. MySQL can use it for lookups on a leftmost prefix
        ' such as hl_insorgmrk + hl_acpno, but not for hl_acpno alone.
        strSql += " INDEX emrhlindex ( hl_insorgmrk, hl_acpno, hl_inscatcls, hl_rdscls, hl_deptcd, hl_medcls, hl_medfromdate, hl_jrauto )) "

        If (WSREC.DBEtc = "4") Then _dbEngineService.AppendEngineQuery(strSql)

        DB_EXECUTE(myCon, strSql, DbName)
    End Sub

    ''' <summary>
    ''' Creates the detail table keyed by (hjl_hlauto, hjl_medno). hjl_hlauto holds a value of the
    ''' same DOUBLE type as hl_auto in the list table, and hjl_medno numbers lines within it.
    ''' </summary>
    Private Sub hcsJinryoListCreate(myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strSql As String = ""

        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length <> 0 Then
            Exit Sub
        End If

        strSql = " CREATE TABLE IF NOT EXISTS " & tbName & " ( "
        strSql += " hjl_hlauto DOUBLE NOT NULL, "
        strSql += " hjl_medno INTEGER NOT NULL, "
        strSql += " hjl_insorgmrk VARCHAR(8) NOT NULL, "
        strSql += " hjl_acpno VARCHAR(40) DEFAULT '', "
        strSql += " hjl_orderdate VARCHAR(8) DEFAULT '', "
        strSql += " hjl_itmcd VARCHAR(2) DEFAULT '', "
        strSql += " hjl_sitmcd VARCHAR(2) DEFAULT '', "
        strSql += " hjl_addcls VARCHAR(1) DEFAULT '', "
        strSql += " hjl_medccd VARCHAR(10) DEFAULT '', "
        strSql += " hjl_medcname VARCHAR(255) DEFAULT '', "
        strSql += " hjl_ddmqtyfreq DOUBLE DEFAULT 0, "
        strSql += " hjl_ddexecfreq DOUBLE DEFAULT 0, "
        strSql += " hjl_mdcnexecfreq INTEGER DEFAULT 0, "
        strSql += " hjl_medcprc DOUBLE DEFAULT 0, "
        strSql += " hjl_ssmbdtl TEXT, "
        ' Two rows with the same hjl_hlauto and hjl_medno are rejected by this key, so callers
        ' must give each line its own number within a parent.
        strSql += " PRIMARY KEY ( hjl_hlauto, hjl_medno ), "
        ' The index leads with hjl_insorgmrk and hjl_acpno like the list table's index, and then
        ' narrows by order date.
        strSql += " INDEX emrhjlindex ( hjl_insorgmrk, hjl_acpno, hjl_orderdate, hjl_hlauto, hjl_medno )) "

        If (WSREC.DBEtc = "4") Then _dbEngineService.AppendEngineQuery(strSql)

        DB_EXECUTE(myCon, strSql, DbName)
    End Sub

    ''' <summary>
    ''' Creates the out-list table keyed by (hol_hlauto, hol_docno, hol_medno). Compared with the
    ''' detail table, hol_docno adds one more level between the parent value and the line number.
    ''' </summary>
    Private Sub hcsOutListCreate(myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strSql As String = ""

        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length <> 0 Then
            Exit Sub
        End If

        strSql = " CREATE TABLE IF NOT EXISTS " & tbName & " ( "
        strSql += " hol_hlauto DOUBLE NOT NULL, "
        strSql += " hol_docno VARCHAR(40) NOT NULL, "
        strSql += " hol_medno INTEGER NOT NULL, "
        strSql += " hol_insorgmrk VARCHAR(8) NOT NULL, "
        strSql += " hol_acpno VARCHAR(40) DEFAULT '', "
        strSql += " hol_orderdate VARCHAR(8) DEFAULT '', "
        strSql += " hol_medccd VARCHAR(10) DEFAULT '', "
        strSql += " hol_medcname VARCHAR(255) DEFAULT '', "
        strSql += " hol_ddmqtyfreq DOUBLE DEFAULT 0, "
        strSql += " hol_ddexecfreq DOUBLE DEFAULT 0, "
        strSql += " hol_mdcnexecfreq INTEGER DEFAULT 0, "
        strSql += " hol_medcprc DOUBLE DEFAULT 0, "
        ' Because hol_docno is part of the key, the same hol_medno may repeat under one hol_hlauto
        ' as long as the document numbers differ.
        strSql += " PRIMARY KEY ( hol_hlauto, hol_docno, hol_medno ), "
        strSql += " INDEX emrholindex ( hol_insorgmrk, hol_acpno, hol_orderdate, hol_docno, hol_hlauto, hol_medno )) "

        If (WSREC.DBEtc = "4") Then _dbEngineService.AppendEngineQuery(strSql)

        DB_EXECUTE(myCon, strSql, DbName)
    End Sub

    ''' <summary>
    ''' Creates the base table keyed by six columns ending in scb_symd. The same code can therefore
    ''' have several rows that differ only by start date.
    ''' </summary>
    Private Sub smartCheckBaseCreate(myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strSql As String = ""

        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length <> 0 Then
            Exit Sub
        End If

        ' The table name is fixed here as smartcheckbase. tbName affects only the catalog lookup
        ' above, not the table that gets created.
        strSql = " CREATE TABLE IF NOT EXISTS smartcheckbase ( "
        strSql += " scb_taskid VARCHAR(8) NOT NULL, "
        strSql += " scb_sgbn VARCHAR(1) NOT NULL, "
        strSql += " scb_group VARCHAR(2) NOT NULL, "
        strSql += " scb_gubun VARCHAR(1) NOT NULL, "
        strSql += " scb_code VARCHAR(9) NOT NULL, "
        strSql += " scb_symd VARCHAR(8) NOT NULL, "
        strSql += " scb_eymd VARCHAR(8) NOT NULL, "
        strSql += " scb_groupyn VARCHAR(1) NOT NULL, "
        strSql += " scb_reason TEXT, "
        strSql += " scb_plan TEXT, "
        ' scb_eymd is outside the key, so two rows with the same start date but different end
        ' dates conflict instead of coexisting.
        strSql += " PRIMARY KEY ( scb_taskid, scb_sgbn, scb_group, scb_gubun, scb_code, scb_symd )) "

        If (WSREC.DBEtc = "4") Then _dbEngineService.AppendEngineQuery(strSql)

        DB_EXECUTE(myCon, strSql, DbName)
    End Sub

    ''' <summary>
    ''' Ensures the check list table exists and that an existing copy has scl_ackgubun typed
    ''' VARCHAR(3).
    ''' </summary>
    Private Sub smartCheckListCreate(myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strSql As String = ""

        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length <> 0 Then
            ' FieldTypeExist compares both the column name and the given type text. Any other
            ' current type triggers the MODIFY below, and once the type matches, reruns skip it.
            If Not FieldTypeExist(DbName, tbName, "scl_ackgubun", "VARCHAR(3)") Then
                strSql = " ALTER TABLE " & tbName & " "
                ' MODIFY restates the full column definition, so NOT NULL must be repeated here or
                ' the column would lose it.
                strSql += " MODIFY scl_ackgubun VARCHAR(3) NOT NULL "
                DB_EXECUTE(myCon, strSql, DbName)
            End If
            Exit Sub
        End If

        ' Uses the fixed name smartchecklist, like the base table routine. The catalog check is
        ' still made against tbName.
        strSql = " CREATE TABLE IF NOT EXISTS smartchecklist ( "
        strSql += " scl_auto DOUBLE NOT NULL AUTO_INCREMENT, "
        strSql += " scl_section VARCHAR(1) NOT NULL DEFAULT '0', "
        strSql += " scl_ym VARCHAR(6) NOT NULL, "
        strSql += " scl_week VARCHAR(1) NOT NULL, "
        strSql += " scl_saup VARCHAR(2) NOT NULL, "
        strSql += " scl_weibgu VARCHAR(1) NOT NULL, "
        strSql += " scl_chart VARCHAR(8) NOT NULL, "
        strSql += " scl_yuhyung VARCHAR(2) NOT NULL, "
        strSql += " scl_jinchal VARCHAR(2) NOT NULL, "
        strSql += " scl_symd VARCHAR(8) NOT NULL, "
        strSql += " scl_eymd VARCHAR(8) NOT NULL, "
        strSql += " scl_ackgubun VARCHAR(3) NOT NULL, "
        strSql += " scl_inymd VARCHAR(8) NOT NULL, "
        strSql += " scl_gidup INTEGER NOT NULL, "
        strSql += " scl_milyun VARCHAR(5) NOT NULL, "
        strSql += " scl_ibymd VARCHAR(8) NOT NULL, "
        strSql += " scl_suname VARCHAR(20) NOT NULL, "
        strSql += " scl_sdata TEXT, "
        strSql += " scl_check VARCHAR(1) NOT NULL DEFAULT '0', "
        strSql += " scl_indate VARCHAR(20) NOT NULL, "
        strSql += " scl_inuser VARCHAR(20) NOT NULL, "
        strSql += " scl_update VARCHAR(20) NOT NULL, "
        strSql += " scl_upuser VARCHAR(20) NOT NULL, "
        strSql += " scl_etc1 VARCHAR(255) NOT NULL, "
        strSql += " scl_etc2 VARCHAR(255) NOT NULL, "
        strSql += " scl_etc3 VARCHAR(255) NOT NULL, "
        strSql += " scl_etc4 VARCHAR(255) NOT NULL, "
        strSql += " scl_etc5 VARCHAR(255) NOT NULL, "
        strSql += " PRIMARY KEY ( scl_auto ), "
        ' The index follows the key fields from scl_section through scl_milyun. Columns such as
        ' scl_check and the audit fields are left out, so filters on them alone cannot use it.
        strSql += " INDEX sclindex ( scl_section, scl_ym, scl_week, scl_saup, scl_weibgu, scl_chart, scl_yuhyung, scl_jinchal, scl_symd, scl_eymd, scl_ackgubun, scl_gidup, scl_milyun )) "

        If (WSREC.DBEtc = "4") Then _dbEngineService.AppendEngineQuery(strSql)

        DB_EXECUTE(myCon, strSql, DbName)
    End Sub

    ''' <summary>
    ''' Ensures the result table exists and that an existing copy has scr_yscode typed VARCHAR(20).
    ''' </summary>
    Private Sub smartCheckResultCreate(myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strSql As String = ""

        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length <> 0 Then
            ' Same once-only pattern as the list table. The type test makes the MODIFY idempotent
            ' across repeated startups.
            If Not FieldTypeExist(DbName, tbName, "scr_yscode", "VARCHAR(20)") Then
                strSql = " ALTER TABLE " & tbName & " "
                strSql += " MODIFY scr_yscode VARCHAR(20) NOT NULL "
                DB_EXECUTE(myCon, strSql, DbName)
            End If
            Exit Sub
        End If

        ' The table name is hard-coded as smartcheckresult. scr_sclauto is a DOUBLE, the same type
        ' as scl_auto in the list table.
        strSql = " CREATE TABLE IF NOT EXISTS smartcheckresult ( "
        strSql += " scr_sclauto DOUBLE NOT NULL, "
        strSql += " scr_seq INTEGER NOT NULL, "
        strSql += " scr_section VARCHAR(1) NOT NULL, "
        strSql += " scr_gyobu VARCHAR(13) NOT NULL, "
        strSql += " scr_type VARCHAR(1) NOT NULL, "
        strSql += " scr_lineno INTEGER NOT NULL, "
        strSql += " scr_ycode VARCHAR(9) NOT NULL, "
        strSql += " scr_yscode VARCHAR(20) NOT NULL, "
        strSql += " scr_ymd VARCHAR(8) NOT NULL, "
        strSql += " scr_errorcode VARCHAR(8) NOT NULL, "
        strSql += " scr_errormessage TEXT, "
        strSql += " scr_exception VARCHAR(1) NOT NULL, "
        strSql += " scr_gubun VARCHAR(1) NOT NULL, "
        strSql += " scr_etc1 VARCHAR(255) NOT NULL, "
        strSql += " scr_etc2 VARCHAR(255) NOT NULL, "
        strSql += " scr_etc3 VARCHAR(255) NOT NULL, "
        strSql += " scr_etc4 VARCHAR(255) NOT NULL, "
        strSql += " scr_etc5 VARCHAR(255) NOT NULL, "
        ' Rows are identified by scr_sclauto plus scr_seq, so each result under one list entry
        ' needs its own sequence number.
        strSql += " PRIMARY KEY ( scr_sclauto, scr_seq )) "

        If (WSREC.DBEtc = "4") Then _dbEngineService.AppendEngineQuery(strSql)

        DB_EXECUTE(myCon, strSql, DbName)
    End Sub

    ''' <summary>
    ''' Creates the table with an auto-numbered cl_auto key. cl_dc defaults to '0', and the same
    ''' columns also appear in the index.
    ''' </summary>
    Private Sub chasuListCreate(myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strSql As String = ""

        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length <> 0 Then
            Exit Sub
        End If

        strSql = " CREATE TABLE IF NOT EXISTS " & tbName & " ( "
        strSql += " cl_auto DOUBLE NOT NULL AUTO_INCREMENT, "
        strSql += " cl_yh VARCHAR(1) NOT NULL DEFAULT '0', "
        strSql += " cl_saup VARCHAR(2) NOT NULL, "
        strSql += " cl_ym VARCHAR(6) NOT NULL, "
        strSql += " cl_weibgu VARCHAR(1) NOT NULL, "
        strSql += " cl_sde VARCHAR(1) NOT NULL, "
        strSql += " cl_gubun VARCHAR(1) NOT NULL, "
        strSql += " cl_chasu VARCHAR(2) NOT NULL, "
        strSql += " cl_yuhyung VARCHAR(2) NOT NULL, "
        strSql += " cl_jabokiho VARCHAR(2) NOT NULL, "
        strSql += " cl_week VARCHAR(6) NOT NULL, "
        strSql += " cl_chunggu VARCHAR(1) NOT NULL, "
        strSql += " cl_symd VARCHAR(8) DEFAULT '', "
        strSql += " cl_eymd VARCHAR(8) DEFAULT '', "
        strSql += " cl_check VARCHAR(1) DEFAULT '0', "
        strSql += " cl_lock VARCHAR(1) DEFAULT '0', "
        strSql += " cl_chungno INTEGER NOT NULL, "
        strSql += " cl_jupsuno VARCHAR(8) DEFAULT '', "
        strSql += " cl_jupsudate VARCHAR(20) DEFAULT '', "
        strSql += " cl_dc VARCHAR(1) NOT NULL DEFAULT '0', "
        strSql += " cl_inuser VARCHAR(20) DEFAULT '', "
        strSql += " cl_upuser VARCHAR(20) DEFAULT '', "
        strSql += " cl_dcuser VARCHAR(20) DEFAULT '', "
        strSql += " cl_indate VARCHAR(20) DEFAULT '', "
        strSql += " cl_update VARCHAR(20) DEFAULT '', "
        strSql += " cl_dcdate VARCHAR(20) DEFAULT '', "
        strSql += " cl_etc1 VARCHAR(255) DEFAULT '', "
        strSql += " cl_etc2 VARCHAR(255) DEFAULT '', "
        strSql += " cl_etc3 VARCHAR(255) DEFAULT '', "
        strSql += " cl_etc4 VARCHAR(255) DEFAULT '', "
        strSql += " cl_etc5 VARCHAR(255) DEFAULT '', "
        strSql += " PRIMARY KEY ( cl_auto ), "
        ' cl_dc is the last index column, so queries can filter on it only after the earlier
        ' columns are also constrained.
        strSql += " INDEX clindex ( cl_yh, cl_saup, cl_ym, cl_weibgu, cl_sde, cl_gubun, cl_chasu, cl_yuhyung, cl_jabokiho, cl_dc )) "

        If (WSREC.DBEtc = "4") Then _dbEngineService.AppendEngineQuery(strSql)

        DB_EXECUTE(myCon, strSql, DbName)
    End Sub

    ''' <summary>
    ''' Ensures the issue-record table exists and adds cal_form to a copy created before that column
    ''' existed.
    ''' </summary>
    Private Sub civilAssListCreate(myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strSql As String = ""

        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length <> 0 Then
            ' The presence check keeps the ADD from failing on a second run with a
            ' duplicate-column error.
            If Not FieldExist(DbName, tbName, "cal_form") Then
                strSql = " ALTER TABLE " & tbName & " "
                ' No DEFAULT is given, so MySQL fills existing rows with the implicit value for
                ' VARCHAR. AFTER cal_ymd places the column where the CREATE below defines it.
                strSql += " ADD cal_form VARCHAR(2) NOT NULL AFTER cal_ymd "
                DB_EXECUTE(myCon, strSql, DbName)
            End If
            Exit Sub
        End If

        ' Unlike the IF NOT EXISTS statements above, this CREATE fails at the server if the table
        ' exists but has no row in _dataTable.
        strSql = " CREATE TABLE " & tbName & " ( "
        strSql += " cal_site VARCHAR(1) NOT NULL, "
        strSql += " cal_ymd VARCHAR(8) NOT NULL, "
        strSql += " cal_form VARCHAR(2) NOT NULL, "
        strSql += " cal_number VARCHAR(30) NOT NULL, "
        strSql += " cal_saup VARCHAR(2) NOT NULL, "
        strSql += " cal_weibgu VARCHAR(1) NOT NULL, "
        strSql += " cal_chart VARCHAR(8) NOT NULL, "
        strSql += " cal_yuhyung VARCHAR(2) NOT NULL, "
        strSql += " cal_jinchal VARCHAR(2) NOT NULL, "
        strSql += " cal_symd VARCHAR(8) NOT NULL, "
        strSql += " cal_eymd VARCHAR(8) NOT NULL, "
        strSql += " cal_pages INTEGER DEFAULT 0, "
        strSql += " cal_page INTEGER DEFAULT 0, "
        strSql += " cal_suname VARCHAR(50) DEFAULT '', "
        strSql += " cal_inuser VARCHAR(20) DEFAULT '', "
        strSql += " cal_indate VARCHAR(20) DEFAULT '', "
        strSql += " cal_etc1 VARCHAR(255) DEFAULT '', "
        strSql += " cal_etc2 VARCHAR(255) DEFAULT '', "
        strSql += " cal_etc3 VARCHAR(255) DEFAULT '', "
        strSql += " PRIMARY KEY ( cal_site, cal_ymd, cal_number )) "
        ' A table COMMENT is stored in the table's metadata and has no effect on the data.
        strSql += " COMMENT = '민간보험 2D바코드 발행내역' "

        If (WSREC.DBEtc = "4") Then _dbEngineService.AppendEngineQuery(strSql)

        DB_EXECUTE(myCon, strSql, DbName)
    End Sub

    ''' <summary>
    ''' Creates the exchange list table with an auto-numbered hl_auto key and an index on date,
    ''' document type and number. No upgrade path exists.
    ''' </summary>
    Private Sub hieListCreate(myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strSql As String = ""

        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length <> 0 Then
            Exit Sub
        End If

        ' This uses plain CREATE TABLE, so the catalog check is the only thing stopping a
        ' duplicate-table error.
        strSql = " CREATE TABLE " & tbName & " ( "
        strSql += " hl_auto DOUBLE NOT NULL AUTO_INCREMENT, "
        strSql += " hl_ymd VARCHAR(8) NOT NULL, "
        strSql += " hl_documenttype VARCHAR(30) NOT NULL, "
        strSql += " hl_number INTEGER NOT NULL, "
        strSql += " hl_saup VARCHAR(2) NOT NULL, "
        strSql += " hl_weibgu VARCHAR(1) NOT NULL, "
        strSql += " hl_chart VARCHAR(8) NOT NULL, "
        strSql += " hl_yuhyung VARCHAR(2) NOT NULL, "
        strSql += " hl_jinchal VARCHAR(2) NOT NULL, "
        strSql += " hl_suname VARCHAR(50) DEFAULT '', "
        strSql += " hl_sex VARCHAR(1) DEFAULT '', "
        strSql += " hl_birthday VARCHAR(8) DEFAULT '', "
        strSql += " hl_inuser VARCHAR(20) DEFAULT '', "
        strSql += " hl_indate VARCHAR(20) DEFAULT '', "
        strSql += " hl_etc1 VARCHAR(255) DEFAULT '', "
        strSql += " hl_etc2 VARCHAR(255) DEFAULT '', "
        strSql += " hl_etc3 VARCHAR(255) DEFAULT '', "
        strSql += " PRIMARY KEY ( hl_auto ), "
        strSql += " INDEX hlindex ( hl_ymd, hl_documenttype, hl_number )) "
        strSql += " COMMENT = '진료정보교류사업' "

        If (WSREC.DBEtc = "4") Then _dbEngineService.AppendEngineQuery(strSql)

        DB_EXECUTE(myCon, strSql, DbName)
    End Sub

    ''' <summary>
    ''' Creates the queue table, or migrates an older copy to the C_HIE_QUEUE_NO key layout through
    ''' three statements that must run in order.
    ''' </summary>
    Private Sub TB_HIE_QUEUE_Create(myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        If _dataTable Is Nothing Then Exit Sub

        Dim strSql As String

        ' The Nothing check at the top runs before strSql is declared, so an empty catalog returns
        ' before any SQL is built.
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length <> 0 Then

            ' C_HIE_QUEUE_NO marks the new layout. Its absence triggers the full migration, and
            ' its presence afterward makes later runs skip it.
            If Not FieldExist(DbName, tbName, "C_HIE_QUEUE_NO") Then
                strSql = " ALTER TABLE " & tbName & " "
                ' The old primary key has to go before C_HIE_QUEUE_NO can become the only primary
                ' key in the same statement.
                strSql += " DROP PRIMARY KEY, "
                ' Adding an AUTO_INCREMENT column numbers the existing rows. That gives every old
                ' row a unique key value before ADD PRIMARY KEY is applied.
                strSql += " ADD C_HIE_QUEUE_NO BIGINT NOT NULL AUTO_INCREMENT FIRST, "
                ' The old value is parked in C_TR_YN1 so a fresh C_TR_YN can be created in the new
                ' position right after C_HIE_QUEUE_NO.
                strSql += " CHANGE C_TR_YN C_TR_YN1 VARCHAR(1) DEFAULT 'N', "
                strSql += " ADD C_TR_YN VARCHAR(1) DEFAULT 'N' AFTER C_HIE_QUEUE_NO, "
                ' Each AFTER names a column added earlier in the same statement or an existing
                ' one. The chain gives the order C_PATIENT_UID through C_ERROR_CONT, matching the
                ' CREATE below.
                strSql += " ADD C_PATIENT_UID VARCHAR(64) DEFAULT '' AFTER C_READ_DOCTOR_NM, "
                strSql += " ADD C_PATIENT_NM VARCHAR(255) DEFAULT '' AFTER C_PATIENT_UID, "
                strSql += " ADD C_PATIENT_SEX VARCHAR(1) DEFAULT '' AFTER C_PATIENT_NM , "
                strSql += " ADD C_PATIENT_BDATE VARCHAR(8) DEFAULT '' AFTER C_PATIENT_SEX, "
                strSql += " ADD C_STUDY_UID VARCHAR(64) DEFAULT '' AFTER C_PATIENT_BDATE, "
                strSql += " ADD C_REPORT_UID VARCHAR(255) DEFAULT '' AFTER C_STUDY_UID, "
                strSql += " ADD C_ERROR_CODE VARCHAR(16) DEFAULT '' AFTER C_REPORT_UID, "
                strSql += " ADD C_ERROR_CONT TEXT AFTER C_ERROR_CODE, "
                ' C_READ_CONN is handled the same way. It is renamed, then re-added without AFTER,
                ' which puts it at the end as in the CREATE layout.
                strSql += " CHANGE C_READ_CONN C_READ_CONN1 TEXT, "
                strSql += " ADD C_READ_CONN TEXT, "
                ' The index names match the CREATE branch, so migrated and new tables carry the
                ' same keys and indexes.
                strSql += " ADD PRIMARY KEY ( C_HIE_QUEUE_NO ), "
                strSql += " ADD INDEX IDX1_HIE_QUEUE (C_TR_YN), "
                strSql += " ADD INDEX IDX2_HIE_QUEUE (C_MPI), "
                strSql += " ADD INDEX IDX3_HIE_QUEUE (C_ACC_NUM), "
                strSql += " ADD INDEX IDX4_HIE_QUEUE (C_REFERRAL_UID), "
                strSql += " ADD INDEX IDX5_HIE_QUEUE (C_KOS_UID), "
                strSql += " ADD INDEX IDX6_HIE_QUEUE (C_PATIENT_UID), "
                strSql += " ADD INDEX IDX7_HIE_QUEUE (C_REPORT_UID), "
                strSql += " ADD INDEX IDX8_HIE_QUEUE (C_ERROR_CODE), "
                strSql += " ADD INDEX IDX9_HIE_QUEUE (C_INSERTED) "
                DB_EXECUTE(myCon, strSql, DbName)

                ' This copy must follow the ALTER, because the target columns only exist after it.
                ' With no WHERE clause, every row gets its values back.
                strSql = " UPDATE " & tbName & " SET "
                strSql += " C_TR_YN = C_TR_YN1, "
                strSql += " C_READ_CONN = C_READ_CONN1 "
                DB_EXECUTE(myCon, strSql, DbName)

                ' Dropping the parked columns comes last. Doing it before the UPDATE would discard
                ' the original C_TR_YN and C_READ_CONN values.
                strSql = " ALTER TABLE " & tbName & " "
                strSql += " DROP C_TR_YN1, "
                strSql += " DROP C_READ_CONN1 "
                DB_EXECUTE(myCon, strSql, DbName)
            End If
            ' An existing queue table is never recreated, whether or not the migration ran.
            Exit Sub
        End If

        ' Fresh layout: the same columns and indexes the migration path produces. Plain CREATE
        ' TABLE fails if the table exists but is missing from _dataTable.
        strSql = " CREATE TABLE " & tbName & " ( "
        strSql += " C_HIE_QUEUE_NO BIGINT NOT NULL AUTO_INCREMENT, "
        strSql += " C_TR_YN VARCHAR(1) DEFAULT 'N', "
        strSql += " C_MPI VARCHAR(255) NOT NULL, "
        strSql += " C_ACC_NUM VARCHAR(64) DEFAULT '', "
        strSql += " C_REFERRAL_UID VARCHAR(255) DEFAULT '', "
        strSql += " C_KOS_UID VARCHAR(255) DEFAULT '', "
        strSql += " C_READ_READING_DT VARCHAR(255) NOT NULL, "
        strSql += " C_READ_DOCTOR_NM VARCHAR(255) DEFAULT '', "
        strSql += " C_PATIENT_UID VARCHAR(64) DEFAULT '', "
        strSql += " C_PATIENT_NM VARCHAR(255) DEFAULT '', "
        strSql += " C_PATIENT_SEX VARCHAR(1) DEFAULT '', "
        strSql += " C_PATIENT_BDATE VARCHAR(8) DEFAULT '', "
        strSql += " C_STUDY_UID VARCHAR(64) DEFAULT '', "
        strSql += " C_REPORT_UID VARCHAR(255) DEFAULT '', "
        strSql += " C_ERROR_CODE VARCHAR(16) DEFAULT '', "
        strSql += " C_ERROR_CONT TEXT, "
        strSql += " C_INSERTED VARCHAR(14) NOT NULL, "
        strSql += " C_UPDATED VARCHAR(14) NOT NULL, "
        strSql += " C_READ_CONN TEXT, "
        strSql += " PRIMARY KEY ( C_HIE_QUEUE_NO ), "
        strSql += " INDEX IDX1_HIE_QUEUE (C_TR_YN), "
        strSql += " INDEX IDX2_HIE_QUEUE (C_MPI), "
        strSql += " INDEX IDX3_HIE_QUEUE (C_ACC_NUM), "
        strSql += " INDEX IDX4_HIE_QUEUE (C_REFERRAL_UID), "
        strSql += " INDEX IDX5_HIE_QUEUE (C_KOS_UID), "
        strSql += " INDEX IDX6_HIE_QUEUE (C_PATIENT_UID), "
        strSql += " INDEX IDX7_HIE_QUEUE (C_REPORT_UID), "
        strSql += " INDEX IDX8_HIE_QUEUE (C_ERROR_CODE), "
        strSql += " INDEX IDX9_HIE_QUEUE (C_INSERTED)) "
        strSql += " COMMENT = '진료정보교류사업-영상정보' "

        ' As in the other routines, the engine service receives only the CREATE statement, never
        ' the migration statements above.
        If (WSREC.DBEtc = "4") Then _dbEngineService.AppendEngineQuery(strSql)

        DB_EXECUTE(myCon, strSql, DbName)
    End Sub

End Class
