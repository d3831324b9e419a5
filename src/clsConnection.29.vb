' Creates or upgrades MySQL tables in a given database, one method per table layout. Each method
' takes an open MySqlConnection, a database name and a table name, and first looks the pair up in
' the shared _dataTable through its 데이터베이스 and 테이블명 columns. If the table is not listed, the
' method builds a CREATE TABLE IF NOT EXISTS statement, passes it to _dbEngineService when
' WSREC.DBEtc is "4", and then runs it with DB_EXECUTE. If the table is listed, F0202Create,
' F0203Create and F0204Create add or change columns one group at a time, guided by FieldExist or
' FieldTypeExist, while the other methods return at once. _dataTable must be loaded before any of
' these are called, because when it is Nothing every method returns without running any SQL.
Option Strict Off
Option Explicit On
Imports MySql.Data.MySqlClient
Imports System.Windows.Forms
Imports ConvenientLib.clsCommon
Imports pelnodexVarSetup.clsVarSetup
Imports System.Data.SqlClient
Imports ConvenientLib

Partial Public Class clsConnection

    ''' <summary>
    ''' Creates the f0202 table, or brings an existing one up to date by adding column groups it
    ''' lacks. The table's place in _dataTable decides which path runs, and the two paths never both
    ''' run in one call.
    ''' </summary>
    Private Sub F0202Create(ByVal myCon As MySqlConnection, DbName As String, tbName As String)

        Dim SQ As String = ""

        ' With no table listing, the method cannot tell creation from migration, so it does
        ' neither and leaves the schema as it is.
        If _dataTable Is Nothing Then
            Exit Sub
        End If

        ' A match means the table already exists, so the Else branch migrates it and exits. No
        ' match falls through the empty Then branch to the CREATE statement below. For example,
        ' DbName "a" and tbName "b" build the filter 데이터베이스 = 'a' AND 테이블명 = 'b'.
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then


        Else

            ' Only the first column of each group is probed, and it stands for the whole group: if
            ' it is present, the rest of that group is assumed present. A column added later
            ' therefore needs its own block and probe, because databases that already have this
            ' marker would never run an addition placed here.
            If FieldExist(DbName, tbName, "f0202_cjaeryokumak") = False Then
                ' All columns in a group are added by one ALTER statement, so they appear
                ' together. On existing rows, MySQL fills NOT NULL numeric columns that have no
                ' default with 0.
                SQ = " ALTER TABLE " + DbName + "." + tbName + " "
                SQ = SQ + " ADD f0202_cjaeryokumak DOUBLE NOT NULL, "
                SQ = SQ + " ADD f0202_sjaeryokumak DOUBLE NOT NULL "
                DB_EXECUTE(myCon, SQ, DbName)

            End If


            ' Second group, probed by f0202_cachongkumak. It is checked separately from the first
            ' group, so a table that has one group but not the other still gets the missing one.
            If FieldExist(DbName, tbName, "f0202_cachongkumak") = False Then
                SQ = " ALTER TABLE " + DbName + "." + tbName + " "
                SQ = SQ + " ADD f0202_cachongkumak DOUBLE NOT NULL, "
                SQ = SQ + " ADD f0202_sachongkumak DOUBLE NOT NULL "
                DB_EXECUTE(myCon, SQ, DbName)

            End If

            ' Four-column group. Only f0202_bhbonminus is checked before all four are added.
            If FieldExist(DbName, tbName, "f0202_bhbonminus") = False Then
                SQ = " ALTER TABLE " + DbName + "." + tbName + " "
                SQ = SQ + " ADD f0202_bhbonminus DOUBLE NOT NULL, "
                SQ = SQ + " ADD f0202_bhbonadd DOUBLE NOT NULL, "
                SQ = SQ + " ADD f0202_cbhbonkumak DOUBLE NOT NULL, "
                SQ = SQ + " ADD f0202_sbhbonkumak DOUBLE NOT NULL "
                DB_EXECUTE(myCon, SQ, DbName)

            End If

            ' The largest group, ten columns in all, with f0202_pbonminus as the marker for all of
            ' them.
            If FieldExist(DbName, tbName, "f0202_pbonminus") = False Then
                SQ = " ALTER TABLE " + DbName + "." + tbName + " "
                SQ = SQ + " ADD f0202_pbonminus DOUBLE NOT NULL, "
                SQ = SQ + " ADD f0202_pbonadd DOUBLE NOT NULL, "
                SQ = SQ + " ADD f0202_cpchongkumak DOUBLE NOT NULL, "
                SQ = SQ + " ADD f0202_cpbonkumak DOUBLE NOT NULL, "
                SQ = SQ + " ADD f0202_cpchungkumak DOUBLE NOT NULL, "
                SQ = SQ + " ADD f0202_cpbchungkumak DOUBLE NOT NULL, "
                SQ = SQ + " ADD f0202_spchongkumak DOUBLE NOT NULL, "
                SQ = SQ + " ADD f0202_spbonkumak DOUBLE NOT NULL, "
                SQ = SQ + " ADD f0202_spchungkumak DOUBLE NOT NULL, "
                SQ = SQ + " ADD f0202_spbchungkumak DOUBLE NOT NULL "
                DB_EXECUTE(myCon, SQ, DbName)

            End If

            ' The last group. Each block runs its own DB_EXECUTE, so these groups are applied as
            ' separate statements rather than as one transaction.
            If FieldExist(DbName, tbName, "f0202_sbonminus") = False Then
                SQ = " ALTER TABLE " + DbName + "." + tbName + " "
                SQ = SQ + " ADD f0202_sbonminus DOUBLE NOT NULL, "
                SQ = SQ + " ADD f0202_sbonadd DOUBLE NOT NULL "
                DB_EXECUTE(myCon, SQ, DbName)

            End If

            ' This return keeps an existing table from reaching the CREATE statement, which would
            ' be a no-op anyway because of IF NOT EXISTS.
            Exit Sub


        End If

        ' IF NOT EXISTS is a second guard: if _dataTable is stale and leaves out a table that does
        ' exist, this statement does nothing instead of failing. This column list must stay in
        ' step with the migration blocks above, so that a new table and an upgraded one end up
        ' with the same columns.
        SQ = " CREATE TABLE IF NOT EXISTS " + DbName + "." + tbName + " ( "
        SQ = SQ + " f0202_schasu VARCHAR(8) NOT NULL, "
        SQ = SQ + " f0202_jupnum VARCHAR(8) NOT NULL, "
        SQ = SQ + " f0202_mcnum VARCHAR(5) NOT NULL, "
        SQ = SQ + " f0202_chilyun VARCHAR(3) NOT NULL, "
        SQ = SQ + " f0202_cnum VARCHAR(10) NOT NULL, "
        SQ = SQ + " f0202_milyun VARCHAR(5) NOT NULL, "
        SQ = SQ + " f0202_gigan VARCHAR(16) DEFAULT '', "
        SQ = SQ + " f0202_bojonggubun VARCHAR(1) DEFAULT '', "
        SQ = SQ + " f0202_damdangtim VARCHAR(35) DEFAULT '', "
        SQ = SQ + " f0202_damdangjo VARCHAR(35) DEFAULT '', "
        SQ = SQ + " f0202_damdangname VARCHAR(35) DEFAULT '', "
        SQ = SQ + " f0202_tel VARCHAR(20) DEFAULT '', "
        SQ = SQ + " f0202_suname VARCHAR(50) DEFAULT '', "
        SQ = SQ + " f0202_saupkiho VARCHAR(11) DEFAULT '', "
        SQ = SQ + " f0202_bonhwankumak DOUBLE, "
        SQ = SQ + " f0202_bonaddkumak DOUBLE, "
        SQ = SQ + " f0202_jinyuhyung VARCHAR(2) DEFAULT '', "
        SQ = SQ + " f0202_jungno VARCHAR(20) DEFAULT '', "
        SQ = SQ + " f0202_chojin DOUBLE, "
        SQ = SQ + " f0202_jaejin DOUBLE, "
        SQ = SQ + " f0202_cchongkumak DOUBLE, "
        SQ = SQ + " f0202_cboninkumak DOUBLE, "
        SQ = SQ + " f0202_csangkumak DOUBLE, "
        SQ = SQ + " f0202_cctkumak DOUBLE, "
        SQ = SQ + " f0202_cchungkumak DOUBLE, "
        SQ = SQ + " f0202_jo1kumak DOUBLE, "
        SQ = SQ + " f0202_jo2kumak DOUBLE, "
        SQ = SQ + " f0202_gubun VARCHAR(1) DEFAULT '', "
        SQ = SQ + " f0202_schongkumak DOUBLE, "
        SQ = SQ + " f0202_sboninkumak DOUBLE, "
        SQ = SQ + " f0202_ssangkumak DOUBLE, "
        SQ = SQ + " f0202_sbokumak DOUBLE, "
        SQ = SQ + " f0202_ssutakkumak DOUBLE, "
        SQ = SQ + " f0202_ssimsakumak DOUBLE, "
        SQ = SQ + " f0202_chojinhaesu INTEGER, "
        SQ = SQ + " f0202_jaejinhaesu INTEGER, "
        SQ = SQ + " f0202_chogasanhaesu INTEGER, "
        SQ = SQ + " f0202_jaegasanhaesu INTEGER, "
        SQ = SQ + " f0202_naewonilsu INTEGER, "
        SQ = SQ + " f0202_toyakilsu INTEGER, "
        SQ = SQ + " f0202_cherhaesu INTEGER, "
        SQ = SQ + " f0202_gaesiil VARCHAR(8) DEFAULT '', "
        SQ = SQ + " f0202_specialkiho VARCHAR(4) DEFAULT '', "
        SQ = SQ + " f0202_juskcode VARCHAR(10) DEFAULT '', "
        SQ = SQ + " f0202_bigo INTEGER, "
        SQ = SQ + " f0202_mrikumak DOUBLE, "
        SQ = SQ + " f0202_cchong DOUBLE DEFAULT 0, "
        SQ = SQ + " f0202_cachong DOUBLE DEFAULT 0, "
        SQ = SQ + " f0202_cbchong DOUBLE DEFAULT 0, "
        SQ = SQ + " f0202_cbchung DOUBLE DEFAULT 0, "
        SQ = SQ + " f0202_schong DOUBLE DEFAULT 0, "
        SQ = SQ + " f0202_sbchung DOUBLE DEFAULT 0, "
        SQ = SQ + " f0202_ssbchung DOUBLE DEFAULT 0, "
        SQ = SQ + " f0202_gongsang VARCHAR(1) DEFAULT ' ', "
        SQ = SQ + " f0202_cjiwon DOUBLE DEFAULT 0, "
        SQ = SQ + " f0202_sjiwon DOUBLE DEFAULT 0, "
        SQ = SQ + " f0202_cjangkumak DOUBLE DEFAULT 0, "
        SQ = SQ + " f0202_sjangkumak DOUBLE DEFAULT 0, "
        SQ = SQ + " f0202_cdrugmargin DOUBLE DEFAULT 0, "
        SQ = SQ + " f0202_cschong DOUBLE DEFAULT 0, "
        SQ = SQ + " f0202_sdrugmargin DOUBLE DEFAULT 0, "
        SQ = SQ + " f0202_sschong DOUBLE DEFAULT 0, "
        ' From here on, the columns are the ones the migration groups add, declared the same way
        ' (DOUBLE NOT NULL with no default). A fresh table then matches an upgraded one.
        SQ = SQ + " f0202_cjaeryokumak DOUBLE NOT NULL, "
        SQ = SQ + " f0202_sjaeryokumak DOUBLE NOT NULL, "
        SQ = SQ + " f0202_cachongkumak DOUBLE NOT NULL, "
        SQ = SQ + " f0202_sachongkumak DOUBLE NOT NULL, "
        SQ = SQ + " f0202_bhbonminus DOUBLE NOT NULL, "
        SQ = SQ + " f0202_bhbonadd DOUBLE NOT NULL, "
        SQ = SQ + " f0202_cbhbonkumak DOUBLE NOT NULL, "
        SQ = SQ + " f0202_sbhbonkumak DOUBLE NOT NULL, "
        SQ = SQ + " f0202_pbonminus DOUBLE NOT NULL, "
        SQ = SQ + " f0202_pbonadd DOUBLE NOT NULL, "
        SQ = SQ + " f0202_cpchongkumak DOUBLE NOT NULL, "
        SQ = SQ + " f0202_cpbonkumak DOUBLE NOT NULL, "
        SQ = SQ + " f0202_cpchungkumak DOUBLE NOT NULL, "
        SQ = SQ + " f0202_cpbchungkumak DOUBLE NOT NULL, "
        SQ = SQ + " f0202_spchongkumak DOUBLE NOT NULL, "
        SQ = SQ + " f0202_spbonkumak DOUBLE NOT NULL, "
        SQ = SQ + " f0202_spchungkumak DOUBLE NOT NULL, "
        SQ = SQ + " f0202_spbchungkumak DOUBLE NOT NULL, "
        SQ = SQ + " f0202_sbonminus DOUBLE NOT NULL, "
        SQ = SQ + " f0202_sbonadd DOUBLE NOT NULL, "
        ' The key leaves out f0202_cnum even though that column is NOT NULL. Two rows that differ
        ' only in cnum would collide, because they share schasu, jupnum, mcnum, chilyun and
        ' milyun.
        SQ = SQ + " PRIMARY KEY( f0202_schasu, f0202_jupnum, f0202_mcnum, f0202_chilyun, f0202_milyun )) "


        ' Only CREATE statements reach the engine service. The ALTER statements in the migration
        ' branch are run directly and never appended.
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(SQ)
        End If

        ' The statement is sent to the engine service first and then executed on myCon, so with
        ' DBEtc "4" the same CREATE text goes to both.
        DB_EXECUTE(myCon, SQ, DbName)


    End Sub


    ''' <summary>
    ''' Creates the f0203 table, or, when it is already listed, adds two columns and adjusts the
    ''' type of f0203_ycode. The two upgrades are checked independently, so either or both may run
    ''' in one call.
    ''' </summary>
    Private Sub F0203Create(ByVal myCon As MySqlConnection, DbName As String, tbName As String)

        Dim SQ As String = ""

        If _dataTable Is Nothing Then
            Exit Sub
        End If

        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then


        Else

            ' f0203_bsayu is the marker, but f0203_index is added along with it. A table that
            ' already has f0203_bsayu is assumed to have f0203_index as well.
            If FieldExist(DbName, tbName, "f0203_bsayu") = False Then
                SQ = " ALTER TABLE " + DbName + "." + tbName + " "
                SQ = SQ + " ADD f0203_index VARCHAR(1) DEFAULT '0', "
                SQ = SQ + " ADD f0203_bsayu VARCHAR(8) DEFAULT '' "
                DB_EXECUTE(myCon, SQ, DbName)

            End If

            ' This check is on the column's declared type rather than on whether it exists. If
            ' f0203_ycode is reported as anything other than varchar(9), it is redefined below as
            ' VARCHAR(9) NOT NULL.
            If FieldTypeExist(DbName, tbName, "f0203_ycode", "varchar(9)") = False Then

                SQ = " ALTER TABLE " + DbName + "." + tbName + " "
                SQ = SQ + " MODIFY f0203_ycode VARCHAR(9) NOT NULL "
                DB_EXECUTE(myCon, SQ, DbName)

            End If

            ' Both upgrades have been considered by this point. An existing table is never
            ' recreated.
            Exit Sub


        End If


        ' The CREATE path already includes f0203_index and f0203_bsayu, so a new table needs
        ' neither ALTER on a later run.
        SQ = " CREATE TABLE IF NOT EXISTS " + DbName + "." + tbName + " ( "
        SQ = SQ + " f0203_schasu VARCHAR(8) NOT NULL, "
        SQ = SQ + " f0203_jupnum VARCHAR(8) NOT NULL, "
        SQ = SQ + " f0203_mcnum VARCHAR(5) NOT NULL, "
        SQ = SQ + " f0203_chilyun VARCHAR(3) NOT NULL, "
        SQ = SQ + " f0203_cnum VARCHAR(10) NOT NULL, "
        SQ = SQ + " f0203_milyun VARCHAR(5) NOT NULL, "
        ' f0203_julnum and f0203_dup are INTEGER here and are both part of the key. Rows that
        ' share every other key field are kept apart by dup.
        SQ = SQ + " f0203_julnum INTEGER  NOT NULL , "
        SQ = SQ + " f0203_dup INTEGER NOT NULL, "
        SQ = SQ + " f0203_gubun VARCHAR(1) DEFAULT '', "
        SQ = SQ + " f0203_sayu VARCHAR(2) NOT NULL, "
        SQ = SQ + " f0203_jokumak DOUBLE, "
        SQ = SQ + " f0203_reason VARCHAR(2) DEFAULT '', "
        SQ = SQ + " f0203_bigo TEXT, "
        SQ = SQ + " f0203_ycode VARCHAR(9) DEFAULT '', "
        SQ = SQ + " f0203_danga DOUBLE DEFAULT 0, "
        SQ = SQ + " f0203_ilto DOUBLE DEFAULT 0, "
        SQ = SQ + " f0203_chongto INTEGER DEFAULT 0, "
        SQ = SQ + " f0203_sebusayu VARCHAR(2) DEFAULT '', "
        SQ = SQ + " f0203_htoyak FLOAT DEFAULT 0, "
        SQ = SQ + " f0203_mdanga DOUBLE DEFAULT 0, "
        SQ = SQ + " f0203_drugmargin DOUBLE DEFAULT 0, "
        SQ = SQ + " f0203_index VARCHAR(1) DEFAULT '0', "
        SQ = SQ + " f0203_bsayu VARCHAR(8) DEFAULT '', "
        ' A nine-column key: rows can differ only in f0203_sayu and still be distinct. For
        ' example, the same julnum and dup with sayu values "01" and "02" give two rows.
        SQ = SQ + " PRIMARY KEY ( f0203_schasu, f0203_jupnum, f0203_mcnum, f0203_chilyun, f0203_cnum, f0203_milyun, f0203_julnum, f0203_dup, f0203_sayu )) "


        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(SQ)
        End If

        DB_EXECUTE(myCon, SQ, DbName)


    End Sub

    ''' <summary>
    ''' Creates the f0204 table, or adds the column groups it lacks. This follows the same
    ''' marker-per-group pattern as F0202Create, but uses f0204-prefixed names and a different set
    ''' of groups.
    ''' </summary>
    Private Sub F0204Create(ByVal myCon As MySqlConnection, DbName As String, tbName As String)

        Dim SQ As String = ""

        If _dataTable Is Nothing Then
            Exit Sub
        End If

        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then


        Else

            ' Adds the two ...achongkumak columns when f0204_cachongkumak is absent.
            If FieldExist(DbName, tbName, "f0204_cachongkumak") = False Then
                SQ = " ALTER TABLE " + DbName + "." + tbName + " "
                SQ = SQ + " ADD f0204_cachongkumak DOUBLE NOT NULL, "
                SQ = SQ + " ADD f0204_sachongkumak DOUBLE NOT NULL "
                DB_EXECUTE(myCon, SQ, DbName)

            End If

            ' The marker here is f0204_sbhbonminus, and the group adds f0204_sbhbonadd rather than
            ' a bhbonadd column. The CREATE list below uses the same names, so new and upgraded
            ' tables agree.
            If FieldExist(DbName, tbName, "f0204_sbhbonminus") = False Then
                SQ = " ALTER TABLE " + DbName + "." + tbName + " "
                SQ = SQ + " ADD f0204_sbhbonminus DOUBLE NOT NULL, "
                SQ = SQ + " ADD f0204_sbhbonadd DOUBLE NOT NULL, "
                SQ = SQ + " ADD f0204_cbhbonkumak DOUBLE NOT NULL, "
                SQ = SQ + " ADD f0204_sbhbonkumak DOUBLE NOT NULL "
                DB_EXECUTE(myCon, SQ, DbName)

            End If

            ' The ten-column group, probed by f0204_pbonminus alone.
            If FieldExist(DbName, tbName, "f0204_pbonminus") = False Then
                SQ = " ALTER TABLE " + DbName + "." + tbName + " "
                SQ = SQ + " ADD f0204_pbonminus DOUBLE NOT NULL, "
                SQ = SQ + " ADD f0204_pbonadd DOUBLE NOT NULL, "
                SQ = SQ + " ADD f0204_cpchongkumak DOUBLE NOT NULL, "
                SQ = SQ + " ADD f0204_cpbonkumak DOUBLE NOT NULL, "
                SQ = SQ + " ADD f0204_cpchungkumak DOUBLE NOT NULL, "
                SQ = SQ + " ADD f0204_cpbchungkumak DOUBLE NOT NULL, "
                SQ = SQ + " ADD f0204_spchongkumak DOUBLE NOT NULL, "
                SQ = SQ + " ADD f0204_spbonkumak DOUBLE NOT NULL, "
                SQ = SQ + " ADD f0204_spchungkumak DOUBLE NOT NULL, "
                SQ = SQ + " ADD f0204_spbchungkumak DOUBLE NOT NULL "
                DB_EXECUTE(myCon, SQ, DbName)

            End If

            ' Last group, run as its own statement like the others.
            If FieldExist(DbName, tbName, "f0204_sbonminus") = False Then
                SQ = " ALTER TABLE " + DbName + "." + tbName + " "
                SQ = SQ + " ADD f0204_sbonminus DOUBLE NOT NULL, "
                SQ = SQ + " ADD f0204_sbonadd DOUBLE NOT NULL "

                DB_EXECUTE(myCon, SQ, DbName)

            End If

            ' Migration ends here, so an existing table never reaches the CREATE statement.
            Exit Sub


        End If

        ' The trailing NOT NULL columns mirror the four migration groups above and must be kept in
        ' step with them.
        SQ = " CREATE TABLE IF NOT EXISTS " + DbName + "." + tbName + " ( "
        SQ = SQ + " f0204_schasu VARCHAR(8) NOT NULL, "
        SQ = SQ + " f0204_jupnum VARCHAR(8) NOT NULL, "
        SQ = SQ + " f0204_mcnum VARCHAR(5) NOT NULL, "
        SQ = SQ + " f0204_chilyun VARCHAR(3) NOT NULL, "
        SQ = SQ + " f0204_cnum VARCHAR(10) NOT NULL, "
        SQ = SQ + " f0204_cgunsusogae DOUBLE, "
        SQ = SQ + " f0204_cchongsogae DOUBLE, "
        SQ = SQ + " f0204_cbonsogae DOUBLE, "
        SQ = SQ + " f0204_csangkumak DOUBLE, "
        SQ = SQ + " f0204_cchungsogae DOUBLE, "
        SQ = SQ + " f0204_sgunsusogae DOUBLE, "
        SQ = SQ + " f0204_schongsogae DOUBLE, "
        SQ = SQ + " f0204_sbonsogae DOUBLE, "
        SQ = SQ + " f0204_ssangkumak DOUBLE, "
        SQ = SQ + " f0204_sbosogae DOUBLE, "
        SQ = SQ + " f0204_sbonhwansogae DOUBLE, "
        SQ = SQ + " f0204_sbonaddsogae DOUBLE, "
        SQ = SQ + " f0204_ssutaksogae DOUBLE, "
        SQ = SQ + " f0204_ssimsasogae DOUBLE, "
        SQ = SQ + " f0204_jgunsu DOUBLE, "
        SQ = SQ + " f0204_jchongsogae DOUBLE, "
        SQ = SQ + " f0204_ggunsu DOUBLE, "
        SQ = SQ + " f0204_gjosogae DOUBLE, "
        SQ = SQ + " f0204_cchong DOUBLE DEFAULT 0, "
        SQ = SQ + " f0204_cbchung DOUBLE DEFAULT 0, "
        SQ = SQ + " f0204_ccbchung DOUBLE DEFAULT 0, "
        SQ = SQ + " f0204_schong DOUBLE DEFAULT 0, "
        SQ = SQ + " f0204_sbchung DOUBLE DEFAULT 0, "
        SQ = SQ + " f0204_ssbchung DOUBLE DEFAULT 0, "
        SQ = SQ + " f0204_cjiwon DOUBLE DEFAULT 0, "
        SQ = SQ + " f0204_sjiwon DOUBLE DEFAULT 0, "
        SQ = SQ + " f0204_cjangsogae DOUBLE DEFAULT 0, "
        SQ = SQ + " f0204_sjangsogae DOUBLE DEFAULT 0, "
        SQ = SQ + " f0204_cdrugmargin DOUBLE DEFAULT 0, "
        SQ = SQ + " f0204_cschong DOUBLE DEFAULT 0, "
        SQ = SQ + " f0204_sdrugmargin DOUBLE DEFAULT 0, "
        SQ = SQ + " f0204_sschong DOUBLE DEFAULT 0, "
        SQ = SQ + " f0204_jdrugmargin DOUBLE DEFAULT 0, "
        SQ = SQ + " f0204_cachongkumak DOUBLE NOT NULL, "
        SQ = SQ + " f0204_sachongkumak DOUBLE NOT NULL, "
        SQ = SQ + " f0204_sbhbonminus DOUBLE NOT NULL, "
        SQ = SQ + " f0204_sbhbonadd DOUBLE NOT NULL, "
        SQ = SQ + " f0204_cbhbonkumak DOUBLE NOT NULL, "
        SQ = SQ + " f0204_sbhbonkumak DOUBLE NOT NULL, "
        SQ = SQ + " f0204_pbonminus DOUBLE NOT NULL, "
        SQ = SQ + " f0204_pbonadd DOUBLE NOT NULL, "
        SQ = SQ + " f0204_cpchongkumak DOUBLE NOT NULL, "
        SQ = SQ + " f0204_cpbonkumak DOUBLE NOT NULL, "
        SQ = SQ + " f0204_cpchungkumak DOUBLE NOT NULL, "
        SQ = SQ + " f0204_cpbchungkumak DOUBLE NOT NULL, "
        SQ = SQ + " f0204_spchongkumak DOUBLE NOT NULL, "
        SQ = SQ + " f0204_spbonkumak DOUBLE NOT NULL, "
        SQ = SQ + " f0204_spchungkumak DOUBLE NOT NULL, "
        SQ = SQ + " f0204_spbchungkumak DOUBLE NOT NULL, "
        SQ = SQ + " f0204_sbonminus DOUBLE NOT NULL, "
        SQ = SQ + " f0204_sbonadd DOUBLE NOT NULL, "
        ' The key has only four columns, so each schasu, jupnum, mcnum and chilyun combination
        ' holds at most one row. This matches the subtotal-style columns, with no line numbers in
        ' the key.
        SQ = SQ + " PRIMARY KEY ( f0204_schasu, f0204_jupnum, f0204_mcnum, f0204_chilyun )) "


        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(SQ)
        End If

        DB_EXECUTE(myCon, SQ, DbName)

    End Sub

    ''' <summary>
    ''' Creates the f0205 table only when it is not listed. There is no migration path, so a column
    ''' added to this list will not reach tables that already exist.
    ''' </summary>
    Private Sub F0205Create(ByVal myCon As MySqlConnection, DbName As String, tbName As String)

        Dim SQ As String = ""

        If _dataTable Is Nothing Then
            Exit Sub
        End If

        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then

        Else
            ' An existing table is left untouched, with no column checks at all.
            Exit Sub
        End If


        SQ = " CREATE TABLE IF NOT EXISTS " + DbName + "." + tbName + " ( "
        SQ = SQ + " f0205_schasu VARCHAR(8) NOT NULL , "
        SQ = SQ + " f0205_jupnum VARCHAR(8) NOT NULL , "
        SQ = SQ + " f0205_mcnum VARCHAR(5) NOT NULL , "
        SQ = SQ + " f0205_chilyun VARCHAR(3) NOT NULL , "
        SQ = SQ + " f0205_cnum VARCHAR(10) NOT NULL, "
        SQ = SQ + " f0205_milyun VARCHAR(5) NOT NULL , "
        ' f0205_julnum is VARCHAR(4) here, where F0203 and F0208 use INTEGER, so its key order is
        ' string order: "10" sorts before "9".
        SQ = SQ + " f0205_julnum VARCHAR(4) NOT NULL , "
        SQ = SQ + " f0205_sutakkiho VARCHAR(8) DEFAULT '', "
        SQ = SQ + " f0205_sutakkumak DOUBLE, "
        SQ = SQ + " f0205_chcode VARCHAR(2) DEFAULT '', "
        SQ = SQ + " f0205_bigo TEXT, "
        ' The six-column key leaves out f0205_cnum, as F0202 does.
        SQ = SQ + " PRIMARY KEY ( f0205_schasu, f0205_jupnum, f0205_mcnum, f0205_chilyun, f0205_milyun, f0205_julnum )) "


        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(SQ)
        End If

        DB_EXECUTE(myCon, SQ, DbName)

    End Sub

    ''' <summary>
    ''' Creates the f0206 table when it is not listed, and otherwise returns without checking its
    ''' columns.
    ''' </summary>
    Private Sub F0206Create(ByVal myCon As MySqlConnection, DbName As String, tbName As String)

        Dim SQ As String = ""

        If _dataTable Is Nothing Then
            Exit Sub
        End If

        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then

        Else
            Exit Sub
        End If

        SQ = " CREATE TABLE IF NOT EXISTS " + DbName + "." + tbName + " ( "
        SQ = SQ + " f0206_schasu VARCHAR(8) NOT NULL, "
        SQ = SQ + " f0206_jupnum VARCHAR(8) NOT NULL, "
        SQ = SQ + " f0206_mcnum VARCHAR(5) NOT NULL, "
        SQ = SQ + " f0206_chilyun VARCHAR(3) NOT NULL, "
        SQ = SQ + " f0206_cnum VARCHAR(10) NOT NULL, "
        SQ = SQ + " f0206_milyun VARCHAR(5) NOT NULL, "
        ' f0206_gyobu is NOT NULL because it is part of the primary key below.
        SQ = SQ + " f0206_gyobu VARCHAR(13) NOT NULL, "
        SQ = SQ + " f0206_julnum VARCHAR(4) NOT NULL, "
        SQ = SQ + " f0206_dup INTEGER NOT NULL, "
        SQ = SQ + " f0206_sayu VARCHAR(2) DEFAULT '', "
        SQ = SQ + " f0206_johaesu DOUBLE, "
        SQ = SQ + " f0206_bigo TEXT, "
        ' f0206_dup comes last in the key and separates rows that match on every other key column,
        ' including gyobu and julnum.
        SQ = SQ + " PRIMARY KEY ( f0206_schasu, f0206_jupnum, f0206_mcnum, f0206_chilyun, f0206_cnum, f0206_milyun, f0206_gyobu, f0206_julnum, f0206_dup )) "


        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(SQ)
        End If

        DB_EXECUTE(myCon, SQ, DbName)

    End Sub


    ''' <summary>
    ''' Creates the f0207 table when it is not listed. Existing tables are not checked or upgraded.
    ''' </summary>
    Private Sub F0207Create(ByVal myCon As MySqlConnection, DbName As String, tbName As String)

        Dim SQ As String = ""

        If _dataTable Is Nothing Then
            Exit Sub
        End If

        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then

        Else
            Exit Sub
        End If

        SQ = " CREATE TABLE IF NOT EXISTS " + DbName + "." + tbName + " ( "
        SQ = SQ + " f0207_schasu VARCHAR(8) NOT NULL, "
        SQ = SQ + " f0207_jupnum VARCHAR(8) NOT NULL, "
        SQ = SQ + " f0207_mcnum VARCHAR(5) NOT NULL, "
        SQ = SQ + " f0207_chilyun VARCHAR(3) NOT NULL, "
        SQ = SQ + " f0207_cnum VARCHAR(10) NOT NULL, "
        ' The numeric columns default to 0, so inserts that list only key columns store zeros
        ' rather than NULLs.
        SQ = SQ + " f0207_chadlg DOUBLE DEFAULT 0, "
        SQ = SQ + " f0207_chongjinhaesu DOUBLE DEFAULT 0, "
        SQ = SQ + " f0207_workilsu DOUBLE DEFAULT 0, "
        SQ = SQ + " f0207_docsu DOUBLE DEFAULT 0, "
        SQ = SQ + " f0207_chongjinkumak DOUBLE DEFAULT 0, "
        SQ = SQ + " f0207_jinchagamkumak DOUBLE DEFAULT 0, "
        ' The same four-column key as F0204, so there is at most one row per schasu, jupnum, mcnum
        ' and chilyun.
        SQ = SQ + " PRIMARY KEY ( f0207_schasu, f0207_jupnum, f0207_mcnum, f0207_chilyun )) "


        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(SQ)
        End If

        DB_EXECUTE(myCon, SQ, DbName)

    End Sub


    ''' <summary>
    ''' Creates the f0208 table when it is not listed. It shares the line layout of F0203 (julnum
    ''' and dup as INTEGER), but f0208_sayu is wider.
    ''' </summary>
    Private Sub F0208Create(ByVal myCon As MySqlConnection, DbName As String, tbName As String)

        Dim SQ As String = ""

        If _dataTable Is Nothing Then
            Exit Sub
        End If

        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then

        Else
            Exit Sub
        End If

        SQ = " CREATE TABLE IF NOT EXISTS " + DbName + "." + tbName + " ( "
        SQ = SQ + " f0208_schasu VARCHAR(8) NOT NULL, "
        SQ = SQ + " f0208_jupnum VARCHAR(8) NOT NULL, "
        SQ = SQ + " f0208_mcnum VARCHAR(5) NOT NULL, "
        SQ = SQ + " f0208_chilyun VARCHAR(3) NOT NULL, "
        SQ = SQ + " f0208_cnum VARCHAR(10) NOT NULL, "
        SQ = SQ + " f0208_milyun VARCHAR(5) NOT NULL, "
        SQ = SQ + " f0208_julnum INTEGER  NOT NULL , "
        SQ = SQ + " f0208_dup INTEGER NOT NULL, "
        ' f0208_sayu is VARCHAR(6) NOT NULL, compared with VARCHAR(2) in F0203, yet it is not part
        ' of this table's key.
        SQ = SQ + " f0208_sayu VARCHAR(6) NOT NULL, "
        SQ = SQ + " f0208_ycode VARCHAR(9) DEFAULT '', "
        SQ = SQ + " f0208_danga DOUBLE DEFAULT 0, "
        SQ = SQ + " f0208_htoyak DOUBLE DEFAULT 0, "
        SQ = SQ + " f0208_ilto DOUBLE DEFAULT 0, "
        SQ = SQ + " f0208_chongto INTEGER DEFAULT 0, "
        SQ = SQ + " f0208_kumak DOUBLE, "
        SQ = SQ + " f0208_bigo TEXT, "
        ' Eight key columns, ending in julnum and dup. Unlike F0203, sayu is excluded, so two rows
        ' that differ only in sayu would collide.
        SQ = SQ + " PRIMARY KEY ( f0208_schasu, f0208_jupnum, f0208_mcnum, f0208_chilyun, f0208_cnum, f0208_milyun, f0208_julnum, f0208_dup )) "


        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(SQ)
        End If

        DB_EXECUTE(myCon, SQ, DbName)

    End Sub

    ''' <summary>
    ''' Creates the f0209 table when it is not listed, with the same key shape as F0206 and a wider
    ''' f0209_sayu.
    ''' </summary>
    Private Sub F0209Create(ByVal myCon As MySqlConnection, DbName As String, tbName As String)

        Dim SQ As String = ""

        If _dataTable Is Nothing Then
            Exit Sub
        End If

        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then

        Else
            Exit Sub
        End If

        SQ = " CREATE TABLE IF NOT EXISTS " + DbName + "." + tbName + " ( "
        SQ = SQ + " f0209_schasu VARCHAR(8) NOT NULL, "
        SQ = SQ + " f0209_jupnum VARCHAR(8) NOT NULL, "
        SQ = SQ + " f0209_mcnum VARCHAR(5) NOT NULL, "
        SQ = SQ + " f0209_chilyun VARCHAR(3) NOT NULL, "
        SQ = SQ + " f0209_cnum VARCHAR(10) NOT NULL, "
        SQ = SQ + " f0209_milyun VARCHAR(5) NOT NULL, "
        SQ = SQ + " f0209_gyobu VARCHAR(13) NOT NULL, "
        SQ = SQ + " f0209_julnum VARCHAR(4) NOT NULL, "
        SQ = SQ + " f0209_dup INTEGER NOT NULL, "
        ' f0209_sayu defaults to '' and stays outside the key, as f0206_sayu does.
        SQ = SQ + " f0209_sayu VARCHAR(6) DEFAULT '', "
        SQ = SQ + " f0209_haesu DOUBLE, "
        SQ = SQ + " f0209_bigo TEXT, "
        SQ = SQ + " PRIMARY KEY ( f0209_schasu, f0209_jupnum, f0209_mcnum, f0209_chilyun, f0209_cnum, f0209_milyun, f0209_gyobu, f0209_julnum, f0209_dup )) "


        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(SQ)
        End If

        DB_EXECUTE(myCon, SQ, DbName)

    End Sub


    ''' <summary>
    ''' Creates the f0401 table when it is not listed. Its key columns (jchasu, tymd, jupsuno,
    ''' chilyun) differ from the f02xx tables.
    ''' </summary>
    Private Sub F0401Create(ByVal myCon As MySqlConnection, DbName As String, tbName As String)

        Dim SQ As String = ""

        If _dataTable Is Nothing Then
            Exit Sub
        End If

        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then

        Else
            Exit Sub
        End If

        SQ = " CREATE TABLE IF NOT EXISTS " + DbName + "." + tbName + " ( "
        SQ = SQ + " f0401_jchasu VARCHAR(8) NOT NULL, "
        SQ = SQ + " f0401_tymd VARCHAR(8) NOT NULL, "
        SQ = SQ + " f0401_jupsuno VARCHAR(8) NOT NULL, "
        SQ = SQ + " f0401_chilyun VARCHAR(3) NOT NULL, "
        SQ = SQ + " f0401_version VARCHAR(3) DEFAULT '', "
        SQ = SQ + " f0401_seosik VARCHAR(4) DEFAULT '', "
        SQ = SQ + " f0401_yoyangkiho VARCHAR(8) DEFAULT '', "
        SQ = SQ + " f0401_jiwoncode VARCHAR(2) DEFAULT '', "
        SQ = SQ + " f0401_simsachasu VARCHAR(8) DEFAULT '', "
        SQ = SQ + " f0401_mcnumber VARCHAR(5) DEFAULT '', "
        SQ = SQ + " f0401_chungdanwi VARCHAR(1) DEFAULT '', "
        SQ = SQ + " f0401_bojonggubun VARCHAR(1) DEFAULT '', "
        SQ = SQ + " f0401_chungguno VARCHAR(15) DEFAULT '', "
        ' This is the only statement in the file that ends with a semicolon. The same text,
        ' including the semicolon, goes to both the engine service and DB_EXECUTE.
        SQ = SQ + " PRIMARY KEY ( f0401_jchasu, f0401_tymd, f0401_jupsuno, f0401_chilyun )) ;"

        ' As elsewhere, the statement is appended to the engine service only when WSREC.DBEtc is
        ' "4", and this happens before execution.
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(SQ)
        End If

        DB_EXECUTE(myCon, SQ, DbName)

    End Sub

End Class
