' Makes sure a set of MySQL tables exists in a given database, creating any that are missing and
' adding columns to existing copies of three CRM tables. Each routine first checks the shared
' _dataTable snapshot of existing database and table pairs; a matching row means the table is
' already there, and a null snapshot makes the routine do nothing. For a missing table, the
' routine builds a CREATE TABLE statement, passes it to _dbEngineService.AppendEngineQuery, and
' then runs it through DB_EXECUTE on the supplied connection. Column upgrades run as ALTER
' statements through DB_EXECUTE only, and each is gated by a FieldExist check. Two tables take
' their leading fields and primary key from a Logs helper, depending on whether the database
' counts as a log database.
Option Strict Off
Option Explicit On

Imports MySql.Data.MySqlClient
Imports ConvenientLib

Partial Public Class clsConnection

    ''' <summary>
    ''' Creates the quarterly grade table named tbName when the snapshot has no row for it. In log
    ''' mode, hg_auto loses AUTO_INCREMENT and the key clause comes from Logs; otherwise hg_auto is
    ''' an auto-incrementing primary key.
    ''' </summary>
    Private Sub hospGradeCreate(MyCon As MySqlConnection, DbName As String, tbName As String)
        Dim SQL As String = ""

        ' Without a snapshot there is no way to tell whether the table exists, so the routine
        ' skips creation entirely. Every routine below applies the same guard.
        If _dataTable Is Nothing Then
            Exit Sub
        End If

        ' The filter matches both the database column and the table-name column, so a table with
        ' the same name in a different database does not count as present.
        Dim rows As DataRow() = _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'")
        If rows.Length = 0 Then
            ' Log mode depends on a case-insensitive match with "cs2002log". For example,
            ' "CS2002LOG" lowers to "cs2002log" and selects log mode, while any other name selects
            ' the normal layout. The null-conditional call keeps a Nothing name from throwing
            ' here.
            Dim bLog As Boolean = If(DbName?.ToLower() = "cs2002log", True, False)
            ' The "hg" prefix and the log flag together decide which header columns and which key
            ' clause Logs contributes to the statement below.
            Dim Log As New Logs("hg", bLog)

            ' NonAutoHeaderText sits directly before hg_auto, so it must be empty or end with a
            ' comma for the column list to parse. The key placeholder likewise sits between the
            ' last column's comma and the INDEX line, which needs a comma after it. emrhgindex
            ' serves lookups by gubun, saup, year and quarter, or by any leading subset of them.
            SQL =
        $"
                              CREATE TABLE {tbName} (
                              {Log.NonAutoHeaderText}
                              hg_auto BIGINT NOT NULL {If(bLog, "", "AUTO_INCREMENT")},
                              hg_gubun VARCHAR(2) NOT NULL,
                              hg_saup VARCHAR(2) NOT NULL,
                              hg_year VARCHAR(4) NOT NULL,
                              hg_quarter VARCHAR(1) NOT NULL,
                              hg_symd VARCHAR(8) NOT NULL,
                              hg_eymd VARCHAR(8) NOT NULL,
                              hg_days INTEGER NOT NULL, 

                              hg_patCount04_1 DOUBLE NOT NULL,
                              hg_patCount05_1 DOUBLE NOT NULL,
                              hg_noonCount04_1 DOUBLE NOT NULL,
                              hg_noonCount05_1 DOUBLE NOT NULL,
                              hg_outCount04_1 DOUBLE NOT NULL,
                              hg_outCount05_1 DOUBLE NOT NULL,
                              hg_patCount04_2 DOUBLE NOT NULL,
                              hg_patCount05_2 DOUBLE NOT NULL,
                              hg_noonCount04_2 DOUBLE NOT NULL,
                              hg_noonCount05_2 DOUBLE NOT NULL,
                              hg_outCount04_2 DOUBLE NOT NULL,
                              hg_outCount05_2 DOUBLE NOT NULL,
                              hg_patCount04_3 DOUBLE NOT NULL,
                              hg_patCount05_3 DOUBLE NOT NULL,
                              hg_noonCount04_3 DOUBLE NOT NULL,
                              hg_noonCount05_3 DOUBLE NOT NULL,
                              hg_outCount04_3 DOUBLE NOT NULL,
                              hg_outCount05_3 DOUBLE NOT NULL,

                              hg_patCount DOUBLE NOT NULL,
                              hg_noonCount DOUBLE NOT NULL,
                              hg_outCount DOUBLE NOT NULL,
                              hg_tpatCount DOUBLE NOT NULL,
                              hg_averPatCount DOUBLE NOT NULL,

                              hg_nurCount DOUBLE NOT NULL,
                              hg_guaCount DOUBLE NOT NULL,
                              hg_docCount DOUBLE NOT NULL,
                              hg_nurPerPatient DOUBLE NOT NULL,
                              hg_guaPerPatient DOUBLE NOT NULL,
                              hg_docPerPatient DOUBLE NOT NULL,
                              hg_nurPoint DOUBLE NOT NULL,
                              hg_guaPoint DOUBLE NOT NULL,
                              hg_docPoint DOUBLE NOT NULL,
                              hg_gradePoint DOUBLE NOT NULL,

                              hg_Grade INTEGER NOT NULL,
                              hg_gradeName VARCHAR(20) NOT NULL,
                              hg_Dc VARCHAR(1) NOT NULL,
                              hg_inUser VARCHAR(20) NOT NULL,
                              hg_upUser VARCHAR(20) NOT NULL,
                              hg_dcUser VARCHAR(20) NOT NULL,
                              hg_inDate VARCHAR(20) NOT NULL,
                              hg_upDate VARCHAR(20) NOT NULL,
                              hg_dcDate VARCHAR(20) NOT NULL,
                              hg_Etc1 VARCHAR(60) NOT NULL,
                              hg_Etc2 VARCHAR(60) NOT NULL,
                              hg_Etc3 VARCHAR(60) NOT NULL,
                              hg_Etc4 VARCHAR(60) NOT NULL,
                              hg_Etc5 VARCHAR(60) NOT NULL,

                              {If(bLog, Log.NonAutoPrimaryKeyText, "PRIMARY KEY (hg_auto)")},
                              INDEX emrhgindex (hg_gubun, hg_saup, hg_year, hg_quarter)
                              ) "


            ' The statement is recorded with the engine service before it runs, so it stays
            ' recorded even if DB_EXECUTE then fails.
            _dbEngineService.AppendEngineQuery(SQL)

            DB_EXECUTE(MyCon, SQL, DbName)
        End If


    End Sub

    ''' <summary>
    ''' Hands both the table definition and its seed rows to BhLatestTable; this routine passes
    ''' nothing to the engine service itself.
    ''' </summary>
    Private Sub BhLatestCreate(MyCon As MySqlConnection, DbName As String, tbName As String)
        Dim SQL As String = ""

        If _dataTable Is Nothing Then
            Exit Sub
        End If

        Dim rows As DataRow() = _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'")
        If rows.Length = 0 Then
            ' BhLatestTable receives the connection and database name, so it works against the
            ' same target that the existence check examined.
            Dim item As BhLatestTable = New BhLatestTable(MyCon, DbName)

            ' Create must come before InsertData because the seed rows need the table to exist.
            ' Both calls run only when the snapshot shows the table as missing, so an existing
            ' table is never reseeded from here.
            item.Create()
            item.InsertData()
        End If


    End Sub

    ''' <summary>
    ''' The CREATE statement names the table `tablet_strokes` literally, so tbName affects only the
    ''' existence check.
    ''' </summary>
    Private Sub TabletStrokesCreate(MyCon As MySqlConnection, DbName As String, tbName As String)
        Dim SQL As String = ""

        If _dataTable Is Nothing Then
            Exit Sub
        End If

        Dim rows As DataRow() = _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'")
        If rows.Length = 0 Then
            ' ts_strokes is a nullable LONGBLOB, so a row can be inserted before its stroke data
            ' is stored. The separate keys on ts_tiauto and ts_id let lookups by either column use
            ' an index.
            SQL = $"
        CREATE TABLE `tablet_strokes` (
          `ts_auto` bigint(20) NOT NULL AUTO_INCREMENT,
          `ts_tiauto` bigint(20) NOT NULL,
          `ts_id` varchar(20) NOT NULL,
          `ts_strokes` longblob DEFAULT NULL,
          `ts_dup` int(11) NOT NULL,
          PRIMARY KEY (`ts_auto`),
          KEY `tiautoindex` (`ts_tiauto`),
          KEY `idindex` (`ts_id`)
        ) "

            _dbEngineService.AppendEngineQuery(SQL)

            DB_EXECUTE(MyCon, SQL, DbName)
        End If


    End Sub

    ''' <summary>
    ''' Log mode here comes from IsLog(DbName) rather than the name comparison in hospGradeCreate,
    ''' and it is evaluated before the snapshot guard.
    ''' </summary>
    Private Sub IncompleteCreate(MyCon As MySqlConnection, DbName As String, tbName As String)
        Dim bLog As Boolean = IsLog(DbName)
        Dim SQL As String = ""

        If _dataTable Is Nothing Then
            Exit Sub
        End If

        Dim rows As DataRow() = _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'")
        If rows.Length = 0 Then
            ' For the "ic" prefix, Logs supplies the leading fields through GetField and the key
            ' clause through GetPrimary.
            Dim log As New Logs("ic", bLog)

            ' GetField is placed before ic_chart, and GetPrimary between ic_docnote's trailing
            ' comma and the KEY clause, so each must be empty or end with a comma. icindex01
            ' covers lookups by chart alone or by chart plus ibymd.
            SQL = $"
        CREATE TABLE `{tbName}` (
        {log.GetField}
          `ic_chart` varchar(8) NOT NULL,
          `ic_ibymd` varchar(8) NOT NULL,
          `ic_chk` varchar(1) NOT NULL,
          `ic_user` varchar(20) NOT NULL,
          `ic_indate` varchar(14) NOT NULL,
          `ic_note` TEXT NOT NULL,
          `ic_docchk` varchar(1) NOT NULL,
          `ic_docuser` varchar(20) NOT NULL,
          `ic_docindate` varchar(14) NOT NULL,
          `ic_docnote` TEXT NOT NULL,
        {log.GetPrimary}
          KEY `icindex01` (`ic_chart`,`ic_ibymd`)
        ) "

            _dbEngineService.AppendEngineQuery(SQL)

            DB_EXECUTE(MyCon, SQL, DbName)
        End If

    End Sub

    ''' <summary>
    ''' Creates the title table for incomplete-record lists under tbName.
    ''' </summary>
    Private Sub IncompleteUlCreate(MyCon As MySqlConnection, DbName As String, tbName As String)
        Dim SQL As String = ""

        If _dataTable Is Nothing Then
            Exit Sub
        End If

        Dim rows As DataRow() = _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'")
        If rows.Length = 0 Then

            ' ul_title is the primary key, so each title appears only once, and inserting a
            ' duplicate title fails.
            SQL = $"
        CREATE TABLE `{tbName}` (
          `ul_title` varchar(20) NOT NULL,
          `ul_auth` int NOT NULL,
          `ul_dup` int NOT NULL,
          PRIMARY KEY (`ul_title`)
        ) "

            _dbEngineService.AppendEngineQuery(SQL)

            DB_EXECUTE(MyCon, SQL, DbName)
        End If

    End Sub

    ''' <summary>
    ''' Creates the per-title kind list under tbName.
    ''' </summary>
    Private Sub IncompleteLiCreate(MyCon As MySqlConnection, DbName As String, tbName As String)
        Dim SQL As String = ""

        If _dataTable Is Nothing Then
            Exit Sub
        End If

        Dim rows As DataRow() = _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'")
        If rows.Length = 0 Then

            ' li_ultitle has only a non-unique key, so one title can carry many li_kind rows,
            ' including repeated ones.
            SQL = $"
        CREATE TABLE `{tbName}` (
          `li_ultitle` varchar(20) NOT NULL,
          `li_kind` varchar(30) NOT NULL,
          `li_dup` int NOT NULL,
          KEY `titleindex01` (`li_ultitle`)
        ) "

            _dbEngineService.AppendEngineQuery(SQL)

            DB_EXECUTE(MyCon, SQL, DbName)
        End If

    End Sub

    ''' <summary>
    ''' Creates the per-chart, per-date entry table under tbName.
    ''' </summary>
    Private Sub IncompleteDtUlCreate(MyCon As MySqlConnection, DbName As String, tbName As String)
        Dim SQL As String = ""

        If _dataTable Is Nothing Then
            Exit Sub
        End If

        Dim rows As DataRow() = _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'")
        If rows.Length = 0 Then

            ' The server generates dul_auto. dulindex01 serves lookups by chart alone or by chart
            ' and ymd together.
            SQL = $"
        CREATE TABLE `{tbName}` (
          `dul_auto` bigint(20) NOT NULL AUTO_INCREMENT,
          `dul_chart` varchar(8) NOT NULL,
          `dul_ymd` varchar(8) NOT NULL,
          `dul_mrfcode` varchar(10) NOT NULL,
          `dul_title` varchar(20) NOT NULL,
          PRIMARY KEY (`dul_auto`),
          KEY `dulindex01` (`dul_chart`,`dul_ymd`)
        ) "

            _dbEngineService.AppendEngineQuery(SQL)

            DB_EXECUTE(MyCon, SQL, DbName)
        End If

    End Sub

    ''' <summary>
    ''' Creates the detail table whose rows are keyed by a dulauto value and a kind.
    ''' </summary>
    Private Sub IncompleteDtLiCreate(MyCon As MySqlConnection, DbName As String, tbName As String)
        Dim SQL As String = ""

        If _dataTable Is Nothing Then
            Exit Sub
        End If

        Dim rows As DataRow() = _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'")
        If rows.Length = 0 Then

            ' The composite primary key allows one row per (dli_dulauto, dli_kind) pair, so a
            ' second row with the same pair is rejected. dli_blob is nullable, while dli_text is
            ' required.
            SQL = $"
        CREATE TABLE `{tbName}` (
          `dli_dulauto` bigint(20) NOT NULL,
          `dli_kind` varchar(30) NOT NULL,
          `dli_text` text NOT NULL,
          `dli_blob` blob DEFAULT NULL,
          PRIMARY KEY (`dli_dulauto`,`dli_kind`),
          KEY `dliindex01` (`dli_dulauto`)
        ) "

            _dbEngineService.AppendEngineQuery(SQL)

            DB_EXECUTE(MyCon, SQL, DbName)
        End If

    End Sub

    ''' <summary>
    ''' Creates the version table that holds one version number per key and name.
    ''' </summary>
    Private Sub PLVersionCreate(MyCon As MySqlConnection, DbName As String, tbName As String)
        Dim SQL As String = ""

        If _dataTable Is Nothing Then
            Exit Sub
        End If

        Dim rows As DataRow() = _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'")
        If rows.Length = 0 Then

            ' The table name is written literally as plversion, so tbName drives only the
            ' existence check. pl_version is the only column that may be NULL.
            SQL = $"
        CREATE TABLE plversion(
          pl_key VARCHAR(15) NOT NULL,
          pl_name VARCHAR(30) NOT NULL,
          pl_version INT,  
          PRIMARY KEY(pl_key, pl_name)
        ) "

            _dbEngineService.AppendEngineQuery(SQL)

            DB_EXECUTE(MyCon, SQL, DbName)
        End If

    End Sub

    ''' <summary>
    ''' Creates the order table. Its name is the literal order_table, whatever tbName holds.
    ''' </summary>
    Private Sub OrderTableCreate(MyCon As MySqlConnection, DbName As String, tbName As String)
        Dim SQL As String = ""

        If _dataTable Is Nothing Then
            Exit Sub
        End If

        Dim rows As DataRow() = _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'")
        If rows.Length = 0 Then

            ' `Procedure` is back-quoted because PROCEDURE is a reserved word in MySQL; without
            ' the quotes the CREATE statement fails. The column comments record the expected
            ' formats, such as yyyyMMdd and yyyyMMddHHmmss strings and the allowed status codes.
            SQL = $"
CREATE TABLE order_table (
id BIGINT auto_increment NOT NULL,
Pid varchar(10) NOT NULL,
Name varchar(100) NULL,
NameAlias varchar(100) NULL,
AccessionNumber varchar(20) NOT NULL,
BirthDate varchar(20) NOT NULL COMMENT 'yyyyMMdd',
Sex varchar(10) NOT NULL COMMENT 'M / F',
PatientClass varchar(100) NOT NULL COMMENT 'O -> 외래 /  I  -> 입원 /  E -> 응급',
AttendingDoctorId varchar(10) NULL,
AttendingDoctorName varchar(100) NULL,
RefferringDoctorId varchar(10) NULL,
RefferringDoctorName varchar(100) NULL,
AmbulatoryStatus varchar(2) NULL COMMENT 'Y / N',
VipIndicator varchar(2) NULL COMMENT 'Y / N',
AdmitDate varchar(100) NOT NULL COMMENT 'yyyyMMddHHmmss',
Status varchar(10) NOT NULL COMMENT 'NW, CA, CM, AP, FN',
EffectiveDate varchar(100) NOT NULL COMMENT 'yyyyMMddHHmmss',
RelevantClinicalInfo varchar(2048) NULL,
`Procedure` varchar(50) NOT NULL,
ProcedureName varchar(1024) NULL,
ProcedureEnglishName varchar(1024) NULL,
Modality varchar(50) NOT NULL,
Report TEXT NULL,
AssignedPatientLocation varchar(100) NULL,
EnteringOganization varchar(100) NULL,
ApproveTime varchar(6) NULL,
Approver varchar(100) NULL,
ApproveDate varchar(8) NULL,
CONSTRAINT order_table_PK PRIMARY KEY (id),
INDEX order_table_idx1(AccessionNumber),
INDEX order_table_idx2(Status)
)"

            _dbEngineService.AppendEngineQuery(SQL)

            DB_EXECUTE(MyCon, SQL, DbName)
        End If

    End Sub

    ''' <summary>
    ''' Creates the report table under tbName, with one row per organization, patient and accession
    ''' number.
    ''' </summary>
    Private Sub KHealthReportCreate(MyCon As MySqlConnection, DbName As String, tbName As String)
        Dim SQL As String = ""

        If _dataTable Is Nothing Then
            Exit Sub
        End If

        Dim rows As DataRow() = _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'")
        If rows.Length = 0 Then

            ' The primary key starts with organizationId, so a lookup by accessionNumber alone
            ' cannot use it; accessNoKey provides that path.
            SQL = $"
CREATE TABLE `{tbName}` (
  `organizationId` varchar(8) NOT NULL,
  `patientId` varchar(20) NOT NULL,
  `accessionNumber` varchar(50) NOT NULL,
  `reportDoctor` varchar(100) NOT NULL,
  `reportDate` varchar(8) NOT NULL,
  `reportTime` varchar(6) NOT NULL,
  `reportStatus` varchar(20) NOT NULL,
  `finding` text NOT NULL,
  `impression` text NOT NULL,
  `recommendation` text NOT NULL,
  `conclusion` text NOT NULL,
  `studyInstanceUID` varchar(100) NOT NULL,
  `completeYn` varchar(1) NOT NULL,
  `sendDtime` datetime NOT NULL,
  `createDtime` datetime NOT NULL,
  `updateDtime` datetime NOT NULL,
  PRIMARY KEY (`organizationId`,`patientId`,`accessionNumber`),
  KEY `accessNoKey` (`accessionNumber`)
) "

            _dbEngineService.AppendEngineQuery(SQL)

            DB_EXECUTE(MyCon, SQL, DbName)
        End If

    End Sub

    ''' <summary>
    ''' Creates the code colour table under tbName. The key (table, code, id, colour index) allows
    ''' one background and one foreground colour per code and id.
    ''' </summary>
    Private Sub CodeColorCreate(MyCon As MySqlConnection, DbName As String, tbName As String)
        Dim SQL As String = ""

        If _dataTable Is Nothing Then
            Exit Sub
        End If

        Dim rows As DataRow() = _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'")
        If rows.Length = 0 Then

            SQL = $"
CREATE TABLE {tbName}(
	cc_table VARCHAR(20) NOT NULL COMMENT 'Table Name',
	cc_code VARCHAR(20) NOT NULL COMMENT 'Code Name',
	cc_id VARCHAR(20) NOT NULL COMMENT 'User ID: 빈문자열 인 경우 전체 적용',
	cc_coloridx INT NOT NULL COMMENT '0: BackColor, 1: ForeColor',
	cc_rgb VARCHAR(11) NOT NULL COMMENT 'RGB텍스트 ex) 100,125,250',	
	PRIMARY KEY (cc_table, cc_code, cc_id, cc_coloridx)
) "

            ' The engine service receives the statement before the table COMMENT is appended, so
            ' the recorded text lacks the comment while the executed text carries it.
            _dbEngineService.AppendEngineQuery(SQL)

            SQL += " COMMENT = '코드 색상 표시를 위한 테이블'"

            DB_EXECUTE(MyCon, SQL, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Creates the CRM phone table if it is missing; otherwise it backfills the ct_etc1 to ct_etc5
    ''' columns on an older copy.
    ''' </summary>
    Private Sub CRMTelCreate(MyCon As MySqlConnection, DbNAme As String, tbName As String)
        Dim SQL As String = ""

        If _dataTable Is Nothing Then
            Exit Sub
        End If

        Dim rows As DataRow() = _dataTable.Select($"데이터베이스 = '{DbNAme}' AND 테이블명 = '{tbName}'")
        If rows.Length = 0 Then
            ' ct_updatedt refreshes itself on every row update through ON UPDATE
            ' CURRENT_TIMESTAMP, while ct_createdt is set only on insert.
            SQL = $"
          CREATE TABLE {tbName} (
          ct_auto BIGINT(20) NOT NULL AUTO_INCREMENT,
          ct_chart VARCHAR(8) NOT NULL DEFAULT '',
          ct_name VARCHAR(50) NOT NULL DEFAULT '',
          ct_tel VARCHAR(15) NOT NULL DEFAULT '',
          ct_gubun CHAR(1) NOT NULL DEFAULT '',
          ct_kwange VARCHAR(20) NOT NULL DEFAULT '',
          ct_bigo TEXT NOT NULL,
          ct_createdt TIMESTAMP NOT NULL DEFAULT CURRENT_TIMESTAMP,
          ct_updatedt TIMESTAMP NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP,
          ct_dc CHAR(1) NOT NULL DEFAULT '0',
          ct_indate VARCHAR(20) DEFAULT '',
          ct_update VARCHAR(20) DEFAULT '',
          ct_dcdate VARCHAR(20) DEFAULT '',
          ct_inuser VARCHAR(20) DEFAULT '',
          ct_upuser VARCHAR(20) DEFAULT '',
          ct_dcuser VARCHAR(20) DEFAULT '',
          ct_etc1 VARCHAR(255) DEFAULT '',
          ct_etc2 VARCHAR(255) DEFAULT '',
          ct_etc3 VARCHAR(255) DEFAULT '',
          ct_etc4 VARCHAR(255) DEFAULT '',
          ct_etc5 VARCHAR(255) DEFAULT '',
          PRIMARY KEY (ct_auto)          
          ) "

            _dbEngineService.AppendEngineQuery(SQL)

            DB_EXECUTE(MyCon, SQL, DbNAme)
        Else
            ' Only ct_etc1 is tested. Its absence is taken to mean all five etc columns are
            ' missing, and if it exists nothing else is checked or added.
            If FieldExist(DbNAme, tbName, "ct_etc1") = False Then
                ' Each AFTER names the column added just before it, so the columns land in order
                ' as ct_dcuser, ct_etc1, ct_etc2 through ct_etc5. This ALTER runs directly and is
                ' not passed to the engine service.
                SQL = " ALTER TABLE " & tbName & " "
                SQL += " ADD ct_etc1 VARCHAR(255) DEFAULT '' AFTER ct_dcuser,  "
                SQL += " ADD ct_etc2 VARCHAR(255) DEFAULT '' AFTER ct_etc1,  "
                SQL += " ADD ct_etc3 VARCHAR(255) DEFAULT '' AFTER ct_etc2,  "
                SQL += " ADD ct_etc4 VARCHAR(255) DEFAULT '' AFTER ct_etc3,  "
                SQL += " ADD ct_etc5 VARCHAR(255) DEFAULT '' AFTER ct_etc4  "

                DB_EXECUTE(MyCon, SQL, DbNAme)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates the CRM call table if it is missing; otherwise it applies two independent column
    ''' upgrades to the existing copy.
    ''' </summary>
    Private Sub CRMCallCreate(MyCon As MySqlConnection, DbNAme As String, tbName As String)
        Dim SQL As String = ""

        If _dataTable Is Nothing Then
            Exit Sub
        End If

        Dim rows As DataRow() = _dataTable.Select($"데이터베이스 = '{DbNAme}' AND 테이블명 = '{tbName}'")
        If rows.Length = 0 Then
            SQL = $"
          CREATE TABLE {tbName} (
          cc_auto BIGINT(20) NOT NULL AUTO_INCREMENT,
          cc_gubun CHAR(1) NOT NULL DEFAULT '',
          cc_chk CHAR(1) NOT NULL DEFAULT '',
          cc_chart VARCHAR(8) NOT NULL DEFAULT '',
          cc_tel VARCHAR(15) NOT NULL DEFAULT '', 
          cc_callcode VARCHAR(10) NOT NULL DEFAULT '',
          cc_id VARCHAR(20) NOT NULL DEFAULT '',
          cc_name VARCHAR(100) NOT NULL DEFAULT '',
          cc_ymd VARCHAR(8) NOT NULL DEFAULT '',
          cc_stime VARCHAR(6) NOT NULL DEFAULT '',
          cc_etime VARCHAR(6) NOT NULL DEFAULT '',
          cc_recording CHAR(1) DEFAULT '0',
          cc_createdt TIMESTAMP NOT NULL DEFAULT CURRENT_TIMESTAMP, 
          cc_etc1 VARCHAR(255) DEFAULT '' , 
          cc_etc2 VARCHAR(255) DEFAULT '' , 
          cc_etc3 VARCHAR(255) DEFAULT '' , 
          cc_etc4 VARCHAR(255) DEFAULT '' , 
          cc_etc5 VARCHAR(255) DEFAULT '' , 
          PRIMARY KEY (cc_auto)          
          ) "

            _dbEngineService.AppendEngineQuery(SQL)

            DB_EXECUTE(MyCon, SQL, DbNAme)

        Else
            ' First upgrade: if cc_etc1 is absent, one ALTER adds all five etc columns in a chain
            ' starting after cc_createdt.
            If FieldExist(DbNAme, tbName, "cc_etc1") = False Then
                SQL = " ALTER TABLE " & tbName & " "
                SQL += " ADD cc_etc1 VARCHAR(255) DEFAULT '' AFTER cc_createdt,  "
                SQL += " ADD cc_etc2 VARCHAR(255) DEFAULT '' AFTER cc_etc1,  "
                SQL += " ADD cc_etc3 VARCHAR(255) DEFAULT '' AFTER cc_etc2,  "
                SQL += " ADD cc_etc4 VARCHAR(255) DEFAULT '' AFTER cc_etc3,  "
                SQL += " ADD cc_etc5 VARCHAR(255) DEFAULT '' AFTER cc_etc4  "

                DB_EXECUTE(MyCon, SQL, DbNAme)
            End If

            ' The second upgrade is checked on its own, so a table that already has the etc
            ' columns but lacks cc_recording still gets that column after cc_etime, with a default
            ' of '0'.
            If FieldExist(DbNAme, tbName, "cc_recording") = False Then
                SQL = " ALTER TABLE " & tbName & " "
                SQL += " ADD cc_recording CHAR(1) DEFAULT '0' AFTER cc_etime "
                DB_EXECUTE(MyCon, SQL, DbNAme)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates the CRM advice table if it is missing; otherwise it backfills ca_conv and the etc
    ''' columns.
    ''' </summary>
    Private Sub CRMAdviceCreate(MyCon As MySqlConnection, DbNAme As String, tbName As String)
        Dim SQL As String = ""

        If _dataTable Is Nothing Then
            Exit Sub
        End If

        Dim rows As DataRow() = _dataTable.Select($"데이터베이스 = '{DbNAme}' AND 테이블명 = '{tbName}'")
        If rows.Length = 0 Then
            ' ca_ccauto has no default, so every insert must supply it. The flag columns
            ' ca_tempsave and ca_dc default to '0'.
            SQL = $"
          CREATE TABLE {tbName} (
          ca_auto BIGINT(20) NOT NULL AUTO_INCREMENT,
          ca_ccauto BIGINT(20) NOT NULL,
          ca_chart VARCHAR(8) NOT NULL DEFAULT '',
          ca_name VARCHAR(50) NOT NULL DEFAULT '',
          ca_tel VARCHAR(15) NOT NULL DEFAULT '',
          ca_birthday VARCHAR(8) NOT NULL DEFAULT '',
          ca_gubun CHAR(1) NOT NULL DEFAULT '',
          ca_cheori CHAR(1) NOT NULL DEFAULT '',
          ca_ymd VARCHAR(8) NOT NULL DEFAULT '',
          ca_stime VARCHAR(6) NOT NULL DEFAULT '',
          ca_etime VARCHAR(6) NOT NULL DEFAULT '',
          ca_memo TEXT NOT NULL,
          ca_callcode VARCHAR(10) NOT NULL DEFAULT '',
          ca_bohoja VARCHAR(50) NOT NULL DEFAULT '',
          ca_kwange VARCHAR(20) NOT NULL DEFAULT '',
          ca_adduser VARCHAR(100) DEFAULT '',
          ca_createdt TIMESTAMP NOT NULL DEFAULT CURRENT_TIMESTAMP,   
          ca_tempsave CHAR(1) NOT NULL DEFAULT '0',
          ca_conv CHAR(1) NOT NULL DEFAULT '',
          ca_dc CHAR(1) NOT NULL DEFAULT '0',
          ca_indate VARCHAR(20) DEFAULT '',
          ca_update VARCHAR(20) DEFAULT '',
          ca_dcdate VARCHAR(20) DEFAULT '',
          ca_inuser VARCHAR(20) DEFAULT '',
          ca_upuser VARCHAR(20) DEFAULT '',
          ca_dcuser VARCHAR(20) DEFAULT '',
          ca_etc1 VARCHAR(255) DEFAULT '',
          ca_etc2 VARCHAR(255) DEFAULT '',
          ca_etc3 VARCHAR(255) DEFAULT '',
          ca_etc4 VARCHAR(255) DEFAULT '',
          ca_etc5 VARCHAR(255) DEFAULT '',
          PRIMARY KEY (ca_auto)          
          ) "

            _dbEngineService.AppendEngineQuery(SQL)

            DB_EXECUTE(MyCon, SQL, DbNAme)
        Else
            ' ca_conv is the only marker for a batch that adds ca_conv after ca_tempsave and
            ' chains ca_etc1 to ca_etc5 after ca_dcuser. When ca_conv already exists, the whole
            ' batch is skipped.
            If FieldExist(DbNAme, tbName, "ca_conv") = False Then
                SQL = " ALTER TABLE " & tbName & " "
                SQL += " ADD ca_conv CHAR(1) NOT NULL DEFAULT '' AFTER ca_tempsave,  "
                SQL += " ADD ca_etc1 VARCHAR(255) DEFAULT '' AFTER ca_dcuser,  "
                SQL += " ADD ca_etc2 VARCHAR(255) DEFAULT '' AFTER ca_etc1,  "
                SQL += " ADD ca_etc3 VARCHAR(255) DEFAULT '' AFTER ca_etc2,  "
                SQL += " ADD ca_etc4 VARCHAR(255) DEFAULT '' AFTER ca_etc3,  "
                SQL += " ADD ca_etc5 VARCHAR(255) DEFAULT '' AFTER ca_etc4  "
                DB_EXECUTE(MyCon, SQL, DbNAme)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates the per-chart tablet settings table under tbName, keyed by chart number so each
    ''' chart has at most one settings row.
    ''' </summary>
    Private Sub TabletChartSetCreate(MyCon As MySqlConnection, DbName As String, tbName As String)
        Dim SQL As String = ""

        If _dataTable Is Nothing Then
            Exit Sub
        End If

        Dim rows As DataRow() = _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'")
        If rows.Length = 0 Then

            ' tcs_firstex defaults to 0, so a chart with no explicit setting reads as 0.
            SQL = $"
CREATE TABLE {tbName}(
tcs_chart VARCHAR(8) NOT NULL,
tcs_firstex INT NOT NULL DEFAULT 0 COMMENT '1: 초진차트 제외', 
PRIMARY KEY (tcs_chart)
) "

            _dbEngineService.AppendEngineQuery(SQL)

            ' As in CodeColorCreate, the COMMENT is appended after recording, so only the executed
            ' statement carries the table description.
            SQL += " COMMENT 'TabletPc 환자별 설정 테이블' "

            DB_EXECUTE(MyCon, SQL, DbName)
        End If

    End Sub

End Class
