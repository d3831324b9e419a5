' Creates MySQL tables on first use and adds columns to older copies of a few of them. Every
' builder first looks up DbName and tbName in the shared _dataTable. With no _dataTable it does
' nothing; with no matching row it builds a CREATE TABLE statement; with a matching row it either
' returns or runs guarded ALTER TABLE steps. Each guard asks FieldExist whether a marker column is
' present, so a step runs once and is skipped on later calls. Statements run through DB_EXECUTE on
' the caller's connection, most of them after being passed to _dbEngineService.AppendEngineQuery.
Option Strict Off
Option Explicit On

Imports MySql.Data.MySqlClient
Imports System.Security.Cryptography
Imports ConvenientLib
Imports cspVarSetup.clsVarSetup
Imports MySql.Data.Types

Partial Public Class clsConnection

#Region "Private Function"

    ''' <summary>
    ''' Builds the same table as InputCreate, with two extra BIGINT columns, in_owauto and
    ''' in_inauto, each with its own index.
    ''' </summary>
    Private Sub OpticInputCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        InputCreate(myCon, DbName, tbName, True)
    End Sub

    ''' <summary>
    ''' Builds the in_ table when it is absent and otherwise brings an older one up to the current
    ''' column set. isOpticInput adds the optic columns only to a newly created table; the upgrade
    ''' steps never add them.
    ''' </summary>
    Private Sub InputCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String, Optional ByVal isOpticInput As Boolean = False)
        ' A name ending in lowercase "log" gets the audit layout. Under the default binary
        ' comparison, "inputlog" matches and "inputLOG" does not.
        Dim isLogTable As Boolean = Right(tbName, 3) = "log"
        Dim strSQL As String = ""

        ' _dataTable is the only source for whether the table exists, so without it the method
        ' neither creates nor alters anything.
        If _dataTable Is Nothing Then
            '데이타 테이블 체크 를 한번만 한다 
            Exit Sub
        End If

        ' No matching row means the table is absent, and control falls through to the CREATE
        ' statement below. A matching row means the table exists, and only the upgrade steps run.
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
            '테이블 없음 
        Else
            ' in_rl marks the first upgrade. All three columns are added in one statement directly
            ' after in_dc, in the same order the CREATE statement uses.
            If Not FieldExist(DbName, tbName, "in_rl") Then
                strSQL = $"
                ALTER TABLE {tbName}
                ADD COLUMN in_rl VARCHAR(1) NOT NULL AFTER in_dc,
                ADD COLUMN in_section VARCHAR(10) NOT NULL AFTER in_rl,
                ADD COLUMN in_user VARCHAR(20) NOT NULL AFTER in_section"
                ' The ALTER names the table by tbName alone, and DbName is handed to DB_EXECUTE
                ' alongside it.
                DB_EXECUTE(myCon, strSQL, DbName)
            End If

            ' in_var31 marks the second upgrade. It extends the in_var series to 50 and widens
            ' in_etc1 through in_etc10 to VARCHAR(50), the size the CREATE statement uses.
            If Not FieldExist(DbName, tbName, "in_var31") Then
                strSQL = $"
                ALTER TABLE {tbName}
                ADD COLUMN in_var31 VARCHAR(20) NOT NULL AFTER in_var30,
                ADD COLUMN in_var32 VARCHAR(20) NOT NULL AFTER in_var31,
                ADD COLUMN in_var33 VARCHAR(20) NOT NULL AFTER in_var32,
                ADD COLUMN in_var34 VARCHAR(20) NOT NULL AFTER in_var33,
                ADD COLUMN in_var35 VARCHAR(20) NOT NULL AFTER in_var34,
                ADD COLUMN in_var36 VARCHAR(20) NOT NULL AFTER in_var35,
                ADD COLUMN in_var37 VARCHAR(20) NOT NULL AFTER in_var36,
                ADD COLUMN in_var38 VARCHAR(20) NOT NULL AFTER in_var37,
                ADD COLUMN in_var39 VARCHAR(20) NOT NULL AFTER in_var38,
                ADD COLUMN in_var40 VARCHAR(20) NOT NULL AFTER in_var39,
                ADD COLUMN in_var41 VARCHAR(20) NOT NULL AFTER in_var40,
                ADD COLUMN in_var42 VARCHAR(20) NOT NULL AFTER in_var41,
                ADD COLUMN in_var43 VARCHAR(20) NOT NULL AFTER in_var42,
                ADD COLUMN in_var44 VARCHAR(20) NOT NULL AFTER in_var43,
                ADD COLUMN in_var45 VARCHAR(20) NOT NULL AFTER in_var44,
                ADD COLUMN in_var46 VARCHAR(20) NOT NULL AFTER in_var45,
                ADD COLUMN in_var47 VARCHAR(20) NOT NULL AFTER in_var46,
                ADD COLUMN in_var48 VARCHAR(20) NOT NULL AFTER in_var47,
                ADD COLUMN in_var49 VARCHAR(20) NOT NULL AFTER in_var48,
                ADD COLUMN in_var50 VARCHAR(20) NOT NULL AFTER in_var49,
                MODIFY COLUMN in_etc1 VARCHAR(50) NOT NULL,
                MODIFY COLUMN in_etc2 VARCHAR(50) NOT NULL,
                MODIFY COLUMN in_etc3 VARCHAR(50) NOT NULL,
                MODIFY COLUMN in_etc4 VARCHAR(50) NOT NULL,
                MODIFY COLUMN in_etc5 VARCHAR(50) NOT NULL,
                MODIFY COLUMN in_etc6 VARCHAR(50) NOT NULL,
                MODIFY COLUMN in_etc7 VARCHAR(50) NOT NULL,
                MODIFY COLUMN in_etc8 VARCHAR(50) NOT NULL,
                MODIFY COLUMN in_etc9 VARCHAR(50) NOT NULL,
                MODIFY COLUMN in_etc10 VARCHAR(50) NOT NULL "
                DB_EXECUTE(myCon, strSQL, DbName)
            End If

            ' This block must run after the previous one, because its first clause places in_var51
            ' after in_var50, which exists only once the in_var31 block has run. On a table with
            ' in_var1..in_var30 and no in_rl, one call runs all three blocks and leaves
            ' in_var1..in_var100 plus in_trust.
            If Not FieldExist(DbName, tbName, "in_var51") Then
                strSQL = $"
                ALTER TABLE {tbName} "
                ' Each pass adds a clause ending in a comma, 50 clauses for 51 through 100. The
                ' in_trust clause appended after the loop has no comma and so closes the list.
                For i As Integer = 51 To 100
                    strSQL &= $"
                ADD COLUMN in_var{i} VARCHAR(20) NOT NULL AFTER in_var{i - 1},"
                Next
                strSQL &= " 
                ADD COLUMN in_trust TEXT NOT NULL "
                DB_EXECUTE(myCon, strSQL, DbName)
            End If

            ' An existing table is never recreated; returning here keeps the CREATE statement for
            ' new tables only.
            Exit Sub
        End If


        ' Each fragment appended below ends with a comma because the key and index clauses always
        ' follow. Only the final index clause has no comma.
        strSQL = $"
                CREATE TABLE IF NOT EXISTS {tbName}("
        ' Log tables get their own auto-increment key, in_logauto, and keep in_auto as a plain
        ' BIGINT, so several log rows can carry the same in_auto. The regular table makes in_auto
        ' the auto-increment key instead.
        If isLogTable Then
            strSQL &= "
                in_logauto BIGINT NOT NULL AUTO_INCREMENT,
                in_logdatetime DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP,
                in_loggubun VARCHAR(1) NOT NULL,
                in_loguser VARCHAR(20) NOT NULL,
                in_logcomputer VARCHAR(30) NOT NULL,
                in_auto BIGINT NOT NULL, "
        Else
            strSQL &= "
                in_auto BIGINT NOT NULL AUTO_INCREMENT,"
        End If

        ' These columns follow the key columns and get matching indexes further down under the
        ' same flag.
        If isOpticInput Then
            strSQL &= "
                in_owauto BIGINT NOT NULL,
                in_inauto BIGINT NOT NULL,"
        End If

        ' in_header and in_dc default to '0'. The other VARCHAR columns here are NOT NULL with no
        ' declared default, so inserts are expected to supply them.
        strSQL &= "        
                in_gubun VARCHAR(1) NOT NULL,
                in_header VARCHAR(1) NOT NULL DEFAULT '0',
                in_chart VARCHAR(8) NOT NULL,
                in_ymd VARCHAR(8) NOT NULL,
                in_time VARCHAR(6) NOT NULL,
                in_dup INT NOT NULL,
                in_dc VARCHAR(1) NOT NULL DEFAULT '0',
                in_rl VARCHAR(1) NOT NULL,
                in_section VARCHAR(10) NOT NULL,
                in_user VARCHAR(20) NOT NULL, "
        ' Emits in_var1 through in_var100, the same set the three upgrade steps produce on an
        ' older table.
        For i As Integer = 1 To 100
            strSQL &= $"
                in_var{i} VARCHAR(20) NOT NULL, "
        Next
        ' Insert, update and dc each get a user column and a VARCHAR(14) date column, followed by
        ' ten in_etc fields and in_trust.
        strSQL &= " 
                in_inuser VARCHAR(20) NOT NULL,
                in_indate VARCHAR(14) NOT NULL,
                in_upuser VARCHAR(20) NOT NULL,
                in_update VARCHAR(14) NOT NULL,
                in_dcuser VARCHAR(20) NOT NULL,
                in_dcdate VARCHAR(14) NOT NULL,
                in_etc1 VARCHAR(50) NOT NULL,
                in_etc2 VARCHAR(50) NOT NULL,
                in_etc3 VARCHAR(50) NOT NULL,
                in_etc4 VARCHAR(50) NOT NULL,
                in_etc5 VARCHAR(50) NOT NULL,
                in_etc6 VARCHAR(50) NOT NULL,
                in_etc7 VARCHAR(50) NOT NULL,
                in_etc8 VARCHAR(50) NOT NULL,
                in_etc9 VARCHAR(50) NOT NULL,
                in_etc10 VARCHAR(50) NOT NULL,
                in_trust TEXT NOT NULL, "


        ' The key follows the column choice above. For log tables, in_logauto is the key and
        ' in_auto is indexed as autoindex; otherwise in_auto is the key.
        If isLogTable Then
            strSQL &= "
                PRIMARY KEY (in_logauto),
                INDEX autoindex(in_auto),"
        Else
            strSQL &= "
                PRIMARY KEY (in_auto),"
        End If

        If isOpticInput Then
            strSQL &= "
                INDEX ow_auto_index(in_owauto),
                INDEX ow_input_index(in_inauto),"
        End If

        ' The last index has no trailing comma and closes both the column list and the statement.
        strSQL &= "
                INDEX inputindex01(in_gubun, in_header),
                INDEX inputindex02(in_gubun, in_chart, in_ymd),
                INDEX inputindex03(in_ymd, in_chart)
                )"
        ' The engine service receives the statement on every call here, not only when WSREC.DBEtc
        ' is "4" as in several builders further down.
        _dbEngineService.AppendEngineQuery(strSQL)
        DB_EXECUTE(myCon, strSQL, DbName)

    End Sub
    ''' <summary>
    ''' Builds or upgrades the op_ table, following the same pattern as InputCreate. A name ending
    ''' in "log" gets op_logauto as key and a plain op_auto; any other name gets an auto-increment
    ''' op_auto.
    ''' </summary>
    Private Sub OptometryCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim isLogTable As Boolean = Right(tbName, 3) = "log"
        Dim strSQL As String = ""

        If _dataTable Is Nothing Then
            '데이타 테이블 체크 를 한번만 한다 
            Exit Sub
        End If

        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
            '테이블 없음 
        Else
            ' op_add is placed after op_chk with default '0', matching its definition in the
            ' CREATE statement.
            If Not FieldExist(DbName, tbName, "op_add") Then
                strSQL = $"
                ALTER TABLE {tbName}
                ADD COLUMN op_add VARCHAR(1) NOT NULL DEFAULT '0' AFTER op_chk "
                DB_EXECUTE(myCon, strSQL, DbName)
            End If

            ' op_gubun goes after op_state and op_memo after op_gubun, so at this point the order
            ' is op_state, op_gubun, op_memo.
            If Not FieldExist(DbName, tbName, "op_gubun") Then
                strSQL = $"
                ALTER TABLE {tbName}
                ADD COLUMN op_gubun VARCHAR(20) NOT NULL AFTER op_state, 
                ADD COLUMN op_memo TEXT NOT NULL AFTER op_gubun "
                DB_EXECUTE(myCon, strSQL, DbName)
            End If

            ' Relies on the block above having added op_gubun. Inserting op_sayu after it gives
            ' op_state, op_gubun, op_sayu, op_memo.
            If Not FieldExist(DbName, tbName, "op_sayu") Then
                strSQL = $"
                ALTER TABLE {tbName}
                ADD COLUMN op_sayu VARCHAR(50) NOT NULL DEFAULT '' AFTER op_gubun "
                DB_EXECUTE(myCon, strSQL, DbName)
            End If

            ' op_state2 goes directly after op_state, giving op_state, op_state2, op_gubun,
            ' op_sayu, op_memo, the order the CREATE statement uses. op_sort has no AFTER clause,
            ' so it lands last, as in the CREATE statement.
            If Not FieldExist(DbName, tbName, "op_state2") Then
                strSQL = $"
ALTER TABLE {tbName}
ADD COLUMN op_state2 VARCHAR(10) NOT NULL AFTER op_state,
ADD COLUMN op_sort INT NOT NULL DEFAULT 999"
                DB_EXECUTE(myCon, strSQL, DbName)
            End If


            ' After the upgrades the method returns, so an existing table never reaches the CREATE
            ' statement.
            Exit Sub
        End If


        ' Uses CREATE TABLE without IF NOT EXISTS, so it depends on the _dataTable lookup above
        ' having found no row for this name.
        strSQL = $"
                CREATE TABLE `{tbName}` ( "
        If isLogTable Then
            strSQL &= "
                  op_logauto BIGINT NOT NULL AUTO_INCREMENT,
                  op_logdatetime DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP,
                  op_loggubun VARCHAR(1) NOT NULL,
                  op_loguser VARCHAR(20) NOT NULL,
                  op_logcomputer VARCHAR(30) NOT NULL,
                  op_auto BIGINT NOT NULL, "
        Else
            strSQL &= "
                  `op_auto` bigint(20) NOT NULL AUTO_INCREMENT,"
        End If

        ' op_bo, op_chk, op_add and op_dc default to '0', and op_sort defaults to 999. Columns
        ' added by the upgrade steps appear here in their final positions.
        strSQL &= "
                  `op_saup` varchar(2) NOT NULL,
                  `op_chart` varchar(8) NOT NULL,
                  `op_suname` varchar(40) NOT NULL,
                  `op_ymd` varchar(8) NOT NULL,
                  `op_weibgu` varchar(1) NOT NULL,
                  `op_yuhyung` varchar(2) NOT NULL,
                  `op_jinchal` varchar(2) NOT NULL,
                  `op_kind` varchar(20) NOT NULL,
                  `op_bo` varchar(1) NOT NULL DEFAULT '0',
                  `op_chk` varchar(1) NOT NULL DEFAULT '0',
                  `op_add` VARCHAR(1) NOT NULL DEFAULT '0', 
                  `op_state` varchar(10) NOT NULL,
                  `op_state2` varchar(10) NOT NULL,
                  `op_gubun` varchar(20) NOT NULL,
                  `op_sayu` VARCHAR(50) NOT NULL,
                  `op_memo` TEXT NOT NULL,
                  `op_inuser` varchar(20) NOT NULL,
                  `op_indate` varchar(14) NOT NULL,
                  `op_upuser` varchar(20) NOT NULL,
                  `op_update` varchar(14) NOT NULL,
                  `op_dc` varchar(1) NOT NULL DEFAULT '0',
                  `op_dcuser` varchar(20) NOT NULL,
                  `op_dcdate` varchar(14) NOT NULL,
                  `op_sort` INT NOT NULL DEFAULT 999,"

        ' Same key choice as the column block above: op_logauto for log tables, with op_auto
        ' indexed, and op_auto otherwise.
        If isLogTable Then
            strSQL &= "
                  PRIMARY KEY (op_logauto),
                  INDEX autoindex(op_auto),"
        Else
            strSQL &= "
                  PRIMARY KEY (op_auto),"
        End If

        ' Two composite indexes cover lookups in both orders, chart then date and date then chart.
        strSQL &= "
                  KEY `opindex01` (`op_chart`,`op_ymd`),
                  KEY `opindex02` (`op_ymd`,`op_chart`)
                ) "
        _dbEngineService.AppendEngineQuery(strSQL)
        DB_EXECUTE(myCon, strSQL, DbName)

    End Sub

    ''' <summary>
    ''' Creates the icd_ table once. When the table is found, the method returns and leaves it
    ''' unchanged.
    ''' </summary>
    Public Sub IcdCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strSQL As String = ""

        If _dataTable Is Nothing Then
            '데이타 테이블 체크 를 한번만 한다 
            Exit Sub
        End If

        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
            '테이블 없음 
        Else

            Exit Sub
        End If

        ' The table name is qualified with DbName. icd_code is the only NOT NULL column and the
        ' primary key, so each code holds one row.
        strSQL = " CREATE TABLE IF NOT EXISTS " + DbName + "." + tbName + " ( "
        strSQL = strSQL + " icd_code VARCHAR(20) NOT NULL , "
        ' The columns from here to icd_etc5 accept NULL and default to an empty string.
        strSQL = strSQL + " icd_myung VARCHAR(255) DEFAULT '', "
        strSQL = strSQL + " icd_smal VARCHAR(20) DEFAULT '', "
        strSQL = strSQL + " icd_etc1 VARCHAR(255) DEFAULT '', "
        strSQL = strSQL + " icd_etc2 VARCHAR(255) DEFAULT '', "
        strSQL = strSQL + " icd_etc3 VARCHAR(255) DEFAULT '', "
        strSQL = strSQL + " icd_etc4 VARCHAR(255) DEFAULT '', "
        strSQL = strSQL + " icd_etc5 VARCHAR(255) DEFAULT '', "

        strSQL = strSQL + " PRIMARY KEY (icd_code))  "
        ' The engine service receives the statement only when WSREC.DBEtc is "4"; otherwise the
        ' statement runs exactly as built.
        If WSREC.DBEtc = "4" Then
            '엔진 타입을 우선 Innodb 로 시도 한다 
            _dbEngineService.AppendEngineQuery(strSQL)
        End If
        DB_EXECUTE(myCon, strSQL, DbName)

    End Sub

    ''' <summary>
    ''' Creates the khd_ table once, with no upgrade steps for an existing copy.
    ''' </summary>
    Public Sub kholidaysCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strSQL As String = ""

        If _dataTable Is Nothing Then
            '데이타 테이블 체크 를 한번만 한다 
            Exit Sub
        End If

        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
            '테이블 없음 
        Else
            Exit Sub
        End If

        ' khd_ymd is the primary key, so the table holds at most one row per date string. All
        ' other columns are NOT NULL with no default.
        strSQL = " CREATE TABLE IF NOT EXISTS " + DbName + "." + tbName + " ( 
                                 khd_ymd VARCHAR(8) NOT NULL,
                                 khd_name VARCHAR(100) NOT NULL,
                                 khd_gubun VARCHAR(1) NOT NULL,
                                 khd_etc1 VARCHAR(255) NOT NULL,
                                 khd_etc2 VARCHAR(255) NOT NULL,
                                 khd_etc3 VARCHAR(255) NOT NULL,
                                 PRIMARY KEY(khd_ymd)) "

        If WSREC.DBEtc = "4" Then
            '엔진 타입을 우선 Innodb 로 시도 한다 
            _dbEngineService.AppendEngineQuery(strSQL)
        End If
        DB_EXECUTE(myCon, strSQL, DbName)

    End Sub


    ''' <summary>
    ''' Creates the jc_ table once and leaves an existing copy untouched.
    ''' </summary>
    Public Sub JinryoCloseCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strSQL As String = ""

        If _dataTable Is Nothing Then
            '데이타 테이블 체크 를 한번만 한다 
            Exit Sub
        End If

        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
            '테이블 없음 
        Else
            Exit Sub
        End If

        ' The primary key spans jc_code, jc_ymd and jc_timegubun, so each code has one row per
        ' date and time division. jc_sayu is the only column that accepts NULL.
        strSQL = " CREATE TABLE IF NOT EXISTS " + DbName + "." + tbName + " ( 
                                 jc_code VARCHAR(2) NOT NULL,
                                 jc_myung VARCHAR(100) NOT NULL,
                                 jc_doctorname VARCHAR(100) NOT NULL,
                                 jc_ymd VARCHAR(8) NOT NULL,
                                 jc_sayu TEXT,
                                 jc_timegubun VARCHAR(10) NOT NULL,
                                 jc_colorbg VARCHAR(20) NOT NULL,
                                 jc_colortxt VARCHAR(20) NOT NULL,
                                 jc_user VARCHAR(100) NOT NULL,
                                 jc_amtimestart VARCHAR(4) NOT NULL,
                                 jc_amtimesend VARCHAR(4) NOT NULL,
                                 jc_pmtimestart VARCHAR(4) NOT NULL,
                                 jc_pmtimeend VARCHAR(4) NOT NULL,
                                 jc_etc1 VARCHAR(255) NOT NULL,
                                 jc_etc2 VARCHAR(255) NOT NULL,
                                 jc_etc3 VARCHAR(255) NOT NULL,
                                 jc_etc4 VARCHAR(255) NOT NULL,
                                 jc_etc5 VARCHAR(255) NOT NULL,
                                 PRIMARY KEY(jc_code, jc_ymd, jc_timegubun)) "

        If WSREC.DBEtc = "4" Then
            '엔진 타입을 우선 Innodb 로 시도 한다 
            _dbEngineService.AppendEngineQuery(strSQL)
        End If
        DB_EXECUTE(myCon, strSQL, DbName)

    End Sub

    ''' <summary>
    ''' Creates the jbt_ table once; a found table is left as is.
    ''' </summary>
    Public Sub JcBasicTimeCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strSQL As String = ""

        If _dataTable Is Nothing Then
            '데이타 테이블 체크 를 한번만 한다 
            Exit Sub
        End If

        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
            '테이블 없음 
        Else
            Exit Sub
        End If

        ' jbt_usetime is the primary key, so the table holds one row per jbt_usetime value.
        strSQL = " CREATE TABLE IF NOT EXISTS " + DbName + "." + tbName + " ( 
                                 jbt_usetime VARCHAR(1) NOT NULL,
                                 jbt_amstart VARCHAR(4) NOT NULL,
                                 jbt_amend VARCHAR(4) NOT NULL,
                                 jbt_pmstart VARCHAR(4) NOT NULL,
                                 jbt_pmend VARCHAR(4) NOT NULL,
                                 jbt_etc1 VARCHAR(255) NOT NULL,
                                 jbt_etc2 VARCHAR(255) NOT NULL,
                                 jbt_etc3 VARCHAR(255) NOT NULL,
                                 PRIMARY KEY(jbt_usetime))"

        ' Unlike its neighbours, this builder passes the statement to the engine service
        ' regardless of WSREC.DBEtc.
        _dbEngineService.AppendEngineQuery(strSQL)
        DB_EXECUTE(myCon, strSQL, DbName)

    End Sub


    ''' <summary>
    ''' Creates a two-level scb_ table keyed on scb_lclass and scb_mclass together.
    ''' </summary>
    Public Sub SugaclassbaseCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strSQL As String = ""

        If _dataTable Is Nothing Then
            '데이타 테이블 체크 를 한번만 한다 
            Exit Sub
        End If

        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
            '테이블 없음 
        Else
            Exit Sub
        End If

        ' Each scb_lclass and scb_mclass pair appears once, and the two name columns sit beside
        ' their codes.
        strSQL = $" CREATE TABLE IF NOT EXISTS  {DbName}.{tbName} ( 
                                scb_lclass VARCHAR(40) NOT NULL,
                                scb_mclass VARCHAR(40) NOT NULL,
                                scb_lclassname VARCHAR(100) NOT NULL,
                                scb_mclassname VARCHAR(100) NOT NULL,
                                scb_etc1 VARCHAR(255) NOT NULL,
                                scb_etc2 VARCHAR(255) NOT NULL,
                                scb_etc3 VARCHAR(255) NOT NULL,
                                PRIMARY KEY ( scb_lclass, scb_mclass )) "

        If WSREC.DBEtc = "4" Then
            '엔진 타입을 우선 Innodb 로 시도 한다 
            _dbEngineService.AppendEngineQuery(strSQL)
        End If
        DB_EXECUTE(myCon, strSQL, DbName)

    End Sub


    ''' <summary>
    ''' Uses the same scb_ column prefix as SugaclassbaseCreate but adds scb_gubun and scb_sclass to
    ''' the key.
    ''' </summary>
    Public Sub SugaclassbasesCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strSQL As String = ""

        If _dataTable Is Nothing Then
            '데이타 테이블 체크 를 한번만 한다 
            Exit Sub
        End If

        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
            '테이블 없음 
        Else
            Exit Sub
        End If

        ' The four-column key lets one scb_lclass and scb_mclass pair repeat under different
        ' scb_gubun and scb_sclass values.
        strSQL = $" CREATE TABLE IF NOT EXISTS  {DbName}.{tbName} ( 
                                scb_gubun VARCHAR(1) NOT NULL,
                                scb_lclass VARCHAR(40) NOT NULL,
                                scb_mclass VARCHAR(40) NOT NULL,
                                scb_sclass VARCHAR(100) NOT NULL,
                                scb_lclassname VARCHAR(100) NOT NULL,
                                scb_mclassname VARCHAR(100) NOT NULL,
                                scb_etc1 VARCHAR(255) NOT NULL,
                                scb_etc2 VARCHAR(255) NOT NULL,
                                scb_etc3 VARCHAR(255) NOT NULL,
                                PRIMARY KEY ( scb_gubun, scb_lclass, scb_mclass, scb_sclass )) "

        If WSREC.DBEtc = "4" Then
            '엔진 타입을 우선 Innodb 로 시도 한다 
            _dbEngineService.AppendEngineQuery(strSQL)
        End If
        DB_EXECUTE(myCon, strSQL, DbName)

    End Sub

    ''' <summary>
    ''' Builds the ee_ table from the Logs helper's key fragments plus its own columns, or upgrades
    ''' an existing copy.
    ''' </summary>
    Private Sub EyeExamCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim isLogTable As Boolean = Right(tbName, 3) = "log"
        Dim strSQL As String = ""

        If _dataTable Is Nothing Then
            '데이타 테이블 체크 를 한번만 한다 
            Exit Sub
        End If

        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
            '테이블 없음 
        Else

            ' The only upgrade adds ee_memortf directly after ee_memo, where the CREATE statement
            ' also places it.
            If Not FieldExist(DbName, tbName, "ee_memortf") Then
                strSQL = $"
                ALTER TABLE {tbName}
                ADD COLUMN ee_memortf TEXT NOT NULL AFTER ee_memo "
                DB_EXECUTE(myCon, strSQL, DbName)
            End If

            Exit Sub
        End If
        ' Logs is built with the column prefix and the log flag. Its GetField text opens the
        ' column list and its GetPrimary text follows the last column, so this method does not
        ' write the key columns itself.
        Dim logCols As Logs = New Logs("ee", isLogTable)

        strSQL = $"
                CREATE TABLE {tbName} ( "

        strSQL &= logCols.GetField
        ' This fragment ends with a comma because the GetPrimary text and the eeindex01 key follow
        ' it.
        strSQL &= "
                  ee_chart varchar(8) NOT NULL,
                  ee_ymd varchar(8) NOT NULL,
                  ee_chk varchar(1) NOT NULL DEFAULT '0',
                  ee_state varchar(10) NOT NULL,
                  ee_jinchal varchar(2) NOT NULL,
                  ee_memo text NOT NULL,
                  ee_memortf text NOT NULL,
                  ee_memonext varchar(100) NOT NULL,
                  ee_inuser varchar(20) NOT NULL,
                  ee_indate varchar(14) NOT NULL,
                  ee_upuser varchar(20) NOT NULL,
                  ee_update varchar(14) NOT NULL,
                  ee_dcuser varchar(20) NOT NULL,
                  ee_dcdate varchar(14) NOT NULL,
                  ee_dc varchar(1) NOT NULL DEFAULT '0',
                  ee_etc1 varchar(50) NOT NULL,
                  ee_etc2 varchar(50) NOT NULL,
                  ee_etc3 varchar(50) NOT NULL,
                  ee_etc4 varchar(50) NOT NULL,
                  ee_etc5 varchar(50) NOT NULL,"
        strSQL &= logCols.GetPrimary
        ' The eeindex01 key on ee_chart and ee_ymd closes both the column list and the statement.
        strSQL &= "
                  KEY eeindex01 (ee_chart,ee_ymd))"
        _dbEngineService.AppendEngineQuery(strSQL)

        DB_EXECUTE(myCon, strSQL, DbName)

    End Sub

    ''' <summary>
    ''' Creates the ees_ table once, with key columns from Logs and no upgrade steps.
    ''' </summary>
    Private Sub EyeExamSubCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim isLogTable As Boolean = Right(tbName, 3) = "log"
        Dim strSQL As String = ""

        If _dataTable Is Nothing Then
            '데이타 테이블 체크 를 한번만 한다 
            Exit Sub
        End If

        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
            '테이블 없음 
        Else

            Exit Sub
        End If
        Dim logCols As Logs = New Logs("ees", isLogTable)

        strSQL = $"
                CREATE TABLE {tbName} ( "

        strSQL &= logCols.GetField
        ' ees_left, ees_right, ees_chk and ees_complete are single-character flags defaulting to
        ' '0'.
        strSQL &= "  
                  ees_eeauto bigint(20) NOT NULL,
                  ees_code varchar(50) NOT NULL,
                  ees_chk varchar(1) NOT NULL DEFAULT '0',
                  ees_left varchar(1) NOT NULL DEFAULT '0',
                  ees_right varchar(1) NOT NULL DEFAULT '0',
                  ees_complete varchar(1) NOT NULL DEFAULT '0',
                  ees_etc1 varchar(50) NOT NULL,
                  ees_etc2 varchar(50) NOT NULL,
                  ees_etc3 varchar(50) NOT NULL,
                  ees_etc4 varchar(50) NOT NULL,
                  ees_etc5 varchar(50) NOT NULL,"
        strSQL &= logCols.GetPrimary
        ' eesindex01 indexes ees_eeauto for lookups by that value.
        strSQL &= "  
                  KEY eesindex01 (ees_eeauto))"
        _dbEngineService.AppendEngineQuery(strSQL)

        DB_EXECUTE(myCon, strSQL, DbName)

    End Sub

    ''' <summary>
    ''' Creates the eec_ table once, with key columns from Logs.
    ''' </summary>
    Private Sub EyeExamCodeCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim isLogTable As Boolean = Right(tbName, 3) = "log"
        Dim strSQL As String = ""

        If _dataTable Is Nothing Then
            '데이타 테이블 체크 를 한번만 한다 
            Exit Sub
        End If

        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
            '테이블 없음 
        Else

            Exit Sub
        End If
        Dim logCols As Logs = New Logs("eec", isLogTable)

        strSQL = $"
                CREATE TABLE {tbName} ( "

        strSQL &= logCols.GetField
        ' Each eec_code row records an integer row index and column index.
        strSQL &= "
                  eec_code varchar(50) NOT NULL,
                  eec_rowindex int(11) NOT NULL,
                  eec_colindex int(11) NOT NULL,
                  eec_etc1 varchar(50) NOT NULL,
                  eec_etc2 varchar(50) NOT NULL,
                  eec_etc3 varchar(50) NOT NULL,
                  eec_etc4 varchar(50) NOT NULL,
                  eec_etc5 varchar(50) NOT NULL,"
        strSQL &= logCols.GetPrimary
        strSQL &= "  
                  KEY eecindex01 (eec_code))"
        _dbEngineService.AppendEngineQuery(strSQL)

        DB_EXECUTE(myCon, strSQL, DbName)

    End Sub

    ''' <summary>
    ''' Creates the table only when the _dataTable lookup finds no row for tbName.
    ''' </summary>
    Private Sub EyeExamOrderCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim isLogTable As Boolean = Right(tbName, 3) = "log"
        Dim strSQL As String = ""

        If _dataTable Is Nothing Then
            '데이타 테이블 체크 를 한번만 한다 
            Exit Sub
        End If

        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
            '테이블 없음 
        Else

            Exit Sub
        End If
        Dim logCols As Logs = New Logs("eec", isLogTable)

        ' The statement is a fixed literal naming eyeexamorder. eeo_auto is the auto-increment
        ' primary key and eeo_code is indexed as eeoCodeIndex.
        strSQL = "
                CREATE TABLE `eyeexamorder` (
                  `eeo_auto` bigint(20) NOT NULL AUTO_INCREMENT,
                  `eeo_code` varchar(50) NOT NULL,
                  `eeo_dup` int(11) NOT NULL,
                  `eeo_yscode` varchar(20) NOT NULL,
                  `eeo_myung` varchar(255) NOT NULL,
                  `eeo_gu` varchar(1) NOT NULL,
                  `eeo_wecode` varchar(2) NOT NULL,
                  `eeo_ilto` double NOT NULL,
                  `eeo_haesu` int(11) NOT NULL,
                  `eeo_chongto` int(11) NOT NULL,
                  `eeo_yongbup` varchar(100) NOT NULL,
                  `eeo_chamgo` varchar(255) NOT NULL,
                  PRIMARY KEY (`eeo_auto`),
                  KEY `eeoCodeIndex` (`eeo_code`))"
        _dbEngineService.AppendEngineQuery(strSQL)

        DB_EXECUTE(myCon, strSQL, DbName)

    End Sub

    ''' <summary>
    ''' Creates the gl_ table once, with key columns from Logs.
    ''' </summary>
    Private Sub GlassesCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim isLogTable As Boolean = Right(tbName, 3) = "log"
        Dim strSQL As String = ""

        If _dataTable Is Nothing Then
            '데이타 테이블 체크 를 한번만 한다 
            Exit Sub
        End If

        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
            '테이블 없음 
        Else

            Exit Sub
        End If
        Dim logCols As Logs = New Logs("gl", isLogTable)

        strSQL = $"
                CREATE TABLE {tbName}( "

        strSQL &= logCols.GetField
        ' gl_sign is a BLOB and the only column that accepts NULL. Every other column is NOT NULL
        ' with no default.
        strSQL &= "
                gl_chart VARCHAR(20) NOT NULL,
                gl_ymd VARCHAR(8) NOT NULL,
                gl_sph VARCHAR(40) NOT NULL,
                gl_cyl VARCHAR(40) NOT NULL,
                gl_axis VARCHAR(40) NOT NULL,
                gl_add VARCHAR(40) NOT NULL,
                gl_prism VARCHAR(40) NOT NULL,
                gl_base VARCHAR(40) NOT NULL,
                gl_pd VARCHAR(40) NOT NULL,
                gl_jinchal VARCHAR(2) NOT NULL,
                gl_sign BLOB,
                gl_chamgo TEXT NOT NULL,
                gl_date VARCHAR(14) NOT NULL, "
        strSQL &= logCols.GetPrimary
        ' Two indexes cover both lookup orders, date then chart and chart then date.
        strSQL &= "
                KEY epindex01(gl_ymd, gl_chart),
                KEY epindex02(gl_chart, gl_ymd))"
        _dbEngineService.AppendEngineQuery(strSQL)

        DB_EXECUTE(myCon, strSQL, DbName)

    End Sub

    ''' <summary>
    ''' Creates the table only when the _dataTable lookup finds no row for tbName.
    ''' </summary>
    Private Sub DemonComCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim isLogTable As Boolean = Right(tbName, 3) = "log"
        Dim strSQL As String = ""

        If _dataTable Is Nothing Then
            '데이타 테이블 체크 를 한번만 한다 
            Exit Sub
        End If

        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
            '테이블 없음 
        Else

            Exit Sub
        End If
        Dim logCols As Logs = New Logs("gl", isLogTable)

        ' The fixed statement creates demoncom keyed on dem_key and dem_key2 together.
        ' dem_accessdate is filled with the current timestamp when an insert leaves it out.
        strSQL = "
                CREATE TABLE `demoncom` (
                  `dem_key` varchar(20) NOT NULL,
                  `dem_key2` varchar(20) NOT NULL,
                  `dem_computer` varchar(20) NOT NULL,
                  `dem_accessdate` datetime DEFAULT current_timestamp(),
                  PRIMARY KEY (`dem_key`,`dem_key2`)
                ) "
        _dbEngineService.AppendEngineQuery(strSQL)

        DB_EXECUTE(myCon, strSQL, DbName)

    End Sub

#End Region
End Class
