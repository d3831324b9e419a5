' Creates or upgrades the MySQL tables for operation records, operation lookup codes, operation
' sub-records, the pibase settings, a base list and a DRG table. Each routine returns at once when
' the shared _dataTable catalog is Nothing, then searches that catalog for the dbName and tbName
' pair. A missing pair jumps to TableCreate, which builds a CREATE statement, hands it to
' _dbEngineService.AppendEngineQuery and runs it through DB_EXECUTE on myCon, and sometimes seeds
' rows. A pair that is found instead gets a series of FieldExist or FieldTypeExist checks, each
' followed by an ALTER when it fails. _dataTable must be loaded before any routine is called,
' because every decision here rests on it.
Imports MySql.Data.MySqlClient
Imports System.Text

Partial Public Class clsConnection

    ''' <summary>
    ''' Keeps the operation table, or its log copy when Log is True, in line with the current column
    ''' set. On an existing table it adds three groups of columns if they are missing. On a new
    ''' table it defines every column except op_conv.
    ''' </summary>
    Private Sub OperationCreate(ByVal myCon As MySqlConnection, ByVal dbName As String, ByVal tbName As String, ByVal Log As Boolean)
        Dim SQL As String = ""

        ' With no catalog the routine cannot tell whether the table exists, so it does nothing
        ' rather than guess.
        If _dataTable Is Nothing Then
            Exit Sub
        End If

        ' A zero-length result means the catalog lists no table by this name in dbName. Control
        ' then skips all the ALTER checks, since a freshly created table already has their
        ' columns.
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", dbName, tbName)).Length = 0 Then
            GoTo TableCreate
        End If

        ' Each check tests a single column and adds its whole group. A table that has op_gubun2
        ' but lacks op_asst1 therefore gets just the seven-column ALTER below.
        If FieldExist(dbName, tbName, "op_gubun2") = False Then
            SQL = $" ALTER TABLE {tbName} 
                                      ADD COLUMN op_gubun2 VARCHAR(10) NOT NULL "
            DB_EXECUTE(myCon, SQL, dbName)
        End If

        ' Only op_asst1 is tested, so the other six columns are assumed to be present or absent
        ' along with it. Adding all seven in one statement keeps the group together.
        If FieldExist(dbName, tbName, "op_asst1") = False Then
            SQL = $"
                ALTER TABLE {tbName}
                ADD COLUMN op_asst1 VARCHAR(20) NOT NULL,
                ADD COLUMN op_asst2 VARCHAR(20) NOT NULL,
                ADD COLUMN op_scrubnurse VARCHAR(20) NOT NULL,
                ADD COLUMN op_circnurse VARCHAR(20) NOT NULL, 
                ADD COLUMN op_drains VARCHAR(40) NOT NULL,
                ADD COLUMN op_spongecount VARCHAR(40) NOT NULL,
                ADD COLUMN op_biopsy INT(1) NOT NULL "
            DB_EXECUTE(myCon, SQL, dbName)
        End If

        ' The creation branch below does not define op_conv. A newly created table gets this
        ' column only when a later call finds the table in the catalog and reaches this check.
        If FieldExist(dbName, tbName, "op_conv") = False Then
            SQL = $"
            ALTER TABLE {tbName}
            ADD COLUMN op_conv TINYINT(1) NOT NULL DEFAULT 0 "
            DB_EXECUTE(myCon, SQL, dbName)
        End If

        ' Without this exit the upgrade path would fall through into the TableCreate label and
        ' issue a CREATE as well.
        Exit Sub

TableCreate:

        ' The statement is built line by line, and every column line ends in a comma because the
        ' key list always follows the last column.
        Dim SB As New StringBuilder
        SB.AppendLine("CREATE TABLE IF NOT EXISTS `" & tbName & "` (")
        ' In the log variant op_logauto is the auto-increment key and op_auto is a plain int. The
        ' log table can therefore hold several rows with the same op_auto value, and each row is
        ' told apart by op_logauto.
        If Log = True Then
            SB.AppendLine("`op_logauto` int(11) NOT NULL AUTO_INCREMENT,")
            SB.AppendLine("`op_logdatetime` DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP,")
            SB.AppendLine("`op_loggubun` VARCHAR(1) NOT NULL,")
            SB.AppendLine("`op_loguser` VARCHAR(20) NOT NULL,")
            SB.AppendLine("`op_logcomputer` VARCHAR(30) NOT NULL,")
            ' op_logsign is the only log column with a default. Inserts into the log table must
            ' supply the other four, apart from op_logdatetime, which the server fills.
            SB.AppendLine("`op_logsign` VARCHAR(20) NOT NULL DEFAULT '',")
            SB.AppendLine("`op_auto` int(11) NOT NULL ,")
        Else
            SB.AppendLine("`op_auto` int(11) NOT NULL AUTO_INCREMENT,")
        End If

        SB.AppendLine("`op_saup` varchar(2) NOT NULL DEFAULT '',")
        SB.AppendLine("`op_chart` varchar(8) NOT NULL DEFAULT '',")
        SB.AppendLine("`op_yuhyung` varchar(2) NOT NULL DEFAULT '',")
        SB.AppendLine("`op_jinchal` varchar(2) NOT NULL DEFAULT '',")
        SB.AppendLine("`op_suname` varchar(50) NOT NULL DEFAULT '',")
        SB.AppendLine("`op_bohoja` varchar(50) NOT NULL DEFAULT '',")
        SB.AppendLine("`op_weibgu` varchar(1) NOT NULL DEFAULT '',")
        SB.AppendLine("`op_sex` varchar(1) NOT NULL DEFAULT '',")
        SB.AppendLine("`op_age` varchar(3) NOT NULL DEFAULT '',")
        SB.AppendLine("`op_birthday` varchar(8) NOT NULL DEFAULT '',")
        SB.AppendLine("`op_ibymd` varchar(8) NOT NULL DEFAULT '',")
        SB.AppendLine("`op_bscode` varchar(9) NOT NULL DEFAULT '',")
        SB.AppendLine("`op_gubun` varchar(1) NOT NULL DEFAULT '',")
        SB.AppendLine("`op_gubun2` varchar(10) NOT NULL DEFAULT '',")
        SB.AppendLine("`op_y_symd` varchar(8) NOT NULL DEFAULT '',")
        SB.AppendLine("`op_y_stime` varchar(4) NOT NULL DEFAULT '',")
        SB.AppendLine("`op_y_eymd` varchar(8) NOT NULL DEFAULT '',")
        SB.AppendLine("`op_y_etime` varchar(4) NOT NULL DEFAULT '',")
        SB.AppendLine("`op_y_hour` int(2) NOT NULL DEFAULT 0,")
        SB.AppendLine("`op_y_min` int(2) NOT NULL DEFAULT 0,")
        SB.AppendLine("`op_symd` varchar(8) NOT NULL DEFAULT '',")
        SB.AppendLine("`op_stime` varchar(4) NOT NULL DEFAULT '',")
        SB.AppendLine("`op_eymd` varchar(8) NOT NULL DEFAULT '',")
        SB.AppendLine("`op_etime` varchar(4) NOT NULL DEFAULT '',")
        SB.AppendLine("`op_doctor` varchar(2) NOT NULL DEFAULT '',")
        SB.AppendLine("`op_doctorname` varchar(50) NOT NULL DEFAULT '',")
        SB.AppendLine("`op_nurse` varchar(2) NOT NULL DEFAULT '',")
        SB.AppendLine("`op_nursename` varchar(50) NOT NULL DEFAULT '',")
        SB.AppendLine("`op_room` varchar(20) NOT NULL DEFAULT '',")
        SB.AppendLine("`op_roomname` varchar(50) NOT NULL DEFAULT '',")
        SB.AppendLine("`op_jindanmyung` varchar(500) NOT NULL DEFAULT '',")
        SB.AppendLine("`op_susulmyung` varchar(500) NOT NULL DEFAULT '',")
        SB.AppendLine("`op_susulposition` varchar(20) NOT NULL DEFAULT '',")
        SB.AppendLine("`op_susulpositionname` varchar(50) NOT NULL DEFAULT '',")
        ' op_memo, like op_m_memo further down, is TEXT NOT NULL with no default. Inserts must
        ' give it a value, unlike the varchar columns that default to an empty string.
        SB.AppendLine("`op_memo` text NOT NULL,")
        SB.AppendLine("`op_dc` varchar(1) NOT NULL DEFAULT '',")
        SB.AppendLine("`op_dcsayu` varchar(200) NOT NULL DEFAULT '',")
        SB.AppendLine("`op_inuser` varchar(20) NOT NULL DEFAULT '',")
        SB.AppendLine("`op_indate` varchar(14) NOT NULL DEFAULT '',")
        SB.AppendLine("`op_insign` varchar(20) NOT NULL DEFAULT '',")
        SB.AppendLine("`op_upuser` varchar(20) NOT NULL DEFAULT '',")
        SB.AppendLine("`op_update` varchar(14) NOT NULL DEFAULT '',")
        SB.AppendLine("`op_upsign` varchar(20) NOT NULL DEFAULT '',")
        SB.AppendLine("`op_dcuser` varchar(20) NOT NULL DEFAULT '',")
        SB.AppendLine("`op_dcdate` varchar(14) NOT NULL DEFAULT '',")
        SB.AppendLine("`op_dcsign` varchar(20) NOT NULL DEFAULT '',")
        SB.AppendLine("`op_m_symd` varchar(8) NOT NULL DEFAULT '',")
        SB.AppendLine("`op_m_stime` varchar(4) NOT NULL DEFAULT '',")
        SB.AppendLine("`op_m_eymd` varchar(8) NOT NULL DEFAULT '',")
        SB.AppendLine("`op_m_etime` varchar(4) NOT NULL DEFAULT '',")
        SB.AppendLine("`op_m_gubun` varchar(1) NOT NULL DEFAULT '',")
        SB.AppendLine("`op_m_doctor` varchar(2) NOT NULL DEFAULT '',")
        SB.AppendLine("`op_m_doctorname` varchar(50) NOT NULL DEFAULT '',")
        SB.AppendLine("`op_m_nurse` varchar(2) NOT NULL DEFAULT '',")
        SB.AppendLine("`op_m_nursename` varchar(50) NOT NULL DEFAULT '',")
        SB.AppendLine("`op_m_anesth` varchar(20) NOT NULL DEFAULT '',")
        SB.AppendLine("`op_m_anesthname` varchar(50) NOT NULL DEFAULT '',")
        SB.AppendLine("`op_m_memo` text NOT NULL,")
        SB.AppendLine("`op_h_symd` varchar(8) NOT NULL DEFAULT '',")
        SB.AppendLine("`op_h_stime` varchar(4) NOT NULL DEFAULT '',")
        SB.AppendLine("`op_h_eymd` varchar(8) NOT NULL DEFAULT '',")
        SB.AppendLine("`op_h_etime` varchar(4) NOT NULL DEFAULT '',")
        SB.AppendLine("`op_h_doctor` varchar(2) NOT NULL DEFAULT '',")
        SB.AppendLine("`op_h_doctorname` varchar(50) NOT NULL DEFAULT '',")
        SB.AppendLine("`op_h_nurse` varchar(2) NOT NULL DEFAULT '',")
        SB.AppendLine("`op_h_nursename` varchar(50) NOT NULL DEFAULT '',")
        ' These seven columns repeat the ALTER group above with the same types and no defaults.
        ' Created and upgraded tables thus agree on them.
        SB.AppendLine(" op_asst1 VARCHAR(20) NOT NULL, ")
        SB.AppendLine(" op_asst2 VARCHAR(20) NOT NULL,")
        SB.AppendLine(" op_scrubnurse VARCHAR(20) NOT NULL,")
        SB.AppendLine(" op_circnurse VARCHAR(20) NOT NULL, ")
        SB.AppendLine(" op_drains VARCHAR(40) NOT NULL,")
        SB.AppendLine(" op_spongecount VARCHAR(40) NOT NULL,")
        ' This comma is required because the PRIMARY KEY line follows.
        SB.AppendLine(" op_biopsy INT(1) NOT NULL, ")

        ' Both variants index the same eleven date, chart, name and gubun columns. The log variant
        ' keys on op_logauto and adds opindex12 on op_loggubun. In each list only the last entry
        ' drops its trailing comma, because the closing parenthesis comes next.
        If Log = True Then
            SB.AppendLine("PRIMARY KEY (`op_logauto`),")
            SB.AppendLine("KEY `opindex1` (`op_chart`),")
            SB.AppendLine("KEY `opindex2` (`op_suname`),")
            SB.AppendLine("KEY `opindex3` (`op_gubun`),")
            SB.AppendLine("KEY `opindex4` (`op_y_symd`),")
            SB.AppendLine("KEY `opindex5` (`op_y_eymd`),")
            SB.AppendLine("KEY `opindex6` (`op_symd`),")
            SB.AppendLine("KEY `opindex7` (`op_eymd`),")
            SB.AppendLine("KEY `opindex8` (`op_m_symd`),")
            SB.AppendLine("KEY `opindex9` (`op_m_eymd`),")
            SB.AppendLine("KEY `opindex10` (`op_h_symd`),")
            SB.AppendLine("KEY `opindex11` (`op_h_eymd`),")
            SB.AppendLine("KEY `opindex12` (`op_loggubun`)")
        Else
            SB.AppendLine("PRIMARY KEY (`op_auto`),")
            SB.AppendLine("KEY `opindex1` (`op_chart`),")
            SB.AppendLine("KEY `opindex2` (`op_suname`),")
            SB.AppendLine("KEY `opindex3` (`op_gubun`),")
            SB.AppendLine("KEY `opindex4` (`op_y_symd`),")
            SB.AppendLine("KEY `opindex5` (`op_y_eymd`),")
            SB.AppendLine("KEY `opindex6` (`op_symd`),")
            SB.AppendLine("KEY `opindex7` (`op_eymd`),")
            SB.AppendLine("KEY `opindex8` (`op_m_symd`),")
            SB.AppendLine("KEY `opindex9` (`op_m_eymd`),")
            SB.AppendLine("KEY `opindex10` (`op_h_symd`),")
            SB.AppendLine("KEY `opindex11` (`op_h_eymd`)")
        End If
        SB.AppendLine(") ")
        SQL = SB.ToString
        ' The same string is passed to the engine service and then executed, so the two always see
        ' identical text.
        _dbEngineService.AppendEngineQuery(SQL)
        DB_EXECUTE(myCon, SQL, dbName)
    End Sub
    ''' <summary>
    ''' Maintains the operation lookup table, keyed on a group code plus an item code. A new table
    ''' is also seeded with positioning and anesthesia entries.
    ''' </summary>
    Private Sub OperationBaseCreate(ByVal myCon As MySqlConnection, ByVal dbName As String, ByVal tbName As String)
        Dim SQL As String = ""

        If _dataTable Is Nothing Then
            Exit Sub
        End If

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", dbName, tbName)).Length = 0 Then
            GoTo TableCreate
        End If

        ' ob_name is inserted right after ob_code so the column order matches a freshly created
        ' table. The same statement converts ob_myung to TEXT, so a table that already has ob_name
        ' never has ob_myung changed here.
        If FieldExist(dbName, tbName, "ob_name") = False Then
            SQL = $"
                ALTER TABLE {tbName}
                ADD COLUMN ob_name VARCHAR(50) NOT NULL AFTER ob_code,
                MODIFY COLUMN ob_myung TEXT NOT NULL "
            DB_EXECUTE(myCon, SQL, dbName)
        End If

        Exit Sub

TableCreate:

        ' The composite key (ob_gubun, ob_code) lets the same item code appear once per group, as
        ' the seed rows below use codes 1 onward in both B and C.
        SQL = $"
    CREATE TABLE IF NOT EXISTS {tbName}(
        ob_gubun varchar(2) NOT NULL,
        ob_code varchar(20) NOT NULL,
        ob_name varchar(50) NOT NULL,
        ob_myung TEXT NOT NULL,
        ob_time varchar(4) NOT NULL DEFAULT '',
        ob_etc1 varchar(20) NOT NULL,
        ob_etc2 varchar(20) NOT NULL,
        ob_etc3 varchar(20) NOT NULL,
        ob_etc4 varchar(20) NOT NULL,
        ob_etc5 varchar(20) NOT NULL,
        PRIMARY KEY (ob_gubun, ob_code)
    ) "
        _dbEngineService.AppendEngineQuery(SQL)
        DB_EXECUTE(myCon, SQL, dbName)
        ' The seed always targets the literal table name operationbase, whatever tbName holds.
        ' REPLACE deletes and reinserts any row with the same (ob_gubun, ob_code), so rerunning it
        ' overwrites instead of hitting duplicate-key errors. Group B gets nine rows and group C
        ' gets eight.
        SQL = "
                REPLACE INTO `operationbase`
                (ob_gubun, ob_code, ob_myung)
                VALUES
                ('B', '1', 'Supine'),
                ('B', '2', 'Prone'),
                ('B', '3', 'Lateral'),
                ('B', '4', 'Supine→Prone'),
                ('B', '5', 'Prone→Supine'),
                ('B', '6', 'Sitting'),
                ('B', '7', 'Lihotomy'),
                ('B', '8', 'Jack_knife'),
                ('B', '9', '기타'),
                ('C', '1', 'General'),
                ('C', '2', 'Mask General'),
                ('C', '3', 'Local'),
                ('C', '4', 'Spinal'),
                ('C', '5', 'Epidural'),
                ('C', '6', 'BPB'),
                ('C', '7', 'IVB'),
                ('C', '8', '기타')"
        DB_EXECUTE(myCon, SQL, dbName)

    End Sub
    ''' <summary>
    ''' Maintains the operation sub-record table and its log variant. Both share the os_ column set,
    ''' and their log columns and key come from the Logs helper.
    ''' </summary>
    Private Sub OperationSubCreate(ByVal myCon As MySqlConnection, ByVal dbName As String, ByVal tbName As String)
        Dim SQL As String = ""

        If _dataTable Is Nothing Then
            Exit Sub
        End If

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", dbName, tbName)).Length = 0 Then
            GoTo TableCreate
        End If

        ' The four signature columns are added together whenever os_sign is missing. os_sign is
        ' the only nullable one, so existing rows need no image data.
        If FieldExist(dbName, tbName, "os_sign") = False Then
            SQL = $"
                ALTER TABLE {tbName}
                ADD COLUMN os_sign BLOB,
                ADD COLUMN os_signuser VARCHAR(20) NOT NULL,
                ADD COLUMN os_signname VARCHAR(50) NOT NULL,
                ADD COLUMN os_signDate VARCHAR(14) NOT NULL"
            DB_EXECUTE(myCon, SQL, dbName)
        End If

        Exit Sub

TableCreate:

        Dim bLogs As Boolean

        ' Any name ending in log selects the log layout. For example, operationsublog gives True
        ' and operationsub gives False.
        bLogs = Right(tbName, 3) = "log"

        Dim LogTable As Logs
        ' The prefix os and the log flag decide what GetField and GetPrimary return. Their text is
        ' pasted directly into the statement below.
        LogTable = New Logs("os", bLogs)

        ' There is no IF NOT EXISTS here, so this path depends on the catalog check above being
        ' current for this table.
        SQL = $"
                CREATE TABLE {tbName}( "

        SQL += LogTable.GetField

        ' The last column line ends in a comma because the GetPrimary text comes next. That text
        ' must in turn leave room for the index clause that follows it.
        SQL += "
                os_opauto BIGINT NOT NULL,
                os_opname VARCHAR(50) NOT NULL,
                os_surgeon VARCHAR(20) NOT NULL,
                os_asst1 VARCHAR(20) NOT NULL,
                os_asst2 VARCHAR(20) NOT NULL,
                os_anesthetist VARCHAR(20) NOT NULL,
                os_anestheMethod VARCHAR(20) NOT NULL,
                os_scrubnurse VARCHAR(20) NOT NULL,
                os_circnurse VARCHAR(20) NOT NULL,
                os_drains VARCHAR(20) NOT NULL,
                os_spongeCount VARCHAR(20) NOT NULL,
                os_biopsy INT(1) NOT NULL,
                os_arriveDate VARCHAR(14) NOT NULL,
                os_startDate VARCHAR(14) NOT NULL,
                os_endDate VARCHAR(14) NOT NULL,
                os_anestheDate VARCHAR(14) NOT NULL,
                os_anestheEndDate VARCHAR(14) NOT NULL,
                os_healingDate VARCHAR(14) NOT NULL,
                os_preDiagnosis TEXT NOT NULL,
                os_postDiagnosis TEXT NOT NULL,
                os_opFinding TEXT NOT NULL,
                os_procedure TEXT NOT NULL,
                os_sign BLOB,
                os_signuser VARCHAR(20) NOT NULL,
                os_signname VARCHAR(50) NOT NULL,
                os_signDate VARCHAR(14) NOT NULL,"

        SQL += LogTable.GetPrimary
        ' This closes both the osindex01 clause and the column list. The index covers os_opauto
        ' first, so lookups by os_opauto alone can use it.
        SQL += "
                index osindex01(os_opauto, os_opname))"

        _dbEngineService.AppendEngineQuery(SQL)
        DB_EXECUTE(myCon, SQL, dbName)
    End Sub
    ''' <summary>
    ''' Maintains the pibase table, keyed on user, group and item name, and seeds default entries
    ''' for the ADMINISTRATOR user.
    ''' </summary>
    Private Sub PiBaseCreate(ByVal myCon As MySqlConnection, ByVal dbName As String, ByVal tbName As String)
        Dim SQL As String

        If _dataTable Is Nothing Then
            Exit Sub
        End If
        ' When the table already exists, each call tries to insert the ADMINISTRATOR BST row under
        ' 바이탈. Because the primary key is (pi_user, pi_gubun, pi_name), the server accepts it only
        ' while that key is absent.
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", dbName, tbName)).Length = 0 Then
            GoTo TableCreate
        Else
            SQL = " INSERT INTO pibase(pi_user, pi_gubun, pi_name, pi_admin, pi_dup, pi_check, pi_come, pi_ycodes) VALUES
            ('ADMINISTRATOR', '바이탈', 'BST', '1', 44, '0/0/0/255,255,255', '0/0/0/255,255,255', '') "
            DB_EXECUTE(myCon, SQL, dbName)

            Exit Sub
        End If

TableCreate:

        ' The table name is the literal pibase, not tbName, so the catalog lookup and the created
        ' table agree only when tbName is pibase.
        SQL = " CREATE TABLE IF NOT EXISTS `pibase`("
        SQL += " pi_user VARCHAR(20) NOT NULL, "
        SQL += " pi_gubun VARCHAR(50) NOT NULL, "
        SQL += " pi_name VARCHAR(50) NOT NULL, "
        SQL += " pi_admin VARCHAR(1) NOT NULL DEFAULT '0', "
        SQL += " pi_saup VARCHAR(2) NOT NULL DEFAULT '00', "
        SQL += " pi_dup INT(3) NOT NULL, "
        SQL += " pi_check VARCHAR(30) NOT NULL, "
        SQL += " pi_come VARCHAR(90) NOT NULL, "
        SQL += " pi_ycodes VARCHAR(300) NOT NULL, "
        SQL += " pi_yscodes VARCHAR(300) NOT NULL, "
        ' The three-part key allows one entry per item name within each group for each user. An
        ' extra index on pi_saup covers lookups by that column.
        SQL += " PRIMARY KEY (pi_user, pi_gubun, pi_name), "
        SQL += " INDEX pi_index1(pi_saup)"
        SQL += " ) "
        _dbEngineService.AppendEngineQuery(SQL)
        DB_EXECUTE(myCon, SQL, dbName)

        ' pi_dup values are grouped by tens per pi_gubun: 1 to 6, 11 to 13, 21 to 22, 31, 41 to
        ' 44, 51 to 54 and 91. The 44 row here is the same BST row that the existing-table branch
        ' inserts.
        SQL = " INSERT INTO pibase"
        SQL += "(pi_user, pi_gubun, pi_name, pi_admin, pi_dup, pi_check, pi_come, pi_ycodes)"
        SQL += " VALUES "
        SQL += "('ADMINISTRATOR', '공통서식', '낙상', '1', 1, '0/1/0/255,192,192', '0/0/25/192,192,255', ''), "
        SQL += "('ADMINISTRATOR', '공통서식', '욕창', '1', 2, '0/1/0/255,192,192', '0/0/25/192,192,255', ''), "
        SQL += "('ADMINISTRATOR', '공통서식', '통증', '1', 3, '0/1/0/255,192,192', '0/0/25/192,192,255', ''), "
        SQL += "('ADMINISTRATOR', '공통서식', 'MMSE', '1', 4, '0/6/0/255,192,192', '0/5/25/192,192,255', ''), "
        SQL += "('ADMINISTRATOR', '공통서식', 'CDR', '1',  5, '0/6/0/255,192,192', '0/5/25/192,192,255', ''), "
        SQL += "('ADMINISTRATOR', '공통서식', 'GDS', '1',  6, '0/6/0/255,192,192', '0/5/25/192,192,255', ''), "

        SQL += "('ADMINISTRATOR', '치매검사', 'MMSE', '1', 11, '0/6/0/255,192,192', '0/5/25/192,192,255', ''), "
        SQL += "('ADMINISTRATOR', '치매검사', 'CDR', '1',  12, '0/6/0/255,192,192', '0/5/25/192,192,255', ''), "
        SQL += "('ADMINISTRATOR', '치매검사', 'GDS', '1',  13, '0/6/0/255,192,192', '0/5/25/192,192,255', ''), "

        SQL += "('ADMINISTRATOR', '전산코드', 'HbA1c', '1', 21, '0/3/0/255,192,192', '0/2/25/192,192,255', 'C3825,D3061,D3062,D3063,D3064010,D3064020,D3065'), "
        SQL += "('ADMINISTRATOR', '전산코드', 'X-ray', '1', 22, '1/0/0/255,192,192', '0/11/25/192,192,255', 'G2101,G2102,G2103,G2104,G2105'), "

        SQL += "('ADMINISTRATOR', '항목코드', '수혈', '1', 31, '0/1/0/255,255,255', '0/0/0/255,255,255', '08/30,31,32'), "
        SQL += "('ADMINISTRATOR', '바이탈', '신장', '1', 41, '0/3/0/255,255,255', '0/0/0/255,255,255', ''), "
        SQL += "('ADMINISTRATOR', '바이탈', '체중', '1', 42, '0/3/0/255,255,255', '0/0/0/255,255,255', ''), "
        SQL += "('ADMINISTRATOR', '바이탈', '체온', '1', 43, '0/1/0/255,255,255', '0/0/0/255,255,255', ''), "
        SQL += "('ADMINISTRATOR', '바이탈', 'BST', '1', 44, '0/0/0/255,255,255', '0/0/0/255,255,255', ''), "
        SQL += "('ADMINISTRATOR', '장기요양점검표', '환자군', '1',  51, '0/0/0/255,255,255', '0/0/0/255,255,255', ''), "
        SQL += "('ADMINISTRATOR', '장기요양점검표', 'ADL', '1',  52, '0/0/0/255,255,255', '0/0/0/255,255,255', ''), "
        SQL += "('ADMINISTRATOR', '장기요양점검표', '시작일자', '1',  53, '0/0/0/255,255,255', '0/0/0/255,255,255', ''), "
        SQL += "('ADMINISTRATOR', '장기요양점검표', '작성일자', '1',  54, '0/0/0/255,255,255', '0/0/0/255,255,255', ''), "

        SQL += "('ADMINISTRATOR', '기타', '환자정보', '1', 91, '0/0/0/255,255,255', '0/0/0/255,255,255', '') "
        DB_EXECUTE(myCon, SQL, dbName)
    End Sub
    ''' <summary>
    ''' Maintains the base list table and its log copy. Existing tables are widened or retyped in
    ''' place, and missing tables are created with the final column types.
    ''' </summary>
    Private Sub BaseListCreate(ByVal myCon As MySqlConnection, ByVal dbName As String, ByVal tbName As String)
        Dim SQL As String

        If _dataTable Is Nothing Then
            Exit Sub
        End If

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", dbName, tbName)).Length = 0 Then
            GoTo TableCreate
        End If

        ' FieldTypeExist compares both the column and its declared type. A bl_myung of any type
        ' other than VARCHAR(100) is rewritten to that type, keeping NOT NULL.
        If FieldTypeExist(dbName, tbName, "bl_myung", "VARCHAR(100)") = False Then
            SQL = " ALTER TABLE " & tbName
            SQL += " MODIFY COLUMN bl_myung VARCHAR(100) NOT NULL "

            DB_EXECUTE(myCon, SQL, dbName)
        End If

        If FieldTypeExist(dbName, tbName, "bl_gubun", "VARCHAR(20)") = False Then
            SQL = " ALTER TABLE " & tbName
            SQL += " MODIFY COLUMN bl_gubun VARCHAR(20) NOT NULL "

            DB_EXECUTE(myCon, SQL, dbName)
        End If

        ' bl_blob is added as a nullable MEDIUMBLOB, so existing rows simply hold NULL.
        If FieldExist(dbName, tbName, "bl_blob") = False Then
            SQL = $"ALTER TABLE {tbName}
                                    ADD COLUMN bl_blob MEDIUMBLOB "
            DB_EXECUTE(myCon, SQL, dbName)
        End If

        ' bl_etc1 and bl_etc3 are each converted to TEXT NOT NULL on their own. A table that
        ' already has one as TEXT is left alone for that column.
        If FieldTypeExist(dbName, tbName, "bl_etc1", "TEXT") = False Then
            SQL = $" ALTER TABLE {tbName}
                                     MODIFY COLUMN bl_etc1 TEXT NOT NULL "
            DB_EXECUTE(myCon, SQL, dbName)
        End If

        If FieldExist(dbName, tbName, "bl_encdata") = False Then
            SQL = $"ALTER TABLE {tbName} 
                              ADD COLUMN bl_encdata TEXT NOT NULL "
            DB_EXECUTE(myCon, SQL, dbName)
        End If

        If FieldTypeExist(dbName, tbName, "bl_etc3", "TEXT") = False Then
            SQL = $" ALTER TABLE {tbName}
                                     MODIFY COLUMN bl_etc3 TEXT NOT NULL "
            DB_EXECUTE(myCon, SQL, dbName)
        End If

        Exit Sub

TableCreate:

        Dim bLogs As Boolean

        ' Only the exact name baselistlog selects the log layout. This differs from the suffix
        ' test used for the operation sub table.
        bLogs = tbName = "baselistlog"

        Dim LogTable As Logs
        LogTable = New Logs("bl", bLogs)

        ' The header text from Logs goes right after the opening parenthesis, so it must be empty
        ' or end in a comma. The table is qualified with dbName, and only the non-log table uses
        ' (bl_gubun, bl_code) as its key. The log table takes its key text from Logs.
        SQL = $"
CREATE TABLE IF NOT EXISTS {dbName}.{tbName} ( {LogTable.NonAutoHeaderText}
`bl_gubun` varchar(20) NOT NULL,
`bl_code` varchar(20) NOT NULL,
`bl_myung` varchar(100) NOT NULL,
`bl_user` varchar(20) NOT NULL,
`bl_etc1` TEXT NOT NULL,
`bl_etc2` varchar(255) NOT NULL,
`bl_etc3` TEXT NOT NULL,
`bl_etc4` varchar(255) NOT NULL,
`bl_etc5` varchar(255) NOT NULL,
`bl_encdata` TEXT NOT NULL,
`bl_blob` MEDIUMBLOB,
{If(bLogs, LogTable.NonAutoPrimaryKeyText, "PRIMARY KEY (`bl_gubun`,`bl_code`)")})"

        _dbEngineService.AppendEngineQuery(SQL)

        DB_EXECUTE(myCon, SQL, dbName)

    End Sub
    ''' <summary>
    ''' Maintains the DRG table, keyed on DRG code plus date. The date key lets one code carry a
    ''' separate row of rates and scores for each date.
    ''' </summary>
    Private Sub drgBaseCreate(ByVal myCon As MySqlConnection, ByVal dbName As String, ByVal tbName As String)
        Dim SQL As String

        If _dataTable Is Nothing Then
            Exit Sub
        End If

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", dbName, tbName)).Length = 0 Then
            GoTo TableCreate
        End If

        ' db_yjumdanga is placed after db_ljumdanga, matching the column order of a freshly
        ' created table. Existing rows get the column type's implicit default, since none is
        ' given.
        If FieldExist(dbName, tbName, "db_yjumdanga") = False Then
            SQL = $"ALTER TABLE {tbName} 
        ADD db_yjumdanga DOUBLE NOT NULL AFTER db_ljumdanga "
            DB_EXECUTE(myCon, SQL, dbName)
        End If

        Exit Sub
TableCreate:
        ' There is no IF NOT EXISTS here, so this statement relies on the catalog check having
        ' found no such table. Every DOUBLE and VARCHAR column is NOT NULL without a default, so
        ' inserts must supply them all.
        SQL = " CREATE TABLE " & tbName & " ( "
        SQL += " db_drgcode VARCHAR(9) NOT NULL,"
        SQL += " db_ymd VARCHAR(8) NOT NULL,"
        SQL += " db_drgname VARCHAR(255) NOT NULL,"
        SQL += " db_avg DOUBLE NOT NULL,"
        SQL += " db_down DOUBLE NOT NULL,"
        SQL += " db_up DOUBLE NOT NULL,"
        SQL += " db_jumdanga DOUBLE NOT NULL,"
        SQL += " db_ljumdanga DOUBLE NOT NULL,"
        SQL += " db_yjumdanga DOUBLE NOT NULL, "
        SQL += " db_jumsu1 DOUBLE NOT NULL,"
        SQL += " db_jumsu2 DOUBLE NOT NULL,"
        SQL += " db_jumsu3 DOUBLE NOT NULL,"
        SQL += " db_jumsu4 DOUBLE NOT NULL,"
        SQL += " db_b_jumsu1 DOUBLE NOT NULL,"
        SQL += " db_b_jumsu2 DOUBLE NOT NULL,"
        SQL += " db_b_jumsu3 DOUBLE NOT NULL,"
        SQL += " db_b_jumsu4 DOUBLE NOT NULL,"
        SQL += " db_a_jumsu1 DOUBLE NOT NULL,"
        SQL += " db_a_jumsu2 DOUBLE NOT NULL,"
        SQL += " db_a_jumsu3 DOUBLE NOT NULL,"
        SQL += " db_a_jumsu4 DOUBLE NOT NULL,"
        SQL += " db_n_jumsu1 DOUBLE NOT NULL,"
        SQL += " db_n_jumsu2 DOUBLE NOT NULL,"
        SQL += " db_n_jumsu3 DOUBLE NOT NULL,"
        SQL += " db_n_jumsu4 DOUBLE NOT NULL,"
        SQL += " db_exkumak1 DOUBLE NOT NULL,"
        SQL += " db_exkumak2 DOUBLE NOT NULL,"
        SQL += " db_ii_per DOUBLE NOT NULL,"
        SQL += " db_i_per DOUBLE NOT NULL,"
        SQL += " db_etc1 VARCHAR(255) NOT NULL,"
        SQL += " db_etc2 VARCHAR(255) NOT NULL,"
        SQL += " db_etc3 VARCHAR(255) NOT NULL,"
        SQL += " db_etc4 VARCHAR(255) NOT NULL,"
        SQL += " db_etc5 VARCHAR(255) NOT NULL,"
        SQL += " PRIMARY KEY ( db_drgcode, db_ymd ))"

        _dbEngineService.AppendEngineQuery(SQL)
        DB_EXECUTE(myCon, SQL, dbName)

    End Sub

End Class
