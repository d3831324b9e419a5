' Creates or upgrades a set of MySQL tables, one private routine per table layout, each taking an
' open MySqlConnection, a database name and a table name. Each routine first looks up the pair in
' the shared _dataTable, whose rows carry 데이터베이스 and 테이블명 columns, and does nothing at all when
' _dataTable is Nothing. When no row matches, the routine builds a CREATE TABLE IF NOT EXISTS
' statement. If WSREC.DBEtc is "4" it passes that statement to _dbEngineService.AppendEngineQuery,
' and it always runs it through DB_EXECUTE. When the pair is listed, F0602Create, F0603Create and
' F0604Create add or retype columns with guarded ALTER TABLE statements, and the other routines
' stop.
Imports MySql.Data.MySqlClient
Imports syviRex.clsConnection
Imports pelnodexVarSetup
Imports ConvenientLib.ConvenientCode
Imports System.Data.OleDb
Partial Public Class clsConnection

    ''' <summary>
    ''' Create-only routine: a table already listed in _dataTable gets no column upgrades.
    ''' _dataTable must be filled before the call, or no statement is issued.
    ''' </summary>
    Private Sub F0601Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim sQuery As String = ""

        ' Without the listing there is no way to tell whether the table exists, so the routine
        ' returns with nothing executed.
        If _dataTable Is Nothing Then Exit Sub

        ' Select returns the rows whose 데이터베이스 and 테이블명 equal the arguments, and zero rows means
        ' the table is not listed. In that case the empty Then branch falls through to the CREATE.
        ' For example, DbName "db1" and tbName "t1" give the filter 데이터베이스 = 'db1' AND 테이블명 =
        ' 't1'.
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then

        Else
            ' A listed table is left exactly as it is.
            Exit Sub
        End If

        ' The table is qualified as DbName.tbName, so the statement does not rely on a current
        ' database. IF NOT EXISTS keeps it from erroring when the table exists on the server but
        ' is missing from _dataTable.
        sQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        sQuery = sQuery & " f0601_schasu VARCHAR(8) NOT NULL, "
        sQuery = sQuery & " f0601_tymd VARCHAR(8) NOT NULL, "
        sQuery = sQuery & " f0601_snum VARCHAR(4) NOT NULL, "
        sQuery = sQuery & " f0601_yoyangnum VARCHAR(8) NOT NULL, "
        sQuery = sQuery & " f0601_version VARCHAR(3) NOT NULL, "
        sQuery = sQuery & " f0601_jiwoncode VARCHAR(2) DEFAULT '', "
        sQuery = sQuery & " f0601_chamgo TEXT, "
        sQuery = sQuery & " f0601_jupnum VARCHAR(8) NOT NULL, "
        sQuery = sQuery & " f0601_mcnum VARCHAR(5) DEFAULT '', "
        sQuery = sQuery & " f0601_chilyun VARCHAR(3) DEFAULT '', "
        sQuery = sQuery & " f0601_cnum VARCHAR(10) DEFAULT '', "
        sQuery = sQuery & " f0601_gigan VARCHAR(16) DEFAULT '', "
        sQuery = sQuery & " f0601_damdangtim VARCHAR(35) DEFAULT '', "
        sQuery = sQuery & " f0601_damdangjo VARCHAR(35) DEFAULT '', "
        sQuery = sQuery & " f0601_damdangname VARCHAR(35) DEFAULT '', "
        sQuery = sQuery & " f0601_tel VARCHAR(20) DEFAULT '', "
        ' Key order (schasu, snum, tymd, yoyangnum, version, jupnum) differs from column order.
        ' Uniqueness holds only across all six, so rows that differ only in f0601_jupnum can
        ' coexist.
        sQuery = sQuery & " PRIMARY KEY ( f0601_schasu, f0601_snum, f0601_tymd, f0601_yoyangnum, f0601_version, f0601_jupnum )) "

        ' Only when WSREC.DBEtc is "4" is the same CREATE text also handed to
        ' _dbEngineService.AppendEngineQuery, and it is handed over before execution. Any other
        ' value skips this step.
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(sQuery)
        End If

        ' DB_EXECUTE receives the connection, the statement and DbName, and runs on both branches
        ' of the DBEtc check.
        Call DB_EXECUTE(myCon, sQuery, DbName)
    End Sub

    ''' <summary>
    ''' Unlike F0601Create, this routine upgrades a listed table in place. Four independent guarded
    ''' ALTER TABLE steps bring older layouts toward the column set of the CREATE below, and then
    ''' the routine returns without creating anything.
    ''' </summary>
    Private Sub F0602Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim sQuery As String = ""

        If _dataTable Is Nothing Then Exit Sub

        ' Zero matching rows sends control past the Else block to the full CREATE, and any match
        ' runs the upgrade checks instead.
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then

        Else
            ' Each guard tests one sentinel column and adds its whole group in a single ALTER.
            ' Here, a missing f0602_cachongkumak adds both it and f0602_sachongkumak. A table that
            ' already holds only part of a group would make MySQL reject the whole statement for
            ' the duplicate column.
            If FieldExist(DbName, tbName, "f0602_cachongkumak") = False Then
                sQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                sQuery = sQuery & " ADD f0602_cachongkumak DOUBLE NOT NULL, "
                sQuery = sQuery & " ADD f0602_sachongkumak DOUBLE NOT NULL "

                ' Upgrade ALTERs run only through DB_EXECUTE and are not appended to
                ' _dbEngineService, even when WSREC.DBEtc is "4".
                Call DB_EXECUTE(myCon, sQuery, DbName)
            End If

            ' f0602_bhbonminus stands for all four columns of this group. The guards do not depend
            ' on one another, so a table missing every group receives four separate ALTERs in this
            ' order.
            If FieldExist(DbName, tbName, "f0602_bhbonminus") = False Then
                sQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                sQuery = sQuery & " ADD f0602_bhbonminus DOUBLE NOT NULL, "
                sQuery = sQuery & " ADD f0602_bhbonadd DOUBLE NOT NULL, "
                sQuery = sQuery & " ADD f0602_cbhbonkumak DOUBLE NOT NULL, "
                sQuery = sQuery & " ADD f0602_sbhbonkumak DOUBLE NOT NULL "

                Call DB_EXECUTE(myCon, sQuery, DbName)
            End If

            ' This group adds twelve columns, keyed on f0602_pbonminus. They match the twelve
            ' DOUBLE NOT NULL columns that precede f0602_enctype in the CREATE layout.
            If FieldExist(DbName, tbName, "f0602_pbonminus") = False Then
                sQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                sQuery = sQuery & " ADD f0602_pbonminus DOUBLE NOT NULL, "
                sQuery = sQuery & " ADD f0602_pbonadd DOUBLE NOT NULL, "
                sQuery = sQuery & " ADD f0602_cpchongkumak DOUBLE NOT NULL, "
                sQuery = sQuery & " ADD f0602_cpbonkumak DOUBLE NOT NULL, "
                sQuery = sQuery & " ADD f0602_cpchungkumak DOUBLE NOT NULL, "
                sQuery = sQuery & " ADD f0602_cpbchungkumak DOUBLE NOT NULL, "
                sQuery = sQuery & " ADD f0602_spchongkumak DOUBLE NOT NULL, "
                sQuery = sQuery & " ADD f0602_spbonkumak DOUBLE NOT NULL, "
                sQuery = sQuery & " ADD f0602_spchungkumak DOUBLE NOT NULL, "
                sQuery = sQuery & " ADD f0602_spbchungkumak DOUBLE NOT NULL, "
                sQuery = sQuery & " ADD f0602_sbonminus DOUBLE NOT NULL, "
                sQuery = sQuery & " ADD f0602_sbonadd DOUBLE NOT NULL "

                Call DB_EXECUTE(myCon, sQuery, DbName)
            End If

            ' When f0602_enctype is absent, it is added with DEFAULT 'Y', so existing rows read
            ' 'Y'. The same statement also changes f0602_jumin to VARCHAR(48) NOT NULL.
            If FieldExist(DbName, tbName, "f0602_enctype") = False Then

                sQuery = " ALTER TABLE " & tbName & " "
                sQuery = sQuery & " ADD f0602_enctype VARCHAR(1) DEFAULT 'Y', "
                sQuery = sQuery & " MODIFY f0602_jumin VARCHAR(48) NOT NULL "

                Call DB_EXECUTE(myCon, sQuery, DbName)

            End If

            ' A listed table is never recreated, so the routine returns here once the upgrade
            ' checks have run.
            Exit Sub
        End If

        ' The fresh layout already contains every column the upgrade steps add. A table created
        ' here therefore passes all four FieldExist checks on a later call, once _dataTable lists
        ' it.
        sQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        sQuery = sQuery & " f0602_schasu VARCHAR(8) NOT NULL, "
        sQuery = sQuery & " f0602_jupnum VARCHAR(8) NOT NULL, "
        sQuery = sQuery & " f0602_mcnum VARCHAR(5) NOT NULL, "
        sQuery = sQuery & " f0602_chilyun VARCHAR(3) NOT NULL, "
        sQuery = sQuery & " f0602_cnum VARCHAR(10) NOT NULL, "
        sQuery = sQuery & " f0602_milyun  VARCHAR(5) NOT NULL, "
        sQuery = sQuery & " f0602_gigan VARCHAR(16) DEFAULT '', "
        sQuery = sQuery & " f0602_bojonggubun VARCHAR(1) DEFAULT '', "
        sQuery = sQuery & " f0602_damdangtim VARCHAR(35) DEFAULT '', "
        sQuery = sQuery & " f0602_damdangjo VARCHAR(35) DEFAULT '', "
        sQuery = sQuery & " f0602_damdangname VARCHAR(35) DEFAULT '', "
        sQuery = sQuery & " f0602_tel VARCHAR(20) DEFAULT '', "
        sQuery = sQuery & " f0602_suname VARCHAR(50) DEFAULT '', "
        sQuery = sQuery & " f0602_saupkiho VARCHAR(11) DEFAULT '', "
        sQuery = sQuery & " f0602_sename VARCHAR(20) DEFAULT '', "
        ' The width of 48 matches the width the enctype upgrade gives f0602_jumin on older tables.
        sQuery = sQuery & " f0602_jumin VARCHAR(48) DEFAULT '', "
        sQuery = sQuery & " f0602_jinyuhyung VARCHAR(2) DEFAULT '', "
        sQuery = sQuery & " f0602_yuhyung VARCHAR(2) DEFAULT '', "
        sQuery = sQuery & " f0602_neyuk VARCHAR(35) DEFAULT '', "
        sQuery = sQuery & " f0602_cchongkumak DOUBLE, "
        sQuery = sQuery & " f0602_cbonkumak DOUBLE, "
        sQuery = sQuery & " f0602_csangkumak DOUBLE, "
        sQuery = sQuery & " f0602_jangkumak DOUBLE, "
        sQuery = sQuery & " f0602_bohokumak DOUBLE, "
        sQuery = sQuery & " f0602_sgubun VARCHAR(1) DEFAULT '', "
        sQuery = sQuery & " f0602_schongkumak DOUBLE, "
        sQuery = sQuery & " f0602_sbonkumak DOUBLE, "
        sQuery = sQuery & " f0602_ssangkumak DOUBLE, "
        sQuery = sQuery & " f0602_sbohokumak DOUBLE, "
        sQuery = sQuery & " f0602_sdaebulkumak DOUBLE, "
        sQuery = sQuery & " f0602_sjangkumak DOUBLE, "
        sQuery = sQuery & " f0602_shbkumak DOUBLE, "
        sQuery = sQuery & " f0602_saddkumak DOUBLE, "
        sQuery = sQuery & " f0602_ssutakkumak DOUBLE, "
        sQuery = sQuery & " f0602_ssimsakumak DOUBLE, "
        sQuery = sQuery & " f0602_jo1kumak DOUBLE, "
        sQuery = sQuery & " f0602_jo2kumak DOUBLE, "
        sQuery = sQuery & " f0602_naewonilsu INTEGER, "
        sQuery = sQuery & " f0602_toyakilsu INTEGER, "
        sQuery = sQuery & " f0602_cherhaesu INTEGER, "
        sQuery = sQuery & " f0602_gaesiil VARCHAR(8) DEFAULT '', "
        sQuery = sQuery & " f0602_specialkiho VARCHAR(4) DEFAULT '', "
        sQuery = sQuery & " f0602_juskcode VARCHAR(10) DEFAULT '', "
        sQuery = sQuery & " f0602_bigo TEXT, "
        sQuery = sQuery & " f0602_ctkumak DOUBLE, "
        sQuery = sQuery & " f0602_mrikumak DOUBLE, "
        ' This block declares DEFAULT 0, so inserts that omit these columns store 0 rather than
        ' NULL.
        sQuery = sQuery & " f0602_cchong DOUBLE DEFAULT 0, "
        sQuery = sQuery & " f0602_cachong DOUBLE DEFAULT 0, "
        sQuery = sQuery & " f0602_cbchong DOUBLE DEFAULT 0, "
        sQuery = sQuery & " f0602_cbchung DOUBLE DEFAULT 0, "
        sQuery = sQuery & " f0602_schong DOUBLE DEFAULT 0, "
        sQuery = sQuery & " f0602_sbchung DOUBLE DEFAULT 0, "
        sQuery = sQuery & " f0602_ssbchung DOUBLE DEFAULT 0, "
        sQuery = sQuery & " f0602_bongubun VARCHAR(4) DEFAULT '', "
        sQuery = sQuery & " f0602_gongsang VARCHAR(1) DEFAULT '', "
        sQuery = sQuery & " f0602_johaesu INTEGER DEFAULT 0, "
        sQuery = sQuery & " f0602_cdrugmargin DOUBLE DEFAULT 0, "
        sQuery = sQuery & " f0602_cschong DOUBLE DEFAULT 0, "
        sQuery = sQuery & " f0602_sdrugmargin DOUBLE DEFAULT 0, "
        sQuery = sQuery & " f0602_sschong DOUBLE DEFAULT 0, "
        ' From here to f0602_sbonadd the columns are DOUBLE NOT NULL with no declared default,
        ' unlike the DEFAULT 0 block above.
        sQuery = sQuery & " f0602_cachongkumak DOUBLE NOT NULL, "
        sQuery = sQuery & " f0602_sachongkumak DOUBLE NOT NULL, "
        sQuery = sQuery & " f0602_bhbonminus DOUBLE NOT NULL, "
        sQuery = sQuery & " f0602_bhbonadd DOUBLE NOT NULL, "
        sQuery = sQuery & " f0602_cbhbonkumak DOUBLE NOT NULL, "
        sQuery = sQuery & " f0602_sbhbonkumak DOUBLE NOT NULL, "
        sQuery = sQuery & " f0602_pbonminus DOUBLE NOT NULL, "
        sQuery = sQuery & " f0602_pbonadd DOUBLE NOT NULL, "
        sQuery = sQuery & " f0602_cpchongkumak DOUBLE NOT NULL, "
        sQuery = sQuery & " f0602_cpbonkumak DOUBLE NOT NULL, "
        sQuery = sQuery & " f0602_cpchungkumak DOUBLE NOT NULL, "
        sQuery = sQuery & " f0602_cpbchungkumak DOUBLE NOT NULL, "
        sQuery = sQuery & " f0602_spchongkumak DOUBLE NOT NULL, "
        sQuery = sQuery & " f0602_spbonkumak DOUBLE NOT NULL, "
        sQuery = sQuery & " f0602_spchungkumak DOUBLE NOT NULL, "
        sQuery = sQuery & " f0602_spbchungkumak DOUBLE NOT NULL, "
        sQuery = sQuery & " f0602_sbonminus DOUBLE NOT NULL, "
        sQuery = sQuery & " f0602_sbonadd DOUBLE NOT NULL, "
        ' The default 'Y' is the same value the upgrade path gives existing rows.
        sQuery = sQuery & " f0602_enctype VARCHAR(1) DEFAULT 'Y', "
        ' Five-column key without f0602_cnum, so two rows that differ only in f0602_cnum collide.
        sQuery = sQuery & " PRIMARY KEY ( f0602_schasu, f0602_jupnum, f0602_mcnum, f0602_chilyun, f0602_milyun )) "

        ' Only the CREATE path reaches this append, because the upgrade path returned earlier.
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(sQuery)
        End If

        Call DB_EXECUTE(myCon, sQuery, DbName)
    End Sub

    ''' <summary>
    ''' A listed table receives up to two upgrades: the f0603_index and f0603_bsayu columns, and a
    ''' retype of f0603_ycode to VARCHAR(9). Both checks are evaluated in that order, independently
    ''' of each other.
    ''' </summary>
    Private Sub F0603Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim sQuery As String = ""

        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then

        Else
            ' f0603_bsayu is the sentinel, but f0603_index is added alongside it. Existing rows
            ' get '0' and an empty string respectively.
            If FieldExist(DbName, tbName, "f0603_bsayu") = False Then
                sQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                sQuery = sQuery & " ADD f0603_index VARCHAR(1) DEFAULT '0', "
                sQuery = sQuery & " ADD f0603_bsayu VARCHAR(8) DEFAULT '' "
                Call DB_EXECUTE(myCon, sQuery, DbName)
            End If

            ' FieldTypeExist tests the declared type rather than presence. Whenever it returns
            ' False for VARCHAR(9), f0603_ycode is modified to VARCHAR(9) NOT NULL, whatever its
            ' current type.
            If FieldTypeExist(DbName, tbName, "f0603_ycode", "VARCHAR(9)") = False Then
                sQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                sQuery = sQuery & " MODIFY f0603_ycode VARCHAR(9) NOT NULL "
                Call DB_EXECUTE(myCon, sQuery, DbName)
            End If

            ' Control returns after the upgrade checks, so the CREATE below is reached only for
            ' tables not listed in _dataTable.
            Exit Sub
        End If

        sQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        sQuery = sQuery & " f0603_schasu VARCHAR(8) NOT NULL, "
        sQuery = sQuery & " f0603_jupnum VARCHAR(8) NOT NULL, "
        sQuery = sQuery & " f0603_mcnum VARCHAR(5) NOT NULL, "
        sQuery = sQuery & " f0603_chilyun VARCHAR(3) NOT NULL, "
        sQuery = sQuery & " f0603_cnum VARCHAR(10) NOT NULL, "
        sQuery = sQuery & " f0603_milyun VARCHAR(5) NOT NULL, "
        ' f0603_julnum and f0603_dup are INTEGER here, and both are part of the key below.
        sQuery = sQuery & " f0603_julnum INTEGER NOT NULL, "
        sQuery = sQuery & " f0603_dup INTEGER NOT NULL, "
        sQuery = sQuery & " f0603_gubun VARCHAR(1) DEFAULT '', "
        sQuery = sQuery & " f0603_sayu VARCHAR(2) NOT NULL , "
        sQuery = sQuery & " f0603_jokumak DOUBLE, "
        sQuery = sQuery & " f0603_reason VARCHAR(2) DEFAULT '', "
        sQuery = sQuery & " f0603_bigo TEXT, "
        sQuery = sQuery & " f0603_ycode VARCHAR(9) DEFAULT ' ', "
        sQuery = sQuery & " f0603_danga DOUBLE DEFAULT 0, "
        sQuery = sQuery & " f0603_ilto DOUBLE DEFAULT 0, "
        sQuery = sQuery & " f0603_chongto INTEGER DEFAULT 0, "
        sQuery = sQuery & " f0603_sebusayu VARCHAR(2) DEFAULT '', "
        sQuery = sQuery & " f0603_htoyak FLOAT DEFAULT 0, "
        sQuery = sQuery & " f0603_mdanga DOUBLE DEFAULT 0, "
        sQuery = sQuery & " f0603_drugmargin DOUBLE DEFAULT 0, "
        ' The last two columns match the pair the upgrade step adds, so new and upgraded tables
        ' share the same defaults.
        sQuery = sQuery & " f0603_index VARCHAR(1) DEFAULT '0', "
        sQuery = sQuery & " f0603_bsayu VARCHAR(8) DEFAULT '', "


        ' Nine-column key: rows that share the first seven key columns are told apart by f0603_dup
        ' and f0603_sayu, so both must be supplied and f0603_sayu is NOT NULL.
        sQuery = sQuery & " PRIMARY KEY ( f0603_schasu, f0603_jupnum, f0603_mcnum, f0603_chilyun, f0603_cnum, f0603_milyun, f0603_julnum, f0603_dup, f0603_sayu )) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(sQuery)
        End If

        Call DB_EXECUTE(myCon, sQuery, DbName)
    End Sub

    ''' <summary>
    ''' Follows F0602Create's upgrade pattern with three guarded groups, and has no enctype step.
    ''' </summary>
    Private Sub F0604Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim sQuery As String = ""

        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then

        Else

            ' Sentinel f0604_cachongkumak adds the pair f0604_cachongkumak and f0604_sachongkumak.
            If FieldExist(DbName, tbName, "f0604_cachongkumak") = False Then
                sQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                sQuery = sQuery & " ADD f0604_cachongkumak DOUBLE NOT NULL, "
                sQuery = sQuery & " ADD f0604_sachongkumak DOUBLE NOT NULL "

                Call DB_EXECUTE(myCon, sQuery, DbName)
            End If

            ' The sentinel here is f0604_sbhbonminus, and its group adds f0604_sbhbonadd,
            ' f0604_cbhbonkumak and f0604_sbhbonkumak with it.
            If FieldExist(DbName, tbName, "f0604_sbhbonminus") = False Then
                sQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                sQuery = sQuery & " ADD f0604_sbhbonminus DOUBLE NOT NULL, "
                sQuery = sQuery & " ADD f0604_sbhbonadd DOUBLE NOT NULL, "
                sQuery = sQuery & " ADD f0604_cbhbonkumak DOUBLE NOT NULL, "
                sQuery = sQuery & " ADD f0604_sbhbonkumak DOUBLE NOT NULL "

                Call DB_EXECUTE(myCon, sQuery, DbName)
            End If

            ' Twelve columns keyed on f0604_pbonminus, with the same names after the prefix as
            ' F0602's third group.
            If FieldExist(DbName, tbName, "f0604_pbonminus") = False Then
                sQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                sQuery = sQuery & " ADD f0604_pbonminus DOUBLE NOT NULL, "
                sQuery = sQuery & " ADD f0604_pbonadd DOUBLE NOT NULL, "
                sQuery = sQuery & " ADD f0604_cpchongkumak DOUBLE NOT NULL, "
                sQuery = sQuery & " ADD f0604_cpbonkumak DOUBLE NOT NULL, "
                sQuery = sQuery & " ADD f0604_cpchungkumak DOUBLE NOT NULL, "
                sQuery = sQuery & " ADD f0604_cpbchungkumak DOUBLE NOT NULL, "
                sQuery = sQuery & " ADD f0604_spchongkumak DOUBLE NOT NULL, "
                sQuery = sQuery & " ADD f0604_spbonkumak DOUBLE NOT NULL, "
                sQuery = sQuery & " ADD f0604_spchungkumak DOUBLE NOT NULL, "
                sQuery = sQuery & " ADD f0604_spbchungkumak DOUBLE NOT NULL, "
                sQuery = sQuery & " ADD f0604_sbonminus DOUBLE NOT NULL, "
                sQuery = sQuery & " ADD f0604_sbonadd DOUBLE NOT NULL "

                ' As in F0602Create, these ALTERs are executed but never appended to
                ' _dbEngineService.
                Call DB_EXECUTE(myCon, sQuery, DbName)
            End If

            ' Listed tables stop here after the three checks.
            Exit Sub
        End If

        ' The new layout already includes all three upgrade groups, so a table created here passes
        ' every FieldExist guard on later calls.
        sQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        sQuery = sQuery & " f0604_schasu VARCHAR(8) NOT NULL, "
        sQuery = sQuery & " f0604_jupnum VARCHAR(8) NOT NULL, "
        sQuery = sQuery & " f0604_mcnum VARCHAR(5) NOT NULL, "
        sQuery = sQuery & " f0604_chilyun VARCHAR(3) NOT NULL, "
        sQuery = sQuery & " f0604_cnum VARCHAR(10) NOT NULL, "

        sQuery = sQuery & " f0604_cgunsusogae DOUBLE, "
        sQuery = sQuery & " f0604_cchongsogae DOUBLE, "
        sQuery = sQuery & " f0604_cbonsogae DOUBLE, "
        sQuery = sQuery & " f0604_csangkumak DOUBLE, "
        sQuery = sQuery & " f0604_cbohosogae DOUBLE, "

        sQuery = sQuery & " f0604_sgunsusogae DOUBLE, "
        sQuery = sQuery & " f0604_schongsogae DOUBLE, "
        sQuery = sQuery & " f0604_sbonsogae DOUBLE, "
        sQuery = sQuery & " f0604_ssangkumak DOUBLE, "
        sQuery = sQuery & " f0604_sdaebulkumak DOUBLE, "
        sQuery = sQuery & " f0604_sjangkumak DOUBLE, "
        sQuery = sQuery & " f0604_sbohosogae DOUBLE, "
        sQuery = sQuery & " f0604_sjahwakgunsu DOUBLE, "
        sQuery = sQuery & " f0604_sbonhwankumak DOUBLE, "
        sQuery = sQuery & " f0604_sbonaddkumak DOUBLE, "
        sQuery = sQuery & " f0604_ssutakkumak DOUBLE, "
        sQuery = sQuery & " f0604_ssimsakumak DOUBLE, "
        sQuery = sQuery & " f0604_jgunsu DOUBLE, "
        sQuery = sQuery & " f0604_jchongsogae DOUBLE, "
        sQuery = sQuery & " f0604_ggunsu DOUBLE, "
        sQuery = sQuery & " f0604_gjosogae DOUBLE, "
        ' These columns default to 0, while the subtotal columns above them are plain nullable
        ' DOUBLE.
        sQuery = sQuery & " f0604_cchong DOUBLE DEFAULT 0, "
        sQuery = sQuery & " f0604_cbchung DOUBLE DEFAULT 0, "
        sQuery = sQuery & " f0604_ccbchung DOUBLE DEFAULT 0, "
        sQuery = sQuery & " f0604_schong DOUBLE DEFAULT 0, "
        sQuery = sQuery & " f0604_sbchung DOUBLE DEFAULT 0, "
        sQuery = sQuery & " f0604_ssbchung DOUBLE DEFAULT 0, "
        sQuery = sQuery & " f0604_cdrugmargin DOUBLE DEFAULT 0, "
        sQuery = sQuery & " f0604_cschong DOUBLE DEFAULT 0, "
        sQuery = sQuery & " f0604_sdrugmargin DOUBLE DEFAULT 0, "
        sQuery = sQuery & " f0604_sschong DOUBLE DEFAULT 0, "
        sQuery = sQuery & " f0604_jdrugmargin DOUBLE DEFAULT 0, "
        sQuery = sQuery & " f0604_cjangkumak DOUBLE, "
        ' From here to f0604_sbonadd the columns are the DOUBLE NOT NULL ones that the upgrade
        ' groups add.
        sQuery = sQuery & " f0604_cachongkumak DOUBLE NOT NULL, "
        sQuery = sQuery & " f0604_sachongkumak DOUBLE NOT NULL, "
        sQuery = sQuery & " f0604_sbhbonminus DOUBLE NOT NULL, "
        sQuery = sQuery & " f0604_sbhbonadd DOUBLE NOT NULL, "
        sQuery = sQuery & " f0604_cbhbonkumak DOUBLE NOT NULL, "
        sQuery = sQuery & " f0604_sbhbonkumak DOUBLE NOT NULL, "
        sQuery = sQuery & " f0604_pbonminus DOUBLE NOT NULL, "
        sQuery = sQuery & " f0604_pbonadd DOUBLE NOT NULL, "
        sQuery = sQuery & " f0604_cpchongkumak DOUBLE NOT NULL, "
        sQuery = sQuery & " f0604_cpbonkumak DOUBLE NOT NULL, "
        sQuery = sQuery & " f0604_cpchungkumak DOUBLE NOT NULL, "
        sQuery = sQuery & " f0604_cpbchungkumak DOUBLE NOT NULL, "
        sQuery = sQuery & " f0604_spchongkumak DOUBLE NOT NULL, "
        sQuery = sQuery & " f0604_spbonkumak DOUBLE NOT NULL, "
        sQuery = sQuery & " f0604_spchungkumak DOUBLE NOT NULL, "
        sQuery = sQuery & " f0604_spbchungkumak DOUBLE NOT NULL, "
        sQuery = sQuery & " f0604_sbonminus DOUBLE NOT NULL, "
        sQuery = sQuery & " f0604_sbonadd DOUBLE NOT NULL, "

        ' Four-column key, so there is at most one row per f0604_schasu, f0604_jupnum, f0604_mcnum
        ' and f0604_chilyun. f0604_cnum is stored but not keyed.
        sQuery = sQuery & " PRIMARY KEY ( f0604_schasu, f0604_jupnum, f0604_mcnum, f0604_chilyun)) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(sQuery)
        End If

        Call DB_EXECUTE(myCon, sQuery, DbName)
    End Sub

    ''' <summary>
    ''' Create-only routine like F0601Create: a listed table ends the routine with no statement run.
    ''' </summary>
    Private Sub F0605Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim sQuery As String = ""

        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then

        Else
            Exit Sub
        End If

        sQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        sQuery = sQuery & " f0605_schasu VARCHAR(8) NOT NULL, "
        sQuery = sQuery & " f0605_jupnum VARCHAR(8) NOT NULL , "
        sQuery = sQuery & " f0605_mcnum VARCHAR(5) NOT NULL , "
        sQuery = sQuery & " f0605_chilyun VARCHAR(3) NOT NULL , "
        sQuery = sQuery & " f0605_cnum VARCHAR(10) NOT NULL, "
        sQuery = sQuery & " f0605_milyun VARCHAR(5) NOT NULL , "
        sQuery = sQuery & " f0605_julnum VARCHAR(4) NOT NULL , "
        sQuery = sQuery & " f0605_sutakkiho VARCHAR(8) DEFAULT '', "
        sQuery = sQuery & " f0605_sutakkumak DOUBLE, "
        sQuery = sQuery & " f0605_chcode VARCHAR(2) DEFAULT '', "
        sQuery = sQuery & " f0605_bigo TEXT, "
        ' The key leaves out f0605_chilyun and f0605_cnum, so rows differing only in those two
        ' columns collide.
        sQuery = sQuery & " PRIMARY KEY ( f0605_schasu, f0605_jupnum, f0605_mcnum, f0605_milyun, f0605_julnum )) "  '차수 때문에

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(sQuery)
        End If

        Call DB_EXECUTE(myCon, sQuery, DbName)
    End Sub

    ''' <summary>
    ''' Create-only routine, and existing listed tables are never altered.
    ''' </summary>
    Private Sub F0606Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim sQuery As String = ""

        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then

        Else
            Exit Sub
        End If

        sQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        sQuery = sQuery & " f0606_schasu VARCHAR(8) NOT NULL, "
        sQuery = sQuery & " f0606_jupnum VARCHAR(8) NOT NULL, "
        sQuery = sQuery & " f0606_mcnum VARCHAR(5) NOT NULL, "
        sQuery = sQuery & " f0606_chilyun VARCHAR(3) NOT NULL , "
        sQuery = sQuery & " f0606_cnum VARCHAR(10) NOT NULL, "
        sQuery = sQuery & " f0606_milyun VARCHAR(5) NOT NULL , "
        ' f0606_gyobu is NOT NULL and part of the key, so every row must carry a value for it.
        sQuery = sQuery & " f0606_gyobu VARCHAR(13) NOT NULL , "
        sQuery = sQuery & " f0606_julnum VARCHAR(4) NOT NULL, "
        sQuery = sQuery & " f0606_dup INTEGER NOT NULL, "
        sQuery = sQuery & " f0606_sayu VARCHAR(2) DEFAULT '', "
        sQuery = sQuery & " f0606_johaesu DOUBLE, "
        sQuery = sQuery & " f0606_bigo TEXT, "
        ' Nine-column key in which f0606_julnum is text (VARCHAR(4)) and f0606_dup an integer, so
        ' f0606_julnum values compare as strings.
        sQuery = sQuery & " PRIMARY KEY ( f0606_schasu, f0606_jupnum, f0606_mcnum, f0606_chilyun, f0606_cnum, f0606_milyun, f0606_gyobu, f0606_julnum, f0606_dup )) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(sQuery)
        End If

        Call DB_EXECUTE(myCon, sQuery, DbName)
    End Sub

    ''' <summary>
    ''' Create-only routine, with the same skip-if-listed rule as the others.
    ''' </summary>
    Private Sub F0607Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim sQuery As String = ""

        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then

        Else
            Exit Sub
        End If

        sQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        sQuery = sQuery & " f0607_schasu VARCHAR(8) NOT NULL, "
        sQuery = sQuery & " f0607_jupnum VARCHAR(8) NOT NULL, "
        sQuery = sQuery & " f0607_mcnum VARCHAR(5) NOT NULL, "
        sQuery = sQuery & " f0607_chilyun VARCHAR(3) NOT NULL, "
        sQuery = sQuery & " f0607_cnum VARCHAR(10) NOT NULL, "
        sQuery = sQuery & " f0607_milyun VARCHAR(5) NOT NULL, "
        ' f0607_julnum is INTEGER here, while F0605, F0606 and F0608 store julnum as VARCHAR(4).
        sQuery = sQuery & " f0607_julnum INTEGER  NOT NULL , "
        sQuery = sQuery & " f0607_dup INTEGER NOT NULL, "
        sQuery = sQuery & " f0607_sayu VARCHAR(6) NOT NULL, "
        sQuery = sQuery & " f0607_ycode VARCHAR(9) DEFAULT '', "
        sQuery = sQuery & " f0607_danga DOUBLE DEFAULT 0, "
        sQuery = sQuery & " f0607_htoyak DOUBLE DEFAULT 0, "
        sQuery = sQuery & " f0607_ilto DOUBLE DEFAULT 0, "
        sQuery = sQuery & " f0607_chongto INTEGER DEFAULT 0, "
        sQuery = sQuery & " f0607_kumak DOUBLE, "
        sQuery = sQuery & " f0607_bigo TEXT, "

        ' Eight-column key ending in f0607_julnum and f0607_dup. f0607_sayu is NOT NULL but not
        ' keyed.
        sQuery = sQuery & " PRIMARY KEY ( f0607_schasu, f0607_jupnum, f0607_mcnum, f0607_chilyun, f0607_cnum, f0607_milyun, f0607_julnum, f0607_dup )) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(sQuery)
        End If

        Call DB_EXECUTE(myCon, sQuery, DbName)
    End Sub

    ''' <summary>
    ''' Create-only routine whose key has the same shape as F0606's, with f0608_gyobu included.
    ''' </summary>
    Private Sub F0608Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim sQuery As String = ""

        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then

        Else
            Exit Sub
        End If

        sQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        sQuery = sQuery & " f0608_schasu VARCHAR(8) NOT NULL, "
        sQuery = sQuery & " f0608_jupnum VARCHAR(8) NOT NULL, "
        sQuery = sQuery & " f0608_mcnum VARCHAR(5) NOT NULL, "
        sQuery = sQuery & " f0608_chilyun VARCHAR(3) NOT NULL, "
        sQuery = sQuery & " f0608_cnum VARCHAR(10) NOT NULL, "
        sQuery = sQuery & " f0608_milyun VARCHAR(5) NOT NULL, "
        sQuery = sQuery & " f0608_gyobu VARCHAR(13) NOT NULL, "
        sQuery = sQuery & " f0608_julnum VARCHAR(4) NOT NULL, "
        sQuery = sQuery & " f0608_dup INTEGER NOT NULL, "
        sQuery = sQuery & " f0608_sayu VARCHAR(6) DEFAULT '', "
        sQuery = sQuery & " f0608_haesu DOUBLE, "
        sQuery = sQuery & " f0608_bigo TEXT, "

        ' Nine columns make up the key, so duplicate f0608_julnum values need distinct f0608_dup
        ' values.
        sQuery = sQuery & " PRIMARY KEY ( f0608_schasu, f0608_jupnum, f0608_mcnum, f0608_chilyun, f0608_cnum, f0608_milyun, f0608_gyobu, f0608_julnum, f0608_dup )) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(sQuery)
        End If

        Call DB_EXECUTE(myCon, sQuery, DbName)
    End Sub

    ''' <summary>
    ''' Create-only routine for a layout whose first seven columns match F0601's. It has no
    ''' f0611_jupnum or detail columns.
    ''' </summary>
    Private Sub F0611Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim sQuery As String = ""

        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then

        Else
            Exit Sub
        End If

        sQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        sQuery = sQuery & " f0611_schasu VARCHAR(8) NOT NULL, "
        sQuery = sQuery & " f0611_tymd VARCHAR(8) NOT NULL, "
        sQuery = sQuery & " f0611_snum VARCHAR(4) NOT NULL, "
        sQuery = sQuery & " f0611_yoyangnum VARCHAR(8) NOT NULL, "
        sQuery = sQuery & " f0611_version VARCHAR(3) NOT NULL, "
        sQuery = sQuery & " f0611_jiwoncode VARCHAR(2) DEFAULT '', "
        sQuery = sQuery & " f0611_chamgo TEXT, "

        ' Five-column key in the same order as F0601's, minus jupnum.
        sQuery = sQuery & " PRIMARY KEY(f0611_schasu,f0611_snum,f0611_tymd,f0611_yoyangnum,f0611_version)) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(sQuery)
        End If

        Call DB_EXECUTE(myCon, sQuery, DbName)
    End Sub


    ''' <summary>
    ''' Create-only routine that stores one row per f0612_schasu, f0612_jupnum, f0612_mcnum and
    ''' f0612_saupkiho.
    ''' </summary>
    Private Sub F0612Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim sQuery As String = ""

        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then

        Else
            Exit Sub
        End If

        sQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        sQuery = sQuery & " f0612_schasu VARCHAR(8) NOT NULL, "
        sQuery = sQuery & " f0612_jupnum VARCHAR(8) NOT NULL, "
        sQuery = sQuery & " f0612_mcnum VARCHAR(5) NOT NULL, "
        ' f0612_saupkiho is NOT NULL because it is the last key column.
        sQuery = sQuery & " f0612_saupkiho VARCHAR(11) NOT NULL, "
        sQuery = sQuery & " f0612_gunsu DOUBLE, "
        sQuery = sQuery & " f0612_chongkumak DOUBLE, "
        sQuery = sQuery & " f0612_bonkumak DOUBLE, "
        sQuery = sQuery & " f0612_jangkumak DOUBLE, "
        sQuery = sQuery & " f0612_bohokumak DOUBLE, "
        sQuery = sQuery & " f0612_bonhwankumak DOUBLE, "
        sQuery = sQuery & " f0612_sutakkumak DOUBLE, "
        sQuery = sQuery & " f0612_simsakumak DOUBLE, "
        sQuery = sQuery & " f0612_pmkumak DOUBLE, "
        sQuery = sQuery & " f0612_bgunsu DOUBLE, "
        sQuery = sQuery & " f0612_bchongkumak DOUBLE, "
        ' f0612_bigo is VARCHAR(35) here, whereas the other layouts use TEXT for their bigo
        ' column.
        sQuery = sQuery & " f0612_bigo VARCHAR(35) DEFAULT '', "
        sQuery = sQuery & " PRIMARY KEY ( f0612_schasu, f0612_jupnum, f0612_mcnum, f0612_saupkiho )) "

        ' As in every routine, the append happens only on the create path and only for DBEtc "4".
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(sQuery)
        End If

        Call DB_EXECUTE(myCon, sQuery, DbName)
    End Sub

End Class
