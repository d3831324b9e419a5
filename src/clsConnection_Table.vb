' Creates or upgrades six MySQL tables. Each create method first looks up the database and table
' pair in the cached Me._dataTable. If no row matches, it builds and runs a CREATE TABLE, and some
' methods then seed the new table from existing data. If a row matches, some methods add missing
' columns with ALTER TABLE, and the rest return. Every method does nothing when _dataTable is
' Nothing. Statements run through DB_EXECUTE and DB_SELECT on the caller's open connection. CREATE
' statements are also handed to _dbEngineService.AppendEngineQuery, in some methods only when
' WSREC.DBEtc is "4".
Imports pelnodexVarSetup.clsVarSetup
Imports MySql.Data.MySqlClient


Partial Public Class clsConnection

    ''' <summary>
    ''' Creates the per-line code list table, keyed by (dcl_dlauto, dcl_seq) so one dlauto value can
    ''' own many numbered lines, or brings an existing table up to the current columns.
    ''' </summary>
    Private Sub detailCodeListCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim SqlText As String = ""

        ' The cached table is the only source used to decide whether the table exists; the live
        ' database is not queried here.
        Dim tmpDT As DataTable = Me._dataTable

        ' With no cached list there is no way to tell create from upgrade, so neither is
        ' attempted.
        If tmpDT Is Nothing Then Exit Sub

        ' Zero matching rows means the table is not listed for this database, so it is created.
        ' Any match sends the method to the upgrade branch instead.
        If tmpDT.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
            ' The CREATE text uses the bare table name, while the ALTER statements below qualify
            ' it as DbName.tbName.
            SqlText = " CREATE TABLE " & tbName & " ( "
            SqlText += " dcl_dlauto BIGINT NOT NULL, "
            SqlText += " dcl_seq INTEGER NOT NULL, "
            SqlText += " dcl_yscode VARCHAR(20) NOT NULL, "
            SqlText += " dcl_ycode VARCHAR(9) NOT NULL, "
            SqlText += " dcl_ysmyung VARCHAR(200) NOT NULL, "
            SqlText += " dcl_yakgu VARCHAR(1) NOT NULL, "
            SqlText += " dcl_hcode VARCHAR(2) NOT NULL, "
            SqlText += " dcl_mcode VARCHAR(2) NOT NULL, "
            SqlText += " dcl_gasan VARCHAR(1) NOT NULL, "
            SqlText += " dcl_ysgu VARCHAR(1) NOT NULL, "
            SqlText += " dcl_gu VARCHAR(1) NOT NULL, "
            SqlText += " dcl_wecode VARCHAR(2) NOT NULL, "
            SqlText += " dcl_ilto DOUBLE NOT NULL, "
            SqlText += " dcl_haesu INTEGER NOT NULL, "
            SqlText += " dcl_chongto INTEGER NOT NULL, "
            SqlText += " dcl_htoyak DOUBLE NOT NULL, "
            SqlText += " dcl_danga DOUBLE NOT NULL, "
            SqlText += " dcl_kumak DOUBLE NOT NULL, "
            SqlText += " dcl_mdanga DOUBLE NOT NULL, "
            SqlText += " dcl_cdanga DOUBLE NOT NULL, "
            SqlText += " dcl_drugmargin DOUBLE NOT NULL, "
            SqlText += " dcl_addcode VARCHAR(1) NOT NULL DEFAULT '0', "
            SqlText += " dcl_bonkumak DOUBLE NOT NULL, "
            SqlText += " dcl_chungkumak DOUBLE NOT NULL, "
            SqlText += " dcl_allkumak DOUBLE NOT NULL, "
            SqlText += " dcl_selectkumak DOUBLE NOT NULL, "
            SqlText += " dcl_bigupkumak DOUBLE NOT NULL, "
            SqlText += " dcl_fymd VARCHAR(8) NOT NULL, "
            SqlText += " dcl_lymd VARCHAR(8) NOT NULL, "
            SqlText += " dcl_dpgubun VARCHAR(2) NOT NULL, "
            SqlText += " dcl_dpcode VARCHAR(5) NOT NULL, "
            SqlText += " dcl_dpyoyangkiho VARCHAR(8) NOT NULL, "
            SqlText += " dcl_ohcode VARCHAR(2) NOT NULL, "
            SqlText += " dcl_omcode VARCHAR(2) NOT NULL, "
            SqlText += " dcl_saup VARCHAR(2) NOT NULL, "
            SqlText += " dcl_hanbang VARCHAR(1) NOT NULL, "
            ' The composite key matches the key the upgrade branch rebuilds, so created and
            ' upgraded tables end up keyed the same way.
            SqlText += " PRIMARY KEY ( dcl_dlauto, dcl_seq ), "
            ' The index leads with dcl_hcode and dcl_mcode, so it serves lookups that filter on
            ' those two columns first.
            SqlText += " INDEX dclIndex ( dcl_hcode, dcl_mcode, dcl_yscode, dcl_ysmyung ) ) "

            ' Only when DBEtc is "4" is the CREATE text also passed to AppendEngineQuery; the
            ' table is created through DB_EXECUTE either way.
            If WSREC.DBEtc = "4" Then
                _dbEngineService.AppendEngineQuery(SqlText)
            End If

            DB_EXECUTE(myCon, SqlText, DbName)
        Else
            ' A missing dcl_dlauto marks the older layout, in which the same column was named
            ' dcl_snbauto.
            If FieldExist(DbName, tbName, "dcl_dlauto") = False Then
                ' One statement drops the old key, renames dcl_snbauto to dcl_dlauto as BIGINT NOT
                ' NULL and re-adds the key. The key must be dropped before the column it covers is
                ' changed.
                SqlText = " ALTER TABLE " & DbName & "." & tbName & " "
                SqlText += " DROP PRIMARY KEY, "
                SqlText += " CHANGE dcl_snbauto dcl_dlauto BIGINT NOT NULL, "
                SqlText += " ADD PRIMARY KEY ( dcl_dlauto, dcl_seq ) "

                DB_EXECUTE(myCon, SqlText, DbName)
            End If

            ' Only dcl_fymd is checked, but all nine columns from dcl_fymd through dcl_hanbang are
            ' added together. A table with dcl_fymd present is taken to have the whole group.
            If FieldExist(DbName, tbName, "dcl_fymd") = False Then
                SqlText = " ALTER TABLE " & DbName & "." & tbName & " "
                SqlText += " ADD dcl_fymd VARCHAR(8) NOT NULL, "
                SqlText += " ADD dcl_lymd VARCHAR(8) NOT NULL, "
                SqlText += " ADD dcl_dpgubun VARCHAR(2) NOT NULL, "
                SqlText += " ADD dcl_dpcode VARCHAR(5) NOT NULL, "
                SqlText += " ADD dcl_dpyoyangkiho VARCHAR(8) NOT NULL, "
                SqlText += " ADD dcl_ohcode VARCHAR(2) NOT NULL, "
                SqlText += " ADD dcl_omcode VARCHAR(2) NOT NULL, "
                SqlText += " ADD dcl_saup VARCHAR(2) NOT NULL, "
                SqlText += " ADD dcl_hanbang VARCHAR(1) NOT NULL "

                DB_EXECUTE(myCon, SqlText, DbName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates the per-record amount table. Its key is dil_dlauto alone, so each dlauto value has
    ''' at most one row, unlike the code and disease lists, which allow many numbered lines.
    ''' </summary>
    Private Sub detailItemListCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim SqlText As String = ""

        Dim tmpDT As DataTable = Me._dataTable

        If tmpDT Is Nothing Then Exit Sub

        ' Same existence test as the code list: no matching cached row leads to CREATE, a match
        ' leads to the key-column upgrade.
        If tmpDT.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
            SqlText = " CREATE TABLE " & tbName & " ( "
            ' Most categories below repeat one five-column pattern: g, g…chung, g…all, b and s_…,
            ' each DOUBLE DEFAULT 0. None of the amount columns is NOT NULL, so an insert may omit
            ' any of them and get 0.
            SqlText += " dil_dlauto BIGINT NOT NULL, "
            SqlText += " dil_gjin DOUBLE DEFAULT 0, "
            SqlText += " dil_gjinchung DOUBLE DEFAULT 0, "
            SqlText += " dil_gjinall DOUBLE DEFAULT 0, "
            SqlText += " dil_bjin DOUBLE DEFAULT 0, "
            SqlText += " dil_s_jin DOUBLE DEFAULT 0, "
            SqlText += " dil_gib1 DOUBLE DEFAULT 0, "
            SqlText += " dil_gib1chung DOUBLE DEFAULT 0, "
            SqlText += " dil_gib1all DOUBLE DEFAULT 0, "
            SqlText += " dil_bib1 DOUBLE DEFAULT 0, "
            SqlText += " dil_s_ib1 DOUBLE DEFAULT 0, "
            SqlText += " dil_gib2 DOUBLE DEFAULT 0, "
            SqlText += " dil_gib2chung DOUBLE DEFAULT 0, "
            SqlText += " dil_gib2all DOUBLE DEFAULT 0, "
            SqlText += " dil_bib2 DOUBLE DEFAULT 0, "
            SqlText += " dil_s_ib2 DOUBLE DEFAULT 0, "
            SqlText += " dil_gib DOUBLE DEFAULT 0, "
            SqlText += " dil_gibchung DOUBLE DEFAULT 0, "
            SqlText += " dil_giball DOUBLE DEFAULT 0, "
            SqlText += " dil_bib DOUBLE DEFAULT 0, "
            SqlText += " dil_s_ib DOUBLE DEFAULT 0, "
            SqlText += " dil_gdiet DOUBLE DEFAULT 0, "
            SqlText += " dil_gdietchung DOUBLE DEFAULT 0, "
            SqlText += " dil_gdietall DOUBLE DEFAULT 0, "
            SqlText += " dil_bdiet DOUBLE DEFAULT 0, "
            SqlText += " dil_s_diet DOUBLE DEFAULT 0, "
            SqlText += " dil_gtoyak1 DOUBLE DEFAULT 0, "
            SqlText += " dil_gtoyak1chung DOUBLE DEFAULT 0, "
            SqlText += " dil_gtoyak1all DOUBLE DEFAULT 0, "
            SqlText += " dil_btoyak1 DOUBLE DEFAULT 0, "
            SqlText += " dil_s_toyak1 DOUBLE DEFAULT 0, "
            SqlText += " dil_gtoyak2 DOUBLE DEFAULT 0, "
            SqlText += " dil_gtoyak2chung DOUBLE DEFAULT 0, "
            SqlText += " dil_gtoyak2all DOUBLE DEFAULT 0, "
            SqlText += " dil_btoyak2 DOUBLE DEFAULT 0, "
            SqlText += " dil_s_toyak2 DOUBLE DEFAULT 0, "
            SqlText += " dil_gjusa1 DOUBLE DEFAULT 0, "
            SqlText += " dil_gjusa1chung DOUBLE DEFAULT 0, "
            SqlText += " dil_gjusa1all DOUBLE DEFAULT 0, "
            SqlText += " dil_bjusa1 DOUBLE DEFAULT 0, "
            SqlText += " dil_s_jusa1 DOUBLE DEFAULT 0, "
            SqlText += " dil_gjusa2 DOUBLE DEFAULT 0, "
            SqlText += " dil_gjusa2chung DOUBLE DEFAULT 0, "
            SqlText += " dil_gjusa2all DOUBLE DEFAULT 0, "
            SqlText += " dil_bjusa2 DOUBLE DEFAULT 0, "
            SqlText += " dil_s_jusa2 DOUBLE DEFAULT 0, "
            SqlText += " dil_gmachi DOUBLE DEFAULT 0, "
            SqlText += " dil_gmachichung DOUBLE DEFAULT 0, "
            SqlText += " dil_gmachiall DOUBLE DEFAULT 0, "
            SqlText += " dil_bmachi DOUBLE DEFAULT 0, "
            SqlText += " dil_s_machi DOUBLE DEFAULT 0, "
            SqlText += " dil_gsusul DOUBLE DEFAULT 0, "
            SqlText += " dil_gsusulchung DOUBLE DEFAULT 0, "
            SqlText += " dil_gsusulall DOUBLE DEFAULT 0, "
            SqlText += " dil_bsusul DOUBLE DEFAULT 0, "
            SqlText += " dil_s_susul DOUBLE DEFAULT 0, "
            SqlText += " dil_glab DOUBLE DEFAULT 0, "
            SqlText += " dil_glabchung DOUBLE DEFAULT 0, "
            SqlText += " dil_glaball DOUBLE DEFAULT 0, "
            SqlText += " dil_blab DOUBLE DEFAULT 0, "
            SqlText += " dil_s_lab DOUBLE DEFAULT 0, "
            SqlText += " dil_gxray DOUBLE DEFAULT 0, "
            SqlText += " dil_gxraychung DOUBLE DEFAULT 0, "
            SqlText += " dil_gxrayall DOUBLE DEFAULT 0, "
            SqlText += " dil_bxray DOUBLE DEFAULT 0, "
            SqlText += " dil_s_xray DOUBLE DEFAULT 0, "
            SqlText += " dil_gxraychiryo DOUBLE DEFAULT 0, "
            SqlText += " dil_gxraychiryochung DOUBLE DEFAULT 0, "
            SqlText += " dil_gxraychiryoall DOUBLE DEFAULT 0, "
            SqlText += " dil_bxraychiryo DOUBLE DEFAULT 0, "
            SqlText += " dil_s_xraychiryo DOUBLE DEFAULT 0, "
            SqlText += " dil_gjaeryo DOUBLE DEFAULT 0, "
            SqlText += " dil_gjaeryochung DOUBLE DEFAULT 0, "
            SqlText += " dil_gjaeryoall DOUBLE DEFAULT 0, "
            SqlText += " dil_bjaeryo DOUBLE DEFAULT 0, "
            SqlText += " dil_s_jaeryo DOUBLE DEFAULT 0, "
            SqlText += " dil_gihak DOUBLE DEFAULT 0, "
            SqlText += " dil_gihakchung DOUBLE DEFAULT 0, "
            SqlText += " dil_gihakall DOUBLE DEFAULT 0, "
            SqlText += " dil_bihak DOUBLE DEFAULT 0, "
            SqlText += " dil_s_ihak DOUBLE DEFAULT 0, "
            SqlText += " dil_gjong DOUBLE DEFAULT 0, "
            SqlText += " dil_gjongchung DOUBLE DEFAULT 0, "
            SqlText += " dil_gjongall DOUBLE DEFAULT 0, "
            SqlText += " dil_bjong DOUBLE DEFAULT 0, "
            SqlText += " dil_s_jong DOUBLE DEFAULT 0, "
            SqlText += " dil_gblood DOUBLE DEFAULT 0, "
            SqlText += " dil_gbloodchung DOUBLE DEFAULT 0, "
            SqlText += " dil_gbloodall DOUBLE DEFAULT 0, "
            SqlText += " dil_bblood DOUBLE DEFAULT 0, "
            SqlText += " dil_s_blood DOUBLE DEFAULT 0, "
            SqlText += " dil_gct DOUBLE DEFAULT 0, "
            SqlText += " dil_gctchung DOUBLE DEFAULT 0, "
            SqlText += " dil_gctall DOUBLE DEFAULT 0, "
            SqlText += " dil_bct DOUBLE DEFAULT 0, "
            SqlText += " dil_s_ct DOUBLE DEFAULT 0, "
            SqlText += " dil_gmri DOUBLE DEFAULT 0, "
            SqlText += " dil_gmrichung DOUBLE DEFAULT 0, "
            SqlText += " dil_gmriall DOUBLE DEFAULT 0, "
            SqlText += " dil_bmri DOUBLE DEFAULT 0, "
            SqlText += " dil_s_mri DOUBLE DEFAULT 0, "
            SqlText += " dil_gpet DOUBLE DEFAULT 0, "
            SqlText += " dil_gpetchung DOUBLE DEFAULT 0, "
            SqlText += " dil_gpetall DOUBLE DEFAULT 0, "
            SqlText += " dil_bpet DOUBLE DEFAULT 0, "
            SqlText += " dil_s_pet DOUBLE DEFAULT 0, "
            SqlText += " dil_gsono DOUBLE DEFAULT 0, "
            SqlText += " dil_gsonochung DOUBLE DEFAULT 0, "
            SqlText += " dil_gsonoall DOUBLE DEFAULT 0, "
            SqlText += " dil_bsono DOUBLE DEFAULT 0, "
            SqlText += " dil_s_sono DOUBLE DEFAULT 0, "
            SqlText += " dil_gbo DOUBLE DEFAULT 0, "
            SqlText += " dil_gbochung DOUBLE DEFAULT 0, "
            SqlText += " dil_gboall DOUBLE DEFAULT 0, "
            SqlText += " dil_bbo DOUBLE DEFAULT 0, "
            SqlText += " dil_s_bo DOUBLE DEFAULT 0, "
            SqlText += " dil_gkita DOUBLE DEFAULT 0, "
            SqlText += " dil_gkitachung DOUBLE DEFAULT 0, "
            SqlText += " dil_gkitaall DOUBLE DEFAULT 0, "
            SqlText += " dil_bkita DOUBLE DEFAULT 0, "
            SqlText += " dil_s_kita DOUBLE DEFAULT 0, "
            SqlText += " dil_gldrg DOUBLE DEFAULT 0, "
            SqlText += " dil_gldrgchung DOUBLE DEFAULT 0, "
            SqlText += " dil_gldrgall DOUBLE DEFAULT 0, "
            SqlText += " dil_bldrg DOUBLE DEFAULT 0, "
            SqlText += " dil_s_ldrg DOUBLE DEFAULT 0, "
            SqlText += " dil_ghansisul DOUBLE DEFAULT 0, "
            SqlText += " dil_ghansisulchung DOUBLE DEFAULT 0, "
            SqlText += " dil_ghansisulall DOUBLE DEFAULT 0, "
            SqlText += " dil_bhansisul DOUBLE DEFAULT 0, "
            SqlText += " dil_s_hansisul DOUBLE DEFAULT 0, "
            SqlText += " dil_ghanmulri DOUBLE DEFAULT 0, "
            SqlText += " dil_ghanmulrichung DOUBLE DEFAULT 0, "
            SqlText += " dil_ghanmulriall DOUBLE DEFAULT 0, "
            SqlText += " dil_bhanmulri DOUBLE DEFAULT 0, "
            SqlText += " dil_s_hanmulri DOUBLE DEFAULT 0, "
            SqlText += " dil_ghanchupyak DOUBLE DEFAULT 0, "
            SqlText += " dil_ghanchupyakchung DOUBLE DEFAULT 0, "
            SqlText += " dil_ghanchupyakall DOUBLE DEFAULT 0, "
            SqlText += " dil_bhanchupyak DOUBLE DEFAULT 0, "
            SqlText += " dil_s_hanchupyak DOUBLE DEFAULT 0, "
            SqlText += " dil_gbelow DOUBLE DEFAULT 0, "
            SqlText += " dil_gbelowchung DOUBLE DEFAULT 0, "
            SqlText += " dil_gbelowall DOUBLE DEFAULT 0, "
            SqlText += " dil_bbelow DOUBLE DEFAULT 0, "
            SqlText += " dil_s_below DOUBLE DEFAULT 0, "
            SqlText += " dil_gnp DOUBLE DEFAULT 0, "
            SqlText += " dil_gnpchung DOUBLE DEFAULT 0, "
            SqlText += " dil_gnpall DOUBLE DEFAULT 0, "
            SqlText += " dil_bnp DOUBLE DEFAULT 0, "
            SqlText += " dil_s_np DOUBLE DEFAULT 0, "
            SqlText += " dil_gldrgChong DOUBLE DEFAULT 0, "
            SqlText += " dil_gldrgChongchung DOUBLE DEFAULT 0, "
            SqlText += " dil_gldrgChongall DOUBLE DEFAULT 0, "
            SqlText += " dil_bldrgChong DOUBLE DEFAULT 0, "
            SqlText += " dil_s_ldrgchong DOUBLE DEFAULT 0, "
            SqlText += " dil_gwdrg DOUBLE DEFAULT 0, "
            SqlText += " dil_gwdrgchung DOUBLE DEFAULT 0, "
            SqlText += " dil_gwdrgall DOUBLE DEFAULT 0, "
            SqlText += " dil_bwdrg DOUBLE DEFAULT 0, "
            SqlText += " dil_s_wdrg DOUBLE DEFAULT 0, "
            SqlText += " dil_gdrg DOUBLE DEFAULT 0, "
            SqlText += " dil_gdrgchung DOUBLE DEFAULT 0, "
            SqlText += " dil_gdrgall DOUBLE DEFAULT 0, "
            SqlText += " dil_bdrg DOUBLE DEFAULT 0, "
            SqlText += " dil_s_drg DOUBLE DEFAULT 0, "
            SqlText += " dil_gchong DOUBLE DEFAULT 0, "
            SqlText += " dil_gchongchung DOUBLE DEFAULT 0, "
            SqlText += " dil_gchongall DOUBLE DEFAULT 0, "
            SqlText += " dil_bchong DOUBLE DEFAULT 0, "
            SqlText += " dil_s_chong DOUBLE DEFAULT 0, "
            ' After the category groups come the totals and counters. dil_bonindex defaults to the
            ' string '0' and dil_ilsu to integer 0.
            SqlText += " dil_bonindex VARCHAR(2) DEFAULT '0', "
            SqlText += " dil_ilsu INTEGER DEFAULT 0, "
            SqlText += " dil_schong DOUBLE DEFAULT 0, "
            SqlText += " dil_chongkumak DOUBLE DEFAULT 0, "
            SqlText += " dil_bonkumak DOUBLE DEFAULT 0, "
            SqlText += " dil_chungkumak DOUBLE DEFAULT 0, "
            SqlText += " dil_bigupkumak DOUBLE DEFAULT 0, "
            SqlText += " dil_jangkumak DOUBLE DEFAULT 0, "
            SqlText += " dil_jiwonkumak DOUBLE DEFAULT 0, "
            SqlText += " dil_allkumak DOUBLE DEFAULT 0, "
            SqlText += " dil_allchongkumak DOUBLE DEFAULT 0, "
            SqlText += " dil_achongkumak DOUBLE DEFAULT 0, "
            SqlText += " dil_bchongkumak DOUBLE DEFAULT 0, "
            SqlText += " dil_bchungkumak DOUBLE DEFAULT 0, "
            SqlText += " dil_pregkumak DOUBLE DEFAULT 0, "
            SqlText += " dil_pregbigup DOUBLE DEFAULT 0, "
            SqlText += " dil_daebulkumak DOUBLE DEFAULT 0, "
            SqlText += " dil_sangkumak DOUBLE DEFAULT 0, "
            SqlText += " dil_drugmargin DOUBLE DEFAULT 0, "
            SqlText += " dil_bbonkumak DOUBLE DEFAULT 0, "
            SqlText += " dil_pchongkumak DOUBLE DEFAULT 0, "
            SqlText += " dil_pchungkumak DOUBLE DEFAULT 0, "
            SqlText += " dil_pbonkumak DOUBLE DEFAULT 0, "
            SqlText += " dil_pbchungkumak DOUBLE DEFAULT 0, "
            SqlText += " PRIMARY KEY ( dil_dlauto ))  "

            ' As with the code list, AppendEngineQuery is called only when DBEtc is "4".
            If WSREC.DBEtc = "4" Then
                _dbEngineService.AppendEngineQuery(SqlText)
            End If

            DB_EXECUTE(myCon, SqlText, DbName)
        Else
            ' Same rename as the code list: dil_snbauto becomes dil_dlauto. The single-column key
            ' is dropped first and re-added on the renamed column.
            If FieldExist(DbName, tbName, "dil_dlauto") = False Then
                SqlText = " ALTER TABLE " & DbName & "." & tbName & " "
                SqlText += " DROP PRIMARY KEY, "
                SqlText += " CHANGE dil_snbauto dil_dlauto BIGINT NOT NULL, "
                SqlText += " ADD PRIMARY KEY ( dil_dlauto ) "

                DB_EXECUTE(myCon, SqlText, DbName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates the disease list, keyed by (ddl_dlauto, ddl_seq) with a secondary index on
    ''' ddl_skcode. An existing table is left unchanged.
    ''' </summary>
    Private Sub detailDiseaseListCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim SqlText As String = ""

        Dim tmpDT As DataTable = Me._dataTable

        If tmpDT Is Nothing Then Exit Sub

        If tmpDT.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
            SqlText = " CREATE TABLE " & tbName & "("
            SqlText += " ddl_dlauto BIGINT NOT NULL,"
            SqlText += " ddl_seq INTEGER NOT NULL,"
            SqlText += " ddl_skcode VARCHAR(20) NOT NULL,"
            SqlText += " ddl_skmyung VARCHAR(255) NOT NULL,"
            SqlText += " ddl_part VARCHAR(1) NOT NULL,"
            SqlText += " ddl_kwamok VARCHAR(2) NOT NULL,"
            SqlText += " ddl_symd VARCHAR(8) NOT NULL,"
            SqlText += " ddl_result VARCHAR(1) NOT NULL,"
            SqlText += " ddl_sanghae VARCHAR(1) NOT NULL,"
            SqlText += " ddl_specialcode VARCHAR(4) NOT NULL,"
            SqlText += " ddl_dockind VARCHAR(1) NOT NULL,"
            SqlText += " ddl_docmeonheo VARCHAR(10) NOT NULL,"
            SqlText += " PRIMARY KEY ( ddl_dlauto, ddl_seq ), "
            SqlText += " INDEX ddlindex01( ddl_skcode ) ) "

            ' This call to AppendEngineQuery is unconditional, unlike the DBEtc check in the two
            ' methods above.
            _dbEngineService.AppendEngineQuery(SqlText)

            DB_EXECUTE(myCon, SqlText, DbName)

        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Creates the patient state table and, only at creation time, seeds it from it_etc21 in the it
    ''' table. An existing table is neither altered nor reseeded.
    ''' </summary>
    Private Sub PatientStateCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim SqlText As String = ""

        Dim tmpDT As DataTable = Me._dataTable

        If tmpDT Is Nothing Then Exit Sub

        If tmpDT.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
            SqlText = " CREATE TABLE `" & tbName & "` ("
            SqlText += " `ps_chart` varchar(8) NOT NULL,"
            SqlText += " `ps_ibymd` varchar(8) NOT NULL,"
            SqlText += " `ps_ymd` varchar(8) NOT NULL,"
            SqlText += " `ps_value` varchar(10) NOT NULL,"
            ' The key (ps_chart, ps_ibymd, ps_ymd) permits one value per chart, admission date and
            ' day.
            SqlText += " PRIMARY KEY (`ps_chart`,`ps_ibymd`,`ps_ymd`))"

            _dbEngineService.AppendEngineQuery(SqlText)

            DB_EXECUTE(myCon, SqlText, DbName)

            ' The seed targets the fixed name patientstate rather than tbName. REPLACE INTO
            ' overwrites any row that already has the same three-part key instead of failing.
            SqlText = " REPLACE INTO patientstate "
            SqlText += " (ps_chart, ps_ibymd, ps_ymd, ps_value) "
            ' Commas are stripped from it_etc21. For example, '1,2,0,0,0,3' is stored as '120003'
            ' with ps_ymd set to the constant '19950101'. The result must fit ps_value's ten
            ' characters.
            SqlText += " SELECT it_chart, it_ibymd, '19950101', REPLACE(it_etc21, ',', '') value FROM it "
            ' Rows whose it_etc21 is NULL, empty or exactly '0,0,0,0,0,0' are skipped, so only
            ' patients with a non-default value are seeded.
            SqlText += " WHERE IFNULL(it_etc21, '') <> '' "
            SqlText += " AND it_etc21 <> '0,0,0,0,0,0'; "

            DB_EXECUTE(myCon, SqlText, DbName)
        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Creates the guardian table and fills it, first from snbaseinfo when Setup199 starts with
    ''' "Y", then from it for charts still missing. An existing table instead gets bo_juso and
    ''' bo_post added if absent.
    ''' </summary>
    Private Sub bohojaListCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        ' All working state passes through the writer: connection, table name, current SQL text,
        ' the current row's chart, names and phones, and the accumulated Rows.
        Dim writer As ContactRowWriter = Nothing
        writer = New ContactRowWriter(writer)
        writer.Owner = Me
        writer.Connection3 = myCon
        writer.TableName = tbName
        writer.Sql = ""
        Dim tmpDT As DataTable = Me._dataTable

        If tmpDT Is Nothing Then Exit Sub

        ' The lookup uses writer.TableName, which was just set from tbName, so the test matches
        ' the other methods.
        If tmpDT.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{writer.TableName}'").Length = 0 Then
            writer.Sql = " CREATE TABLE `" & writer.TableName & "` ("
            ' bo_auto is the auto-increment key and bo_chart is only indexed, so one chart can
            ' have several guardian rows.
            writer.Sql += " bo_auto INT NOT NULL AUTO_INCREMENT, "
            writer.Sql += " bo_chart VARCHAR(8) NOT NULL, "
            writer.Sql += " bo_seq Int NOT NULL, "
            writer.Sql += " bo_name VARCHAR(50) NOT NULL, "
            writer.Sql += " bo_tel VARCHAR(20) NOT NULL, "
            writer.Sql += " bo_juso TEXT NOT NULL, "
            writer.Sql += " bo_post VARCHAR(5) NOT NULL, "
            writer.Sql += " bo_kwange VARCHAR(20) Not NULL, "
            writer.Sql += " bo_sms VARCHAR(1) NOT NULL DEFAULT '0', "
            writer.Sql += " bo_etc1 VARCHAR(50) NOT NULL, "
            writer.Sql += " bo_etc2 VARCHAR(50) NOT NULL, "
            writer.Sql += " bo_etc3 VARCHAR(50) NOT NULL, "
            writer.Sql += " bo_etc4 VARCHAR(50) NOT NULL, "
            writer.Sql += " bo_etc5 VARCHAR(50) NOT NULL, "
            writer.Sql += " PRIMARY KEY (bo_auto), "
            writer.Sql += " Index boindex01(bo_chart)) "

            _dbEngineService.AppendEngineQuery(writer.Sql)

            DB_EXECUTE(writer.Connection3, writer.Sql, DbName)

            ' The per-row fields and Rows are cleared before either copy pass so that no earlier
            ' values carry into it.
            writer.ChartNo = ""
            writer.Name1 = ""
            writer.Tel1 = ""
            writer.Name2 = ""
            writer.Tel2 = ""
            writer.PreviousChartNo = ""
            writer.Rows = New List(Of String)

            '기본정보에서 보호자 정보를 먼저 등록
            Dim dtTemp As DataTable
            ' Only the first character of Setup199 is checked, so any setting beginning with "Y"
            ' enables the snbaseinfo pass.
            If Left(WSREC.Setup199, 1) = "Y" Then

                ' Any exception in this pass is caught and dropped, so the it pass below still
                ' runs whether or not this one succeeded.
                Try
                    ' A row qualifies if any one of the four guardian fields is non-empty.
                    ' Ordering by chart, then sinfo_ymd descending, keeps each chart's rows
                    ' adjacent with the newest first.
                    writer.Sql = " " & vbCrLf & "SELECT sinfo_chart, sinfo_guardianname, sinfo_guardiantel, sinfo_guardianname2, sinfo_guardiantel2 FROM snbaseinfo " & vbCrLf & "WHERE sinfo_guardianname <> '' or sinfo_guardianname2 <> '' or sinfo_guardiantel <> '' or sinfo_guardiantel2 <> ''" & vbCrLf & "ORDER BY sinfo_chart, sinfo_ymd DESC"

                    dtTemp = DB_SELECT(writer.Connection3, writer.Sql, DbName)

                    If dtTemp.Rows.Count > 0 Then
                        ' ResetState runs once before the loop, FlushChartRows once per source
                        ' row, and SaveRows once after the loop, so all rows from this pass are
                        ' saved together.
                        writer.ResetState()
                        For Each roTemp As DataRow In dtTemp.Rows
                            writer.ChartNo = Trim(roTemp.Item("sinfo_chart") & "")
                            writer.Name1 = Trim(roTemp.Item("sinfo_guardianname") & "")
                            writer.Tel1 = Trim(roTemp.Item("sinfo_guardiantel") & "")
                            writer.Name2 = Trim(roTemp.Item("sinfo_guardianname2") & "")
                            writer.Tel2 = Trim(roTemp.Item("sinfo_guardiantel2") & "")

                            writer.FlushChartRows()
                        Next

                        writer.SaveRows()
                    End If
                    dtTemp.Dispose()
                Catch ex As Exception

                End Try
            End If

            '보호자 정보 갱신
            writer.Sql = " SELECT it_chart, it_guardianname, it_guardiantel, it_guardianname2, it_guardiantel2 FROM it "
            ' Only guardian names are tested here. A row with phones but both names empty is
            ' skipped, unlike the snbaseinfo filter, which also accepts phones.
            writer.Sql += " WHERE (it_guardianname <> '' OR it_guardianname2 <> '') "
            ' The subquery excludes every chart that already has a guardian row, including those
            ' just written by the snbaseinfo pass, so no chart is filled twice.
            writer.Sql += " AND it_chart NOT IN (SELECT bo_chart FROM " & writer.TableName & " GROUP BY bo_chart) "
            ' Rows are grouped by chart, with the latest it_ibymd first within each chart.
            writer.Sql += " ORDER BY it_chart, it_ibymd DESC "

            dtTemp = DB_SELECT(writer.Connection3, writer.Sql, DbName)

            If dtTemp.Rows.Count > 0 Then
                ' Same call order as the first pass: reset, one flush per row, then one save.
                writer.ResetState()
                For Each roTemp As DataRow In dtTemp.Rows
                    writer.ChartNo = Trim(roTemp.Item("it_chart") & "")
                    writer.Name1 = Trim(roTemp.Item("it_guardianname") & "")
                    writer.Tel1 = Trim(roTemp.Item("it_guardiantel") & "")
                    writer.Name2 = Trim(roTemp.Item("it_guardianname2") & "")
                    writer.Tel2 = Trim(roTemp.Item("it_guardiantel2") & "")

                    writer.FlushChartRows()
                Next

                writer.SaveRows()
            End If
            dtTemp.Dispose()
        Else
            '2016.07.07 - Patch No.144 코드 추가
            '수납창에서 보호자 입력시, 필요에 의해 보호자의 주소를 환자의 기본정보에 삽입하는 기능과 관련하여
            '기존에 주소를 저장하지않던 타이밍에 대한 해결책을 제시하였고 이것을 적용했습니다.

            If FieldExist(DbName, writer.TableName, "bo_juso") = False Then
                writer.Sql = " ALTER TABLE " & DbName & "." & writer.TableName & " "
                writer.Sql += " ADD COLUMN bo_juso TEXT NOT NULL AFTER bo_tel "

                DB_EXECUTE(writer.Connection3, writer.Sql, DbName)
            End If

            If FieldExist(DbName, writer.TableName, "bo_post") = False Then
                writer.Sql = "ALTER TABLE " & DbName & "." & writer.TableName & " "
                writer.Sql += " ADD COLUMN bo_post VARCHAR(5) NOT NULL AFTER bo_juso "

                DB_EXECUTE(writer.Connection3, writer.Sql, DbName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates the table that stores spreadsheet column settings. An existing table is left as it
    ''' is.
    ''' </summary>
    Private Sub SpreadColumnSettingCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim SqlText As String = ""

        Dim tmpDT As DataTable = Me._dataTable

        If tmpDT Is Nothing Then Exit Sub

        '2019.01.16 - Patch No. 226 코드 추가 
        '고도화 스프레드의 체크박스 설정을 따로 관리하는 테이블을 생성합니다.
        '기존에 사용중이던 테이블과 별도로 관리합니다.
        If tmpDT.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
            SqlText = " CREATE TABLE `" & tbName & "` ("
            SqlText += " sc_accessibleName VARCHAR(50) Not NULL, "
            SqlText += " sc_key VARCHAR(30) Not NULL, "
            SqlText += " sc_computer VARCHAR(30) Not NULL, "
            SqlText += " sc_sheetname VARCHAR(30) Not NULL, "
            SqlText += " sc_values Text Not NULL, "
            ' The four-column key allows one sc_values text per combination of accessible name,
            ' key, computer and sheet name, so the same sheet can hold different settings per
            ' computer.
            SqlText += " PRIMARY KEY(sc_accessibleName, sc_key, sc_computer, sc_sheetname)) "

            ' As in the disease, patient state and guardian methods, the CREATE text always goes
            ' to AppendEngineQuery before it is executed.
            _dbEngineService.AppendEngineQuery(SqlText)

            DB_EXECUTE(myCon, SqlText, DbName)
        Else
            Exit Sub
        End If
    End Sub
End Class
