' Creates or upgrades MySQL tables for the hot_ and hotl_ hotkey data, the re_ table (in a plain
' or a log shape) and the dl_ table, all as private members of the partial clsConnection class.
' Each routine checks _dataTable for a row matching the database and table name. A miss sends
' control to CREATETABLE, where the statement goes to _dbEngineService.AppendEngineQuery and then
' DB_EXECUTE; detailListCreate does the first step only when WSREC.DBEtc is "4". A hit runs the
' guarded ALTER statements, where a routine has any, and returns. With _dataTable Nothing nothing
' runs.
Imports MySql.Data.MySqlClient
Partial Public Class clsConnection

    ''' <summary>
    ''' Creates the hot_ table or adds hot_chongtofix to an older one. The primary key allows one
    ''' row for each hot_id, hot_hanbang, hot_tab and hot_button combination.
    ''' </summary>
    Private Sub HotkeyCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        If _dataTable Is Nothing Then Exit Sub

        Dim sqlStr As String

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
            GoTo CREATETABLE
        Else
            '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            '  HOT_CHONGTOFIX 칼럼 추가
            If Not FieldExist(DbName, tbName, "hot_chongtofix") Then
                sqlStr = " ALTER TABLE " & tbName & " "
                ' AFTER hot_details needs hot_details to exist; existing rows receive '0' from the
                ' default.
                sqlStr &= " ADD hot_chongtofix VARCHAR(1) NOT NULL DEFAULT '0' AFTER hot_details "
                Call DB_EXECUTE(myCon, sqlStr, DbName)
            End If

            Exit Sub
        End If


CREATETABLE:
        ' This CREATE has no IF NOT EXISTS, so it relies entirely on the _dataTable check, and
        ' MySQL rejects it if the table already exists. Backticks quote the table and column
        ' names.
        sqlStr = " CREATE TABLE `" & tbName & "` ( "
        sqlStr &= " `hot_id` varchar(20) NOT NULL,"
        sqlStr &= " `hot_hanbang` varchar(1) NOT NULL,"
        sqlStr &= " `hot_tab` varchar(20) NOT NULL,"
        sqlStr &= " `hot_button` varchar(20) NOT NULL,"
        sqlStr &= " `hot_gubun` varchar(1) NOT NULL DEFAULT '0',"
        sqlStr &= " `hot_seq` int(11) NOT NULL,"
        sqlStr &= " `hot_forecolor` varchar(11) NOT NULL,"
        sqlStr &= " `hot_backcolor` varchar(11) NOT NULL,"
        sqlStr &= " `hot_details` varchar(1) NOT NULL DEFAULT '0',"
        sqlStr &= " `hot_chongtofix` varchar(1) NOT NULL DEFAULT '0',"
        sqlStr &= " PRIMARY KEY (`hot_id`,`hot_hanbang`,`hot_tab`,`hot_button`),"
        ' KEY is MySQL's synonym for a non-unique INDEX, here on hot_gubun.
        sqlStr &= " KEY `hotkeyindex1` (`hot_gubun`)"
        sqlStr &= " ) "
        _dbEngineService.AppendEngineQuery(sqlStr)
        Call DB_EXECUTE(myCon, sqlStr, DbName)
    End Sub
    ''' <summary>
    ''' Creates the hotl_ table or adds the columns later layouts need. The table has no primary
    ''' key, only non-unique indexes, so any number of rows can share one hotl_id, hotl_hanbang,
    ''' hotl_tab and hotl_button set.
    ''' </summary>
    Private Sub HotkeyListCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        If _dataTable Is Nothing Then Exit Sub

        Dim sqlStr As String

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
            GoTo CREATETABLE
        Else
            '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            '  ONEDOSE, INTERVAL, MAXHAE, JUNYONG, JGUBUN 칼럼 추가
            If Not FieldExist(DbName, tbName, "hotl_onedose") Then
                ' A single check on hotl_onedose guards all three columns, because this statement
                ' adds them together. Existing rows get MySQL's implicit value for NOT NULL
                ' columns without a DEFAULT: an empty string for VARCHAR and 0 for INT.
                sqlStr = $"
    ALTER TABLE {tbName}
    ADD COLUMN hotl_onedose VARCHAR(50) NOT NULL, 
    ADD COLUMN hotl_interval VARCHAR(50) NOT NULL,
    ADD COLUMN hotl_maxhaesu INT NOT NULL"
                Call DB_EXECUTE(myCon, sqlStr, DbName)
            End If
            ' hotl_junyong has its own check, so a table that already has the first three columns
            ' still gains it.
            If Not FieldExist(DbName, tbName, "hotl_junyong") Then
                sqlStr = $"
    ALTER TABLE {tbName}
    ADD COLUMN hotl_junyong VARCHAR(50) NOT NULL "
                Call DB_EXECUTE(myCon, sqlStr, DbName)
            End If
            If Not FieldExist(DbName, tbName, "hotl_jgubun") Then
                sqlStr = $"
    ALTER TABLE {tbName}
    ADD COLUMN hotl_jgubun VARCHAR(10) NOT NULL DEFAULT '' "
                Call DB_EXECUTE(myCon, sqlStr, DbName)
            End If

            '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            '  HOT_CHONGTOFIX 칼럼 추가
            If Not FieldExist(DbName, tbName, "hotl_chongtofix") Then
                ' This block must stay after the hotl_jgubun block, because AFTER hotl_jgubun
                ' needs that column. On a table lacking both, the previous block adds hotl_jgubun
                ' first and this one then places hotl_chongtofix behind it.
                sqlStr = " ALTER TABLE " & tbName & " "
                sqlStr &= " ADD hotl_chongtofix VARCHAR(1) NOT NULL DEFAULT '0' AFTER hotl_jgubun "
                Call DB_EXECUTE(myCon, sqlStr, DbName)
            End If

            Exit Sub
        End If


CREATETABLE:
        ' The statement includes every column the upgrade branch adds, so a table created here
        ' needs no ALTER on later runs. The two KEY clauses are non-unique indexes: one on the
        ' four hotkey identifying columns and one on hotl_gubun.
        sqlStr = $" 
                CREATE TABLE `{tbName}` ( 
                hotl_id varchar(20) NOT NULL,
                hotl_hanbang varchar(1) NOT NULL,
                hotl_tab varchar(20) NOT NULL,
                hotl_button varchar(20) NOT NULL,
                hotl_gubun varchar(20) NOT NULL,
                hotl_seq int(11) NOT NULL,
                hotl_code varchar(20) NOT NULL,
                hotl_myung varchar(255) NOT NULL,
                hotl_engmyung varchar(255) NOT NULL,
                hotl_gu varchar(1) NOT NULL,
                hotl_wecode varchar(2) NOT NULL,
                hotl_ilto double NOT NULL,
                hotl_haesu int(11) NOT NULL,
                hotl_chongto int(11) NOT NULL,
                hotl_yongbup varchar(100) NOT NULL,
                hotl_chamgo varchar(255) NOT NULL,
                hotl_chim varchar(1) NOT NULL,
                hotl_hyul1 varchar(9) NOT NULL,
                hotl_hyul2 varchar(9) NOT NULL,
                hotl_hyul3 varchar(9) NOT NULL,
                hotl_onedose VARCHAR(50) NOT NULL,
                hotl_interval VARCHAR(50) NOT NULL, 
                hotl_maxhaesu INT NOT NULL, 
                hotl_junyong VARCHAR(50) NOT NULL,
                hotl_jgubun VARCHAR(10) NOT NULL DEFAULT '',
                hotl_chongtofix VARCHAR(1) NOT NULL DEFAULT '0',
                KEY hotkeylistindex1 (hotl_id,hotl_hanbang,hotl_tab,hotl_button), 
                KEY hotkeylistindex2 (hotl_gubun)
                ) "
        _dbEngineService.AppendEngineQuery(sqlStr)
        Call DB_EXECUTE(myCon, sqlStr, DbName)
    End Sub

    ''' <summary>
    ''' Creates the re_ table in one of two shapes chosen by Log; an existing table is never
    ''' altered. With Log False, re_auto numbers the rows. With Log True, re_logauto numbers them
    ''' and re_auto becomes a plain column, so one re_auto value can appear in many log rows beside
    ''' the user, computer and time recorded.
    ''' </summary>
    Private Sub ReadingCreate(myCon As MySqlConnection, dbName As String, tbName As String, Log As Boolean)
        If _dataTable Is Nothing Then Return

        Dim sqlStr As String

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", dbName, tbName)).Length = 0 Then
            GoTo CREATETABLE
        Else
            Return
        End If

CREATETABLE:
        sqlStr = " CREATE TABLE `" & tbName & "` ("

        ' MySQL allows only one AUTO_INCREMENT column per table, and it must be a key. In the log
        ' shape re_logauto takes that role, so re_auto below is declared without AUTO_INCREMENT.
        If Log Then
            sqlStr &= " re_logauto int(11) NOT NULL AUTO_INCREMENT,"
            ' re_logdatetime is filled from CURRENT_TIMESTAMP whenever an insert leaves it out.
            sqlStr &= " re_logdatetime DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP,"
            sqlStr &= " re_loggubun VARCHAR(1) NOT NULL,"
            sqlStr &= " re_loguser VARCHAR(20) NOT NULL,"
            sqlStr &= " re_logcomputer VARCHAR(30) NOT NULL,"
            sqlStr &= " re_logsign VARCHAR(20) NOT NULL DEFAULT '',"
            sqlStr &= " re_auto bigint(20) NOT NULL ,"
        Else
            sqlStr &= " re_auto bigint(20) NOT NULL AUTO_INCREMENT,"
        End If

        ' Both shapes share the columns from here on. Each line ends with a comma because the key
        ' clauses follow.
        sqlStr &= " re_chart varchar(8) NOT NULL,"
        sqlStr &= " re_request_id varchar(20) NOT NULL,"
        sqlStr &= " re_request_symd varchar(8) NOT NULL,"
        sqlStr &= " re_request_eymd varchar(8) NOT NULL,"
        sqlStr &= " re_request_inymd varchar(8) NOT NULL,"
        sqlStr &= " re_request_indate varchar(14) NOT NULL,"
        sqlStr &= " re_request_sayu varchar(255) NOT NULL,"
        sqlStr &= " re_permit varchar(1) NOT NULL DEFAULT '0',"
        sqlStr &= " re_permit_id varchar(20) NOT NULL,"
        sqlStr &= " re_permit_edate varchar(14) NOT NULL,"
        sqlStr &= " re_permit_inymd varchar(8) NOT NULL,"
        sqlStr &= " re_permit_indate varchar(14) NOT NULL,"
        sqlStr &= " re_permit_sayu varchar(255) NOT NULL,"
        sqlStr &= " re_dc varchar(1) NOT NULL DEFAULT '0',"
        sqlStr &= " re_dcdate varchar(14) NOT NULL,"


        ' The primary key must be the AUTO_INCREMENT column chosen above: re_logauto when Log is
        ' True, re_auto otherwise.
        If Log Then
            sqlStr &= " PRIMARY KEY (re_logauto),"
        Else
            sqlStr &= " PRIMARY KEY (re_auto),"
        End If

        ' These four indexes are the same in both shapes. The last KEY line also carries the
        ' parenthesis that closes the column list.
        sqlStr &= " KEY reindex01 (re_request_id,re_request_symd,re_request_eymd),"
        sqlStr &= " KEY reindex02 (re_request_id,re_permit, re_permit_edate),"
        sqlStr &= " KEY reindex03 (re_request_inymd),"
        sqlStr &= " KEY reindex04 (re_permit_inymd))"

        _dbEngineService.AppendEngineQuery(sqlStr)
        Call DB_EXECUTE(myCon, sqlStr, dbName)
    End Sub

    ''' <summary>
    ''' Creates or upgrades the dl_ table. Every statement here names it as DbName.tbName, so the
    ''' target database is fixed by the text rather than by the connection's current database.
    ''' </summary>
    Private Sub detailListCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim sqlStr As String = ""

        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
            GoTo CREATETABLE
        Else
            '   Field 추가
            If Not FieldExist(DbName, tbName, "dl_vcode") Then
                ' dl_vcode is placed after dl_duty. This block runs before the dl_guadianname
                ' block, which places its column after dl_vcode and so depends on it.
                sqlStr = " ALTER TABLE " & DbName & "." & tbName & " "
                sqlStr &= " ADD dl_vcode VARCHAR(4) NOT NULL AFTER dl_duty "
                Call DB_EXECUTE(myCon, sqlStr, DbName)
            End If

            If Not FieldExist(DbName, tbName, "dl_bobonkumak") Then
                sqlStr = " ALTER TABLE " & DbName & "." & tbName & " "
                ' Clauses in one ALTER are applied in order, so dl_sbonkumak can be placed after
                ' the dl_bobonkumak that the previous clause adds. Both columns are guarded by the
                ' check on dl_bobonkumak alone.
                sqlStr &= " ADD dl_bobonkumak DOUBLE NOT NULL AFTER dl_bbonkumak, "
                sqlStr &= " ADD dl_sbonkumak DOUBLE NOT NULL AFTER dl_bobonkumak "
                Call DB_EXECUTE(myCon, sqlStr, DbName)
            End If

            If Not FieldExist(DbName, tbName, "dl_guadianname") Then
                sqlStr = " ALTER TABLE " & DbName & "." & tbName & " "
                ' dl_guadianname, dl_guadianrelation and dl_pymd are added together. dl_pymd is
                ' placed after dl_chamgo, which must already exist.
                sqlStr &= " ADD dl_guadianname VARCHAR(50) NOT NULL AFTER dl_vcode, "
                sqlStr &= " ADD dl_guadianrelation VARCHAR(20) NOT NULL AFTER dl_guadianname, "
                sqlStr &= " ADD dl_pymd VARCHAR(8) NOT NULL AFTER dl_chamgo "
                Call DB_EXECUTE(myCon, sqlStr, DbName)
            End If

            Exit Sub
        End If

CREATETABLE:
        ' IF NOT EXISTS keeps the statement from failing when the table is present but has no row
        ' in _dataTable.
        sqlStr = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        sqlStr &= " dl_auto BIGINT NOT NULL AUTO_INCREMENT, "
        sqlStr &= " dl_saup VARCHAR(2) NOT NULL, "
        sqlStr &= " dl_weibgu VARCHAR(2) NOT NULL, "
        sqlStr &= " dl_chart VARCHAR(8) NOT NULL, "
        sqlStr &= " dl_yuhyung VARCHAR(2) NOT NULL, "
        sqlStr &= " dl_jinchal VARCHAR(2) NOT NULL, "
        sqlStr &= " dl_ymd VARCHAR(8) NOT NULL, "
        sqlStr &= " dl_ibymd VARCHAR(8) NOT NULL, "
        sqlStr &= " dl_fymd VARCHAR(8) NOT NULL, "
        sqlStr &= " dl_lymd VARCHAR(8) NOT NULL, "
        sqlStr &= " dl_dataindex VARCHAR(1) NOT NULL DEFAULT '0', "
        sqlStr &= " dl_suname VARCHAR(50) NOT NULL, "
        sqlStr &= " dl_sex VARCHAR(1) NOT NULL, "
        sqlStr &= " dl_age VARCHAR(3) NOT NULL DEFAULT '0', "
        sqlStr &= " dl_bscode VARCHAR(13) NOT NULL, "
        sqlStr &= " dl_gonghyu VARCHAR(1) NOT NULL DEFAULT '0', "
        sqlStr &= " dl_kwamok VARCHAR(30) NOT NULL, "
        sqlStr &= " dl_drgcode VARCHAR(6) NOT NULL, "
        sqlStr &= " dl_jongbl VARCHAR(1) NOT NULL, "
        sqlStr &= " dl_saupkiho VARCHAR(20) NOT NULL, "
        sqlStr &= " dl_saupmyung VARCHAR(255) NOT NULL, "
        sqlStr &= " dl_gongsang VARCHAR(1) NOT NULL, "
        sqlStr &= " dl_ilsu INT NOT NULL, "
        sqlStr &= " dl_chongkumak DOUBLE NOT NULL, "
        sqlStr &= " dl_chungkumak DOUBLE NOT NULL, "
        sqlStr &= " dl_bonkumak DOUBLE NOT NULL, "
        sqlStr &= " dl_bigupkumak DOUBLE NOT NULL, "
        sqlStr &= " dl_jangkumak DOUBLE NOT NULL, "
        sqlStr &= " dl_jiwonkumak DOUBLE NOT NULL, "
        sqlStr &= " dl_pregkumak DOUBLE NOT NULL, "
        sqlStr &= " dl_pregbigup DOUBLE NOT NULL, "
        sqlStr &= " dl_daebulkumak DOUBLE NOT NULL, "
        sqlStr &= " dl_sangkumak DOUBLE NOT NULL, "
        sqlStr &= " dl_all100 DOUBLE NOT NULL, "
        sqlStr &= " dl_chong DOUBLE NOT NULL, "
        sqlStr &= " dl_bchung DOUBLE NOT NULL, "
        sqlStr &= " dl_achong DOUBLE NOT NULL, "
        sqlStr &= " dl_bchong DOUBLE NOT NULL, "
        sqlStr &= " dl_drugmargin DOUBLE NOT NULL, "
        sqlStr &= " dl_schong DOUBLE NOT NULL, "
        sqlStr &= " dl_bbonkumak DOUBLE NOT NULL, "
        ' dl_bobonkumak and dl_sbonkumak follow dl_bbonkumak, the same place the upgrade branch
        ' gives them.
        sqlStr &= " dl_bobonkumak DOUBLE NOT NULL, "
        sqlStr &= " dl_sbonkumak DOUBLE NOT NULL, "
        sqlStr &= " dl_pchongkumak DOUBLE NOT NULL, "
        sqlStr &= " dl_pchungkumak DOUBLE NOT NULL, "
        sqlStr &= " dl_pbonkumak DOUBLE NOT NULL, "
        sqlStr &= " dl_pbchungkumak DOUBLE NOT NULL, "
        sqlStr &= " dl_duty VARCHAR(1) NOT NULL DEFAULT '0', "

        ' A new table starts with dl_vcode, dl_guadianname, dl_guadianrelation and, below,
        ' dl_pymd, the columns the upgrade branch adds to older tables.
        sqlStr &= " dl_vcode VARCHAR(4) NOT NULL, "
        sqlStr &= " dl_guadianname VARCHAR(50) NOT NULL, "
        sqlStr &= " dl_guadianrelation VARCHAR(20) NOT NULL, "

        sqlStr &= " dl_chamgo TEXT, "
        sqlStr &= " dl_pymd VARCHAR(8) NOT NULL, "

        sqlStr &= " dl_dc VARCHAR(1) NOT NULL DEFAULT '0', "
        sqlStr &= " dl_inuser VARCHAR(20) NOT NULL, "
        sqlStr &= " dl_upuser VARCHAR(20) NOT NULL, "
        sqlStr &= " dl_dcuser VARCHAR(20) NOT NULL, "
        sqlStr &= " dl_indate VARCHAR(20) NOT NULL, "
        sqlStr &= " dl_update VARCHAR(20) NOT NULL, "
        sqlStr &= " dl_dcdate VARCHAR(20) NOT NULL, "
        sqlStr &= " dl_etc1 VARCHAR(255) NOT NULL, "
        sqlStr &= " dl_etc2 VARCHAR(255) NOT NULL, "
        sqlStr &= " dl_etc3 VARCHAR(255) NOT NULL, "
        sqlStr &= " dl_etc4 VARCHAR(255) NOT NULL, "
        sqlStr &= " dl_etc5 VARCHAR(255) NOT NULL, "

        sqlStr &= " PRIMARY KEY ( dl_auto  ), "
        ' dlIndex serves lookups that begin with dl_saup and follow its column order through
        ' dl_dc. A query that skips dl_saup cannot seek on it.
        sqlStr &= " INDEX dlIndex ( dl_saup, dl_weibgu, dl_chart, dl_yuhyung, dl_jinchal, dl_ymd, dl_ibymd, dl_fymd, dl_lymd, dl_dataindex, dl_dc )) "
        ' The CREATE is handed to _dbEngineService only when WSREC.DBEtc equals "4", while
        ' DB_EXECUTE runs it in every case.
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(sqlStr)
        Call DB_EXECUTE(myCon, sqlStr, DbName)
    End Sub

End Class
