' Builds and upgrades MySQL tables through private routines that all take the same shape: each
' receives an open connection, a database name and a table name, looks in _dataTable for a row
' naming that pair, and builds DDL text by concatenation. Routines of the first kind run CREATE
' TABLE IF NOT EXISTS only when no such row is found, and otherwise return at once. Routines of
' the second kind create an unlisted table and return. For a listed table they probe columns,
' column types, indexes or the auto-increment flag, then issue ALTER TABLE statements to bring an
' older layout up to the current one. When WSREC.DBEtc is "4", each CREATE statement is also
' handed to _dbEngineService.AppendEngineQuery before DB_EXECUTE runs it, while ALTER statements
' go only to DB_EXECUTE.
Imports MySql.Data.MySqlClient
Partial Public Class clsConnection
    ''' <summary>
    ''' Create-only table keyed by code and an integer time. One vcncode may hold several rows as
    ''' long as each vcntime differs, and a repeated (vcncode, vcntime) pair is rejected by the
    ''' primary key.
    ''' </summary>
    Private Sub IRPcKindCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim SQL As String = ""

        ' Without _dataTable the routine cannot tell whether the table is already listed, so it
        ' does nothing.
        If _dataTable Is Nothing Then Exit Sub

        ' For DbName "db1" and tbName "t1", the filter compares its two columns with 'db1' and
        ' 't1'. Zero matching rows falls through to creation. One or more rows means the table is
        ' treated as present, and the routine leaves.
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            Exit Sub
        End If

        ' With the same example the statement begins " CREATE TABLE IF NOT EXISTS db1.t1 ( ". The
        ' qualified name targets DbName whatever database the connection is using. IF NOT EXISTS
        ' makes the statement a no-op if the table exists but was missing from _dataTable.
        SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        SQL += " vcncode VARCHAR(4) NOT NULL, "
        SQL += " vcnname VARCHAR(30) NOT NULL, "
        SQL += " vcntime INT NOT NULL, "
        SQL += " vcntmename VARCHAR(70) NOT NULL, "
        ' The parenthesis after the key columns also closes the column list, so the statement ends
        ' without a trailing comma.
        SQL += " PRIMARY KEY ( vcncode, vcntime) )"

        ' The comparison is exact text against "4". The engine service receives the statement
        ' before it is executed here.
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(SQL)
        End If

        ' The connection comes from the caller and is neither opened nor closed in this routine.
        Call DB_EXECUTE(myCon, SQL, DbName)
    End Sub
    ''' <summary>
    ''' Create-only table whose whole row is its key. Each (vcncode, vcnrotcode) pair can appear
    ''' once, and one vcncode may map to many vcnrotcode values.
    ''' </summary>
    Private Sub IRPcRootCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim SQL As String = ""

        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            Exit Sub
        End If

        SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        SQL += " vcncode VARCHAR(4) NOT NULL, "
        SQL += " vcnrotcode VARCHAR(40) NOT NULL, "
        SQL += " PRIMARY KEY ( vcncode, vcnrotcode) )"

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(SQL)
        End If

        Call DB_EXECUTE(myCon, SQL, DbName)
    End Sub
    ''' <summary>
    ''' Create-only table pairing vcncode with vcnprtcode and an integer range sttage..endage. The
    ''' range is not part of the key, so each (vcncode, vcnprtcode) pair holds a single range, and a
    ''' second range for the same pair collides.
    ''' </summary>
    Private Sub IRPcPartCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim SQL As String = ""

        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            Exit Sub
        End If

        SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        SQL += " vcncode VARCHAR(4) NOT NULL, "
        SQL += " vcnprtcode VARCHAR(40) NOT NULL, "
        SQL += " sttage INT NOT NULL, "
        SQL += " endage INT NOT NULL, "
        SQL += " PRIMARY KEY ( vcncode, vcnprtcode) )"

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(SQL)
        End If

        Call DB_EXECUTE(myCon, SQL, DbName)
    End Sub
    ''' <summary>
    ''' Same layout and key rule as IRPcPartCreate, with vcnvolm in place of vcnprtcode.
    ''' </summary>
    Private Sub IRPcVolmCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim SQL As String = ""

        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            Exit Sub
        End If

        SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        SQL += " vcncode VARCHAR(4) NOT NULL, "
        SQL += " vcnvolm VARCHAR(40) NOT NULL, "
        SQL += " sttage INT NOT NULL, "
        SQL += " endage INT NOT NULL, "
        SQL += " PRIMARY KEY ( vcncode, vcnvolm) )"

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(SQL)
        End If

        Call DB_EXECUTE(myCon, SQL, DbName)
    End Sub
    ''' <summary>
    ''' Create-or-upgrade. The test is inverted compared with the routines above. A listed table
    ''' skips the CREATE branch and falls through to the index check. An unlisted one is created
    ''' with its final layout, and the routine returns.
    ''' </summary>
    Private Sub IRLotnoCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim SQL As String = ""

        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length <> 0 Then
        Else
            ' The primary key (usrcode, lotno) makes a lot number unique per usrcode, not
            ' globally. vcncode is outside the key, so the same lotno under two vcncodes for one
            ' usrcode collides.
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL += " usrcode VARCHAR(8) NOT NULL, "
            SQL += " vcncode VARCHAR(4) NOT NULL, "
            SQL += " lotno VARCHAR(30) NOT NULL, "
            SQL += " vacode VARCHAR(3) NOT NULL, "
            SQL += " vendorcode VARCHAR(8) NOT NULL, "
            ' Columns from lopperid onward carry no NOT NULL, so inserts may leave them NULL.
            SQL += " lopperid VARCHAR(8) , "
            SQL += " vaname VARCHAR(50) , "
            SQL += " vendorname VARCHAR(50) , "
            SQL += " unit VARCHAR(50) , "
            SQL += " PRIMARY KEY ( usrcode, lotno ),"

            ' ilindex leads with usrcode and then vcncode, so it serves lookups that filter on
            ' usrcode, or on usrcode and vcncode together.
            SQL += " INDEX ilindex ( usrcode, vcncode, lotno )) "

            If WSREC.DBEtc = "4" Then
                _dbEngineService.AppendEngineQuery(SQL)
            End If

            Call DB_EXECUTE(myCon, SQL, DbName)

            ' Returning here skips the index probe, which a freshly created table does not need
            ' because it already carries ilindex.
            Return
        End If

        ' The absence of ilindex is what triggers rebuilding the key. Dropping and re-adding the
        ' primary key in one ALTER applies both together. If existing rows repeat a (usrcode,
        ' lotno) pair, MySQL cannot build the new key and the statement fails as a whole.
        If IndexExist(DbName, tbName, "ilindex") = False Then
            SQL = " ALTER TABLE " & DbName & "." & tbName & " "
            SQL += " DROP PRIMARY KEY, "
            SQL += " ADD PRIMARY KEY ( usrcode, lotno ), "
            SQL += " ADD INDEX ilindex ( usrcode, vcncode, lotno ) "


            Call DB_EXECUTE(myCon, SQL, DbName)
        End If
    End Sub
    ''' <summary>
    ''' Create-only table with one row per (pl_saup, pl_chart, pl_ymd). A second row with the same
    ''' three values is rejected. pl_ymd is VARCHAR(8), so ordering and comparison on it are by
    ''' text.
    ''' </summary>
    Private Sub PainListCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim SQL As String = ""

        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            Exit Sub
        End If

        SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        SQL += " pl_saup VARCHAR(2) NOT NULL, "
        SQL += " pl_chart VARCHAR(8) NOT NULL, "
        SQL += " pl_ymd VARCHAR(8) NOT NULL, "
        SQL += " pl_ibymd VARCHAR(8) DEFAULT '', "
        SQL += " pl_suname VARCHAR(50) DEFAULT '', "
        SQL += " pl_bscode VARCHAR(10) DEFAULT '', "
        SQL += " pl_pain VARCHAR(2) DEFAULT '0', "
        ' pl_memo is TEXT with no default, unlike its neighbours that default to '', so a row
        ' inserted without it holds NULL.
        SQL += " pl_memo TEXT, "
        SQL += " pl_username VARCHAR(20) DEFAULT '', "
        SQL += " pl_indate VARCHAR(20) DEFAULT '', "
        SQL += " pl_etc1 VARCHAR(255) DEFAULT '', "
        SQL += " pl_etc2 VARCHAR(255) DEFAULT '', "
        SQL += " pl_etc3 VARCHAR(255) DEFAULT '', "
        SQL += " PRIMARY KEY ( pl_saup, pl_chart, pl_ymd ) )"

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(SQL)
        End If

        Call DB_EXECUTE(myCon, SQL, DbName)
    End Sub
    ''' <summary>
    ''' Create-or-upgrade table keyed on jjd_num alone. jjd_chartnum only appears in the secondary
    ''' index, so one chart number may have many rows.
    ''' </summary>
    Private Sub JangJindanCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim SQL As String = ""

        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length <> 0 Then
        Else
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & "( "
            SQL += " jjd_num VARCHAR(10) NOT NULL, "
            SQL += " jjd_chartnum VARCHAR(8) NOT NULL, "
            SQL += " jjd_saupkiho VARCHAR(2) NOT NULL, "
            SQL += " jjd_suname VARCHAR(50) DEFAULT '', "
            SQL += " jjd_sujumin VARCHAR(48) DEFAULT '', "
            SQL += " jjd_supost VARCHAR(6) DEFAULT '', "
            SQL += " jjd_subunji VARCHAR(200) DEFAULT '', "
            SQL += " jjd_sutel VARCHAR(15) DEFAULT '', "
            SQL += " jjd_jin1 VARCHAR(8) DEFAULT '', "
            SQL += " jjd_jin2 VARCHAR(8) DEFAULT '', "
            SQL += " jjd_ryo1 VARCHAR(8) DEFAULT '', "
            SQL += " jjd_ryo2 VARCHAR(8) DEFAULT '', "
            SQL += " jjd_hosname1 VARCHAR(20) DEFAULT '', "
            SQL += " jjd_hosname2 VARCHAR(20) DEFAULT '', "
            SQL += " jjd_doctorname1 VARCHAR(10) DEFAULT '', "
            SQL += " jjd_doctorname2 VARCHAR(10) DEFAULT '', "
            SQL += " jjd_views TEXT, "
            SQL += " jjd_jangae VARCHAR(30) DEFAULT '', "
            SQL += " jjd_jangaegb VARCHAR(2) DEFAULT '', "
            SQL += " jjd_jangaeho VARCHAR(2) DEFAULT '', "
            SQL += " jjd_feelsayou VARCHAR(30) DEFAULT '', "
            SQL += " jjd_jaepanjung VARCHAR(8) DEFAULT '', "
            SQL += " jjd_balhang VARCHAR(8) DEFAULT '', "
            SQL += " jjd_meonheo VARCHAR(10) DEFAULT '', "
            SQL += " jjd_hosname3 VARCHAR(20) DEFAULT '', "
            SQL += " jjd_jinryo VARCHAR(20) DEFAULT '', "
            SQL += " jjd_doctorname VARCHAR(10) DEFAULT '', "
            SQL += " jjd_username VARCHAR(20) DEFAULT '', "
            SQL += " jjd_yuhyung VARCHAR(2) DEFAULT '', "
            SQL += " jjd_ha VARCHAR(20) DEFAULT '', "
            SQL += " jjd_start VARCHAR(8) DEFAULT '', "
            SQL += " jjd_wonin VARCHAR(50) DEFAULT '', "
            SQL += " jjd_Neyong1 TEXT, "
            SQL += " jjd_yuhyung1 VARCHAR(255), "
            SQL += " jjd_yuhyung2 VARCHAR(255), "
            SQL += " jjd_yuhyung3 VARCHAR(255), "
            ' jjd_enctype defaults to 'Y', so rows inserted without it take 'Y'.
            SQL += " jjd_enctype VARCHAR(1) DEFAULT 'Y', "
            SQL += " PRIMARY KEY ( jjd_num ), "
            ' The secondary index is literally named NAME and covers (jjd_num, jjd_chartnum).
            SQL += " INDEX NAME ( jjd_num, jjd_chartnum )) "

            If WSREC.DBEtc = "4" Then
                _dbEngineService.AppendEngineQuery(SQL)
            End If

            Call DB_EXECUTE(myCon, SQL, DbName)

            Return
        End If

        ' A listed table without jjd_enctype gets the column, and MySQL fills existing rows with
        ' the 'Y' default. The same statement redefines jjd_sujumin as VARCHAR(48) NOT NULL. Both
        ' changes hang on this one probe, so a table that already has jjd_enctype never has
        ' jjd_sujumin changed here. The table name is unqualified and resolves against the
        ' connection's current database.
        If FieldExist(DbName, tbName, "jjd_enctype") = False Then
            SQL = " ALTER TABLE " & tbName & " "
            SQL += " ADD jjd_enctype VARCHAR(1) DEFAULT 'Y', "
            SQL += " MODIFY jjd_sujumin VARCHAR(48) NOT NULL "

            Call DB_EXECUTE(myCon, SQL, DbName)
        End If
    End Sub
    ''' <summary>
    ''' Create-or-upgrade with four independent probes, run in order for a listed table. Each adds
    ''' or changes only what its own check reports missing, so a table that passes every probe
    ''' receives no ALTER.
    ''' </summary>
    Private Sub JangsuCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim SQL As String = ""

        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length <> 0 Then
        Else
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & "( "
            SQL += " js_num VARCHAR(10) NOT NULL, "
            SQL += " js_chartnum VARCHAR(8) NOT NULL, "
            SQL += " js_sangho VARCHAR(100) DEFAULT '', "
            SQL += " js_saupkiho VARCHAR(12) DEFAULT '', "
            SQL += " js_daepyo VARCHAR(20) DEFAULT '', "
            SQL += " js_hosjuso VARCHAR(200) DEFAULT '', "
            SQL += " js_suname VARCHAR(8) DEFAULT '', "
            SQL += " js_sujumin VARCHAR(48) DEFAULT '', "
            SQL += " js_supost VARCHAR(6) DEFAULT '', "
            SQL += " js_sujuso VARCHAR(200) DEFAULT '', "
            SQL += " js_jangsung VARCHAR(8) DEFAULT '', "
            SQL += " js_jangjumin VARCHAR(13) DEFAULT '', "
            SQL += " js_so VARCHAR(8) DEFAULT '', "
            SQL += " js_ja VARCHAR(4) DEFAULT '', "
            SQL += " js_yongdo VARCHAR(20) DEFAULT '', "
            SQL += " js_jangyong VARCHAR(1) DEFAULT '', "
            SQL += " js_balhang VARCHAR(8) DEFAULT '', "
            SQL += " js_jinryoja VARCHAR(8) DEFAULT '', "
            SQL += " js_balhangja VARCHAR(100) DEFAULT '', "
            SQL += " js_yuhyung VARCHAR(2) DEFAULT '', "
            SQL += " js_jinryosil VARCHAR(2) DEFAULT '', "
            SQL += " js_username VARCHAR(10) DEFAULT '', "
            SQL += " js_gigancheck VARCHAR(6) DEFAULT '', "
            SQL += " js_gigans VARCHAR(8) DEFAULT '', "
            SQL += " js_gigane VARCHAR(4) DEFAULT '', "
            SQL += " js_Ha VARCHAR(20) DEFAULT '', "
            SQL += " js_enctype VARCHAR(1) DEFAULT 'Y', "
            SQL += " js_eymd VARCHAR(8) DEFAULT '', "
            SQL += " js_version VARCHAR(8) DEFAULT '20150101', "
            SQL += " PRIMARY KEY ( js_num ), "
            SQL += " INDEX NAME ( js_num, js_chartnum )) "

            If WSREC.DBEtc = "4" Then
                _dbEngineService.AppendEngineQuery(SQL)
            End If

            Call DB_EXECUTE(myCon, SQL, DbName)

            Return
        End If

        ' Only js_sangho's type is probed, but the ALTER also changes js_balhangja to
        ' VARCHAR(100). A table whose js_sangho already matches leaves js_balhangja unchanged.
        If FieldTypeExist(DbName, tbName, "js_sangho", "VARCHAR(100)") = False Then
            SQL = " ALTER TABLE " & DbName & "." & tbName & " "
            SQL += " MODIFY COLUMN js_sangho  VARCHAR(100) "
            SQL += " ,MODIFY COLUMN js_balhangja  VARCHAR(100) "

            Call DB_EXECUTE(myCon, SQL, DbName)
        End If
        ' Same pairing as in JangJindanCreate: adding js_enctype also redefines js_sujumin as
        ' VARCHAR(48) NOT NULL in one statement.
        If FieldExist(DbName, tbName, "js_enctype") = False Then
            SQL = " ALTER TABLE " & tbName & " "
            SQL += " ADD js_enctype VARCHAR(1) DEFAULT 'Y', "
            SQL += " MODIFY js_sujumin VARCHAR(48) NOT NULL "

            Call DB_EXECUTE(myCon, SQL, DbName)
        End If
        ' Runs whenever the probe does not report js_jangjumin as VARCHAR(48), and redefines the
        ' column with that type and NOT NULL.
        If FieldTypeExist(DbName, tbName, "js_jangjumin", "VARCHAR(48)") = False Then
            SQL = " ALTER TABLE " & tbName & " "
            SQL += " MODIFY js_jangjumin VARCHAR(48) NOT NULL "

            Call DB_EXECUTE(myCon, SQL, DbName)
        End If
        ' Only js_eymd is probed, yet js_version is added alongside it. A table that already has
        ' js_eymd but lacks js_version is not touched here.
        If FieldExist(DbName, tbName, "js_eymd") = False Then
            SQL = " ALTER TABLE " & tbName & " "
            SQL += " ADD js_eymd VARCHAR(8) DEFAULT '', "
            SQL += " ADD js_version VARCHAR(8) DEFAULT '20150101' "

            Call DB_EXECUTE(myCon, SQL, DbName)
        End If
    End Sub
    ''' <summary>
    ''' Create-or-upgrade. vkl_auto is AUTO_INCREMENT and the sole primary key, so MySQL assigns it
    ''' on insert when no value is given.
    ''' </summary>
    Private Sub VKDLISTCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim SQL As String = ""

        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length <> 0 Then
        Else
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL += " vkl_auto BIGINT NOT NULL AUTO_INCREMENT, "
            SQL += " vkl_hdauto BIGINT NOT NULL, "
            SQL += " vkl_saup VARCHAR(2) NOT NULL, "
            SQL += " vkl_chart VARCHAR(8) NOT NULL, "
            SQL += " vkl_yuhyung VARCHAR(2) NOT NULL, "
            SQL += " vkl_ymd VARCHAR(8) NOT NULL, "
            SQL += " vkl_section VARCHAR(1) NOT NULL, "
            SQL += " vkl_send VARCHAR(1) DEFAULT '0', "
            SQL += " vkl_suname VARCHAR(50) DEFAULT '', "
            SQL += " vkl_jumin VARCHAR(48) DEFAULT '', "
            SQL += " vkl_sex VARCHAR(1) DEFAULT '', "
            SQL += " vkl_nai VARCHAR(3) DEFAULT '', "
            SQL += " vkl_birth VARCHAR(8) DEFAULT '', "
            SQL += " vkl_bscode VARCHAR(9) DEFAULT '', "
            SQL += " vkl_post VARCHAR(7) DEFAULT '', "
            SQL += " vkl_juso VARCHAR(255) DEFAULT '', "
            SQL += " vkl_tel VARCHAR(20) DEFAULT '', "
            SQL += " vkl_hptel VARCHAR(20) DEFAULT '', "
            SQL += " vkl_username VARCHAR(20) DEFAULT '', "
            SQL += " vkl_updateuser VARCHAR(20) DEFAULT '', "
            SQL += " vkl_senduser VARCHAR(20) DEFAULT '', "
            SQL += " vkl_insertdate VARCHAR(20) DEFAULT '', "
            SQL += " vkl_updatedate VARCHAR(20) DEFAULT '', "
            SQL += " vkl_senddate VARCHAR(20) DEFAULT '', "
            SQL += " vkl_etc1 VARCHAR(255) DEFAULT '', "
            SQL += " vkl_etc2 VARCHAR(255) DEFAULT '', "
            SQL += " vkl_etc3 VARCHAR(255) DEFAULT '', "
            SQL += " vkl_etc4 VARCHAR(255) DEFAULT '', "
            SQL += " vkl_etc5 VARCHAR(255) DEFAULT '', "
            SQL += " PRIMARY KEY ( vkl_auto ), "
            ' vklindex leads with vkl_hdauto, so lookups must start from that column to use it.
            ' Its column list is identical to the one the upgrade branch adds.
            SQL += " INDEX vklindex ( vkl_hdauto, vkl_saup, vkl_chart, vkl_yuhyung, vkl_ymd, vkl_section )) "

            If WSREC.DBEtc = "4" Then
                _dbEngineService.AppendEngineQuery(SQL)
            End If

            Call DB_EXECUTE(myCon, SQL, DbName)

            Return
        End If

        ' The absence of vkl_hdauto triggers one ALTER with three clauses: it drops the index
        ' named indexname, inserts vkl_hdauto right after vkl_auto, and adds vklindex. MySQL
        ' applies the clauses together or not at all, so if any one is rejected none takes effect.
        If FieldExist(DbName, tbName, "vkl_hdauto") = False Then
            SQL = " ALTER TABLE " & DbName & "." & tbName & " "
            SQL += " DROP INDEX indexname, "
            SQL += " ADD vkl_hdauto BIGINT AFTER vkl_auto, "
            SQL += " ADD INDEX vklindex ( vkl_hdauto, vkl_saup, vkl_chart, vkl_yuhyung, vkl_ymd, vkl_section ) "

            Call DB_EXECUTE(myCon, SQL, DbName)
        End If
    End Sub
    ''' <summary>
    ''' Create-only table keyed by (vkf_vklauto, vkf_dup). One vkf_vklauto value can own several
    ''' rows, for example dup 1, 2 and 3, but a repeated pair is rejected.
    ''' </summary>
    Private Sub VKDFormsCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim SQL As String = ""

        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            Exit Sub
        End If

        SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        SQL += " vkf_vklauto BIGINT NOT NULL, "
        SQL += " vkf_dup INTEGER NOT NULL, "
        SQL += " vkf_section VARCHAR(1) NOT NULL, "
        SQL += " vkf_send VARCHAR(1) DEFAULT '0', "
        SQL += " vkf_chart VARCHAR(8) NOT NULL, "
        SQL += " vkf_yuhyung VARCHAR(2) NOT NULL, "
        SQL += " vkf_ymd VARCHAR(8) NOT NULL, "
        SQL += " vkf_pymd VARCHAR(8) DEFAULT '', "
        SQL += " vkf_key VARCHAR(100) DEFAULT '', "
        SQL += " vkf_forms VARCHAR(20) DEFAULT '', "
        SQL += " vkf_formname VARCHAR(50) DEFAULT '', "
        SQL += " vkf_formtext TEXT, "
        SQL += " vkf_jinchal VARCHAR(2) DEFAULT '', "
        SQL += " vkf_meonheo VARCHAR(50) DEFAULT '', "
        SQL += " vkf_doctorname VARCHAR(100) DEFAULT '', "
        SQL += " vkf_username VARCHAR(20) DEFAULT '', "
        SQL += " vkf_updateuser VARCHAR(20) DEFAULT '', "
        SQL += " vkf_senduser VARCHAR(20) DEFAULT '', "
        SQL += " vkf_insertdate VARCHAR(20) DEFAULT '', "
        SQL += " vkf_updatedate VARCHAR(20) DEFAULT '', "
        SQL += " vkf_senddate VARCHAR(20) DEFAULT '', "
        SQL += " vkf_etc1 VARCHAR(255) DEFAULT '', "
        SQL += " vkf_etc2 VARCHAR(255) DEFAULT '', "
        SQL += " vkf_etc3 VARCHAR(255) DEFAULT '', "
        SQL += " vkf_etc4 VARCHAR(255) DEFAULT '', "
        SQL += " vkf_etc5 VARCHAR(255) DEFAULT '', "
        SQL += " PRIMARY KEY ( vkf_vklauto, vkf_dup ), "
        ' indexname serves lookups by chart, yuhyung, ymd and section in that order. indexname1
        ' serves lookups by vkf_pymd and then vkf_key.
        SQL += " INDEX indexname ( vkf_chart, vkf_yuhyung, vkf_ymd, vkf_section ), "
        SQL += " INDEX indexname1 ( vkf_pymd, vkf_key )) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(SQL)
        End If

        Call DB_EXECUTE(myCon, SQL, DbName)
    End Sub
    ''' <summary>
    ''' Create-or-upgrade table keyed by (hl_ymd, hl_auto). hl_auto is declared without
    ''' AUTO_INCREMENT in new tables, so every insert must supply it and the pair must be unique.
    ''' </summary>
    Private Sub HNIPListCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim SQL As String = ""

        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length <> 0 Then
        Else
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL += " hl_ymd VARCHAR(8) NOT NULL, "
            SQL += " hl_auto BIGINT NOT NULL, "
            SQL += " hl_saup VARCHAR(2) NOT NULL, "
            SQL += " hl_yoyangkiho VARCHAR(8) NOT NULL, "
            SQL += " hl_chart VARCHAR(8) NOT NULL, "
            SQL += " hl_yuhyung VARCHAR(2) NOT NULL, "
            SQL += " hl_interfaceid VARCHAR(100) DEFAULT '', "
            SQL += " hl_trano VARCHAR(100) DEFAULT '', "
            SQL += " hl_trasyscd VARCHAR(20) DEFAULT '', "
            SQL += " hl_recpsyscd VARCHAR(20) DEFAULT '', "
            SQL += " hl_repcd VARCHAR(20) DEFAULT '', "
            SQL += " hl_reqtype VARCHAR(1) DEFAULT '', "
            SQL += " hl_docreqno VARCHAR(60) DEFAULT '', "
            SQL += " hl_mdogcd VARCHAR(20) DEFAULT '', "
            SQL += " hl_reqresno VARCHAR(20) DEFAULT '', "
            SQL += " hl_reqnm VARCHAR(60) DEFAULT '', "
            SQL += " hl_agentresno VARCHAR(20) DEFAULT '', "
            SQL += " hl_agentreqnm VARCHAR(60) DEFAULT '', "
            SQL += " hl_agentrelnm VARCHAR(20) DEFAULT '', "
            SQL += " hl_req_doclength INTEGER DEFAULT 0, "
            ' hl_orgdocseq and hl_mdocseq are NOT NULL with no default, so each insert has to
            ' provide them. Under strict SQL mode, omitting either is an error.
            SQL += " hl_orgdocseq VARCHAR(20) NOT NULL, "
            SQL += " hl_mdocseq VARCHAR(20) NOT NULL, "
            SQL += " hl_isscnt INTEGER DEFAULT 0, "
            SQL += " hl_issyn VARCHAR(1) DEFAULT '', "
            SQL += " hl_deptnm VARCHAR(60) DEFAULT '', "
            SQL += " hl_issgn VARCHAR(1) DEFAULT '', "
            SQL += " hl_inoutfg VARCHAR(1) DEFAULT '', "
            SQL += " hl_diaopridstrdt VARCHAR(20) DEFAULT '', "
            SQL += " hl_diaopridenddt VARCHAR(20) DEFAULT '', "
            SQL += " hl_mdoccd VARCHAR(20) DEFAULT '', "
            SQL += " hl_mdocnm VARCHAR(1) DEFAULT '', "
            SQL += " hl_insentence TEXT, "
            SQL += " hl_outsentence TEXT, "
            SQL += " hl_indate VARCHAR(20) DEFAULT '', "
            SQL += " hl_etc1 VARCHAR(255) DEFAULT '', "
            SQL += " hl_etc2 VARCHAR(255) DEFAULT '', "
            SQL += " hl_etc3 VARCHAR(255) DEFAULT '', "
            SQL += " hl_etc4 VARCHAR(255) DEFAULT '', "
            SQL += " hl_etc5 VARCHAR(255) DEFAULT '', "
            SQL += " PRIMARY KEY ( hl_ymd, hl_auto )) "

            If WSREC.DBEtc = "4" Then
                _dbEngineService.AppendEngineQuery(SQL)
            End If

            Call DB_EXECUTE(myCon, SQL, DbName)

            Return
        End If

        ' When the existing hl_auto column is auto-increment, it is redefined as DOUBLE NOT NULL.
        ' Because MODIFY restates the whole column definition without AUTO_INCREMENT, the
        ' attribute is removed. SQL is still the empty initial string here, so += yields just this
        ' statement. It names hniplist directly, without DbName, so it acts on that table in the
        ' connection's current database.
        If isAutoIncrementField(DbName, tbName, "hl_auto") Then
            SQL += " " & vbCrLf & "      ALTER TABLE hniplist" & vbCrLf & "      MODIFY hl_auto DOUBLE NOT NULL "
            Call DB_EXECUTE(myCon, SQL, DbName)
        End If
    End Sub
    ''' <summary>
    ''' Same create-or-upgrade pattern as HNIPListCreate, for a table keyed by (hd_ymd, hd_auto).
    ''' </summary>
    Private Sub HNIPDataCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim SQL As String = ""

        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length <> 0 Then
        Else
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL += " hd_ymd VARCHAR(8) NOT NULL, "
            SQL += " hd_auto BIGINT NOT NULL, "
            SQL += " hd_saup VARCHAR(2) NOT NULL, "
            SQL += " hd_yoyangkiho VARCHAR(8) NOT NULL, "
            SQL += " hd_chart VARCHAR(8) NOT NULL, "
            SQL += " hd_yuhyung VARCHAR(2) NOT NULL, "
            SQL += " hd_chk VARCHAR(1) DEFAULT '0', "
            SQL += " hd_suname VARCHAR(50) DEFAULT '', "
            SQL += " hd_jumin VARCHAR(48) DEFAULT '', "
            SQL += " hd_interfaceid VARCHAR(100) DEFAULT '', "
            SQL += " hd_trano VARCHAR(100) DEFAULT '', "
            SQL += " hd_trasyscd VARCHAR(20) DEFAULT '', "
            SQL += " hd_recpsyscd VARCHAR(20) DEFAULT '', "
            SQL += " hd_repcd VARCHAR(20) DEFAULT '', "
            SQL += " hd_reqtype VARCHAR(1) DEFAULT '', "
            SQL += " hd_docreqno VARCHAR(60) DEFAULT '', "
            SQL += " hd_mdogcd VARCHAR(20) DEFAULT '', "
            SQL += " hd_reqresno VARCHAR(20) DEFAULT '', "
            SQL += " hd_reqnm VARCHAR(60) DEFAULT '', "
            SQL += " hd_hsptrawrkperid VARCHAR(20) DEFAULT '', "
            SQL += " hd_hsptrawrkpernm VARCHAR(60) DEFAULT '', "
            SQL += " hd_billdttm VARCHAR(20) DEFAULT '', "
            SQL += " hd_orgdocseq VARCHAR(20) NOT NULL, "
            SQL += " hd_mdocseq VARCHAR(20) NOT NULL, "
            SQL += " hd_isscnt INTEGER DEFAULT 0, "
            SQL += " hd_issuseobj VARCHAR(1) DEFAULT '', "
            SQL += " hd_issyn VARCHAR(1) DEFAULT '', "
            SQL += " hd_deptnm VARCHAR(60) DEFAULT '', "
            SQL += " hd_issgn VARCHAR(1) DEFAULT '', "
            SQL += " hd_signyn VARCHAR(1) DEFAULT '', "
            SQL += " hd_inoutfg VARCHAR(1) DEFAULT '', "
            SQL += " hd_diaopridstrdt VARCHAR(20) DEFAULT '', "
            SQL += " hd_diaopridenddt VARCHAR(20) DEFAULT '', "
            SQL += " hd_mdoccd VARCHAR(20) DEFAULT '', "
            SQL += " hd_mdocnm VARCHAR(1) DEFAULT '', "
            SQL += " hd_datasize INTEGER DEFAULT 0, "
            SQL += " hd_mdocdata TEXT, "
            SQL += " hd_agrdata TEXT, "
            SQL += " hd_ptdata TEXT, "
            SQL += " hd_docdata TEXT, "
            SQL += " hd_insentence TEXT, "
            SQL += " hd_outsentence TEXT, "
            SQL += " hd_indate VARCHAR(20) DEFAULT '', "
            SQL += " hd_acdate VARCHAR(20) DEFAULT '', "
            SQL += " hd_opdate VARCHAR(20) DEFAULT '', "
            SQL += " hd_dcdate VARCHAR(20) DEFAULT '', "
            SQL += " hd_acuser VARCHAR(20) DEFAULT '', "
            SQL += " hd_opuser VARCHAR(20) DEFAULT '', "
            SQL += " hd_dcuser VARCHAR(20) DEFAULT '', "
            ' hd_acsign, hd_opsign and hd_dcsign are MEDIUMBLOB, which in MySQL holds binary
            ' values of up to about 16 MB each.
            SQL += " hd_acsign MEDIUMBLOB, "
            SQL += " hd_opsign MEDIUMBLOB, "
            SQL += " hd_dcsign MEDIUMBLOB, "
            SQL += " hd_accert TEXT, "
            SQL += " hd_opcert TEXT, "
            SQL += " hd_dccert TEXT, "
            SQL += " hd_etc1 VARCHAR(255) DEFAULT '', "
            SQL += " hd_etc2 VARCHAR(255) DEFAULT '', "
            SQL += " hd_etc3 VARCHAR(255) DEFAULT '', "
            SQL += " hd_etc4 VARCHAR(255) DEFAULT '', "
            SQL += " hd_etc5 VARCHAR(255) DEFAULT '', "
            SQL += " PRIMARY KEY ( hd_ymd, hd_auto ), "
            ' hoIndex orders hd_saup, hd_chart, hd_yuhyung, hd_chk. By MySQL's leftmost-prefix
            ' rule, a query uses it only when it filters on hd_saup first.
            SQL += " INDEX hoIndex ( hd_saup, hd_chart, hd_yuhyung, hd_chk )) "

            If WSREC.DBEtc = "4" Then
                _dbEngineService.AppendEngineQuery(SQL)
            End If

            Call DB_EXECUTE(myCon, SQL, DbName)

            Return
        End If

        ' Mirrors the hl_auto step: an auto-increment hd_auto is redefined as DOUBLE NOT NULL,
        ' which drops AUTO_INCREMENT. The table is named hnipdata directly rather than through
        ' tbName.
        If isAutoIncrementField(DbName, tbName, "hd_auto") Then
            SQL += " " & vbCrLf & "      ALTER TABLE hnipdata" & vbCrLf & "      MODIFY hd_auto DOUBLE NOT NULL "
            Call DB_EXECUTE(myCon, SQL, DbName)
        End If
    End Sub
End Class
