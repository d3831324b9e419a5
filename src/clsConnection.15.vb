' Builds and upgrades MySQL tables in four layouts through helpers that all follow one pattern.
' Each method first looks up DbName and tbName in the shared _dataTable catalog. A match means the
' table already exists, so the method runs only the ALTER steps whose marker column FieldExist or
' FieldTypeExist reports missing, then returns. With no match it sends one CREATE TABLE IF NOT
' EXISTS holding the full current layout, which already includes every column the ALTER steps
' would add. All SQL runs through DB_EXECUTE on the caller's connection, and when WSREC.DBEtc is
' "4" the CREATE text is also passed to _dbEngineService first.
Option Strict Off
Option Explicit On

Imports MySql.Data.MySqlClient
Imports System.Security.Cryptography
Imports System.Data.SqlClient
Imports syviRex.clsConnection
Imports pelnodexVarSetup.clsVarSetup
Imports ConvenientLib

Partial Public Class clsConnection

    ''' <summary>
    ''' Creates or upgrades a table with the ch_ layout, whose rows are keyed by the auto-increment
    ''' ch_logauto and carry the ch_dc flag plus user, date, sign and cert columns for the in, up
    ''' and dc stages. Nothing is returned; the only outcome is the SQL sent through DB_EXECUTE.
    ''' </summary>
    Private Sub IchLogCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim nSelect As String = ""

        ' Without the catalog there is no way to tell the create case from the upgrade case, so
        ' the method does nothing at all: neither the ALTER path nor the CREATE path runs.
        If _dataTable Is Nothing Then Exit Sub
        ' The empty Then branch sets the flow. Zero matching catalog rows fall past the If to the
        ' CREATE, while one or more rows take the Else path, which migrates and then exits.
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
        Else
            ' ch_auto is the only column checked for this whole block. If ch_auto is present, none
            ' of the columns below are added even when another column of the group is missing, so
            ' the group goes in together or not at all.
            If Not FieldExist(DbName, tbName, "ch_auto") Then

                nSelect = " ALTER TABLE " & DbName & "." & tbName & " "

                ' The old primary key is dropped first because a table holds only one. The new
                ' AUTO_INCREMENT column ch_logauto must become the key in this same statement,
                ' since MySQL requires an AUTO_INCREMENT column to be indexed.
                nSelect = nSelect & " DROP PRIMARY KEY, "
                ' Each FIRST puts its column ahead of the one added before it. Adding ch_itauto,
                ' ch_auto, ch_date and then ch_logauto leaves the table starting ch_logauto,
                ' ch_date, ch_auto, ch_itauto, the same lead order the CREATE below uses.
                nSelect = nSelect & " ADD ch_itauto BIGINT NOT NULL FIRST, "
                nSelect = nSelect & " ADD ch_auto BIGINT NOT NULL FIRST, "
                nSelect = nSelect & " ADD ch_date VARCHAR(20) NOT NULL FIRST, "
                nSelect = nSelect & " ADD ch_logauto BIGINT NOT NULL AUTO_INCREMENT FIRST, "

                nSelect = nSelect & " ADD ch_dc VARCHAR(1) NOT NULL DEFAULT '0', "
                nSelect = nSelect & " ADD ch_indate VARCHAR(20) DEFAULT '', "
                nSelect = nSelect & " ADD ch_update VARCHAR(20) DEFAULT '', "
                nSelect = nSelect & " ADD ch_dcdate VARCHAR(20) DEFAULT '', "
                nSelect = nSelect & " ADD ch_inuser VARCHAR(20) DEFAULT '', "
                nSelect = nSelect & " ADD ch_upuser VARCHAR(20) DEFAULT '', "
                nSelect = nSelect & " ADD ch_dcuser VARCHAR(20) DEFAULT '', "
                nSelect = nSelect & " ADD ch_insign MEDIUMBLOB, "
                nSelect = nSelect & " ADD ch_upsign MEDIUMBLOB, "
                nSelect = nSelect & " ADD ch_dcsign MEDIUMBLOB, "
                nSelect = nSelect & " ADD ch_incert TEXT, "
                nSelect = nSelect & " ADD ch_upcert TEXT, "
                nSelect = nSelect & " ADD ch_dccert TEXT, "
                nSelect = nSelect & " ADD ch_etc11 VARCHAR(255) DEFAULT '', "
                nSelect = nSelect & " ADD ch_etc12 VARCHAR(255) DEFAULT '', "
                nSelect = nSelect & " ADD ch_etc13 VARCHAR(255) DEFAULT '', "
                nSelect = nSelect & " ADD ch_etc14 VARCHAR(255) DEFAULT '', "
                nSelect = nSelect & " ADD ch_etc15 VARCHAR(255) DEFAULT '', "

                nSelect = nSelect & " ADD PRIMARY KEY ( ch_logauto ), "
                ' The index names ch_chart, ch_ibymd, ch_yuhyung, ch_startymd, ch_saup and
                ' ch_kwamok, which this statement does not add, so the ALTER only succeeds on a
                ' table that already has them. The upgraded table gets emrchindex0 here, while the
                ' CREATE builds both emrchindex0 and emrchindex1.
                nSelect = nSelect & " ADD INDEX emrchindex0 ( ch_chart, ch_ibymd, ch_itauto, ch_yuhyung, ch_startymd, ch_saup, ch_kwamok, ch_dc ) "

                DB_EXECUTE(myCon, nSelect, DbName)

            End If


            ' This step must run after the block above because ch_computer is placed AFTER
            ' ch_date. On an older table, ch_date exists only once the previous step has run.
            If Not FieldExist(DbName, tbName, "ch_computer") Then

                ' One command text holds two statements: the ALTER adds the column, then the
                ' UPDATE, which has no WHERE clause, copies ch_etc15 into ch_computer for all
                ' existing rows.
                nSelect = $" 
                ALTER TABLE {tbName} 
                ADD ch_computer VARCHAR(60) NOT NULL AFTER ch_date;

                UPDATE {tbName} SET ch_computer = ch_etc15;"

                DB_EXECUTE(myCon, nSelect, DbName)

            End If

            ' Returning here keeps an existing table away from the CREATE path, so the CREATE text
            ' is not handed to _dbEngineService for a table that is already there.
            Exit Sub
        End If

        ' This is the full current layout for a new table. It already holds ch_auto, ch_computer
        ' and every other column the ALTER steps add, so a table built here has each marker column
        ' the upgrade path checks for.
        nSelect = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        nSelect = nSelect & " ch_logauto BIGINT NOT NULL AUTO_INCREMENT, "
        nSelect = nSelect & " ch_date VARCHAR(20) NOT NULL, "
        nSelect = nSelect & " ch_computer VARCHAR(60) NOT NULL, "
        nSelect = nSelect & " ch_auto BIGINT NOT NULL, "
        nSelect = nSelect & " ch_itauto BIGINT NOT NULL, "
        nSelect = nSelect & " ch_chart VARCHAR(8) NOT NULL, "
        nSelect = nSelect & " ch_ibymd VARCHAR(8) NOT NULL, "
        nSelect = nSelect & " ch_saup VARCHAR(2)  NOT NULL, "
        nSelect = nSelect & " ch_yuhyung VARCHAR(2) NOT NULL, "
        nSelect = nSelect & " ch_startymd VARCHAR(8) NOT NULL, "
        nSelect = nSelect & " ch_endymd VARCHAR(8) DEFAULT '', "
        nSelect = nSelect & " ch_jabo VARCHAR(1) DEFAULT '', "
        nSelect = nSelect & " ch_kwamok VARCHAR(2) NOT NULL, "
        nSelect = nSelect & " ch_gubun VARCHAR(1) DEFAULT '', "
        nSelect = nSelect & " ch_toyakilsu INTEGER DEFAULT 0, "
        nSelect = nSelect & " ch_tetime VARCHAR(4) DEFAULT '', "
        nSelect = nSelect & " ch_simchk VARCHAR(1) DEFAULT '', "
        nSelect = nSelect & " ch_etc1 VARCHAR(50) DEFAULT '0', "
        nSelect = nSelect & " ch_etc2 VARCHAR(5) DEFAULT '', "
        nSelect = nSelect & " ch_sang VARCHAR(1) DEFAULT '', "
        nSelect = nSelect & " ch_bonkumak DOUBLE DEFAULT 0, "
        nSelect = nSelect & " ch_etc3 VARCHAR(50) DEFAULT '', "
        nSelect = nSelect & " ch_etc4 VARCHAR(5) DEFAULT '', "
        nSelect = nSelect & " ch_etc5 VARCHAR(50) DEFAULT '', "
        nSelect = nSelect & " ch_etc6 VARCHAR(255) DEFAULT '', "
        nSelect = nSelect & " ch_etc7 VARCHAR(255) DEFAULT '', "
        nSelect = nSelect & " ch_etc8 VARCHAR(255) DEFAULT '', "
        nSelect = nSelect & " ch_etc9 VARCHAR(255) DEFAULT '', "
        nSelect = nSelect & " ch_etc10 VARCHAR(255) DEFAULT '', "

        nSelect = nSelect & " ch_dc VARCHAR(1) NOT NULL DEFAULT '0', "
        nSelect = nSelect & " ch_indate VARCHAR(20) DEFAULT '', "
        nSelect = nSelect & " ch_update VARCHAR(20) DEFAULT '', "
        nSelect = nSelect & " ch_dcdate VARCHAR(20) DEFAULT '', "
        nSelect = nSelect & " ch_inuser VARCHAR(20) DEFAULT '', "
        nSelect = nSelect & " ch_upuser VARCHAR(20) DEFAULT '', "
        nSelect = nSelect & " ch_dcuser VARCHAR(20) DEFAULT '', "
        nSelect = nSelect & " ch_insign MEDIUMBLOB, "
        nSelect = nSelect & " ch_upsign MEDIUMBLOB, "
        nSelect = nSelect & " ch_dcsign MEDIUMBLOB, "
        nSelect = nSelect & " ch_incert TEXT, "
        nSelect = nSelect & " ch_upcert TEXT, "
        nSelect = nSelect & " ch_dccert TEXT, "
        nSelect = nSelect & " ch_etc11 VARCHAR(255) DEFAULT '', "
        nSelect = nSelect & " ch_etc12 VARCHAR(255) DEFAULT '', "
        nSelect = nSelect & " ch_etc13 VARCHAR(255) DEFAULT '', "
        nSelect = nSelect & " ch_etc14 VARCHAR(255) DEFAULT '', "
        nSelect = nSelect & " ch_etc15 VARCHAR(255) DEFAULT '', "

        nSelect = nSelect & " PRIMARY KEY ( ch_logauto ), "
        ' Both secondary indexes start with ch_chart, ch_ibymd and ch_itauto. emrchindex1 extends
        ' the key with ch_endymd, ch_gubun, ch_jabo, ch_etc2 and ch_etc4 ahead of ch_dc.
        nSelect = nSelect & " INDEX emrchindex0 ( ch_chart, ch_ibymd, ch_itauto, ch_yuhyung, ch_startymd, ch_saup, ch_kwamok, ch_dc ), "
        nSelect = nSelect & " INDEX emrchindex1 ( ch_chart, ch_ibymd, ch_itauto, ch_yuhyung, ch_saup, ch_startymd, ch_endymd, ch_gubun, ch_jabo, ch_kwamok, ch_etc2, ch_etc4, ch_dc )) "

        ' The CREATE text goes to _dbEngineService.AppendEngineQuery only when WSREC.DBEtc equals
        ' "4". DB_EXECUTE below runs it whether or not that holds.
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(nSelect)
        End If


        DB_EXECUTE(myCon, nSelect, DbName)

    End Sub

    ''' <summary>
    ''' Creates or upgrades a table with the bsh_ layout. It follows the same catalog-driven
    ''' create-or-migrate flow as IchLogCreate, but with three upgrade steps instead of two, each
    ''' gated on its own marker column.
    ''' </summary>
    Private Sub BshLogCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim nSelect As String = ""

        If _dataTable Is Nothing Then Exit Sub
        ' An empty Then again sends an uncatalogued table to the CREATE, while a catalogued one
        ' takes the Else path and exits after its upgrades.
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
        Else
            ' bsh_auto marks the first block. It makes the same primary key swap as IchLogCreate,
            ' and its FIRST additions leave bsh_logauto, bsh_date, bsh_auto, bsh_itauto at the
            ' front. Its index expects bsh_chart, bsh_ibymd and bsh_ymd to exist already.
            If Not FieldExist(DbName, tbName, "bsh_auto") Then

                nSelect = " ALTER TABLE " & DbName & "." & tbName & " "

                nSelect = nSelect & " DROP PRIMARY KEY, "
                nSelect = nSelect & " ADD bsh_itauto BIGINT NOT NULL FIRST, "
                nSelect = nSelect & " ADD bsh_auto BIGINT NOT NULL FIRST, "
                nSelect = nSelect & " ADD bsh_date VARCHAR(20) NOT NULL FIRST, "
                nSelect = nSelect & " ADD bsh_logauto BIGINT NOT NULL AUTO_INCREMENT FIRST, "

                nSelect = nSelect & " ADD bsh_dc VARCHAR(1) NOT NULL DEFAULT '0', "
                nSelect = nSelect & " ADD bsh_indate VARCHAR(20) DEFAULT '', "
                nSelect = nSelect & " ADD bsh_update VARCHAR(20) DEFAULT '', "
                nSelect = nSelect & " ADD bsh_dcdate VARCHAR(20) DEFAULT '', "
                nSelect = nSelect & " ADD bsh_inuser VARCHAR(20) DEFAULT '', "
                nSelect = nSelect & " ADD bsh_upuser VARCHAR(20) DEFAULT '', "
                nSelect = nSelect & " ADD bsh_dcuser VARCHAR(20) DEFAULT '', "
                nSelect = nSelect & " ADD bsh_insign MEDIUMBLOB, "
                nSelect = nSelect & " ADD bsh_upsign MEDIUMBLOB, "
                nSelect = nSelect & " ADD bsh_dcsign MEDIUMBLOB, "
                nSelect = nSelect & " ADD bsh_incert TEXT, "
                nSelect = nSelect & " ADD bsh_upcert TEXT, "
                nSelect = nSelect & " ADD bsh_dccert TEXT, "
                nSelect = nSelect & " ADD bsh_etc4 VARCHAR(255) DEFAULT '', "
                nSelect = nSelect & " ADD bsh_etc5 VARCHAR(255) DEFAULT '', "

                nSelect = nSelect & " ADD PRIMARY KEY ( bsh_logauto ), "
                nSelect = nSelect & " ADD INDEX emrbshindex ( bsh_chart, bsh_ibymd, bsh_itauto, bsh_ymd, bsh_dc ) "

                DB_EXECUTE(myCon, nSelect, DbName)

            End If

            ' bsh_status marks the second block, which adds fourteen request and reply columns and
            ' five etc columns in one statement. Because only bsh_status is checked, a table that
            ' has bsh_status but lacks another of these columns is left as it is.
            If Not FieldExist(DbName, tbName, "bsh_status") Then


                nSelect = " ALTER TABLE " & DbName & "." & tbName & " "

                nSelect = nSelect & " ADD bsh_gubun VARCHAR(1) NOT NULL DEFAULT '0', "
                nSelect = nSelect & " ADD bsh_fromjinchal VARCHAR(2) DEFAULT '', "
                nSelect = nSelect & " ADD bsh_frombscode VARCHAR(9) DEFAULT '', "
                nSelect = nSelect & " ADD bsh_status VARCHAR(1) NOT NULL DEFAULT '0', "
                nSelect = nSelect & " ADD bsh_request TEXT, "
                nSelect = nSelect & " ADD bsh_reply TEXT, "
                nSelect = nSelect & " ADD bsh_reqdate VARCHAR(20) DEFAULT '', "
                nSelect = nSelect & " ADD bsh_repdate VARCHAR(20) DEFAULT '', "
                nSelect = nSelect & " ADD bsh_requser VARCHAR(20) DEFAULT '', "
                nSelect = nSelect & " ADD bsh_repuser VARCHAR(20) DEFAULT '', "
                nSelect = nSelect & " ADD bsh_reqsign MEDIUMBLOB, "
                nSelect = nSelect & " ADD bsh_repsign MEDIUMBLOB, "
                nSelect = nSelect & " ADD bsh_reqcert TEXT, "
                nSelect = nSelect & " ADD bsh_repcert TEXT, "


                nSelect = nSelect & " ADD bsh_etc6 VARCHAR(255) DEFAULT '', "
                nSelect = nSelect & " ADD bsh_etc7 VARCHAR(255) DEFAULT '', "
                nSelect = nSelect & " ADD bsh_etc8 VARCHAR(255) DEFAULT '', "
                nSelect = nSelect & " ADD bsh_etc9 VARCHAR(255) DEFAULT '', "
                nSelect = nSelect & " ADD bsh_etc10 VARCHAR(255) DEFAULT '', "

                ' A single MySQL ALTER may add columns and an index over them, so emrbshindex2 can
                ' lead with the just-added bsh_gubun and bsh_status. bsh_chart, bsh_ibymd,
                ' bsh_itauto, bsh_ymd and bsh_dc must already be present, bsh_itauto coming from
                ' the first block.
                nSelect = nSelect & " ADD INDEX emrbshindex2 ( bsh_gubun, bsh_status, bsh_chart, bsh_ibymd, bsh_itauto, bsh_ymd, bsh_dc ) "

                DB_EXECUTE(myCon, nSelect, DbName)
            End If

            ' This third step depends on the first, because bsh_computer is positioned after
            ' bsh_date. The two-statement text then copies bsh_etc5 into bsh_computer for all
            ' existing rows.
            If Not FieldExist(DbName, tbName, "bsh_computer") Then

                nSelect = $" 
                ALTER TABLE {tbName} 
                ADD bsh_computer VARCHAR(60) NOT NULL AFTER bsh_date;

                UPDATE {tbName} SET bsh_computer = bsh_etc5;"

                DB_EXECUTE(myCon, nSelect, DbName)

            End If

            Exit Sub
        End If

        ' A new table gets every column from the three upgrade steps, including bsh_computer and
        ' the request and reply group, so none of their marker checks would fire on it.
        nSelect = " CREATE TABLE IF NOT EXISTS  " & DbName & "." & tbName & " ( "
        nSelect = nSelect & " bsh_logauto BIGINT NOT NULL AUTO_INCREMENT, "
        nSelect = nSelect & " bsh_date VARCHAR(20) NOT NULL, "
        nSelect = nSelect & " bsh_computer VARCHAR(60) NOT NULL, "
        nSelect = nSelect & " bsh_auto BIGINT NOT NULL, "
        nSelect = nSelect & " bsh_itauto BIGINT NOT NULL, "
        nSelect = nSelect & " bsh_chart VARCHAR(8) NOT NULL, "
        nSelect = nSelect & " bsh_ibymd VARCHAR(8) NOT NULL, "
        nSelect = nSelect & " bsh_ymd VARCHAR(8) NOT NULL, "
        nSelect = nSelect & " bsh_bscode VARCHAR(9) DEFAULT '', "
        nSelect = nSelect & " bsh_etc1 VARCHAR(10) DEFAULT '', "
        nSelect = nSelect & " bsh_etc2 VARCHAR(10) DEFAULT '', "
        nSelect = nSelect & " bsh_etc3 VARCHAR(10) DEFAULT '', "
        nSelect = nSelect & " bsh_jinchal VARCHAR(2) DEFAULT '', "
        nSelect = nSelect & " bsh_time VARCHAR(4) DEFAULT '', "
        nSelect = nSelect & " bsh_sayu TEXT, "

        nSelect = nSelect & " bsh_dc VARCHAR(1) NOT NULL DEFAULT '0', "
        nSelect = nSelect & " bsh_indate VARCHAR(20) DEFAULT '', "
        nSelect = nSelect & " bsh_update VARCHAR(20) DEFAULT '', "
        nSelect = nSelect & " bsh_dcdate VARCHAR(20) DEFAULT '', "
        nSelect = nSelect & " bsh_inuser VARCHAR(20) DEFAULT '', "
        nSelect = nSelect & " bsh_upuser VARCHAR(20) DEFAULT '', "
        nSelect = nSelect & " bsh_dcuser VARCHAR(20) DEFAULT '', "
        nSelect = nSelect & " bsh_insign MEDIUMBLOB, "
        nSelect = nSelect & " bsh_upsign MEDIUMBLOB, "
        nSelect = nSelect & " bsh_dcsign MEDIUMBLOB, "
        nSelect = nSelect & " bsh_incert TEXT, "
        nSelect = nSelect & " bsh_upcert TEXT, "
        nSelect = nSelect & " bsh_dccert TEXT, "
        nSelect = nSelect & " bsh_etc4 VARCHAR(255) DEFAULT '', "
        nSelect = nSelect & " bsh_etc5 VARCHAR(255) DEFAULT '', "

        nSelect = nSelect & " bsh_gubun VARCHAR(1) NOT NULL DEFAULT '0', "
        nSelect = nSelect & " bsh_fromjinchal VARCHAR(2) DEFAULT '', "
        nSelect = nSelect & " bsh_frombscode VARCHAR(9) DEFAULT '', "
        nSelect = nSelect & " bsh_status VARCHAR(1) NOT NULL DEFAULT '0', "
        nSelect = nSelect & " bsh_request TEXT, "
        nSelect = nSelect & " bsh_reply TEXT, "
        nSelect = nSelect & " bsh_reqdate VARCHAR(20) DEFAULT '', "
        nSelect = nSelect & " bsh_repdate VARCHAR(20) DEFAULT '', "
        nSelect = nSelect & " bsh_requser VARCHAR(20) DEFAULT '', "
        nSelect = nSelect & " bsh_repuser VARCHAR(20) DEFAULT '', "
        nSelect = nSelect & " bsh_reqsign MEDIUMBLOB, "
        nSelect = nSelect & " bsh_repsign MEDIUMBLOB, "
        nSelect = nSelect & " bsh_reqcert TEXT, "
        nSelect = nSelect & " bsh_repcert TEXT, "
        nSelect = nSelect & " bsh_etc6 VARCHAR(255) DEFAULT '', "
        nSelect = nSelect & " bsh_etc7 VARCHAR(255) DEFAULT '', "
        nSelect = nSelect & " bsh_etc8 VARCHAR(255) DEFAULT '', "
        nSelect = nSelect & " bsh_etc9 VARCHAR(255) DEFAULT '', "
        nSelect = nSelect & " bsh_etc10 VARCHAR(255) DEFAULT '', "

        nSelect = nSelect & " PRIMARY KEY ( bsh_logauto ), "
        nSelect = nSelect & " INDEX emrbshindex ( bsh_chart, bsh_ibymd, bsh_itauto, bsh_ymd, bsh_dc ), "
        ' emrbshindex2 is created here in the same form the second upgrade step adds it, so
        ' created and upgraded tables share this index.
        nSelect = nSelect & " INDEX emrbshindex2 ( bsh_gubun, bsh_status, bsh_chart, bsh_ibymd, bsh_itauto, bsh_ymd, bsh_dc )) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(nSelect)
        End If


        DB_EXECUTE(myCon, nSelect, DbName)

    End Sub

    ''' <summary>
    ''' Creates a table with the is_ layout only when the catalog has no row for it. This layout has
    ''' no upgrade steps, so an existing table is left untouched.
    ''' </summary>
    Private Sub IsCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim nSelect As String = ""

        If _dataTable Is Nothing Then Exit Sub
        ' Any catalog match exits at once; only a table missing from the catalog reaches the
        ' CREATE.
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
        Else
            Exit Sub
        End If

        nSelect = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "

        nSelect = nSelect & " is_chart VARCHAR(8) NOT NULL, "
        nSelect = nSelect & " is_ibymd VARCHAR(8) NOT NULL, "
        nSelect = nSelect & " is_yuhyung VARCHAR(2) NOT NULL, "
        nSelect = nSelect & " is_startymd VARCHAR(8) NOT NULL, "
        nSelect = nSelect & " is_endymd VARCHAR(8) DEFAULT '', "
        nSelect = nSelect & " is_toyakilsu INTEGER DEFAULT 0, "
        nSelect = nSelect & " is_ibwonilsu INTEGER DEFAULT 0, "
        nSelect = nSelect & " is_icuilsu INTEGER  DEFAULT 0, "
        nSelect = nSelect & " is_isoilsu INTEGER  DEFAULT 0, "

        ' The table has no AUTO_INCREMENT column. The composite key allows one row per combination
        ' of is_chart, is_ibymd, is_yuhyung and is_startymd, so MySQL rejects a second insert with
        ' the same four values.
        nSelect = nSelect & " PRIMARY KEY ( is_chart, is_ibymd, is_yuhyung, is_startymd )) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(nSelect)
        End If


        DB_EXECUTE(myCon, nSelect, DbName)

    End Sub


    ''' <summary>
    ''' Creates or upgrades a table with the sn_ layout. Unlike the other three methods it is
    ''' Public. Its upgrade path runs six steps in order, each checked on its own, and the CREATE
    ''' path writes the sn_auto-keyed layout with all of their columns.
    ''' </summary>
    Public Sub SnCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim nSelect As String = ""

        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
        Else
            ' This step checks a column's type, not its presence. Whenever FieldTypeExist does not
            ' report sn_sinbunnum as TEXT, MODIFY changes the column to TEXT.
            If Not FieldTypeExist(DbName, tbName, "sn_sinbunnum", "TEXT") Then

                nSelect = " ALTER TABLE " & DbName & "." & tbName & " "

                nSelect = nSelect & " MODIFY sn_sinbunnum  TEXT "

                DB_EXECUTE(myCon, nSelect, DbName)

            End If


            ' sn_drugmargin is the only column checked for this statement. If sn_drugmargin exists
            ' but sn_schong does not, sn_schong is not added.
            If Not FieldExist(DbName, tbName, "sn_drugmargin") Then


                nSelect = " ALTER TABLE " & DbName & "." & tbName & " "

                nSelect = nSelect & " ADD sn_drugmargin DOUBLE DEFAULT 0, "
                nSelect = nSelect & " ADD sn_schong DOUBLE DEFAULT 0 "

                DB_EXECUTE(myCon, nSelect, DbName)

            End If
            If Not FieldExist(DbName, tbName, "sn_notnapbu") Then


                nSelect = " ALTER TABLE " & DbName & "." & tbName & " "

                nSelect = nSelect & " ADD sn_notnapbu DOUBLE DEFAULT 0 "

                DB_EXECUTE(myCon, nSelect, DbName)

            End If

            ' One check on sn_etc6 guards fifteen columns, sn_etc6 to sn_etc15 and sn_kumak1 to
            ' sn_kumak5. All of them have empty or zero defaults, so existing rows need no
            ' separate data update.
            If Not FieldExist(DbName, tbName, "sn_etc6") Then


                nSelect = " ALTER TABLE " & DbName & "." & tbName & " "

                nSelect = nSelect & " ADD sn_etc6 VARCHAR(255) DEFAULT '', "
                nSelect = nSelect & " ADD sn_etc7 VARCHAR(255) DEFAULT '', "
                nSelect = nSelect & " ADD sn_etc8 VARCHAR(255) DEFAULT '', "
                nSelect = nSelect & " ADD sn_etc9 VARCHAR(255) DEFAULT '', "
                nSelect = nSelect & " ADD sn_etc10 VARCHAR(255) DEFAULT '', "
                nSelect = nSelect & " ADD sn_etc11 VARCHAR(255) DEFAULT '', "
                nSelect = nSelect & " ADD sn_etc12 VARCHAR(255) DEFAULT '', "
                nSelect = nSelect & " ADD sn_etc13 VARCHAR(255) DEFAULT '', "
                nSelect = nSelect & " ADD sn_etc14 VARCHAR(255) DEFAULT '', "
                nSelect = nSelect & " ADD sn_etc15 VARCHAR(255) DEFAULT '', "
                nSelect = nSelect & " ADD sn_kumak1 DOUBLE DEFAULT 0, "
                nSelect = nSelect & " ADD sn_kumak2 DOUBLE DEFAULT 0, "
                nSelect = nSelect & " ADD sn_kumak3 DOUBLE DEFAULT 0, "
                nSelect = nSelect & " ADD sn_kumak4 DOUBLE DEFAULT 0, "
                nSelect = nSelect & " ADD sn_kumak5 DOUBLE DEFAULT 0 "

                DB_EXECUTE(myCon, nSelect, DbName)

            End If

            If Not FieldExist(DbName, tbName, "sn_kimisu") Then

                nSelect = " ALTER TABLE " & DbName & "." & tbName & " "

                ' AFTER sn_kihb makes this step depend on sn_kihb already being in the table.
                ' sn_num1 and sn_num2 have no position clause, so they go to the end.
                nSelect = nSelect & " ADD sn_kimisu double DEFAULT 0 AFTER sn_kihb, "
                nSelect = nSelect & " ADD sn_num1 VARCHAR(13) DEFAULT '', "
                nSelect = nSelect & " ADD sn_num2 VARCHAR(2) DEFAULT '' "


                DB_EXECUTE(myCon, nSelect, DbName)

            End If

            If Not FieldExist(DbName, tbName, "sn_enctype") Then


                nSelect = " ALTER TABLE " & tbName & " "

                ' MySQL fills a new column's default into the rows already present, so every
                ' existing row receives sn_enctype 'Y' when this runs.
                nSelect = nSelect & " ADD sn_enctype VARCHAR(1) DEFAULT 'Y' "


                DB_EXECUTE(myCon, nSelect, DbName)
            End If

            ' A catalogued table stops here after its upgrades and never reaches the CREATE below.
            Exit Sub
        End If

        ' New tables get sn_sinbunnum as TEXT and every column the six steps add, with sn_kimisu
        ' placed right after sn_kihb, so a freshly created table needs none of those steps.
        nSelect = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        nSelect = nSelect & " sn_saup VARCHAR(2) NOT NULL, "
        nSelect = nSelect & " sn_weibgu VARCHAR(2) NOT NULL, "
        nSelect = nSelect & " sn_ymd VARCHAR(8)  NOT NULL, "
        nSelect = nSelect & " sn_number DOUBLE NOT NULL, "
        nSelect = nSelect & " sn_chart VARCHAR(8) NOT NULL, "
        nSelect = nSelect & " sn_yuhyung VARCHAR(2) NOT NULL, "
        nSelect = nSelect & " sn_sunapgu VARCHAR(1) NOT NULL, "
        nSelect = nSelect & " sn_magamgu VARCHAR(1) NOT NULL, "
        nSelect = nSelect & " sn_jinchal VARCHAR(2), "
        nSelect = nSelect & " sn_cash DOUBLE DEFAULT 0, "
        nSelect = nSelect & " sn_card DOUBLE DEFAULT 0, "
        nSelect = nSelect & " sn_misukumak DOUBLE DEFAULT 0, "
        nSelect = nSelect & " sn_misusayu VARCHAR(2) DEFAULT '', "
        nSelect = nSelect & " sn_dckumak DOUBLE DEFAULT 0, "
        nSelect = nSelect & " sn_dcsayu VARCHAR(2) DEFAULT '', "
        nSelect = nSelect & " sn_hbymd VARCHAR(8) DEFAULT '', "
        nSelect = nSelect & " sn_hbkumak DOUBLE DEFAULT 0, "
        nSelect = nSelect & " sn_hbsayu VARCHAR(2) DEFAULT '', "
        nSelect = nSelect & " sn_fymd VARCHAR(8) DEFAULT '', "
        nSelect = nSelect & " sn_lymd VARCHAR(8) DEFAULT '', "
        nSelect = nSelect & " sn_wonsunapkumak DOUBLE DEFAULT 0, "
        nSelect = nSelect & " sn_misutot DOUBLE DEFAULT 0, "
        nSelect = nSelect & " sn_time VARCHAR(8) DEFAULT '', "
        nSelect = nSelect & " sn_chongkumak DOUBLE DEFAULT 0, "
        nSelect = nSelect & " sn_chungkumak DOUBLE DEFAULT 0, "
        nSelect = nSelect & " sn_boninkumak DOUBLE DEFAULT 0, "
        nSelect = nSelect & " sn_bigupkumak DOUBLE DEFAULT 0, "
        nSelect = nSelect & " sn_memoment VARCHAR(255) DEFAULT '', "
        nSelect = nSelect & " sn_username VARCHAR(20) DEFAULT '', "
        nSelect = nSelect & " sn_cashyongkumak DOUBLE DEFAULT 0, "
        nSelect = nSelect & " sn_cashyonggubun VARCHAR(2) DEFAULT '', "
        nSelect = nSelect & " sn_sinbunnum TEXT, "
        nSelect = nSelect & " sn_cashyongnum VARCHAR(20) DEFAULT '', "
        nSelect = nSelect & " sn_jangkumak DOUBLE DEFAULT 0, "
        nSelect = nSelect & " sn_daebulkumak DOUBLE DEFAULT 0, "
        nSelect = nSelect & " sn_sanghankumak DOUBLE DEFAULT 0, "
        nSelect = nSelect & " sn_all100 DOUBLE DEFAULT 0, "
        nSelect = nSelect & " sn_chong DOUBLE DEFAULT 0, "
        nSelect = nSelect & " sn_bchung DOUBLE DEFAULT 0, "
        nSelect = nSelect & " sn_achong DOUBLE DEFAULT 0, "
        nSelect = nSelect & " sn_bchong DOUBLE DEFAULT 0, "

        ' sn_auto sits among the other columns in the list yet becomes the sole primary key below,
        ' which its AUTO_INCREMENT requires.
        nSelect = nSelect & " sn_auto BIGINT NOT NULL AUTO_INCREMENT, "
        nSelect = nSelect & " sn_jymd VARCHAR(8) DEFAULT '', "

        nSelect = nSelect & " sn_jauto BIGINT DEFAULT 0, "

        nSelect = nSelect & " sn_chamgo VARCHAR(255) DEFAULT '', "

        nSelect = nSelect & " sn_prevchong DOUBLE DEFAULT 0, "

        nSelect = nSelect & " sn_prevchung DOUBLE DEFAULT 0, "

        nSelect = nSelect & " sn_prevbon DOUBLE DEFAULT 0, "

        nSelect = nSelect & " sn_prevbigup DOUBLE DEFAULT 0, "

        nSelect = nSelect & " sn_prevjang DOUBLE DEFAULT 0, "

        nSelect = nSelect & " sn_prevdaebul DOUBLE DEFAULT 0, "

        nSelect = nSelect & " sn_prevsang DOUBLE DEFAULT 0, "

        nSelect = nSelect & " sn_prevall100 DOUBLE DEFAULT 0, "

        nSelect = nSelect & " sn_prevallchong DOUBLE DEFAULT 0, "

        nSelect = nSelect & " sn_prevbchung DOUBLE DEFAULT 0, "

        nSelect = nSelect & " sn_prevachong DOUBLE DEFAULT 0, "

        nSelect = nSelect & " sn_prevbchong DOUBLE DEFAULT 0, "

        nSelect = nSelect & " sn_prevcash DOUBLE DEFAULT 0, "

        nSelect = nSelect & " sn_prevcashyong DOUBLE DEFAULT 0, "

        nSelect = nSelect & " sn_prevcard DOUBLE DEFAULT 0, "

        nSelect = nSelect & " sn_prevdc DOUBLE DEFAULT 0, "

        nSelect = nSelect & " sn_prevmisu DOUBLE DEFAULT 0, "

        nSelect = nSelect & " sn_prevhb DOUBLE DEFAULT 0, "

        nSelect = nSelect & " sn_suname VARCHAR(50) DEFAULT '', "
        nSelect = nSelect & " sn_gonghyu VARCHAR(1) DEFAULT '0', "
        nSelect = nSelect & " sn_kwamok VARCHAR(30) DEFAULT '', "
        nSelect = nSelect & " sn_drgcode VARCHAR(6) DEFAULT '', "
        nSelect = nSelect & " sn_bscode VARCHAR(13) DEFAULT '', "
        nSelect = nSelect & " sn_jongbl VARCHAR(1) DEFAULT '', "
        nSelect = nSelect & " sn_pymd VARCHAR(8) DEFAULT '', "
        nSelect = nSelect & " sn_saupno VARCHAR(10) DEFAULT '', "
        nSelect = nSelect & " sn_sangho VARCHAR(60) DEFAULT '', "
        nSelect = nSelect & " sn_daepyo VARCHAR(20) DEFAULT '', "
        nSelect = nSelect & " sn_juso VARCHAR(100) DEFAULT '', "
        nSelect = nSelect & " sn_tongyn CHAR(1) DEFAULT '', "
        nSelect = nSelect & " sn_tongjang CHAR(2) DEFAULT '', "

        nSelect = nSelect & " sn_kicash DOUBLE DEFAULT 0, "
        nSelect = nSelect & " sn_kicard DOUBLE DEFAULT 0, "
        nSelect = nSelect & " sn_kicashyong DOUBLE DEFAULT 0, "
        nSelect = nSelect & " sn_kidc DOUBLE DEFAULT 0, "
        nSelect = nSelect & " sn_kihb DOUBLE DEFAULT 0, "
        nSelect = nSelect & " sn_kimisu DOUBLE DEFAULT 0, "

        nSelect = nSelect & " sn_etc1 VARCHAR(255) DEFAULT '', "
        nSelect = nSelect & " sn_etc2 VARCHAR(255) DEFAULT '', "
        nSelect = nSelect & " sn_etc3 VARCHAR(255) DEFAULT '', "
        nSelect = nSelect & " sn_etc4 VARCHAR(255) DEFAULT '', "
        nSelect = nSelect & " sn_etc5 VARCHAR(255) DEFAULT '', "


        nSelect = nSelect & " sn_drugmargin DOUBLE DEFAULT 0, "
        nSelect = nSelect & " sn_schong DOUBLE DEFAULT 0, "

        nSelect = nSelect & " sn_notnapbu DOUBLE DEFAULT 0, "

        nSelect = nSelect & " sn_etc6 VARCHAR(255) DEFAULT '', "
        nSelect = nSelect & " sn_etc7 VARCHAR(255) DEFAULT '', "
        nSelect = nSelect & " sn_etc8 VARCHAR(255) DEFAULT '', "
        nSelect = nSelect & " sn_etc9 VARCHAR(255) DEFAULT '', "
        nSelect = nSelect & " sn_etc10 VARCHAR(255) DEFAULT '', "
        nSelect = nSelect & " sn_etc11 VARCHAR(255) DEFAULT '', "
        nSelect = nSelect & " sn_etc12 VARCHAR(255) DEFAULT '', "
        nSelect = nSelect & " sn_etc13 VARCHAR(255) DEFAULT '', "
        nSelect = nSelect & " sn_etc14 VARCHAR(255) DEFAULT '', "
        nSelect = nSelect & " sn_etc15 VARCHAR(255) DEFAULT '', "

        nSelect = nSelect & " sn_kumak1 DOUBLE DEFAULT 0, "
        nSelect = nSelect & " sn_kumak2 DOUBLE DEFAULT 0, "
        nSelect = nSelect & " sn_kumak3 DOUBLE DEFAULT 0, "
        nSelect = nSelect & " sn_kumak4 DOUBLE DEFAULT 0, "
        nSelect = nSelect & " sn_kumak5 DOUBLE DEFAULT 0, "

        nSelect = nSelect & " sn_num1 VARCHAR(13) DEFAULT '', "
        nSelect = nSelect & " sn_num2 VARCHAR(2) DEFAULT '', "
        nSelect = nSelect & " sn_enctype VARCHAR(1) DEFAULT 'Y', "

        nSelect = nSelect & " PRIMARY KEY ( sn_auto  ), "
        ' snIndex starts with sn_chart and sn_ymd, while snindex1 starts with sn_saup, sn_weibgu
        ' and sn_ymd. A query filtering on a leading part of either column list can use that
        ' index.
        nSelect = nSelect & " INDEX snIndex ( sn_chart, sn_ymd, sn_number, sn_weibgu ), "
        nSelect = nSelect & " INDEX snindex1 ( sn_saup, sn_weibgu, sn_ymd, sn_number, sn_chart, sn_yuhyung, sn_sunapgu, sn_magamgu ) )"

        ' As in the other creators, the CREATE text goes to _dbEngineService only when WSREC.DBEtc
        ' is "4", and DB_EXECUTE runs it either way.
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(nSelect)
        End If


        DB_EXECUTE(myCon, nSelect, DbName)
    End Sub

End Class
