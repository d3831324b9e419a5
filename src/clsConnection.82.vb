Option Strict Off
Option Explicit On

Imports ConvenientLib
Imports cspVariable
Imports MySql.Data.MySqlClient

Partial Public Class clsConnection

#Region "1. EMR Primary"
#Region "2. EYE Tables"
    ''' <summary>
    ''' 안과의무기록(em)을 생성한다.
    ''' </summary>
    ''' <param name="myCon"></param>
    ''' <param name="DbName"></param>
    ''' <param name="tbName"></param>
    Private Sub EyeMcCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        ' Decides whether the table gets the log columns supplied by Logs.
        Dim logOn As Boolean = IsLog(DbName)
        ' The query text is built only on the create path. When the table already exists, the
        ' method returns before msgQuery is assigned, so nothing reaches the engine service or the
        ' database.
        Dim msgQuery As String = ""
        ' Without the table list, the method cannot tell whether the table exists, so it neither
        ' creates nor alters anything.
        If _dataTable Is Nothing Then Exit Sub

        ' A matching row for this database and table pair means the table already exists. In that
        ' case no CREATE is sent, and at most the column upgrades below are applied.
        Dim dRow = _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'")
        ' This method has no FieldExist branch, unlike TabletCallCreate. An existing eye table is
        ' left unchanged, and a column added to the CREATE below reaches only tables created from
        ' now on.
        If dRow.Length >= 1 Then Exit Sub

        ' GetField is spliced in before em_chart, and GetPrimary is spliced in before the INDEX
        ' lines, with no comma written around either. For the statement to parse, any text these
        ' fragments return has to end with its own separator.
        Dim Logs = New Logs("em", logOn)

        '-----------------------------------------------------------------------------------------------------
        msgQuery = $"
                CREATE TABLE {tbName}(
                {Logs.GetField}
                em_chart VARCHAR(8) NOT NULL,
                em_ymd VARCHAR(8) NOT NULL,
                em_jinchal VARCHAR(2) NOT NULL,
                em_r_교정시력 VARCHAR(10) NOT NULL,
                em_l_교정시력 VARCHAR(10) NOT NULL,
                em_r_근시 VARCHAR(10) NOT NULL,
                em_l_근시 VARCHAR(10) NOT NULL,
                em_r_난시 VARCHAR(10) NOT NULL,
                em_l_난시 VARCHAR(10) NOT NULL,
                em_r_난시축 VARCHAR(10) NOT NULL,
                em_l_난시축 VARCHAR(10) NOT NULL,
                em_r_안압 VARCHAR(10) NOT NULL,
                em_l_안압 VARCHAR(10) NOT NULL,
                em_r_각막두께 VARCHAR(10) NOT NULL,
                em_l_각막두께 VARCHAR(10) NOT NULL,
                em_r_각막내피세포수 VARCHAR(10) NOT NULL,
                em_l_각막내피세포수 VARCHAR(10) NOT NULL,
                em_r_시신경CD비 VARCHAR(10) NOT NULL,
                em_l_시신경CD비 VARCHAR(10) NOT NULL,
                em_r_동공크기 VARCHAR(10) NOT NULL,
                em_l_동공크기 VARCHAR(10) NOT NULL,
                em_r_눈물분비량 VARCHAR(10) NOT NULL,
                em_l_눈물분비량 VARCHAR(10) NOT NULL,
                em_bigo TEXT NOT NULL,
                {Logs.GetPrimary}
                INDEX emindex01(em_chart, em_ymd),
                INDEX emindex02(em_ymd, em_chart)
                ) "
        ' The CREATE text is handed to the engine service before it is executed, so it is recorded
        ' even if DB_EXECUTE fails. The ALTER statements in this file are executed without being
        ' recorded there.
        _dbEngineService.AppendEngineQuery(msgQuery)

        ' The existence check reads the _dataTable snapshot, not the server. If the table appeared
        ' after that snapshot was filled, MySQL rejects this CREATE TABLE, because the statement
        ' carries no IF NOT EXISTS.
        DB_EXECUTE(myCon, msgQuery, DbName)
    End Sub

#End Region
#End Region

#Region "3. 태블렛"

    ''' <summary>
    ''' 환자리스트
    ''' </summary>
    ''' <param name="myCon"></param>
    ''' <param name="DbName"></param>
    ''' <param name="tbName"></param>
    Private Sub TabletPatientCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        ' Tablet patient rows follow the same rule as the eye table: IsLog decides whether the
        ' Logs fragments add log columns and key text.
        Dim logOn As Boolean = IsLog(DbName)
        Dim msgQuery As String = ""
        ' With no table list, the method does nothing at all rather than send a CREATE it cannot
        ' check.
        If _dataTable Is Nothing Then Exit Sub

        ' The filter needs both the database name and the table name to match. The same table name
        ' listed under another database does not count as existing here.
        Dim dRow = _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'")
        ' Existing tablet patient tables get no column upgrades, so changes to the layout below
        ' apply only to new tables.
        If dRow.Length >= 1 Then Exit Sub

        ' The prefix given to Logs matches the tp_ prefix of the column names below. The two
        ' indexes list the same pair of columns in opposite orders, so a search can lead with
        ' either chart or date.
        Dim Logs = New Logs("tp", logOn)

        '-----------------------------------------------------------------------------------------------------
        msgQuery = $" 
                CREATE TABLE `{tbName}` (
                  {Logs.GetField}
                  tp_chart varchar(8) NOT NULL,
                  tp_ymd varchar(8) NOT NULL,
                  tp_kind varchar(10) NOT NULL,
                  tp_inuser varchar(20) NOT NULL,
                  tp_update varchar(14) NOT NULL,
                  {Logs.GetPrimary}
                  KEY tpindex01 (tp_chart,tp_ymd),
                  KEY tpindex02 (tp_ymd,tp_chart)
                ) "
        ' The string is fully interpolated before this call. The recorded text therefore already
        ' holds the real table name and the resolved Logs fragments.
        _dbEngineService.AppendEngineQuery(msgQuery)

        DB_EXECUTE(myCon, msgQuery, DbName)

    End Sub

    ''' <summary>
    ''' 양식콜 테이블
    ''' </summary>
    ''' <param name="myCon"></param>
    ''' <param name="DbName"></param>
    ''' <param name="tbName"></param>
    Private Sub TabletCallCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        ' This table carries no Logs columns, so the log database gets the same layout as any
        ' other.
        Dim msgQuery = ""
        ' No IsLog or Logs call is made here, so the guard and the existence check are the only
        ' steps before the upgrade or the create.
        If _dataTable Is Nothing Then Exit Sub

        Dim dRow = _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'")
        ' An existing table takes the tc_to upgrade if it needs it and then returns. The CREATE
        ' below runs only when the table is missing from the list.
        If dRow.Length >= 1 Then
            ' Adding a NOT NULL INT without a default gives existing rows 0. By the column
            ' comment, 0 means Computer To Tablet.
            If FieldExist(DbName, tbName, "tc_to") = False Then
                msgQuery = $"
ALTER TABLE {tbName} 
ADD COLUMN tc_to INT NOT NULL COMMENT '0: Computer To Tablet, 1: Tablet To Computer' "
                ' The ALTER runs at most once per table, because a later call finds tc_to through
                ' FieldExist and skips this branch.
                DB_EXECUTE(myCon, msgQuery, DbName)
            End If
            Exit Sub
        End If

        '-----------------------------------------------------------------------------------------------------
        msgQuery = $"
CREATE TABLE {tbName}(
tc_computer VARCHAR(20) NOT NULL,
tc_chart VARCHAR(8) NOT NULL,
tc_ymd VARCHAR(8) NOT NULL,
tc_yuhyung VARCHAR(2) NOT NULL,
tc_jinchal VARCHAR(2) NOT NULL,
tc_date DATETIME DEFAULT CURRENT_TIMESTAMP,
tc_to INT NOT NULL COMMENT '0: Computer To Tablet, 1: Tablet To Computer',
PRIMARY KEY (tc_computer)
) "
        ' PRIMARY KEY (tc_computer) allows at most one row per computer value, so a second insert
        ' for the same computer is rejected unless the earlier row is replaced or updated. tc_date
        ' is filled with the current time when an insert omits it.
        _dbEngineService.AppendEngineQuery(msgQuery)

        DB_EXECUTE(myCon, msgQuery, DbName)

    End Sub

    ''' <summary>
    ''' 이미지
    ''' </summary>
    ''' <param name="myCon"></param>
    ''' <param name="DbName"></param>
    ''' <param name="tbName"></param>
    Private Sub TabletImageCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        ' logOn is computed before the guard and the existence check. IsLog therefore runs even on
        ' calls that return early for an existing table.
        Dim logOn As Boolean = IsLog(DbName)
        Dim msgQuery = ""
        If _dataTable Is Nothing Then Exit Sub

        Dim dRow = _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'")

        ' Existing tables receive only the ti_dup column. Whatever log columns Logs would supply
        ' are not added to an older table.
        If dRow.Length >= 1 Then
            ' Existing image rows get 0 for ti_dup when the column is added.
            If FieldExist(DbName, tbName, "ti_dup") = False Then
                msgQuery = $"
ALTER TABLE {tbName}
ADD COLUMN ti_dup INT NOT NULL"
                ' FieldExist skips this ALTER on later calls, because a fresh table from the
                ' CREATE below already has ti_dup.
                DB_EXECUTE(myCon, msgQuery, DbName)
            End If
            Exit Sub
        End If

        ' Logs is built only on the create path, since the upgrade branch above never needs it.
        Dim Logs = New Logs("ti", logOn)

        '-----------------------------------------------------------------------------------------------------
        msgQuery = $"
CREATE TABLE {tbName} (
{Logs.GetField}
ti_tpauto bigint(20) NOT NULL,
ti_dup INT NOT NULL,
ti_image mediumblob DEFAULT NULL,
{Logs.GetPrimary}
KEY tiindex01 (ti_tpauto)
) "
        ' ti_image may be NULL, unlike ti_tpauto and ti_dup. ti_dup is in no key, so several rows
        ' may share the same ti_tpauto and ti_dup; tiindex01 only speeds lookups by ti_tpauto.
        _dbEngineService.AppendEngineQuery(msgQuery)

        DB_EXECUTE(myCon, msgQuery, DbName)

    End Sub

    ''' <summary>
    ''' 변경 로그
    ''' </summary>
    ''' <param name="myCon"></param>
    ''' <param name="DbName"></param>
    ''' <param name="tbName"></param>
    Private Sub DataChangedCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        ' This table uses no Logs fragments and does not depend on the database being a log
        ' database.
        Dim msgQuery = ""
        If _dataTable Is Nothing Then Exit Sub

        Dim dRow = _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'")
        ' Existing tables get no upgrades.
        If dRow.Length >= 1 Then Exit Sub

        '-----------------------------------------------------------------------------------------------------
        msgQuery = $"
                CREATE TABLE `datachanged` (
                  `da_key` varchar(20) NOT NULL,
                  `da_key2` varchar(30) NOT NULL,
                  `da_date` datetime NOT NULL DEFAULT current_timestamp(),
                  PRIMARY KEY (`da_key`,`da_key2`)
                ) "
        ' The composite key allows one row per (da_key, da_key2) pair. For example, a second
        ' insert of ('A', '1') is rejected, while ('A', '2') is accepted. da_date takes the
        ' current timestamp when an insert leaves it out.
        _dbEngineService.AppendEngineQuery(msgQuery)

        DB_EXECUTE(myCon, msgQuery, DbName)

    End Sub

#End Region

#Region "4. 한방 Herbs"
#Region "Herbs Rx"
    ''' <summary>
    ''' The rx table is created here, or, if it already exists, upgraded by two FieldExist-guarded
    ''' ALTER steps. The CREATE below already contains every upgraded column, so a freshly created
    ''' table passes both checks on later calls and is never altered.
    ''' </summary>
    Private Sub HerbsRxCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim msgQuery = ""
        If _dataTable Is Nothing Then Exit Sub
        Dim dRow = _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'")
        ' Both upgrade checks run on every call for an existing table. Each one is skipped once
        ' its marker column is present.
        If dRow.Length >= 1 Then
            ' rx_check alone is the marker for this whole batch of seven columns, which are added
            ' in one statement. Existing rows get '0' for rx_check and '' for rx_etc1 to rx_etc5,
            ' since MySQL fills a new NOT NULL column without a default with the type's implicit
            ' value.
            If FieldExist(DbName, tbName, "rx_check") = False Then
                msgQuery = $"
        ALTER TABLE {tbName}
        ADD rx_check VARCHAR(1) NOT NULL DEFAULT '0', 
        ADD rx_etc1 VARCHAR(60) NOT NULL,
        ADD rx_etc2 VARCHAR(60) NOT NULL,
        ADD rx_etc3 VARCHAR(60) NOT NULL,
        ADD rx_etc4 VARCHAR(60) NOT NULL,
        ADD rx_etc5 VARCHAR(60) NOT NULL "
                ' The seven columns arrive in one statement, so a table never holds rx_check
                ' without rx_etc1 to rx_etc5 through this path.
                DB_EXECUTE(myCon, msgQuery, DbName)
            End If

            ' This step places rx_yongbup AFTER rx_check, so it has to run after the rx_check step
            ' above. A table that had neither column gets both upgrades in this call, in this
            ' order. Existing rows get '' for the two text columns and 7 for rx_useday.
            If FieldExist(DbName, tbName, "rx_yongbup") = False Then
                msgQuery = $"
        ALTER TABLE {tbName}
        ADD rx_yongbup VARCHAR(60) NOT NULL AFTER rx_check,
        ADD rx_yongbupname VARCHAR(100) NOT NULL AFTER rx_yongbup, 
        ADD rx_useday INTEGER NOT NULL DEFAULT 7 AFTER rx_yongbupname "
                DB_EXECUTE(myCon, msgQuery, DbName)
            End If

            ' The return comes after both upgrades, so an existing table never reaches the CREATE.
            Exit Sub
        End If

        ' Herb tables pick their log layout by comparing the database name case-insensitively with
        ' "cs2002log", not by IsLog. A null DbName yields Nothing, which VB compares as an empty
        ' string, so it counts as not the log database.
        Dim IsCs2002Log = (DbName?.ToLower() = "cs2002log")
        ' Example: DbName "CS2002Log" becomes "cs2002log", which gives True, so Logs builds the
        ' log layout. "cs2002" gives False.
        Dim Logs As New Logs("rx", IsCs2002Log)

        '-----------------------------------------------------------------------------------------------------
        msgQuery = $"
                CREATE TABLE `{tbName}` (
                {Logs.GetField}
                  `rx_jrauto` bigint(20) NOT NULL,
                  `rx_jyauto` bigint(20) NOT NULL,
                  `rx_saup` varchar(2) NOT NULL,
                  `rx_chart` varchar(8) NOT NULL,
                  `rx_weibgu` varchar(1) NOT NULL, 
                  `rx_yuhyung` varchar(2) NOT NULL,
                  `rx_ymd` varchar(8) NOT NULL,
                  `rx_num` int NOT NULL, 
                  `rx_gubun` varchar(2) NOT NULL,  
                  `rx_gu` varchar(1) NOT NULL,
                  `rx_code` varchar(20) NOT NULL,
                  `rx_sim` VARCHAR(1) NOT NULL,    
                  `rx_pack` int(11) NOT NULL,
                  `rx_packs` int(11) NOT NULL,
                  `rx_packcc` float(6,2) NOT NULL,
                  `rx_chongto` int(11) NOT NULL,
                  `rx_kumak` int(11) NOT NULL,
                  `rx_pr_doctype` varchar(10) NOT NULL,
                  `rx_pr_meonheo` varchar(10) NOT NULL,
                  `rx_pr_name` varchar(50) NOT NULL,
                  `rx_pub_code` varchar(2) NOT NULL,
                  `rx_pub_yoyangkiho` varchar(8) NOT NULL,
                  `rx_pub_name` varchar(50) NOT NULL,
                  `rx_skgubun` varchar(1) NOT NULL,   
                  `rx_skcode` varchar(6) NOT NULL,      
                  `rx_yoyangkiho` varchar(8) NOT NULL,
                  `rx_gongsang` varchar(1) NOT NULL,  
                  `rx_jongbl` varchar(1) NOT NULL,    
                  `rx_acceptno` varchar(30) NOT NULL, 
                  `rx_chk` VARCHAR(1) NOT NULL,        # 추가
                  `rx_chkuser` varchar(20) NOT NULL,   # 추가
                  `rx_chkdate` varchar(14) NOT NULL,   # 추가
                  `rx_send` varchar(1) NOT NULL,      
                  `rx_senduser` varchar(20) NOT NULL, 
                  `rx_senddate` varchar(14) NOT NULL, 
                  `rx_print` varchar(1) NOT NULL,      # 추가
                  `rx_printuser` varchar(20) NOT NULL, # 추가
                  `rx_printdate` varchar(14) NOT NULL, # 추가
                  rx_check VARCHAR(1) NOT NULL DEFAULT '0', 
                  rx_yongbup VARCHAR(60) NOT NULL, 
                  rx_yongbupname VARCHAR(100) NOT NULL, 
                  rx_useday INTEGER NOT NULL DEFAULT 7, 
                  rx_etc1 VARCHAR(60) NOT NULL,
                  rx_etc2 VARCHAR(60) NOT NULL,
                  rx_etc3 VARCHAR(60) NOT NULL,
                  rx_etc4 VARCHAR(60) NOT NULL,
                  rx_etc5 VARCHAR(60) NOT NULL,
                {Logs.GetPrimary}
                  KEY rxindex01(rx_jrauto, rx_jyauto),
                  KEY rxindex02(rx_ymd, rx_chart),
                  KEY rxindex03(rx_chart, rx_ymd)
                ) "
        ' The "# 추가" markers inside the SQL text are MySQL end-of-line comments. The server
        ' discards them, and each column definition still ends with its comma before the marker.
        _dbEngineService.AppendEngineQuery(msgQuery)

        DB_EXECUTE(myCon, msgQuery, DbName)
    End Sub
#End Region

#Region "Herbs Rxl"
    ''' <summary>
    ''' This table has no upgrade branch, so existing tables are left as they are.
    ''' </summary>
    Private Sub HerbsRxlCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim msgQuery = ""
        If _dataTable Is Nothing Then Exit Sub

        Dim dRow = _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'")
        If dRow.Length >= 1 Then Exit Sub

        Dim IsCs2002Log = (DbName?.ToLower() = "cs2002log")
        ' The log layout is chosen by the same cs2002log comparison as in HerbsRxCreate, not by
        ' IsLog.
        Dim Logs As New Logs("rxl", IsCs2002Log)

        '-----------------------------------------------------------------------------------------------------
        msgQuery = $"
                CREATE TABLE `{tbName}` (
                {Logs.GetField}
                  `rxl_rxauto` bigint(20) NOT NULL,
                  `rxl_code` varchar(9) NOT NULL,
                  `rxl_dup` int(11) NOT NULL,
                  `rxl_sungbun` varchar(9) NOT NULL,
                  `rxl_gagam` varchar(1) NOT NULL,
                  `rxl_amount` double NOT NULL,
                  `rxl_danga` double NOT NULL,
                  `rxl_kumak` double NOT NULL,
                  `rxl_origin` varchar(20) NOT NULL,
                {Logs.GetPrimary}
                  KEY `rxlindex01` (`rxl_rxauto`)
                ) "
        ' rxlindex01 serves lookups by rxl_rxauto. Amount, unit price and total are stored as
        ' double here, while the rx table stores its amounts as int.
        _dbEngineService.AppendEngineQuery(msgQuery)

        DB_EXECUTE(myCon, msgQuery, DbName)

    End Sub
#End Region

#Region "Herbs Room"
    ''' <summary>
    ''' This method uses the NonAuto fragments of Logs instead of GetField and GetPrimary. The
    ''' primary key is chosen inside the statement, depending on whether the database is the log
    ''' database.
    ''' </summary>
    Private Sub HerbsRoomCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim msgQuery = ""
        If _dataTable Is Nothing Then Exit Sub

        Dim dRow = _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'")
        If dRow.Length >= 1 Then Exit Sub

        Dim IsCs2002Log = (DbName?.ToLower() = "cs2002log")
        ' Example: for "cs2002log", the key clause comes from NonAutoPrimaryKeyText; for any other
        ' name, the key is (hr_gubun, hr_code), so one row exists per gubun and code pair.
        Dim Logs As New Logs("hr", IsCs2002Log)

        '-----------------------------------------------------------------------------------------------------
        msgQuery = $"
                CREATE TABLE {tbName}(
                {Logs.NonAutoHeaderText}
                hr_gubun VARCHAR(2) NOT NULL,
                hr_code VARCHAR(2) NOT NULL,
                hr_num VARCHAR(5) NOT NULL,
                hr_pr_doctype VARCHAR(10) NOT NULL,
                hr_pr_meonheo VARCHAR(10) NOT NULL,
                hr_pr_name VARCHAR(50) NOT NULL,
                hr_pub_yoyangkiho VARCHAR(8) NOT NULL,
                hr_pub_name VARCHAR(50) NOT NULL,
                hr_pub_tel VARCHAR(20) NOT NULL,      # 전화번호
                hr_pub_location VARCHAR(50) NOT NULL, # 소재지
                hr_default VARCHAR(1) NOT NULL,
                {If(IsCs2002Log, Logs.NonAutoPrimaryKeyText, "PRIMARY KEY (hr_gubun, hr_code)")}
                ) "
        ' The chosen key clause is the last item before the closing parenthesis, with no comma
        ' after it. Any text NonAutoPrimaryKeyText returns must therefore not end with a
        ' separator.
        _dbEngineService.AppendEngineQuery(msgQuery)

        DB_EXECUTE(myCon, msgQuery, DbName)

    End Sub
#End Region

#Region "Herbs Code"
    Private Sub HerbsCdCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim msgQuery = ""
        If _dataTable Is Nothing Then Exit Sub

        Dim dRow = _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'")
        ' Existing tables take only the subject-column upgrade and then return.
        If dRow.Length >= 1 Then
            ' hc_subjectcode is the marker for both subject columns. The AFTER clause requires
            ' hc_disease to exist in the old table.
            If FieldExist(DbName, tbName, "hc_subjectcode") = False Then
                msgQuery = $"
      ALTER TABLE {tbName}
      ADD hc_subjectcode VARCHAR(20) NOT NULL AFTER hc_disease, 
      ADD hc_subjectname VARCHAR(100) NOT NULL AFTER hc_subjectcode  "
                DB_EXECUTE(myCon, msgQuery, DbName)
            End If

            Exit Sub
        End If

        Dim IsCs2002Log = (DbName?.ToLower() = "cs2002log")
        ' The hc prefix given to Logs matches the hc_ column names. The cs2002log comparison picks
        ' between the log key text and PRIMARY KEY (hc_code).
        Dim Logs As New Logs("hc", IsCs2002Log)

        '-----------------------------------------------------------------------------------------------------
        msgQuery = $"
                CREATE TABLE {tbName}(
                {Logs.NonAutoHeaderText}
                hc_code VARCHAR(20) NOT NULL,
                hc_ycode VARCHAR(9) NOT NULL,
                hc_name VARCHAR(50) NOT NULL,
                hc_category VARCHAR(30) NOT NULL,
                hc_disease VARCHAR(30) NOT NULL,
                hc_subjectcode VARCHAR(20) NOT NULL, 
                hc_subjectname VARCHAR(100) NOT NULL, 
                hc_pack INT NOT NULL,
                hc_packs INT NOT NULL,
                hc_packcc FLOAT(6, 2) NOT NULL,
                hc_chongto INT NOT NULL,
                hc_jungji VARCHAR(8) NOT NULL,
                {If(IsCs2002Log, Logs.NonAutoPrimaryKeyText, "PRIMARY KEY (hc_code)")},
                INDEX hhindex01(hc_code)
                ) "
        ' Here a comma follows the chosen key clause, because an INDEX line comes after it.
        ' NonAutoPrimaryKeyText is used both as the last item and as a middle item, which only
        ' parses if its text carries no trailing comma.
        _dbEngineService.AppendEngineQuery(msgQuery)

        DB_EXECUTE(myCon, msgQuery, DbName)

    End Sub

    ''' <summary>
    ''' This table uses GetField and GetPrimary, unlike the NonAuto fragments of HerbsCdCreate, and
    ''' it has no upgrade branch.
    ''' </summary>
    Private Sub HerbsCdlCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim msgQuery = ""
        If _dataTable Is Nothing Then Exit Sub

        Dim dRow = _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'")
        If dRow.Length >= 1 Then Exit Sub

        Dim IsCs2002Log = (DbName?.ToLower() = "cs2002log")
        Dim Logs As New Logs("hcl", IsCs2002Log)

        '-----------------------------------------------------------------------------------------------------
        msgQuery = $"
                CREATE TABLE {tbName}(
                {Logs.GetField}
                hcl_hccode VARCHAR(20) NOT NULL,
                hcl_ycode VARCHAR(9) NOT NULL,
                hcl_sungbun VARCHAR(9) NOT NULL,
                hcl_gagam VARCHAR(1) NOT NULL DEFAULT 'L',
                hcl_amount DOUBLE NOT NULL,
                hcl_dup INT NOT NULL,
                {Logs.GetPrimary}
                KEY hdindex01(hcl_hccode),
                KEY hdindex02(hcl_ycode)
                ) "
        ' hcl_gagam becomes 'L' when an insert omits it. The two indexes let rows be found by
        ' hcl_hccode or by hcl_ycode.
        _dbEngineService.AppendEngineQuery(msgQuery)

        DB_EXECUTE(myCon, msgQuery, DbName)

    End Sub
#End Region

#Region "Herbs In"
    ''' <summary>
    ''' This table has no upgrade branch. Its log layout follows the cs2002log name comparison.
    ''' </summary>
    Private Sub HerbsInCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim msgQuery = ""
        If _dataTable Is Nothing Then Exit Sub

        Dim dRow = _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'")
        If dRow.Length >= 1 Then Exit Sub

        Dim IsCs2002Log = (DbName?.ToLower() = "cs2002log")
        Dim Logs As New Logs("hi", IsCs2002Log)

        '-----------------------------------------------------------------------------------------------------
        msgQuery = $"
                CREATE TABLE {tbName} (
                {Logs.GetField}
                hi_ycode varchar(9) NOT NULL,
                hi_ymd varchar(8) NOT NULL,
                hi_out varchar(1) NOT NULL DEFAULT '0',
                hi_amount double NOT NULL,
                hi_kumak double NOT NULL,
                {Logs.GetPrimary}
                KEY hiindex01 (hi_ycode, hi_out, hi_ymd),
                KEY hiindex02 (hi_ymd)
                ) "
        ' hi_out becomes '0' when an insert omits it. hiindex01 orders by code, then hi_out, then
        ' date, so a search can fix a code and a hi_out value and scan a date range; hiindex02
        ' serves searches by date alone.
        _dbEngineService.AppendEngineQuery(msgQuery)

        DB_EXECUTE(myCon, msgQuery, DbName)

    End Sub
#End Region

#Region "Herbs Calc"
    ''' <summary>
    ''' This table has no upgrade branch. The key clause is chosen inside the statement, as in
    ''' HerbsRoomCreate.
    ''' </summary>
    Private Sub HerbsCalcCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim msgQuery = ""
        If _dataTable Is Nothing Then Exit Sub

        Dim dRow = _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'")
        If dRow.Length >= 1 Then Exit Sub

        Dim IsCs2002Log = (DbName?.ToLower() = "cs2002log")
        ' This table uses the same hc prefix as the herb code table, so its columns share the hc_
        ' naming.
        Dim Logs As New Logs("hc", IsCs2002Log)

        '-----------------------------------------------------------------------------------------------------
        msgQuery = $"
                CREATE TABLE {tbName} (
                {Logs.NonAutoHeaderText}
                  hc_ycode varchar(9) NOT NULL,
                  hc_symd varchar(8) NOT NULL,
                  hc_eymd varchar(8) NOT NULL,
                  hc_danga double NOT NULL, 
                {If(IsCs2002Log, Logs.NonAutoPrimaryKeyText, "PRIMARY KEY (hc_ycode, hc_symd)")}
                ) "
        ' Outside the log database, the key (hc_ycode, hc_symd) allows one row per code and start
        ' date. For example, code X can have rows starting 20200101 and 20210101, each with its
        ' own hc_eymd and hc_danga.
        _dbEngineService.AppendEngineQuery(msgQuery)

        DB_EXECUTE(myCon, msgQuery, DbName)

    End Sub
#End Region
#End Region

#Region "6. 한방 Med"
#Region "Herbs Med"

    ''' <summary>
    ''' This method makes no Logs or log-database check, so every database gets the same layout.
    ''' </summary>
    Private Sub HerbsMedCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim msgQuery = ""
        If _dataTable Is Nothing Then Exit Sub

        Dim dRow = _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'")
        If dRow.Length >= 1 Then Exit Sub

        '-----------------------------------------------------------------------------------------------------
        msgQuery = $"
                CREATE TABLE `{tbName}` (
                  `hm_sungbun` VARCHAR(9) NOT NULL,
                  `hm_name` VARCHAR(100) NOT NULL,
                  PRIMARY KEY (`hm_sungbun`)
                ) "
        ' hm_sungbun is the only key, so each value maps to a single hm_name.
        _dbEngineService.AppendEngineQuery(msgQuery)

        DB_EXECUTE(myCon, msgQuery, DbName)

    End Sub

    ''' <summary>
    ''' This method makes no Logs or log-database check, and it has no upgrade branch.
    ''' </summary>
    Private Sub HerbsMedBasisCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim msgQuery = ""
        If _dataTable Is Nothing Then Exit Sub

        Dim dRow = _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'")
        If dRow.Length >= 1 Then Exit Sub

        '-----------------------------------------------------------------------------------------------------
        msgQuery = $"
                CREATE TABLE `{tbName}` (
                  `hmb_ycode` VARCHAR(9) NOT NULL,
                  `hmb_symd` VARCHAR(8) NOT NULL,  
                  `hmb_eymd` VARCHAR(8) NOT NULL,  
                  `hmb_name` VARCHAR(100) NOT NULL,  
                  `hmb_medname` VARCHAR(100) NOT NULL,
                  `hmb_site` VARCHAR(9) NOT NULL,
                  `hmb_sitename` VARCHAR(100) NOT NULL,  
                  `hmb_content` VARCHAR(20) NOT NULL,
                  `hmb_danwi` VARCHAR(20) NOT NULL,
                  `hmb_sungbun` VARCHAR(9) NOT NULL,  
                  `hmb_haedcode` VARCHAR(20) NOT NULL,
                  `hmb_standardcode` VARCHAR(20) NOT NULL,
                  `hmb_etc1` VARCHAR(60) NOT NULL,
                  `hmb_etc2` VARCHAR(60) NOT NULL,
                  `hmb_etc3` VARCHAR(60) NOT NULL,
                  `hmb_etc4` VARCHAR(60) NOT NULL,
                  `hmb_etc5` VARCHAR(60) NOT NULL,
                  PRIMARY KEY (`hmb_ycode`, `hmb_symd`)
                ) "
        ' The key (hmb_ycode, hmb_symd) allows one row per code and start date. The hmb_etc1 to
        ' hmb_etc5 columns are NOT NULL without defaults, so inserts have to supply them.
        _dbEngineService.AppendEngineQuery(msgQuery)

        DB_EXECUTE(myCon, msgQuery, DbName)
    End Sub

    ''' <summary>
    ''' An existing table gets the hp_symd upgrade, which also rebuilds the primary key. A missing
    ''' table is created with the upgraded layout directly.
    ''' </summary>
    Private Sub HerbsPresCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim msgQuery = ""
        If _dataTable Is Nothing Then Exit Sub
        Dim dRow = _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'")
        If dRow.Length >= 1 Then
            If FieldExist(DbName, tbName, "hp_symd") = False Then
                ' DROP PRIMARY KEY and ADD PRIMARY KEY run in one ALTER, so the table never sits
                ' without a key between the two steps. Existing rows all get '' for hp_symd, so
                ' the new four-column key accepts them only if (hp_category, hp_disease, hp_code)
                ' was already distinct for every row. Existing rows also get 0 for hp_danga and
                ' hp_kumak.
                msgQuery = $"
                ALTER TABLE {tbName}
                DROP PRIMARY KEY, 
                ADD hp_symd VARCHAR(8) NOT NULL AFTER hp_name,
                ADD hp_eymd VARCHAR(8) NOT NULL AFTER hp_symd,
                ADD hp_danga DOUBLE NOT NULL AFTER hp_eymd,
                ADD hp_kumak DOUBLE NOT NULL AFTER hp_danga,
                ADD PRIMARY KEY (`hp_category`, `hp_disease`, `hp_code`, `hp_symd`) "
                ' hp_symd, hp_eymd, hp_danga, hp_kumak and the new key are added together in one
                ' statement. FieldExist on hp_symd alone is therefore enough to skip the whole
                ' step later.
                DB_EXECUTE(myCon, msgQuery, DbName)
            End If
            Exit Sub
        End If

        '-----------------------------------------------------------------------------------------------------
        msgQuery = $"
                CREATE TABLE `{tbName}` (
                  `hp_category` VARCHAR(20) NOT NULL,
                  `hp_disease` VARCHAR(20) NOT NULL,  
                  `hp_code` VARCHAR(20) NOT NULL,  
                  `hp_name` VARCHAR(100) NOT NULL,
                  `hp_symd` VARCHAR(8) NOT NULL,
                  `hp_eymd` VARCHAR(8) NOT NULL,
                  `hp_danga` DOUBLE NOT NULL,
                  `hp_kumak` DOUBLE NOT NULL,
                  `hp_etc1` VARCHAR(60) NOT NULL,
                  `hp_etc2` VARCHAR(60) NOT NULL,
                  `hp_etc3` VARCHAR(60) NOT NULL,
                  `hp_etc4` VARCHAR(60) NOT NULL,
                  `hp_etc5` VARCHAR(60) NOT NULL,
                  PRIMARY KEY (`hp_category`, `hp_disease`, `hp_code`, `hp_symd`)
                ) "
        ' The CREATE uses the same four-column key that the upgrade produces, so old and new
        ' tables end with the same key. A code can hold several rows that differ only by start
        ' date.
        _dbEngineService.AppendEngineQuery(msgQuery)

        DB_EXECUTE(myCon, msgQuery, DbName)
    End Sub

    ''' <summary>
    ''' This method mirrors HerbsPresCreate, adding hpd_sungbun to the key.
    ''' </summary>
    Private Sub HerbsPresDetailCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim msgQuery = ""
        If _dataTable Is Nothing Then Exit Sub
        Dim dRow = _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'")
        If dRow.Length >= 1 Then
            If FieldExist(DbName, tbName, "hpd_symd") = False Then
                ' Same one-statement drop and re-add of the primary key as in HerbsPresCreate. Old
                ' rows get '' for hpd_symd, so (category, disease, code, sungbun) must already be
                ' unique for the new key to be built. The AFTER clause requires hpd_sungbunname to
                ' exist.
                msgQuery = $"
                ALTER TABLE {tbName}
                DROP PRIMARY KEY, 
                ADD hpd_symd VARCHAR(8) NOT NULL AFTER hpd_sungbunname,
                ADD hpd_eymd VARCHAR(8) NOT NULL AFTER hpd_symd,
                ADD PRIMARY KEY (`hpd_category`, `hpd_disease`, `hpd_code`, `hpd_sungbun`, `hpd_symd`) "
                ' All five key columns exist after this ALTER, so a later call finds hpd_symd and
                ' skips it.
                DB_EXECUTE(myCon, msgQuery, DbName)
            End If
            Exit Sub
        End If

        '-----------------------------------------------------------------------------------------------------
        msgQuery = $"
                CREATE TABLE `{tbName}` (
                  `hpd_category` VARCHAR(20) NOT NULL,
                  `hpd_disease` VARCHAR(20) NOT NULL,  
                  `hpd_code` VARCHAR(20) NOT NULL,  
                  `hpd_name` VARCHAR(100) NOT NULL,
                  `hpd_sungbun` VARCHAR(9) NOT NULL,
                  `hpd_sungbunname` VARCHAR(100) NOT NULL, 
                  `hpd_symd` VARCHAR(8) NOT NULL,
                  `hpd_eymd` VARCHAR(8) NOT NULL,  
                  `hpd_quantity` DOUBLE NOT NULL,
                  `hpd_etc1` VARCHAR(60) NOT NULL,
                  `hpd_etc2` VARCHAR(60) NOT NULL,
                  `hpd_etc3` VARCHAR(60) NOT NULL,
                  `hpd_etc4` VARCHAR(60) NOT NULL,
                  `hpd_etc5` VARCHAR(60) NOT NULL,
                  PRIMARY KEY (`hpd_category`, `hpd_disease`, `hpd_code`, `hpd_sungbun`, `hpd_symd`)
                ) "
        ' The key allows one row per category, disease, code, sungbun and start date. Example: the
        ' same sungbun under one code can have rows starting 20200101 and 20210101.
        _dbEngineService.AppendEngineQuery(msgQuery)

        DB_EXECUTE(myCon, msgQuery, DbName)

    End Sub

#End Region

#End Region

End Class
