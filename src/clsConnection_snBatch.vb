' Keeps three MySQL tables in the expected shape: a "snbl" batch-list table, a "snbm" batch-money
' table and a "stb" table of per-category amounts. Each procedure first looks for a row matching
' the database and table name in the cached `_dataTable`. If no row matches, it builds and runs a
' full CREATE TABLE statement. If a row matches, it probes one marker column per column group with
' `FieldExist` and runs an ALTER TABLE that adds the whole group when the marker is absent. When
' `WSREC.DBEtc` is "4", each CREATE statement, but no ALTER statement, is also handed to
' `_dbEngineService.AppendEngineQuery` before `DB_EXECUTE` runs it on the given connection.
' `_dataTable` must be loaded before any of these procedures is called.
Partial Public Class clsConnection

    ''' <summary>
    ''' Creates or upgrades a "snbl" table; the log variant and the plain variant share this builder
    ''' and differ only in the flag passed to `Logs`.
    ''' </summary>
    Private Sub snBatchListCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SQLQueryString As String = ""
        ' The flag is True only when the name equals "snbatchlistlog" ignoring case; a null
        ' `tbName` makes `?.` yield Nothing, and VB string comparison then gives False, so the
        ' plain layout is used.
        Dim blnIsLog As Boolean = (tbName?.ToLower = "snbatchlistlog")

        ' Without the cached table list nothing is created or altered, and the caller gets no
        ' signal that the step was skipped.
        If _dataTable Is Nothing Then Exit Sub
        ' `DataTable.Select` compares strings case-insensitively unless `CaseSensitive` is set.
        ' Zero matching rows sends control to the CREATE branch, and one or more rows sends it to
        ' the upgrade branch.
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
            ' IF NOT EXISTS and the database-qualified name let this statement do nothing, instead
            ' of failing, when the cached list is stale and the table already exists.
            SQLQueryString = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            ' The prefix and log flag decide what `GetField` and `GetPrimary` return. Only those
            ' two members are used to splice shared columns and the key clause into the statement.
            Dim LOG As New Logs("snbl", blnIsLog)
            ' The shared column text is concatenated right after the opening parenthesis and
            ' before the first snbl_ column. It must therefore be empty or end with its own comma
            ' separator.
            SQLQueryString += LOG.GetField
            ' The first three of these columns (snbauto, section, seq) are the ones indexed
            ' together at the end of the statement.
            SQLQueryString += " snbl_snbauto BIGINT NOT NULL, "
            SQLQueryString += " snbl_section VARCHAR(1) NOT NULL DEFAULT '0', "
            SQLQueryString += " snbl_seq INT NOT NULL, "
            SQLQueryString += " snbl_snauto BIGINT NOT NULL, "
            SQLQueryString += " snbl_snymd VARCHAR(8) NOT NULL, "
            SQLQueryString += " snbl_check VARCHAR(1) NOT NULL DEFAULT '0', "
            SQLQueryString += " snbl_carecheck VARCHAR(1) NOT NULL DEFAULT '0', "
            SQLQueryString += " snbl_sunapgu VARCHAR(1) NOT NULL DEFAULT '0', "
            SQLQueryString += " snbl_tongyn VARCHAR(1) NOT NULL DEFAULT 'N', "
            SQLQueryString += " snbl_cashkumak DOUBLE NOT NULL, "
            SQLQueryString += " snbl_cardkumak DOUBLE NOT NULL, "
            SQLQueryString += " snbl_cashyongkumak DOUBLE NOT NULL, "
            SQLQueryString += " snbl_dckumak DOUBLE NOT NULL, "
            SQLQueryString += " snbl_misukumak DOUBLE NOT NULL, "
            SQLQueryString += " snbl_restkumak DOUBLE NOT NULL, "
            SQLQueryString += " snbl_carekumak DOUBLE NOT NULL, "
            SQLQueryString += " snbl_daiperkumak DOUBLE NOT NULL, "
            SQLQueryString += " snbl_etckumak DOUBLE NOT NULL, "
            SQLQueryString += " snbl_caretotal DOUBLE NOT NULL, "
            SQLQueryString += " snbl_carerest DOUBLE NOT NULL, "
            SQLQueryString += " snbl_daiperrest DOUBLE NOT NULL, "
            SQLQueryString += " snbl_etcrest DOUBLE NOT NULL, "
            SQLQueryString += " snbl_depositkumak DOUBLE NOT NULL, "
            SQLQueryString += " snbl_depositrest DOUBLE NOT NULL, "
            ' These ten columns, carecashkumak through sdckumak, are in the same order the upgrade
            ' branch uses for its AFTER chain. A new table and an upgraded table therefore end up
            ' with the same column layout.
            SQLQueryString += " snbl_carecashkumak DOUBLE NOT NULL, "
            SQLQueryString += " snbl_carecardkumak DOUBLE NOT NULL, "
            SQLQueryString += " snbl_caredckumak DOUBLE NOT NULL, "
            SQLQueryString += " snbl_daipercashkumak DOUBLE NOT NULL, "
            SQLQueryString += " snbl_daipercardkumak DOUBLE NOT NULL, "
            SQLQueryString += " snbl_daiperdckumak DOUBLE NOT NULL, "
            SQLQueryString += " snbl_etccashkumak DOUBLE NOT NULL, "
            SQLQueryString += " snbl_etccardkumak DOUBLE NOT NULL, "
            SQLQueryString += " snbl_etcdckumak DOUBLE NOT NULL, "
            SQLQueryString += " snbl_sdckumak DOUBLE NOT NULL, "
            ' These three columns match the second upgrade group, which anchors on snbl_sdckumak
            ' just above.
            SQLQueryString += " snbl_caresdckumak DOUBLE NOT NULL, "
            SQLQueryString += " snbl_daipersdckumak DOUBLE NOT NULL, "
            SQLQueryString += " snbl_etcsdckumak DOUBLE NOT NULL, "
            SQLQueryString += " snbl_dc VARCHAR(1) NOT NULL DEFAULT '0', "
            SQLQueryString += " snbl_inuser VARCHAR(20) NOT NULL, "
            SQLQueryString += " snbl_dcuser VARCHAR(20) NOT NULL, "
            SQLQueryString += " snbl_indate VARCHAR(20) NOT NULL, "
            SQLQueryString += " snbl_dcdate VARCHAR(20) NOT NULL, "
            SQLQueryString += " snbl_etc1 VARCHAR(255) NOT NULL, "
            SQLQueryString += " snbl_etc2 VARCHAR(255) NOT NULL, "
            SQLQueryString += " snbl_etc3 VARCHAR(255) NOT NULL, "
            SQLQueryString += " snbl_etc4 VARCHAR(255) NOT NULL, "
            SQLQueryString += " snbl_etc5 VARCHAR(255) NOT NULL, "
            ' The key clause from `Logs` is followed directly by the INDEX clause, so its text
            ' must end with a comma. The final double parenthesis closes the index column list and
            ' then the table definition.
            SQLQueryString += LOG.GetPrimary
            SQLQueryString += " INDEX snblindex ( snbl_snbauto, snbl_section, snbl_seq )) "

            ' Only CREATE statements are passed to the engine service, and only when DBEtc is
            ' exactly the string "4". The ALTER statements below are executed but never appended.
            If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(SQLQueryString)
            Call DB_EXECUTE(myCon, SQLQueryString, DbName)
        Else
            ' The marker column stands for its whole group of ten. If a table somehow had only
            ' some of the ten, this ALTER would name an existing column and MySQL would reject the
            ' entire statement.
            If Not Me.FieldExist(DbName, tbName, "snbl_carecashkumak") Then
                SQLQueryString = " ALTER TABLE " & DbName & "." & tbName & " "
                ' MySQL applies ADD ... AFTER clauses in order, so each later column can anchor on
                ' one added earlier in the same statement. For example, snbl_carecardkumak goes
                ' after snbl_carecashkumak, which this same ALTER creates. Existing rows receive
                ' the implicit default 0 for these NOT NULL DOUBLE columns.
                SQLQueryString += " ADD snbl_carecashkumak DOUBLE NOT NULL AFTER snbl_depositrest, "
                SQLQueryString += " ADD snbl_carecardkumak DOUBLE NOT NULL AFTER snbl_carecashkumak, "
                SQLQueryString += " ADD snbl_caredckumak DOUBLE NOT NULL AFTER snbl_carecardkumak, "
                SQLQueryString += " ADD snbl_daipercashkumak DOUBLE NOT NULL AFTER snbl_caredckumak, "
                SQLQueryString += " ADD snbl_daipercardkumak DOUBLE NOT NULL AFTER snbl_daipercashkumak, "
                SQLQueryString += " ADD snbl_daiperdckumak DOUBLE NOT NULL AFTER snbl_daipercardkumak, "
                SQLQueryString += " ADD snbl_etccashkumak DOUBLE NOT NULL AFTER snbl_daiperdckumak, "
                SQLQueryString += " ADD snbl_etccardkumak DOUBLE NOT NULL AFTER snbl_etccashkumak, "
                SQLQueryString += " ADD snbl_etcdckumak DOUBLE NOT NULL AFTER snbl_etccardkumak, "
                SQLQueryString += " ADD snbl_sdckumak DOUBLE NOT NULL AFTER snbl_etcdckumak "
                Call DB_EXECUTE(myCon, SQLQueryString, DbName)
            End If
            ' This check must run after the previous block. On a table missing both groups,
            ' snbl_sdckumak, which anchors this ALTER, exists only once the first ALTER has been
            ' executed.
            If Not Me.FieldExist(DbName, tbName, "snbl_caresdckumak") Then
                SQLQueryString = " ALTER TABLE " & DbName & "." & tbName & " "
                SQLQueryString += " ADD snbl_caresdckumak DOUBLE NOT NULL AFTER snbl_sdckumak, "
                SQLQueryString += " ADD snbl_daipersdckumak DOUBLE NOT NULL AFTER snbl_caresdckumak, "
                SQLQueryString += " ADD snbl_etcsdckumak DOUBLE NOT NULL AFTER snbl_daipersdckumak "
                Call DB_EXECUTE(myCon, SQLQueryString, DbName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates or upgrades a "snbm" table with the same lookup-then-create-or-alter flow as the
    ''' list builder. The log layout is chosen when the name equals "snbatchmoneylog" ignoring case.
    ''' </summary>
    Private Sub snBatchMoneyCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SQLQueryString As String = ""
        Dim blnIsLog As Boolean = (tbName?.ToLower = "snbatchmoneylog")

        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
            SQLQueryString = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Dim LOG As New Logs("snbm", blnIsLog)
            SQLQueryString += LOG.GetField
            SQLQueryString += " snbm_section VARCHAR(1) NOT NULL DEFAULT '0', "
            SQLQueryString += " snbm_kind VARCHAR(1) NOT NULL DEFAULT '0', "
            SQLQueryString += " snbm_itauto BIGINT NOT NULL, "
            SQLQueryString += " snbm_chart VARCHAR(8) NOT NULL, "
            ' snbm_snbmauto and snbm_seq come right after snbm_chart here. That is the same place
            ' the upgrade branch inserts them on older tables.
            SQLQueryString += " snbm_snbmauto BIGINT NOT NULL, "
            SQLQueryString += " snbm_seq INT NOT NULL, "
            SQLQueryString += " snbm_snblauto BIGINT NOT NULL, "
            SQLQueryString += " snbm_ymd VARCHAR(8) NOT NULL, "
            SQLQueryString += " snbm_check VARCHAR(1) NOT NULL DEFAULT '0', "
            SQLQueryString += " snbm_depositkumak DOUBLE NOT NULL, "
            SQLQueryString += " snbm_depositrest DOUBLE NOT NULL, "
            SQLQueryString += " snbm_name VARCHAR(50) NOT NULL, "
            SQLQueryString += " snbm_dc VARCHAR(1) NOT NULL DEFAULT '0', "
            SQLQueryString += " snbm_inuser VARCHAR(20) NOT NULL, "
            SQLQueryString += " snbm_dcuser VARCHAR(20) NOT NULL, "
            SQLQueryString += " snbm_indate VARCHAR(20) NOT NULL, "
            SQLQueryString += " snbm_dcdate VARCHAR(20) NOT NULL, "
            SQLQueryString += " snbm_etc1 VARCHAR(255) NOT NULL, "
            SQLQueryString += " snbm_etc2 VARCHAR(255) NOT NULL, "
            SQLQueryString += " snbm_etc3 VARCHAR(255) NOT NULL, "
            SQLQueryString += " snbm_etc4 VARCHAR(255) NOT NULL, "
            SQLQueryString += " snbm_etc5 VARCHAR(255) NOT NULL, "
            ' Nothing is appended after this key clause, so `GetPrimary_End` must also close the
            ' column list and the statement. This table gets no secondary INDEX, unlike the list
            ' table.
            SQLQueryString += LOG.GetPrimary_End
            If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(SQLQueryString)
            Call DB_EXECUTE(myCon, SQLQueryString, DbName)
        Else
            ' The marker alone decides whether both columns are added. snbm_seq anchors on
            ' snbm_snbmauto, which this same statement adds first.
            If Not Me.FieldExist(DbName, tbName, "snbm_snbmauto") Then
                SQLQueryString = " ALTER TABLE " & DbName & "." & tbName & " "
                SQLQueryString += " ADD snbm_snbmauto BIGINT NOT NULL AFTER snbm_chart, "
                SQLQueryString += " ADD snbm_seq INT NOT NULL AFTER snbm_snbmauto "
                Call DB_EXECUTE(myCon, SQLQueryString, DbName)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Creates or upgrades the "stb" table. Unlike the other two builders, it uses no `Logs` helper
    ''' and no log flag. Its CREATE and ALTER statements use the bare table name, so the target
    ''' database is the connection's current one at execution time, while the cache lookup still
    ''' filters by `DbName`.
    ''' </summary>
    Private Sub stBatchCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SQLQueryString As String = ""

        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
            ' There is no IF NOT EXISTS here. If the cached list is stale and the table already
            ' exists, MySQL raises an error for this statement instead of skipping it.
            SQLQueryString = " CREATE TABLE " & tbName & " ( "
            ' stb_snbauto is the single primary-key column, so the table holds at most one row per
            ' value.
            SQLQueryString += " stb_snbauto BIGINT NOT NULL, "
            ' Amounts come in groups of five per category: g<name>, g<name>chung, g<name>all,
            ' b<name> and s_<name>. For example, the "jin" group is stb_gjin, stb_gjinchung,
            ' stb_gjinall, stb_bjin and stb_s_jin. All are nullable DOUBLE columns defaulting to
            ' 0, not NOT NULL as in the snbl table.
            SQLQueryString += " stb_gjin DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gjinchung DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gjinall DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_bjin DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_s_jin DOUBLE DEFAULT 0, "
            ' The ib1 and ib2 groups sit between the jin and ib groups. The upgrade branch
            ' rebuilds that same order by chaining them after stb_s_jin.
            SQLQueryString += " stb_gib1 DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gib1chung DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gib1all DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_bib1 DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_s_ib1 DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gib2 DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gib2chung DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gib2all DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_bib2 DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_s_ib2 DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gib DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gibchung DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_giball DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_bib DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_s_ib DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gdiet DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gdietchung DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gdietall DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_bdiet DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_s_diet DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gtoyak1 DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gtoyak1chung DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gtoyak1all DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_btoyak1 DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_s_toyak1 DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gtoyak2 DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gtoyak2chung DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gtoyak2all DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_btoyak2 DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_s_toyak2 DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gjusa1 DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gjusa1chung DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gjusa1all DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_bjusa1 DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_s_jusa1 DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gjusa2 DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gjusa2chung DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gjusa2all DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_bjusa2 DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_s_jusa2 DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gmachi DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gmachichung DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gmachiall DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_bmachi DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_s_machi DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gsusul DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gsusulchung DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gsusulall DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_bsusul DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_s_susul DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_glab DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_glabchung DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_glaball DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_blab DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_s_lab DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gxray DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gxraychung DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gxrayall DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_bxray DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_s_xray DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gxraychiryo DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gxraychiryochung DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gxraychiryoall DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_bxraychiryo DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_s_xraychiryo DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gjaeryo DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gjaeryochung DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gjaeryoall DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_bjaeryo DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_s_jaeryo DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gihak DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gihakchung DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gihakall DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_bihak DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_s_ihak DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gjong DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gjongchung DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gjongall DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_bjong DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_s_jong DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gblood DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gbloodchung DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gbloodall DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_bblood DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_s_blood DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gct DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gctchung DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gctall DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_bct DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_s_ct DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gmri DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gmrichung DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gmriall DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_bmri DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_s_mri DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gpet DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gpetchung DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gpetall DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_bpet DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_s_pet DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gsono DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gsonochung DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gsonoall DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_bsono DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_s_sono DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gbo DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gbochung DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gboall DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_bbo DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_s_bo DOUBLE DEFAULT 0, "
            ' This group alone puts an underscore after the g and b letters (stb_g_cert,
            ' stb_b_cert). Queries and the marker check must use these exact spellings.
            SQLQueryString += " stb_g_cert DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_g_certchung DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_g_certall DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_b_cert DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_s_cert DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gkita DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gkitachung DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gkitaall DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_bkita DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_s_kita DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gldrg DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gldrgchung DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gldrgall DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_bldrg DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_s_ldrg DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_ghansisul DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_ghansisulchung DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_ghansisulall DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_bhansisul DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_s_hansisul DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_ghanmulri DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_ghanmulrichung DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_ghanmulriall DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_bhanmulri DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_s_hanmulri DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_ghanchupyak DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_ghanchupyakchung DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_ghanchupyakall DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_bhanchupyak DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_s_hanchupyak DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gbelow DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gbelowchung DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gbelowall DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_bbelow DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_s_below DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gnp DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gnpchung DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gnpall DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_bnp DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_s_np DOUBLE DEFAULT 0, "
            ' MySQL column names are case-insensitive, so the upgrade clause "AFTER
            ' stb_bldrgchong" matches stb_bldrgChong as declared here.
            SQLQueryString += " stb_gldrgChong DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gldrgChongchung DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gldrgChongall DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_bldrgChong DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_s_ldrgchong DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gwdrg DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gwdrgchung DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gwdrgall DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_bwdrg DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_s_wdrg DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gdrg DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gdrgchung DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gdrgall DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_bdrg DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_s_drg DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gchong DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gchongchung DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_gchongall DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_bchong DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_s_chong DOUBLE DEFAULT 0, "
            ' After the category groups come single columns: a two-character code defaulting to
            ' '0', an integer count, and summary amounts defaulting to 0.
            SQLQueryString += " stb_bonindex VARCHAR(2) DEFAULT '0', "
            SQLQueryString += " stb_ilsu INTEGER DEFAULT 0, "
            SQLQueryString += " stb_schong DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_chongkumak DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_bonkumak DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_chungkumak DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_bigupkumak DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_jangkumak DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_jiwonkumak DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_allkumak DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_allchongkumak DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_achongkumak DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_bchongkumak DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_bchungkumak DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_pregkumak DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_pregbigup DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_daebulkumak DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_sangkumak DOUBLE DEFAULT 0, "
            SQLQueryString += " stb_drugmargin DOUBLE DEFAULT 0, "
            ' The second closing parenthesis ends the table definition. No engine or charset
            ' clause is added, so server defaults apply.
            SQLQueryString += " PRIMARY KEY ( stb_snbauto ))  "
            If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(SQLQueryString)
            Call DB_EXECUTE(myCon, SQLQueryString, DbName)
        Else
            ' stb_s_jin is the marker for one large upgrade. It adds every s_ column plus the
            ' below, wdrg, ib1 and ib2 groups together. Existing anchors such as stb_bjin and
            ' stb_bib must already be present, or MySQL rejects the whole ALTER.
            If Not Me.FieldExist(DbName, tbName, "stb_s_jin") Then
                ' The bare table name is used here, as in the CREATE above, so this relies on the
                ' connection already being on the right database.
                SQLQueryString = " ALTER TABLE " & tbName & " "
                SQLQueryString += " ADD stb_s_jin DOUBLE DEFAULT 0 AFTER stb_bjin, "
                SQLQueryString += " ADD stb_s_ib DOUBLE DEFAULT 0 AFTER stb_bib, "
                SQLQueryString += " ADD stb_s_diet DOUBLE DEFAULT 0 AFTER stb_bdiet, "
                SQLQueryString += " ADD stb_s_toyak1 DOUBLE DEFAULT 0 AFTER stb_btoyak1, "
                SQLQueryString += " ADD stb_s_toyak2 DOUBLE DEFAULT 0 AFTER stb_btoyak2, "
                SQLQueryString += " ADD stb_s_jusa1 DOUBLE DEFAULT 0 AFTER stb_bjusa1, "
                SQLQueryString += " ADD stb_s_jusa2 DOUBLE DEFAULT 0 AFTER stb_bjusa2, "
                SQLQueryString += " ADD stb_s_machi DOUBLE DEFAULT 0 AFTER stb_bmachi, "
                SQLQueryString += " ADD stb_s_susul DOUBLE DEFAULT 0 AFTER stb_bsusul, "
                SQLQueryString += " ADD stb_s_lab DOUBLE DEFAULT 0 AFTER stb_blab, "
                SQLQueryString += " ADD stb_s_xray DOUBLE DEFAULT 0 AFTER stb_bxray, "
                SQLQueryString += " ADD stb_s_xraychiryo DOUBLE DEFAULT 0 AFTER stb_bxraychiryo, "
                SQLQueryString += " ADD stb_s_jaeryo DOUBLE DEFAULT 0 AFTER stb_bjaeryo, "
                SQLQueryString += " ADD stb_s_ihak DOUBLE DEFAULT 0 AFTER stb_bihak, "
                SQLQueryString += " ADD stb_s_jong DOUBLE DEFAULT 0 AFTER stb_bjong, "
                SQLQueryString += " ADD stb_s_blood DOUBLE DEFAULT 0 AFTER stb_bblood, "
                SQLQueryString += " ADD stb_s_ct DOUBLE DEFAULT 0 AFTER stb_bct, "
                SQLQueryString += " ADD stb_s_mri DOUBLE DEFAULT 0 AFTER stb_bmri, "
                SQLQueryString += " ADD stb_s_pet DOUBLE DEFAULT 0 AFTER stb_bpet, "
                SQLQueryString += " ADD stb_s_sono DOUBLE DEFAULT 0 AFTER stb_bsono, "
                SQLQueryString += " ADD stb_s_bo DOUBLE DEFAULT 0 AFTER stb_bbo, "
                SQLQueryString += " ADD stb_s_kita DOUBLE DEFAULT 0 AFTER stb_bkita, "
                SQLQueryString += " ADD stb_s_hansisul DOUBLE DEFAULT 0 AFTER stb_bhansisul, "
                SQLQueryString += " ADD stb_s_hanmulri DOUBLE DEFAULT 0 AFTER stb_bhanmulri, "
                SQLQueryString += " ADD stb_s_hanchupyak DOUBLE DEFAULT 0 AFTER stb_bhanchupyak, "
                SQLQueryString += " ADD stb_s_ldrg DOUBLE DEFAULT 0 AFTER stb_bldrg, "
                SQLQueryString += " ADD stb_s_np DOUBLE DEFAULT 0 AFTER stb_bnp, "
                SQLQueryString += " ADD stb_s_drg DOUBLE DEFAULT 0 AFTER stb_bdrg, "
                SQLQueryString += " ADD stb_s_ldrgchong DOUBLE DEFAULT 0 AFTER stb_bldrgchong, "
                SQLQueryString += " ADD stb_s_chong DOUBLE DEFAULT 0 AFTER stb_bchong, "
                ' stb_gbelow anchors on stb_s_hanchupyak, which is added earlier in this same
                ' statement. Moving this clause above that one would make MySQL reject the ALTER
                ' for an unknown column.
                SQLQueryString += " ADD stb_gbelow DOUBLE DEFAULT 0 AFTER stb_s_hanchupyak, "
                SQLQueryString += " ADD stb_gbelowchung DOUBLE DEFAULT 0 AFTER stb_gbelow, "
                SQLQueryString += " ADD stb_gbelowall DOUBLE DEFAULT 0 AFTER stb_gbelowchung, "
                SQLQueryString += " ADD stb_bbelow DOUBLE DEFAULT 0 AFTER stb_gbelowall, "
                SQLQueryString += " ADD stb_s_below DOUBLE DEFAULT 0 AFTER stb_bbelow, "
                ' stb_gwdrg likewise anchors on stb_s_ldrgchong from the clauses above. This
                ' places the wdrg group between ldrgChong and drg, as in the CREATE layout.
                SQLQueryString += " ADD stb_gwdrg DOUBLE DEFAULT 0 AFTER stb_s_ldrgchong, "
                SQLQueryString += " ADD stb_gwdrgchung DOUBLE DEFAULT 0 AFTER stb_gwdrg, "
                SQLQueryString += " ADD stb_gwdrgall DOUBLE DEFAULT 0 AFTER stb_gwdrgchung, "
                SQLQueryString += " ADD stb_bwdrg DOUBLE DEFAULT 0 AFTER stb_gwdrgall, "
                SQLQueryString += " ADD stb_s_wdrg DOUBLE DEFAULT 0 AFTER stb_bwdrg, "
                ' The chain goes s_jin, then the gib1 group through stb_s_ib1, then the gib2 group
                ' through stb_s_ib2. That yields jin, ib1, ib2, ib, the same order as a freshly
                ' created table.
                SQLQueryString += " ADD stb_gib1 DOUBLE DEFAULT 0 AFTER stb_s_jin, "
                SQLQueryString += " ADD stb_gib1chung DOUBLE DEFAULT 0 AFTER stb_gib1, "
                SQLQueryString += " ADD stb_gib1all DOUBLE DEFAULT 0 AFTER stb_gib1chung, "
                SQLQueryString += " ADD stb_bib1 DOUBLE DEFAULT 0 AFTER stb_gib1all, "
                SQLQueryString += " ADD stb_s_ib1 DOUBLE DEFAULT 0 AFTER stb_bib1, "
                SQLQueryString += " ADD stb_gib2 DOUBLE DEFAULT 0 AFTER stb_s_ib1, "
                SQLQueryString += " ADD stb_gib2chung DOUBLE DEFAULT 0 AFTER stb_gib2, "
                SQLQueryString += " ADD stb_gib2all DOUBLE DEFAULT 0 AFTER stb_gib2chung, "
                SQLQueryString += " ADD stb_bib2 DOUBLE DEFAULT 0 AFTER stb_gib2all, "
                SQLQueryString += " ADD stb_s_ib2 DOUBLE DEFAULT 0 AFTER stb_bib2 "
                Call DB_EXECUTE(myCon, SQLQueryString, DbName)
            End If
            ' This check must run after the large upgrade above: on older tables stb_s_bo, which
            ' anchors the new group, exists only once that ALTER has run.
            If Not Me.FieldExist(DbName, tbName, "stb_g_cert") Then
                'gbo 다음에 인증서 추가
                SQLQueryString = " ALTER TABLE " & tbName & " "
                ' Each of the five columns anchors on the one before it, starting from stb_s_bo,
                ' so the group lands between the bo and kita groups as in the CREATE layout.
                SQLQueryString += " ADD stb_g_cert DOUBLE DEFAULT 0 AFTER stb_s_bo, "
                SQLQueryString += " ADD stb_g_certchung DOUBLE DEFAULT 0 AFTER stb_g_cert, "
                SQLQueryString += " ADD stb_g_certall DOUBLE DEFAULT 0 AFTER stb_g_certchung, "
                SQLQueryString += " ADD stb_b_cert DOUBLE DEFAULT 0 AFTER stb_g_certall, "
                SQLQueryString += " ADD stb_s_cert DOUBLE DEFAULT 0 AFTER stb_b_cert "
                Call DB_EXECUTE(myCon, SQLQueryString, DbName)
            End If

        End If
    End Sub
End Class
