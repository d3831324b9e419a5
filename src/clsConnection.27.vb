' Creates or upgrades five MySQL tables, one per column-name prefix (gn, gs, gc, gt, ge), inside a
' named database. Each sub first looks up the database and table name in the class-level
' _dataTable. If no row matches, it runs a full CREATE TABLE IF NOT EXISTS. If a row matches, it
' runs a series of ALTER steps, each guarded by FieldExist or FieldTypeExist, and then returns.
' Every statement goes through DB_EXECUTE on the caller's open connection. _dataTable must be
' loaded before any call, because while it is Nothing each sub returns without touching the
' database.
Imports ConvenientLib                        'convenient namespace
Imports MySql.Data.MySqlClient
Imports pelnodexVarSetup.clsVarSetup

Partial Public Class clsConnection


    ''' <summary>
    ''' Brings the gn table to its current layout: ten key columns, item and amount columns, and the
    ''' later-added price, margin and extra text columns.
    ''' </summary>
    Private Sub GnCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim strSQL As String = ""


        ' With no catalogue loaded, the sub cannot tell a new table from an existing one, so it
        ' does nothing rather than guess.
        If _dataTable Is Nothing Then Return
        ' The names go straight into a DataTable filter expression. For DbName "db1" and tbName
        ' "tblA" the filter reads 데이터베이스 = 'db1' AND 테이블명 = 'tblA'. Zero matches sends control
        ' past the If block to the CREATE statement; one or more matches runs the upgrade steps.
        ' If the table really exists but is missing from _dataTable, the CREATE is a no-op because
        ' of IF NOT EXISTS, and no upgrade step runs.
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
            'array is empty
        Else
            'gn_mdanga
            If Not FieldExist(DbName, tbName, "gn_mdanga") Then

                ' The three price columns are added in one statement, so only gn_mdanga is
                ' checked. A table that has gn_mdanga is assumed to have the other two as well.
                ' Existing rows get 0 in each new column.
                strSQL = " ALTER TABLE " + DbName + "." + tbName + " "
                strSQL &= " ADD gn_mdanga DOUBLE DEFAULT 0, "
                strSQL &= " ADD gn_cdanga DOUBLE DEFAULT 0, "
                strSQL &= " ADD gn_drugmargin DOUBLE DEFAULT 0 "

                DB_EXECUTE(myCon, strSQL, DbName)

            End If

            'gn_section
            If Not FieldExist(DbName, tbName, "gn_section") Then

                ' Dropping the old key, adding the column and adding the new key in one ALTER
                ' means the new key can name gn_section in the same statement that creates it.
                ' Every existing row gets gn_section '0'. Rows that were unique under the old
                ' nine-column key therefore stay unique under the ten-column key, and the ALTER
                ' cannot fail on duplicates.
                strSQL = " ALTER TABLE " + DbName + "." + tbName + " "
                strSQL &= " DROP PRIMARY KEY,"
                ' AFTER gn_week places the column second, matching its position in the CREATE
                ' statement below, so new and upgraded tables have the same column order.
                strSQL &= " ADD gn_section VARCHAR(2) NOT NULL DEFAULT '0' AFTER gn_week, "
                ' This key list must stay identical to the PRIMARY KEY clause of the CREATE
                ' statement, so that upgraded and newly built tables enforce the same uniqueness.
                strSQL &= " ADD PRIMARY KEY ( gn_week, gn_section, gn_saup, gn_weibgu, gn_chart, gn_yuhyung, gn_ackgubun, gn_inymd, gn_gidup, gn_dup ) "

                DB_EXECUTE(myCon, strSQL, DbName)

            End If

            'gn_ackgubun
            If Not FieldTypeExist(DbName, tbName, "gn_ackgubun", "VARCHAR(3)") Then

                ' CHANGE keeps the column name and resets its type to VARCHAR(3) with an
                ' empty-string default. It runs whenever FieldTypeExist does not report that exact
                ' type.
                strSQL = " ALTER TABLE " + tbName + " "
                strSQL &= " CHANGE gn_ackgubun  gn_ackgubun VARCHAR(3) DEFAULT '' "

                DB_EXECUTE(myCon, strSQL, DbName)
            End If

            'gn_yscode
            If Not FieldTypeExist(DbName, tbName, "gn_yscode", "VARCHAR(20)") Then

                ' MODIFY widens gn_yscode to VARCHAR(20) and makes it NOT NULL.
                strSQL = " ALTER TABLE " + tbName + " "
                strSQL &= " MODIFY gn_yscode VARCHAR(20) NOT NULL "

                DB_EXECUTE(myCon, strSQL, DbName)
            End If

            'gn_drgindex
            If Not FieldExist(DbName, tbName, "gn_drgindex") Then

                ' The DRG flag columns and gn_etc9 to gn_etc15 arrive together, keyed on
                ' gn_drgindex alone. Every one is NOT NULL with a default, so existing rows are
                ' filled with '0', 0 or '' and the ALTER succeeds on a non-empty table.
                strSQL = " ALTER TABLE " + DbName + "." + tbName + " "
                strSQL &= " ADD gn_drgindex VARCHAR(1) NOT NULL DEFAULT '0', "
                strSQL &= " ADD gn_drgnotitem VARCHAR(1) NOT NULL DEFAULT '0', "
                strSQL &= " ADD gn_drgper DOUBLE NOT NULL DEFAULT 0, "
                strSQL &= " ADD gn_etc9 VARCHAR(100) NOT NULL DEFAULT '', "
                strSQL &= " ADD gn_etc10 VARCHAR(100) NOT NULL DEFAULT '', "
                strSQL &= " ADD gn_etc11 VARCHAR(100) NOT NULL DEFAULT '', "
                strSQL &= " ADD gn_etc12 VARCHAR(100) NOT NULL DEFAULT '', "
                strSQL &= " ADD gn_etc13 VARCHAR(100) NOT NULL DEFAULT '', "
                strSQL &= " ADD gn_etc14 VARCHAR(100) NOT NULL DEFAULT '', "
                strSQL &= " ADD gn_etc15 VARCHAR(100) NOT NULL DEFAULT '' "

                DB_EXECUTE(myCon, strSQL, DbName)

            End If

            ' Returning here keeps the CREATE statement below from running for a table the
            ' catalogue already lists.
            Exit Sub
        End If
        ' The column list is the full current layout, including every column the upgrade steps
        ' above add. A table built here therefore passes every FieldExist and FieldTypeExist check
        ' on a later call. Any new column has to be added both here and as a new guarded ALTER
        ' step.
        strSQL = "  CREATE TABLE IF NOT EXISTS " + DbName + "." + tbName + " ( "
        strSQL &= " gn_week VARCHAR(1) NOT NULL, "
        strSQL &= " gn_section VARCHAR(2) NOT NULL DEFAULT '0', "
        strSQL &= " gn_saup VARCHAR(2) NOT NULL, "
        strSQL &= " gn_weibgu VARCHAR(1) NOT NULL, "
        strSQL &= " gn_chart VARCHAR(8) NOT NULL, "
        strSQL &= " gn_yuhyung VARCHAR(2) NOT NULL, "
        strSQL &= " gn_ackgubun VARCHAR(3) NOT NULL, "
        strSQL &= " gn_inymd VARCHAR(8) NOT NULL, "
        strSQL &= " gn_gidup INTEGER NOT NULL, "
        strSQL &= " gn_dup INTEGER NOT NULL, "
        strSQL &= " gn_saupkiho VARCHAR(11) DEFAULT '', "
        strSQL &= " gn_yscode VARCHAR(20) DEFAULT '', "
        strSQL &= " gn_myung VARCHAR(100) DEFAULT '', "
        strSQL &= " gn_hcode VARCHAR(2) DEFAULT '', "
        strSQL &= " gn_mcode VARCHAR(2) DEFAULT '', "
        strSQL &= " gn_yakgu VARCHAR(1) DEFAULT '', "
        strSQL &= " gn_kumak1 DOUBLE DEFAULT 0, "
        strSQL &= " gn_kumak2 DOUBLE DEFAULT 0, "
        strSQL &= " gn_ycode VARCHAR(9) DEFAULT '', "
        strSQL &= " gn_gasangu VARCHAR(1) DEFAULT '', "
        strSQL &= " gn_danga DOUBLE DEFAULT 0, "
        strSQL &= " gn_ilto DOUBLE DEFAULT 0, "
        strSQL &= " gn_chongto INTEGER DEFAULT 0, "
        strSQL &= " gn_kumak DOUBLE DEFAULT 0, "
        strSQL &= " gn_ymd VARCHAR(8) DEFAULT '', "
        strSQL &= " gn_wecode VARCHAR(2) DEFAULT '', "
        strSQL &= " gn_toyak DOUBLE DEFAULT 0, "
        strSQL &= " gn_haesu INTEGER DEFAULT 0, "
        strSQL &= " gn_sutakgu VARCHAR(1) DEFAULT '', "
        strSQL &= " gn_gumymd VARCHAR(8) DEFAULT '', "
        strSQL &= " gn_yoyangno VARCHAR(8) DEFAULT '', "
        strSQL &= " gn_yewe VARCHAR(2) DEFAULT '', "
        strSQL &= " gn_whakcode VARCHAR(50) DEFAULT '', "
        strSQL &= " gn_junyong VARCHAR(140) DEFAULT '', "
        strSQL &= " gn_yulaek VARCHAR(1) DEFAULT '', "
        strSQL &= " gn_sutak VARCHAR(2) DEFAULT '', "
        strSQL &= " gn_symd VARCHAR(8) DEFAULT '', "
        strSQL &= " gn_eymd VARCHAR(8) DEFAULT '', "
        strSQL &= " gn_etc1 VARCHAR(255) DEFAULT '', "
        strSQL &= " gn_etc2 VARCHAR(255) DEFAULT '', "
        strSQL &= " gn_etc3 VARCHAR(255) DEFAULT '', "
        strSQL &= " gn_shcode VARCHAR(2) DEFAULT '', "
        strSQL &= " gn_smcode VARCHAR(2) DEFAULT '', "
        strSQL &= " gn_ehcode VARCHAR(2) DEFAULT '', "
        strSQL &= " gn_emcode VARCHAR(2) DEFAULT '', "
        strSQL &= " gn_etc4 VARCHAR(255) DEFAULT '', "
        strSQL &= " gn_etc5 VARCHAR(255) DEFAULT '', "
        strSQL &= " gn_etc6 VARCHAR(255) DEFAULT '', "
        strSQL &= " gn_etc7 VARCHAR(255) DEFAULT '', "
        strSQL &= " gn_etc8 VARCHAR(255) DEFAULT '', "
        strSQL &= " gn_mdanga DOUBLE DEFAULT 0, "
        strSQL &= " gn_cdanga DOUBLE DEFAULT 0, "
        strSQL &= " gn_drugmargin DOUBLE DEFAULT 0, "
        strSQL &= " gn_drgindex VARCHAR(1) NOT NULL DEFAULT '0', "
        strSQL &= " gn_drgnotitem VARCHAR(1) NOT NULL DEFAULT '0', "
        strSQL &= " gn_drgper DOUBLE NOT NULL DEFAULT 0, "
        strSQL &= " gn_etc9 VARCHAR(100) NOT NULL DEFAULT '', "
        strSQL &= " gn_etc10 VARCHAR(100) NOT NULL DEFAULT '', "
        strSQL &= " gn_etc11 VARCHAR(100) NOT NULL DEFAULT '', "
        strSQL &= " gn_etc12 VARCHAR(100) NOT NULL DEFAULT '', "
        strSQL &= " gn_etc13 VARCHAR(100) NOT NULL DEFAULT '', "
        strSQL &= " gn_etc14 VARCHAR(100) NOT NULL DEFAULT '', "
        strSQL &= " gn_etc15 VARCHAR(100) NOT NULL DEFAULT '', "
        ' The key has ten columns, with gn_section second. Only the key columns are NOT NULL
        ' without a default, so an insert must supply all of them.
        strSQL &= " PRIMARY KEY ( gn_week, gn_section, gn_saup, gn_weibgu, gn_chart, gn_yuhyung, gn_ackgubun, gn_inymd, gn_gidup, gn_dup )) "

        ' Only the CREATE statement is handed to _dbEngineService, and only when WSREC.DBEtc is
        ' "4". The ALTER statements above are never appended.
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(strSQL)

        ' The statement is executed after it has been appended, so the engine service receives it
        ' even if DB_EXECUTE then fails.
        DB_EXECUTE(myCon, strSQL, DbName)

    End Sub

    ''' <summary>
    ''' Same create-or-upgrade flow as GnCreate for the gs table. Its upgrade has only two steps:
    ''' the gs_section key change and the gs_ackgubun type check.
    ''' </summary>
    Private Sub GSCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim strSQL As String = ""


        If _dataTable Is Nothing Then Return
        ' A missing catalogue row leads to CREATE TABLE IF NOT EXISTS. A present row leads to the
        ' two ALTER steps and then an early exit.
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
            'array is empty
        Else
            'gs_section
            If Not FieldExist(DbName, tbName, "gs_section") Then

                ' Replaces the nine-column key with the ten-column key in one statement. Existing
                ' rows all receive gs_section '0', which keeps them unique.
                strSQL = " ALTER TABLE " + DbName + "." + tbName + " "
                strSQL &= " DROP PRIMARY KEY,"
                strSQL &= " ADD gs_section VARCHAR(2) NOT NULL DEFAULT '0' AFTER gs_week, "
                strSQL &= " ADD PRIMARY KEY ( gs_week, gs_section, gs_saup, gs_weibgu, gs_chart, gs_yuhyung, gs_ackgubun, gs_inymd, gs_gidup, gs_dup ) "

                DB_EXECUTE(myCon, strSQL, DbName)

            End If

            'gs_ackgubun
            If Not FieldTypeExist(DbName, tbName, "gs_ackgubun", "VARCHAR(3)") Then

                ' Runs whenever gs_ackgubun is not reported as VARCHAR(3). The column keeps its
                ' name and gets an empty-string default.
                strSQL = " ALTER TABLE " + tbName + " "
                strSQL &= " CHANGE gs_ackgubun gs_ackgubun VARCHAR(3) DEFAULT '' "

                DB_EXECUTE(myCon, strSQL, DbName)
            End If

            ' Stops here so an existing table is never sent to the CREATE statement.
            Exit Sub
        End If
        ' The gs key uses the same ten columns as gn, in the same order, with the gs prefix.
        strSQL = "  CREATE TABLE IF NOT EXISTS " + DbName + "." + tbName + " ( "
        strSQL &= " gs_week VARCHAR(2) NOT NULL, "
        strSQL &= " gs_section VARCHAR(2) NOT NULL DEFAULT '0', "
        strSQL &= " gs_saup VARCHAR(2) NOT NULL, "
        strSQL &= " gs_weibgu VARCHAR(1) NOT NULL, "
        strSQL &= " gs_chart VARCHAR(8) NOT NULL, "
        strSQL &= " gs_yuhyung VARCHAR(2) NOT NULL, "
        strSQL &= " gs_ackgubun VARCHAR(3) NOT NULL, "
        strSQL &= " gs_inymd VARCHAR(8) NOT NULL, "
        strSQL &= " gs_gidup INTEGER NOT NULL, "
        strSQL &= " gs_dup INTEGER NOT NULL, "
        strSQL &= " gs_skcode VARCHAR(6) DEFAULT '', "
        strSQL &= " gs_specialcode VARCHAR(4) DEFAULT '', "
        strSQL &= " gs_sanghae VARCHAR(1) DEFAULT '', "
        strSQL &= " gs_skgubun VARCHAR(1) DEFAULT '', "
        strSQL &= " gs_susul VARCHAR(1) DEFAULT '', "
        strSQL &= " gs_kwamok VARCHAR(2) DEFAULT '', "
        strSQL &= " gs_ymd VARCHAR(8) DEFAULT '', "
        strSQL &= " gs_chakgyungro VARCHAR(1) DEFAULT '', "
        strSQL &= " gs_ibgyungro VARCHAR(1) DEFAULT '', "
        strSQL &= " gs_result VARCHAR(1) DEFAULT '', "
        strSQL &= " gs_yulaek VARCHAR(1) DEFAULT '', "
        strSQL &= " gs_sutak VARCHAR(2) DEFAULT '', "
        strSQL &= " gs_etc1 VARCHAR(255) DEFAULT '', "
        strSQL &= " gs_etc2 VARCHAR(255) DEFAULT '', "
        strSQL &= " gs_etc3 VARCHAR(255) DEFAULT '', "
        strSQL &= " gs_etc4 VARCHAR(255) DEFAULT '', "
        strSQL &= " gs_etc5 VARCHAR(255) DEFAULT '', "
        ' This key must match the one added by the gs_section upgrade step.
        strSQL &= " PRIMARY KEY ( gs_week, gs_section, gs_saup, gs_weibgu, gs_chart, gs_yuhyung, gs_ackgubun, gs_inymd, gs_gidup, gs_dup )) "

        ' The create script is passed to the engine service only when DBEtc is "4".
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(strSQL)

        DB_EXECUTE(myCon, strSQL, DbName)

    End Sub

    ''' <summary>
    ''' Same create-or-upgrade flow for the gc table. It has the shared ten-column key plus
    ''' reference columns and a TEXT note column.
    ''' </summary>
    Private Sub GcCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)


        Dim strSQL As String = ""


        If _dataTable Is Nothing Then Return
        ' Only a table listed in _dataTable gets the upgrade steps below.
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
            'array is empty
        Else
            'gc_section
            If Not FieldExist(DbName, tbName, "gc_section") Then

                ' Moves the gc table from the nine-column key to the ten-column key in a single
                ' ALTER, with '0' filled into gc_section for every existing row.
                strSQL = " ALTER TABLE " + DbName + "." + tbName + " "
                strSQL &= " DROP PRIMARY KEY,"
                strSQL &= " ADD gc_section VARCHAR(2) NOT NULL DEFAULT '0' AFTER gc_week, "
                strSQL &= " ADD PRIMARY KEY ( gc_week, gc_section, gc_saup, gc_weibgu, gc_chart, gc_yuhyung, gc_ackgubun, gc_inymd, gc_gidup, gc_dup ) "

                DB_EXECUTE(myCon, strSQL, DbName)

            End If

            'gc_ackgubun
            If Not FieldTypeExist(DbName, tbName, "gc_ackgubun", "VARCHAR(3)") Then

                ' Resets gc_ackgubun to VARCHAR(3) with an empty-string default when the reported
                ' type differs.
                strSQL = " ALTER TABLE " + tbName + " "
                strSQL &= "CHANGE gc_ackgubun gc_ackgubun VARCHAR(3) DEFAULT '' "

                DB_EXECUTE(myCon, strSQL, DbName)
            End If

            ' Ends the sub for listed tables so the CREATE statement is skipped.
            Exit Sub
        End If
        ' gc_chamgo is TEXT with no DEFAULT clause, so it is the only non-key column that is left
        ' NULL when an insert omits it.
        strSQL = " CREATE TABLE IF NOT EXISTS " + DbName + "." + tbName + " ( "
        strSQL &= " gc_week VARCHAR(1) NOT NULL, "
        strSQL &= " gc_section VARCHAR(2) NOT NULL DEFAULT '0', "
        strSQL &= " gc_saup VARCHAR(2) NOT NULL, "
        strSQL &= " gc_weibgu VARCHAR(1) NOT NULL, "
        strSQL &= " gc_chart VARCHAR(8) NOT NULL, "
        strSQL &= " gc_yuhyung VARCHAR(2) NOT NULL, "
        strSQL &= " gc_ackgubun VARCHAR(3) NOT NULL, "
        strSQL &= " gc_inymd VARCHAR(8) NOT NULL, "
        strSQL &= " gc_gidup INTEGER NOT NULL, "
        strSQL &= " gc_dup INTEGER NOT NULL, "
        strSQL &= " gc_spgubun VARCHAR(1) DEFAULT '', "
        strSQL &= " gc_spcode VARCHAR(8) DEFAULT '', "
        strSQL &= " gc_gndup INTEGER DEFAULT 0, "
        strSQL &= " gc_ymd VARCHAR(8) DEFAULT '', "
        strSQL &= " gc_chamgo TEXT, "
        strSQL &= " gc_yulaek VARCHAR(1) DEFAULT '', "
        strSQL &= " gc_sutak  VARCHAR(2) DEFAULT '', "
        strSQL &= " gc_etc1 VARCHAR(255) DEFAULT '', "
        strSQL &= " gc_etc2 VARCHAR(255) DEFAULT '', "
        strSQL &= " gc_etc3 VARCHAR(255) DEFAULT '', "
        strSQL &= " gc_etc4 VARCHAR(255) DEFAULT '', "
        strSQL &= " gc_etc5 VARCHAR(255) DEFAULT '', "
        ' Same ten-column key as the gc_section upgrade step adds.
        strSQL &= " PRIMARY KEY ( gc_week, gc_section, gc_saup, gc_weibgu, gc_chart, gc_yuhyung, gc_ackgubun, gc_inymd, gc_gidup, gc_dup ))  "

        ' Engine-service capture applies to this create script only when DBEtc is "4".
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(strSQL)

        DB_EXECUTE(myCon, strSQL, DbName)


    End Sub

    ''' <summary>
    ''' Same create-or-upgrade flow for the gt table. Its key is six columns (week, section, saup,
    ''' weibgu, sutak, saupkiho) rather than the ten used by gn, gs and gc. The rest of the table is
    ''' numeric totals, all defaulting to 0.
    ''' </summary>
    Private Sub GtCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)


        Dim strSQL As String = ""


        If _dataTable Is Nothing Then Return
        ' A listed gt table runs five guarded ALTER steps in order. An unlisted one runs the
        ' CREATE statement.
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
            'array is empty
        Else

            'gt_disjinhaesu
            If Not FieldExist(DbName, tbName, "gt_disjinhaesu") Then

                ' gt_disjinhaesu and gt_disjinchong are added together, checked only by the first
                ' name. Existing rows get 0.
                strSQL = " ALTER TABLE " + DbName + "." + tbName + " "
                strSQL &= " ADD gt_disjinhaesu INTEGER DEFAULT 0, "
                strSQL &= " ADD gt_disjinchong DOUBLE DEFAULT 0 "

                DB_EXECUTE(myCon, strSQL, DbName)

            End If

            'gt_achongkumak
            If Not FieldExist(DbName, tbName, "gt_achongkumak") Then

                ' Adds one amount column, defaulting to 0 for existing rows.
                strSQL = " ALTER TABLE " + DbName + "." + tbName + " "
                strSQL &= " ADD gt_achongkumak DOUBLE DEFAULT 0 "

                DB_EXECUTE(myCon, strSQL, DbName)

            End If

            'gt_section
            If Not FieldExist(DbName, tbName, "gt_section") Then

                ' This step also adds gt_bhbonkumak, so that column appears only on tables that
                ' lacked gt_section. A table that already had gt_section but not gt_bhbonkumak
                ' does not receive it here.
                strSQL = " ALTER TABLE " + DbName + "." + tbName + " "
                strSQL &= " DROP PRIMARY KEY,"
                strSQL &= " ADD gt_section VARCHAR(2) NOT NULL DEFAULT '0' AFTER gt_week, "
                strSQL &= " ADD gt_bhbonkumak DOUBLE DEFAULT 0, "
                ' The rebuilt gt key includes gt_section. Because every existing row gets '0',
                ' rows unique under the old five-column key remain unique.
                strSQL &= " ADD PRIMARY KEY ( gt_week, gt_section, gt_saup, gt_weibgu, gt_sutak, gt_saupkiho ) "

                DB_EXECUTE(myCon, strSQL, DbName)

            End If

            'gt_pchongkumak, gt_pbonkumak, gt_pchungkumak, gt_pbchungkumak
            If Not FieldExist(DbName, tbName, "gt_pchongkumak") Then

                ' The four amount columns are added together and checked only by gt_pchongkumak.
                strSQL = " ALTER TABLE " + DbName + "." + tbName + " "
                strSQL &= " ADD gt_pchongkumak DOUBLE DEFAULT 0, "
                strSQL &= " ADD gt_pbonkumak DOUBLE DEFAULT 0, "
                strSQL &= " ADD gt_pchungkumak DOUBLE DEFAULT 0, "
                strSQL &= " ADD gt_pbchungkumak DOUBLE DEFAULT 0 "

                DB_EXECUTE(myCon, strSQL, DbName)

            End If

            'gt_version
            If Not FieldExist(DbName, tbName, "gt_version") Then

                ' Existing rows receive the default '086' in gt_version, the same default the
                ' CREATE statement gives new rows.
                strSQL = " ALTER TABLE " + DbName + "." + tbName + " "
                strSQL &= " ADD gt_version VARCHAR(10) DEFAULT '086' "

                DB_EXECUTE(myCon, strSQL, DbName)

            End If

            ' Prevents a listed gt table from reaching the CREATE statement.
            Exit Sub
        End If
        ' Every column added by the upgrade steps appears here too, from gt_disjinhaesu to
        ' gt_version, so a freshly created table passes every check above on its next call.
        strSQL = "  CREATE TABLE IF NOT EXISTS " + DbName + "." + tbName + " ( "
        strSQL &= " gt_week VARCHAR (1) NOT NULL, "
        strSQL &= " gt_section VARCHAR(2) NOT NULL DEFAULT '0', "
        strSQL &= " gt_saup VARCHAR (2) NOT NULL, "
        strSQL &= " gt_weibgu VARCHAR(1) NOT NULL, "
        strSQL &= " gt_sutak VARCHAR(2) NOT NULL, "
        strSQL &= " gt_saupkiho VARCHAR(11) NOT NULL, "
        strSQL &= " gt_noontoyak INTEGER DEFAULT 0, "
        strSQL &= " gt_noonilsu INTEGER DEFAULT 0, "
        strSQL &= " gt_nooncnt INTEGER DEFAULT 0, "
        strSQL &= " gt_noonchong DOUBLE DEFAULT 0, "
        strSQL &= " gt_noonbon DOUBLE DEFAULT 0, "
        strSQL &= " gt_noonchung DOUBLE DEFAULT 0, "
        strSQL &= " gt_noonkikum DOUBLE DEFAULT 0, "
        strSQL &= " gt_yultoyak INTEGER DEFAULT 0, "
        strSQL &= " gt_yulilsu INTEGER DEFAULT 0, "
        strSQL &= " gt_yulcnt INTEGER DEFAULT 0, "
        strSQL &= " gt_yulchong DOUBLE DEFAULT 0, "
        strSQL &= " gt_yulbon DOUBLE DEFAULT 0, "
        strSQL &= " gt_yulchung DOUBLE DEFAULT 0, "
        strSQL &= " gt_yulkikum DOUBLE DEFAULT 0, "
        strSQL &= " gt_aektoyak INTEGER DEFAULT 0, "
        strSQL &= " gt_aekilsu INTEGER DEFAULT 0, "
        strSQL &= " gt_aekcnt INTEGER DEFAULT 0, "
        strSQL &= " gt_aekchong DOUBLE DEFAULT 0, "
        strSQL &= " gt_aekbon DOUBLE DEFAULT 0, "
        strSQL &= " gt_aekchung DOUBLE DEFAULT 0, "
        strSQL &= " gt_aekkikum DOUBLE DEFAULT 0, "
        strSQL &= " gt_oldtoyak INTEGER DEFAULT 0, "
        strSQL &= " gt_oldilsu INTEGER DEFAULT 0, "
        strSQL &= " gt_oldcnt INTEGER DEFAULT 0, "
        strSQL &= " gt_oldchong DOUBLE DEFAULT 0, "
        strSQL &= " gt_oldbon DOUBLE DEFAULT 0, "
        strSQL &= " gt_oldchung DOUBLE DEFAULT 0, "
        strSQL &= " gt_oldkikum DOUBLE DEFAULT 0, "
        strSQL &= " gt_sang DOUBLE DEFAULT 0, "
        strSQL &= " gt_doctorcnt DOUBLE DEFAULT 0, "
        strSQL &= " gt_sililsu DOUBLE DEFAULT 0, "
        strSQL &= " gt_chongilsu DOUBLE DEFAULT 0, "
        strSQL &= " gt_dayhaesu  DOUBLE DEFAULT 0, "
        strSQL &= " gt_chajisu DOUBLE DEFAULT 0, "
        strSQL &= " gt_chachung DOUBLE DEFAULT 0, "
        strSQL &= " gt_jinhaesu INTEGER DEFAULT 0, "
        strSQL &= " gt_jinchong DOUBLE DEFAULT 0, "
        strSQL &= " gt_chunggu VARCHAR(1) DEFAULT '', "
        strSQL &= " gt_recordcnt INTEGER DEFAULT 0, "
        strSQL &= " gt_santoyak INTEGER DEFAULT 0, "
        strSQL &= " gt_sanilsu INTEGER DEFAULT 0, "
        strSQL &= " gt_sancnt INTEGER DEFAULT 0, "
        strSQL &= " gt_sanchong DOUBLE DEFAULT 0, "
        strSQL &= " gt_sanbon DOUBLE DEFAULT 0, "
        strSQL &= " gt_sanchung DOUBLE DEFAULT 0, "
        strSQL &= " gt_sankikum DOUBLE DEFAULT 0, "
        strSQL &= " gt_chongkumak DOUBLE DEFAULT 0, "
        strSQL &= " gt_bchung DOUBLE DEFAULT 0, "
        strSQL &= " gt_bchong DOUBLE DEFAULT 0, "
        strSQL &= " gt_achong DOUBLE DEFAULT 0, "
        strSQL &= " gt_jiwon DOUBLE DEFAULT 0, "
        strSQL &= " gt_disjinhaesu INTEGER DEFAULT 0, "
        strSQL &= " gt_disjinchong DOUBLE DEFAULT 0, "
        strSQL &= " gt_achongkumak DOUBLE DEFAULT 0, "
        strSQL &= " gt_bhbonkumak DOUBLE DEFAULT 0, "
        strSQL &= " gt_pchongkumak DOUBLE DEFAULT 0, "
        strSQL &= " gt_pbonkumak DOUBLE DEFAULT 0, "
        strSQL &= " gt_pchungkumak DOUBLE DEFAULT 0, "
        strSQL &= " gt_pbchungkumak DOUBLE DEFAULT 0, "
        strSQL &= " gt_version VARCHAR(10) DEFAULT '086', "
        ' Six-column key matching the one the gt_section step adds.
        strSQL &= " PRIMARY KEY ( gt_week, gt_section, gt_saup, gt_weibgu, gt_sutak, gt_saupkiho )) "

        ' Appends the gt create script for the engine service only when DBEtc is "4".
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(strSQL)

        DB_EXECUTE(myCon, strSQL, DbName)


    End Sub


    ''' <summary>
    ''' Same create-or-upgrade flow for the ge table. Its key has twelve columns: the shared ten
    ''' plus ge_ymd and ge_gyobu, placed before ge_dup.
    ''' </summary>
    Private Sub GeCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim strSQL As String = ""


        If _dataTable Is Nothing Then Return
        ' A matching row leads to three ALTER steps. No match leads to the CREATE statement.
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
            'array is empty
        Else

            'ge_section
            If Not FieldExist(DbName, tbName, "ge_section") Then

                ' Replaces the key with the twelve-column version while adding ge_section. The '0'
                ' default for existing rows keeps them unique under the new key.
                strSQL = " ALTER TABLE " + DbName + "." + tbName + " "
                strSQL &= " DROP PRIMARY KEY,"
                strSQL &= " ADD ge_section VARCHAR(2) NOT NULL DEFAULT '0' AFTER ge_week, "
                strSQL &= " ADD PRIMARY KEY ( ge_week, ge_section, ge_saup, ge_weibgu, ge_chart, ge_yuhyung, ge_ackgubun, ge_inymd, ge_gidup, ge_ymd, ge_gyobu, ge_dup ) "

                DB_EXECUTE(myCon, strSQL, DbName)

            End If

            'ge_ackgubun
            If Not FieldTypeExist(DbName, tbName, "ge_ackgubun", "VARCHAR(3)") Then

                ' Resets ge_ackgubun to VARCHAR(3) with an empty-string default when its reported
                ' type differs.
                strSQL = " ALTER TABLE " + tbName + " "
                strSQL &= " CHANGE ge_ackgubun ge_ackgubun VARCHAR(3) DEFAULT '' "

                DB_EXECUTE(myCon, strSQL, DbName)
            End If

            'ge_yscode
            If Not FieldTypeExist(DbName, tbName, "ge_yscode", "VARCHAR(20)") Then

                ' Widens ge_yscode to VARCHAR(20) NOT NULL when FieldTypeExist does not report
                ' that type.
                strSQL = " ALTER TABLE " + tbName + " "
                strSQL &= " MODIFY ge_yscode VARCHAR(20) NOT NULL "

                DB_EXECUTE(myCon, strSQL, DbName)
            End If

            ' Ends the sub for listed tables, skipping the CREATE statement.
            Exit Sub
        End If
        ' Unlike gn, ge_ymd here is a NOT NULL key column, so every insert must supply a date
        ' value for it.
        strSQL = "  CREATE TABLE IF NOT EXISTS " + DbName + "." + tbName + " ( "
        strSQL &= " ge_week VARCHAR(1) NOT NULL, "
        strSQL &= " ge_section VARCHAR(2) NOT NULL DEFAULT '0', "
        strSQL &= " ge_saup VARCHAR(2) NOT NULL, "
        strSQL &= " ge_weibgu VARCHAR(1) NOT NULL, "
        strSQL &= " ge_chart VARCHAR(8)NOT NULL, "
        strSQL &= " ge_yuhyung VARCHAR(2) NOT NULL, "
        strSQL &= " ge_ackgubun VARCHAR(3) NOT NULL, "
        strSQL &= " ge_inymd VARCHAR(8) NOT NULL, "
        strSQL &= " ge_gidup INTEGER NOT NULL, "
        strSQL &= " ge_ymd VARCHAR(8) NOT NULL, "
        strSQL &= " ge_gyobu VARCHAR(5) NOT NULL, "
        strSQL &= " ge_dup INTEGER NOT NULL, "
        strSQL &= " ge_yscode  VARCHAR(20) DEFAULT '', "
        strSQL &= " ge_ilsu INTEGER DEFAULT 0, "
        strSQL &= " ge_jojehaesu INTEGER DEFAULT 0, "
        strSQL &= " ge_ycode VARCHAR(9) DEFAULT '', "
        strSQL &= " ge_yewe VARCHAR(2) DEFAULT '', "
        strSQL &= " ge_ysmyung VARCHAR(50) DEFAULT '', "
        strSQL &= " ge_yakgu VARCHAR(1) DEFAULT '', "
        strSQL &= " ge_ilto DOUBLE DEFAULT 0, "
        strSQL &= " ge_haesu INTEGER DEFAULT 0, "
        strSQL &= " ge_chongto INTEGER DEFAULT 0, "
        strSQL &= " ge_yulaek VARCHAR(1) DEFAULT '', "
        strSQL &= " ge_sutak VARCHAR(2) DEFAULT '', "
        strSQL &= " ge_etc1 VARCHAR(255) DEFAULT '', "
        strSQL &= " ge_etc2 VARCHAR(255) DEFAULT '', "
        strSQL &= " ge_etc3 VARCHAR(255) DEFAULT '', "
        strSQL &= " ge_etc4 VARCHAR(255) DEFAULT '', "
        strSQL &= " ge_etc5 VARCHAR(255) DEFAULT '', "
        ' Must stay in step with the twelve-column key added by the ge_section upgrade.
        strSQL &= " PRIMARY KEY ( ge_week, ge_section, ge_saup, ge_weibgu, ge_chart, ge_yuhyung, ge_ackgubun, ge_inymd, ge_gidup, ge_ymd, ge_gyobu, ge_dup ))  "

        ' The ge create script reaches the engine service only when DBEtc is "4".
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(strSQL)

        ' Runs the CREATE even when it was also appended above; IF NOT EXISTS makes it a no-op for
        ' a table that already exists.
        DB_EXECUTE(myCon, strSQL, DbName)

    End Sub

End Class
