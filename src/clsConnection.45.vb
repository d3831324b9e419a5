' Builds and runs MySQL CREATE TABLE statements, one private Sub per table, each taking an open
' connection, a database name and a table name. Every Sub first looks up _dataTable, a catalog
' whose 데이터베이스 and 테이블명 columns list the tables already known. If no row matches, the Sub creates
' the table with CREATE TABLE IF NOT EXISTS. When WSREC.DBEtc is "4", the statement text is also
' handed to _dbEngineService.AppendEngineQuery before DB_EXECUTE runs it. For the ADL, QUA, SYP,
' PNE and SEP list tables, a table that is already listed is upgraded when FieldExist reports its
' enctype column absent. _dataTable must be loaded before any of these Subs is called, because
' each one returns without doing anything while it is Nothing.
Option Strict Off
Option Explicit On

Imports ConvenientLib
Imports cspVarSetup.clsVarSetup
Imports MySql.Data.MySqlClient


Partial Public Class clsConnection

    ''' <summary>
    ''' The key is jupsuno, simsachasu and milyun together, so rows may share a jupsuno as long as
    ''' another key part differs. For example, ('A', '1', 'X') and ('A', '1', 'Y') coexist, but a
    ''' second ('A', '1', 'X') is rejected as a duplicate key.
    ''' </summary>
    Private Sub I0302Create(myCon As MySqlConnection, DbName As String, tbName As String)      '[수납]

        Dim sSQL As String = ""

        ' Without the catalog there is no way to tell whether the table exists, so the Sub returns
        ' silently instead of issuing DDL, and the caller gets no error.
        If _dataTable Is Nothing Then Exit Sub
        ' The filter is built from both names and both must match. For DbName "db1" and tbName
        ' "t1" it reads 데이터베이스 = 'db1' AND 테이블명 = 't1', and zero matching rows means the table
        ' must be created. The same table name listed under another database does not count as
        ' existing.
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then

            ' Qualifying the name with DbName makes the statement target that database whatever
            ' the connection's default database is. IF NOT EXISTS keeps the statement harmless
            ' when the catalog is stale and the table is already there.
            sSQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            sSQL = sSQL & " i0302_jupsuno VARCHAR(8) NOT NULL, "
            sSQL = sSQL & " i0302_simsachasu VARCHAR(1) NOT NULL, "
            sSQL = sSQL & " i0302_milyun VARCHAR(5) NOT NULL, "
            sSQL = sSQL & " i0302_suname VARCHAR(50) DEFAULT '', "
            ' The amount columns default to 0, so an INSERT that leaves them out stores 0 rather
            ' than NULL.
            sSQL = sSQL & " i0302_chung DOUBLE DEFAULT 0, "
            sSQL = sSQL & " i0302_okchung DOUBLE DEFAULT 0, "
            sSQL = sSQL & " i0302_dischung DOUBLE DEFAULT 0, "
            ' Every earlier fragment ends with a comma, and this one closes both the key list and
            ' the column list. To add a column, insert another comma-terminated fragment before
            ' this line.
            sSQL = sSQL & " PRIMARY KEY ( i0302_jupsuno, i0302_simsachasu, i0302_milyun ))  "
            ' Only the exact string "4" triggers the hand-off. The engine service receives the
            ' complete statement before it is executed, so it gets the same DDL text that
            ' DB_EXECUTE runs.
            If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(sSQL)

            ' The call's outcome is not checked here, so any failure handling belongs to
            ' DB_EXECUTE.
            DB_EXECUTE(myCon, sSQL, DbName)
        Else
            ' An existing table is left untouched, because this table has no upgrade step, unlike
            ' the list tables further down.
            Exit Sub
        End If

    End Sub

    Private Sub I0303Create(myCon As MySqlConnection, DbName As String, tbName As String)      '[소견]

        Dim sSQL As String = ""

        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then

            sSQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            sSQL = sSQL & " i0303_jupsuno VARCHAR(8) NOT NULL, "
            sSQL = sSQL & " i0303_simsachasu VARCHAR(1) NOT NULL, "
            sSQL = sSQL & " i0303_milyun VARCHAR(5) NOT NULL, "
            sSQL = sSQL & " i0303_lineno INTEGER NOT NULL, "
            sSQL = sSQL & " i0303_sayu VARCHAR(2) DEFAULT '', "
            ' The TEXT column has no DEFAULT, so chamgo is NULL when an insert omits it, unlike
            ' the VARCHAR columns, which fall back to ''.
            sSQL = sSQL & " i0303_chamgo TEXT, "
            sSQL = sSQL & " i0303_diskumak DOUBLE DEFAULT 0, "
            sSQL = sSQL & " i0303_disilto DOUBLE DEFAULT 0, "
            sSQL = sSQL & " PRIMARY KEY ( i0303_jupsuno, i0303_simsachasu, i0303_milyun, i0303_lineno ))  "
            If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(sSQL)

            DB_EXECUTE(myCon, sSQL, DbName)
        Else
            Exit Sub
        End If


    End Sub

    ''' <summary>
    ''' Most columns are NOT NULL with no default, so under MySQL strict mode an insert that omits
    ''' one of them fails. Only sayu, chamgo, saup, weibgu and chasu may be left out.
    ''' </summary>
    Private Sub I040Create(myCon As MySqlConnection, DbName As String, tbName As String) '[마스터]

        Dim sSQL As String = ""

        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then

            sSQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            sSQL = sSQL & " i040_version VARCHAR(3) NOT NULL, "
            ' This jupsuno is 15 characters wide, against 8 in the I0302 and I0303 tables. A value
            ' copied from here into those tables must fit in 8.
            sSQL = sSQL & " i040_jupsuno VARCHAR(15) NOT NULL, "
            sSQL = sSQL & " i040_schasu VARCHAR(1) NOT NULL, "
            sSQL = sSQL & " i040_seosikno VARCHAR(4) NOT NULL, "
            sSQL = sSQL & " i040_yoyangkiho VARCHAR(7) NOT NULL, "
            sSQL = sSQL & " i040_daepyo VARCHAR(40) NOT NULL, "
            sSQL = sSQL & " i040_sjgubun VARCHAR(1) NOT NULL, "
            sSQL = sSQL & " i040_sendno VARCHAR(20) NOT NULL, "
            sSQL = sSQL & " i040_chungguno VARCHAR(10) NOT NULL, "
            sSQL = sSQL & " i040_jupymd VARCHAR(8) NOT NULL, "
            sSQL = sSQL & " i040_tongjiymd VARCHAR(8) NOT NULL, "
            sSQL = sSQL & " i040_payymd VARCHAR(8) NOT NULL, "
            sSQL = sSQL & " i040_bankno VARCHAR(17) NOT NULL, "
            sSQL = sSQL & " i040_bankcode VARCHAR(11) NOT NULL, "
            sSQL = sSQL & " i040_chung DOUBLE NOT NULL, "
            sSQL = sSQL & " i040_gkumak1 DOUBLE NOT NULL, "
            sSQL = sSQL & " i040_gkumak2 DOUBLE NOT NULL, "
            sSQL = sSQL & " i040_gyul DOUBLE NOT NULL, "
            sSQL = sSQL & " i040_gkumak3 DOUBLE NOT NULL, "
            sSQL = sSQL & " i040_sotax DOUBLE NOT NULL, "
            sSQL = sSQL & " i040_jumintax DOUBLE NOT NULL, "
            sSQL = sSQL & " i040_gongjetax DOUBLE NOT NULL, "
            sSQL = sSQL & " i040_sayu TEXT, "
            sSQL = sSQL & " i040_chamgo TEXT, "
            sSQL = sSQL & " i040_saup VARCHAR(2) DEFAULT '', "
            sSQL = sSQL & " i040_weibgu VARCHAR(1) DEFAULT '', "
            sSQL = sSQL & " i040_chasu VARCHAR(1) DEFAULT '', "
            ' Only jupsuno and schasu form the key. Two rows that differ only in version, seosikno
            ' or any other column collide.
            sSQL = sSQL & " PRIMARY KEY ( i040_jupsuno, i040_schasu )) "
            If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(sSQL)

            DB_EXECUTE(myCon, sSQL, DbName)
        Else
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Creates the ADL list table or, if the catalog already lists it, brings an older copy up to
    ''' the layout written here.
    ''' </summary>
    Private Sub ADLListCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim sSQL As String = ""

        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then

            sSQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            sSQL = sSQL & " adl_ymd VARCHAR(8) NOT NULL, "
            sSQL = sSQL & " adl_chart VARCHAR(8) NOT NULL, "
            sSQL = sSQL & " adl_yuhyung VARCHAR(2) NOT NULL, "
            sSQL = sSQL & " adl_ibymd VARCHAR(8) NOT NULL, "
            sSQL = sSQL & " adl_startymd VARCHAR(8) NOT NULL, "
            sSQL = sSQL & " adl_suname VARCHAR(50) DEFAULT '', "
            sSQL = sSQL & " adl_sex VARCHAR(1) DEFAULT '', "
            sSQL = sSQL & " adl_nai VARCHAR(3) DEFAULT '', "
            ' jumin is 48 characters wide, and the upgrade's MODIFY below sets the same width on
            ' older tables, so both paths end with the same column size.
            sSQL = sSQL & " adl_jumin VARCHAR(48) DEFAULT '', "
            sSQL = sSQL & " adl_byungsil VARCHAR(15) DEFAULT '', "
            sSQL = sSQL & " adl_totaladl INTEGER DEFAULT 0, "
            sSQL = sSQL & " adl_adla1 INTEGER DEFAULT 0, "
            sSQL = sSQL & " adl_adla2 INTEGER DEFAULT 0, "
            sSQL = sSQL & " adl_adla3 INTEGER DEFAULT 0, "
            sSQL = sSQL & " adl_adla4 INTEGER DEFAULT 0, "
            sSQL = sSQL & " adl_adls1 INTEGER DEFAULT 0, "
            sSQL = sSQL & " adl_adls2 INTEGER DEFAULT 0, "
            sSQL = sSQL & " adl_adls3 INTEGER DEFAULT 0, "
            sSQL = sSQL & " adl_adls4 INTEGER DEFAULT 0, "
            sSQL = sSQL & " adl_adltube INTEGER DEFAULT 0, "
            sSQL = sSQL & " adl_adliv INTEGER DEFAULT 0, "
            sSQL = sSQL & " adl_tester VARCHAR(20) DEFAULT '', "
            sSQL = sSQL & " adl_etc1 VARCHAR(255) DEFAULT '', "
            sSQL = sSQL & " adl_etc2 VARCHAR(255) DEFAULT '', "
            sSQL = sSQL & " adl_etc3 VARCHAR(255) DEFAULT '', "
            sSQL = sSQL & " adl_etc4 VARCHAR(255) DEFAULT '', "
            sSQL = sSQL & " adl_etc5 VARCHAR(255) DEFAULT '', "
            ' New rows get 'Y' unless the insert supplies another value. The upgrade adds this
            ' column with the same default, and MySQL fills rows that existed before the ALTER
            ' with it, so they read 'Y' too.
            sSQL = sSQL & " adl_enctype VARCHAR(1) DEFAULT 'Y', "
            ' There is one row per combination of ymd, chart, yuhyung, ibymd and startymd. The
            ' same chart on the same ymd with two different startymd values gives two rows, while
            ' repeating all five values is a duplicate key.
            sSQL = sSQL & " PRIMARY KEY ( adl_ymd, adl_chart, adl_yuhyung, adl_ibymd, adl_startymd ))  "
            If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(sSQL)

            DB_EXECUTE(myCon, sSQL, DbName)
        Else
            ' The ALTER runs at most once per table. After it adds adl_enctype, later calls find
            ' the column through FieldExist and skip the upgrade.
            If FieldExist(DbName, tbName, "adl_enctype") = False Then
                ' The table name is unqualified here, so the ALTER acts on tbName in whichever
                ' database the connection has selected when DB_EXECUTE runs it.
                sSQL = " ALTER TABLE " & tbName & " "
                ' The ADD and the MODIFY are joined by the comma at the end of this fragment and
                ' are sent as a single ALTER statement.
                sSQL = sSQL & " ADD adl_enctype VARCHAR(1) DEFAULT 'Y', "
                sSQL = sSQL & " MODIFY adl_jumin VARCHAR(48) NOT NULL "
                ' The upgrade statement goes only to DB_EXECUTE. It is not passed to
                ' _dbEngineService even when DBEtc is "4".
                DB_EXECUTE(myCon, sSQL, DbName)
            End If
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Follows the same create-or-upgrade flow as ADLListCreate, but with question-style integer
    ''' columns and one free-text column, qua_q42in6text.
    ''' </summary>
    Private Sub QUAListCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim sSQL As String = ""

        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then

            sSQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            sSQL = sSQL & " qua_ymd VARCHAR(8) NOT NULL, "
            sSQL = sSQL & " qua_chart VARCHAR(8) NOT NULL, "
            sSQL = sSQL & " qua_yuhyung VARCHAR(2) NOT NULL, "
            sSQL = sSQL & " qua_ibymd VARCHAR(8) NOT NULL, "
            sSQL = sSQL & " qua_startymd VARCHAR(8) NOT NULL, "
            sSQL = sSQL & " qua_suname VARCHAR(50) DEFAULT '', "
            sSQL = sSQL & " qua_sex VARCHAR(1) DEFAULT '', "
            sSQL = sSQL & " qua_nai VARCHAR(3) DEFAULT '', "
            sSQL = sSQL & " qua_jumin VARCHAR(48) DEFAULT '', "
            sSQL = sSQL & " qua_byungsil VARCHAR(15) DEFAULT '', "
            sSQL = sSQL & " qua_q1in1 INTEGER DEFAULT 0, "
            sSQL = sSQL & " qua_q1in2 INTEGER DEFAULT 0, "
            sSQL = sSQL & " qua_q2in1 INTEGER DEFAULT 0, "
            sSQL = sSQL & " qua_q2in2 INTEGER DEFAULT 0, "
            sSQL = sSQL & " qua_q2in3 INTEGER DEFAULT 0, "
            sSQL = sSQL & " qua_q2in4 INTEGER DEFAULT 0, "
            sSQL = sSQL & " qua_q3 INTEGER DEFAULT 0, "
            sSQL = sSQL & " qua_q31in1 INTEGER DEFAULT 0, "
            sSQL = sSQL & " qua_q31in2 INTEGER DEFAULT 0, "
            sSQL = sSQL & " qua_q4 INTEGER DEFAULT 0, "
            sSQL = sSQL & " qua_q41 INTEGER DEFAULT 0, "
            sSQL = sSQL & " qua_q42in1 INTEGER DEFAULT 0, "
            sSQL = sSQL & " qua_q42in2 INTEGER DEFAULT 0, "
            sSQL = sSQL & " qua_q42in3 INTEGER DEFAULT 0, "
            sSQL = sSQL & " qua_q42in4 INTEGER DEFAULT 0, "
            sSQL = sSQL & " qua_q42in5 INTEGER DEFAULT 0, "
            sSQL = sSQL & " qua_q42in6 INTEGER DEFAULT 0, "
            ' This is the only VARCHAR answer column among the integer q columns, and it defaults
            ' to '' instead of 0.
            sSQL = sSQL & " qua_q42in6text VARCHAR(255) DEFAULT '', "
            sSQL = sSQL & " qua_q5 INTEGER DEFAULT 0, "
            sSQL = sSQL & " qua_q6 INTEGER DEFAULT 0, "
            sSQL = sSQL & " qua_q7 INTEGER DEFAULT 0, "
            sSQL = sSQL & " qua_q8 INTEGER DEFAULT 0, "
            sSQL = sSQL & " qua_q9 INTEGER DEFAULT 0, "
            sSQL = sSQL & " qua_q10in1 INTEGER DEFAULT 0, "
            sSQL = sSQL & " qua_q10in2 INTEGER DEFAULT 0, "
            sSQL = sSQL & " qua_q10in3 INTEGER DEFAULT 0, "
            sSQL = sSQL & " qua_q10in4 INTEGER DEFAULT 0, "
            sSQL = sSQL & " qua_q10in5 INTEGER DEFAULT 0, "
            sSQL = sSQL & " qua_q10in6 INTEGER DEFAULT 0, "
            sSQL = sSQL & " qua_q10in7 INTEGER DEFAULT 0, "
            sSQL = sSQL & " qua_q10in8 INTEGER DEFAULT 0, "
            sSQL = sSQL & " qua_doctor INTEGER DEFAULT 0, "
            sSQL = sSQL & " qua_tester VARCHAR(20) DEFAULT '', "
            sSQL = sSQL & " qua_etc1 VARCHAR(255) DEFAULT '', "
            sSQL = sSQL & " qua_etc2 VARCHAR(255) DEFAULT '', "
            sSQL = sSQL & " qua_etc3 VARCHAR(255) DEFAULT '', "
            sSQL = sSQL & " qua_etc4 VARCHAR(255) DEFAULT '', "
            sSQL = sSQL & " qua_etc5 VARCHAR(255) DEFAULT '', "
            sSQL = sSQL & " qua_enctype VARCHAR(1) DEFAULT 'Y', "
            ' The five-part key matches the ADL table's, so one row exists per ymd, chart,
            ' yuhyung, ibymd and startymd combination.
            sSQL = sSQL & " PRIMARY KEY ( qua_ymd, qua_chart, qua_yuhyung, qua_ibymd, qua_startymd ))  "
            If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(sSQL)

            DB_EXECUTE(myCon, sSQL, DbName)
        Else
            ' Checks qua_enctype, the column this Sub's ALTER adds, so the upgrade is skipped once
            ' it has run.
            If FieldExist(DbName, tbName, "qua_enctype") = False Then
                sSQL = " ALTER TABLE " & tbName & " "
                sSQL = sSQL & " ADD qua_enctype VARCHAR(1) DEFAULT 'Y', "
                sSQL = sSQL & " MODIFY qua_jumin VARCHAR(48) NOT NULL "
                DB_EXECUTE(myCon, sSQL, DbName)
            End If
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Uses the same flow as ADLListCreate. Its integer columns come in groups of three for q1 to
    ''' q7, followed by single q8 and q9 columns.
    ''' </summary>
    Private Sub SYPListCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim sSQL As String = ""

        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then

            sSQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            sSQL = sSQL & " syp_ymd VARCHAR(8) NOT NULL, "
            sSQL = sSQL & " syp_chart VARCHAR(8) NOT NULL, "
            sSQL = sSQL & " syp_yuhyung VARCHAR(2) NOT NULL, "
            sSQL = sSQL & " syp_ibymd VARCHAR(8) NOT NULL, "
            sSQL = sSQL & " syp_startymd VARCHAR(8) NOT NULL, "
            sSQL = sSQL & " syp_suname VARCHAR(50) DEFAULT '', "
            sSQL = sSQL & " syp_sex VARCHAR(1) DEFAULT '', "
            sSQL = sSQL & " syp_nai VARCHAR(3) DEFAULT '', "
            sSQL = sSQL & " syp_jumin VARCHAR(48) DEFAULT '', "
            sSQL = sSQL & " syp_byungsil VARCHAR(15) DEFAULT '', "
            sSQL = sSQL & " syp_q1in1 INTEGER DEFAULT 0, "
            sSQL = sSQL & " syp_q1in2 INTEGER DEFAULT 0, "
            sSQL = sSQL & " syp_q1in3 INTEGER DEFAULT 0, "
            sSQL = sSQL & " syp_q2in1 INTEGER DEFAULT 0, "
            sSQL = sSQL & " syp_q2in2 INTEGER DEFAULT 0, "
            sSQL = sSQL & " syp_q2in3 INTEGER DEFAULT 0, "
            sSQL = sSQL & " syp_q3in1 INTEGER DEFAULT 0, "
            sSQL = sSQL & " syp_q3in2 INTEGER DEFAULT 0, "
            sSQL = sSQL & " syp_q3in3 INTEGER DEFAULT 0, "
            sSQL = sSQL & " syp_q4in1 INTEGER DEFAULT 0, "
            sSQL = sSQL & " syp_q4in2 INTEGER DEFAULT 0, "
            sSQL = sSQL & " syp_q4in3 INTEGER DEFAULT 0, "
            sSQL = sSQL & " syp_q5in1 INTEGER DEFAULT 0, "
            sSQL = sSQL & " syp_q5in2 INTEGER DEFAULT 0, "
            sSQL = sSQL & " syp_q5in3 INTEGER DEFAULT 0, "
            sSQL = sSQL & " syp_q6in1 INTEGER DEFAULT 0, "
            sSQL = sSQL & " syp_q6in2 INTEGER DEFAULT 0, "
            sSQL = sSQL & " syp_q6in3 INTEGER DEFAULT 0, "
            sSQL = sSQL & " syp_q7in1 INTEGER DEFAULT 0, "
            sSQL = sSQL & " syp_q7in2 INTEGER DEFAULT 0, "
            sSQL = sSQL & " syp_q7in3 INTEGER DEFAULT 0, "
            sSQL = sSQL & " syp_q8 INTEGER DEFAULT 0, "
            sSQL = sSQL & " syp_q9 INTEGER DEFAULT 0, "
            sSQL = sSQL & " syp_doctor INTEGER DEFAULT 0, "
            sSQL = sSQL & " syp_tester VARCHAR(20) DEFAULT '', "
            sSQL = sSQL & " syp_etc1 VARCHAR(255) DEFAULT '', "
            sSQL = sSQL & " syp_etc2 VARCHAR(255) DEFAULT '', "
            sSQL = sSQL & " syp_etc3 VARCHAR(255) DEFAULT '', "
            sSQL = sSQL & " syp_etc4 VARCHAR(255) DEFAULT '', "
            sSQL = sSQL & " syp_etc5 VARCHAR(255) DEFAULT '', "
            sSQL = sSQL & " syp_enctype VARCHAR(1) DEFAULT 'Y', "
            ' The key has the same five parts as the ADL and QUA tables, so a second row with
            ' identical values is rejected.
            sSQL = sSQL & " PRIMARY KEY ( syp_ymd, syp_chart, syp_yuhyung, syp_ibymd, syp_startymd ))  "
            If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(sSQL)

            DB_EXECUTE(myCon, sSQL, DbName)
        Else
            ' The upgrade mirrors the ADL one: syp_enctype is added with default 'Y', and
            ' syp_jumin becomes VARCHAR(48) NOT NULL.
            If FieldExist(DbName, tbName, "syp_enctype") = False Then
                sSQL = " ALTER TABLE " & tbName & " "
                sSQL = sSQL & " ADD syp_enctype VARCHAR(1) DEFAULT 'Y', "
                sSQL = sSQL & " MODIFY syp_jumin VARCHAR(48) NOT NULL "
                DB_EXECUTE(myCon, sSQL, DbName)
            End If
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Unlike the ADL, QUA and SYP lists, this table is keyed by an auto-increment number. Several
    ''' rows can therefore share the same ymd, chart, yuhyung, ibymd and startymd, told apart by
    ''' pne_auto and the dc flag.
    ''' </summary>
    Private Sub PNEListCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim sSQL As String = ""

        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then

            sSQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            ' MySQL requires an AUTO_INCREMENT column to be indexed, and PRIMARY KEY ( pne_auto )
            ' below provides that. Inserts leave pne_auto out and let the server assign the next
            ' number.
            sSQL = sSQL & " pne_auto BIGINT NOT NULL AUTO_INCREMENT, "
            sSQL = sSQL & " pne_ymd VARCHAR(8) NOT NULL, "
            sSQL = sSQL & " pne_chart VARCHAR(8) NOT NULL, "
            sSQL = sSQL & " pne_yuhyung VARCHAR(2) NOT NULL, "
            sSQL = sSQL & " pne_ibymd VARCHAR(8) NOT NULL, "
            sSQL = sSQL & " pne_startymd VARCHAR(8) NOT NULL, "
            sSQL = sSQL & " pne_suname VARCHAR(50) DEFAULT '', "
            sSQL = sSQL & " pne_sex VARCHAR(1) DEFAULT '', "
            sSQL = sSQL & " pne_nai VARCHAR(3) DEFAULT '', "
            sSQL = sSQL & " pne_jumin VARCHAR(48) DEFAULT '', "
            sSQL = sSQL & " pne_byungsil VARCHAR(15) DEFAULT '', "
            sSQL = sSQL & " pne_q1 INTEGER DEFAULT 0, "
            sSQL = sSQL & " pne_q2 INTEGER DEFAULT 0, "
            sSQL = sSQL & " pne_q3 INTEGER DEFAULT 0, "
            sSQL = sSQL & " pne_q4 INTEGER DEFAULT 0, "
            sSQL = sSQL & " pne_q5 INTEGER DEFAULT 0, "
            sSQL = sSQL & " pne_q6 INTEGER DEFAULT 0, "
            sSQL = sSQL & " pne_doctor INTEGER DEFAULT 0, "
            sSQL = sSQL & " pne_tester VARCHAR(20) DEFAULT '', "
            sSQL = sSQL & " pne_etc1 VARCHAR(255) DEFAULT '', "
            sSQL = sSQL & " pne_etc2 VARCHAR(255) DEFAULT '', "
            sSQL = sSQL & " pne_etc3 VARCHAR(255) DEFAULT '', "
            sSQL = sSQL & " pne_etc4 VARCHAR(255) DEFAULT '', "
            sSQL = sSQL & " pne_etc5 VARCHAR(255) DEFAULT '', "
            ' pne_dc is NOT NULL with default '0', so every row holds a value the index below can
            ' filter on even when the insert does not set it.
            sSQL = sSQL & " pne_dc VARCHAR(1) NOT NULL DEFAULT '0', "
            sSQL = sSQL & " pne_indate VARCHAR(20) DEFAULT '', "
            sSQL = sSQL & " pne_update VARCHAR(20) DEFAULT '', "
            sSQL = sSQL & " pne_dcdate VARCHAR(20) DEFAULT '', "
            sSQL = sSQL & " pne_inuser VARCHAR(20) DEFAULT '', "
            sSQL = sSQL & " pne_upuser VARCHAR(20) DEFAULT '', "
            sSQL = sSQL & " pne_dcuser VARCHAR(20) DEFAULT '', "
            ' The MEDIUMBLOB and TEXT columns have no default and stay NULL until a value is
            ' written.
            sSQL = sSQL & " pne_insign MEDIUMBLOB, "
            sSQL = sSQL & " pne_upsign MEDIUMBLOB, "
            sSQL = sSQL & " pne_dcsign MEDIUMBLOB, "
            sSQL = sSQL & " pne_incert TEXT, "
            sSQL = sSQL & " pne_upcert TEXT, "
            sSQL = sSQL & " pne_dccert TEXT, "
            sSQL = sSQL & " pne_etc6 VARCHAR(255) DEFAULT '', "
            sSQL = sSQL & " pne_etc7 VARCHAR(255) DEFAULT '', "
            sSQL = sSQL & " pne_etc8 VARCHAR(255) DEFAULT '', "
            sSQL = sSQL & " pne_etc9 VARCHAR(255) DEFAULT '', "
            sSQL = sSQL & " pne_etc10 VARCHAR(255) DEFAULT '', "
            sSQL = sSQL & " pne_enctype VARCHAR(1) DEFAULT 'Y', "
            sSQL = sSQL & " PRIMARY KEY ( pne_auto ), "
            ' The index is not unique. It speeds lookups by the five identifying columns plus dc
            ' but does not stop duplicates, so two rows with identical values and dc '0' are both
            ' accepted.
            sSQL = sSQL & " INDEX emrpneindex ( pne_ymd, pne_chart, pne_yuhyung, pne_ibymd, pne_startymd, pne_dc )) "
            If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(sSQL)

            DB_EXECUTE(myCon, sSQL, DbName)
        Else
            ' The same one-time upgrade as the other list tables. The auto-increment key and the
            ' index are not touched on an existing table.
            If FieldExist(DbName, tbName, "pne_enctype") = False Then
                sSQL = " ALTER TABLE " & tbName & " "
                sSQL = sSQL & " ADD pne_enctype VARCHAR(1) DEFAULT 'Y', "
                sSQL = sSQL & " MODIFY pne_jumin VARCHAR(48) NOT NULL "
                DB_EXECUTE(myCon, sSQL, DbName)
            End If
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Same layout and create-or-upgrade flow as PNEListCreate. The differences are the question
    ''' columns q1 and q21 to q24 and the index name emrsepindex.
    ''' </summary>
    Private Sub SEPListCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim sSQL As String = ""

        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then

            sSQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            sSQL = sSQL & " sep_auto BIGINT NOT NULL AUTO_INCREMENT, "
            sSQL = sSQL & " sep_ymd VARCHAR(8) NOT NULL, "
            sSQL = sSQL & " sep_chart VARCHAR(8) NOT NULL, "
            sSQL = sSQL & " sep_yuhyung VARCHAR(2) NOT NULL, "
            sSQL = sSQL & " sep_ibymd VARCHAR(8) NOT NULL, "
            sSQL = sSQL & " sep_startymd VARCHAR(8) NOT NULL, "
            sSQL = sSQL & " sep_suname VARCHAR(50) DEFAULT '', "
            sSQL = sSQL & " sep_sex VARCHAR(1) DEFAULT '', "
            sSQL = sSQL & " sep_nai VARCHAR(3) DEFAULT '', "
            sSQL = sSQL & " sep_jumin VARCHAR(48) DEFAULT '', "
            sSQL = sSQL & " sep_byungsil VARCHAR(15) DEFAULT '', "
            sSQL = sSQL & " sep_q1 INTEGER DEFAULT 0, "
            sSQL = sSQL & " sep_q21 INTEGER DEFAULT 0, "
            sSQL = sSQL & " sep_q22 INTEGER DEFAULT 0, "
            sSQL = sSQL & " sep_q23 INTEGER DEFAULT 0, "
            sSQL = sSQL & " sep_q24 INTEGER DEFAULT 0, "
            sSQL = sSQL & " sep_doctor INTEGER DEFAULT 0, "
            sSQL = sSQL & " sep_tester VARCHAR(20) DEFAULT '', "
            sSQL = sSQL & " sep_etc1 VARCHAR(255) DEFAULT '', "
            sSQL = sSQL & " sep_etc2 VARCHAR(255) DEFAULT '', "
            sSQL = sSQL & " sep_etc3 VARCHAR(255) DEFAULT '', "
            sSQL = sSQL & " sep_etc4 VARCHAR(255) DEFAULT '', "
            sSQL = sSQL & " sep_etc5 VARCHAR(255) DEFAULT '', "
            ' sep_dc defaults to '0' and cannot be NULL, so it always supplies the last column of
            ' emrsepindex.
            sSQL = sSQL & " sep_dc VARCHAR(1) NOT NULL DEFAULT '0', "
            sSQL = sSQL & " sep_indate VARCHAR(20) DEFAULT '', "
            sSQL = sSQL & " sep_update VARCHAR(20) DEFAULT '', "
            sSQL = sSQL & " sep_dcdate VARCHAR(20) DEFAULT '', "
            sSQL = sSQL & " sep_inuser VARCHAR(20) DEFAULT '', "
            sSQL = sSQL & " sep_upuser VARCHAR(20) DEFAULT '', "
            sSQL = sSQL & " sep_dcuser VARCHAR(20) DEFAULT '', "
            sSQL = sSQL & " sep_insign MEDIUMBLOB, "
            sSQL = sSQL & " sep_upsign MEDIUMBLOB, "
            sSQL = sSQL & " sep_dcsign MEDIUMBLOB, "
            sSQL = sSQL & " sep_incert TEXT, "
            sSQL = sSQL & " sep_upcert TEXT, "
            sSQL = sSQL & " sep_dccert TEXT, "
            sSQL = sSQL & " sep_etc6 VARCHAR(255) DEFAULT '', "
            sSQL = sSQL & " sep_etc7 VARCHAR(255) DEFAULT '', "
            sSQL = sSQL & " sep_etc8 VARCHAR(255) DEFAULT '', "
            sSQL = sSQL & " sep_etc9 VARCHAR(255) DEFAULT '', "
            sSQL = sSQL & " sep_etc10 VARCHAR(255) DEFAULT '', "
            sSQL = sSQL & " sep_enctype VARCHAR(1) DEFAULT 'Y', "
            sSQL = sSQL & " PRIMARY KEY ( sep_auto ), "
            ' A non-unique index over the identifying columns and sep_dc, so rows repeating these
            ' values are still accepted.
            sSQL = sSQL & " INDEX emrsepindex ( sep_ymd, sep_chart, sep_yuhyung, sep_ibymd, sep_startymd, sep_dc ))  "
            If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(sSQL)

            DB_EXECUTE(myCon, sSQL, DbName)
        Else
            ' Runs only while sep_enctype is missing, then adds it with default 'Y' and resizes
            ' sep_jumin.
            If FieldExist(DbName, tbName, "sep_enctype") = False Then
                sSQL = " ALTER TABLE " & tbName & " "
                sSQL = sSQL & " ADD sep_enctype VARCHAR(1) DEFAULT 'Y', "
                sSQL = sSQL & " MODIFY sep_jumin VARCHAR(48) NOT NULL "
                DB_EXECUTE(myCon, sSQL, DbName)
            End If
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' The key is adrg_index and adrg_code together, so the same code may appear once under each
    ''' index value. adlstep, adlmin and adlmax default to 0 when an insert omits them.
    ''' </summary>
    Private Sub ADRGCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim sSQL As String = ""

        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then

            sSQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            sSQL = sSQL & " adrg_index VARCHAR(1) NOT NULL, "
            sSQL = sSQL & " adrg_code VARCHAR(8) NOT NULL, "
            sSQL = sSQL & " adrg_myung VARCHAR(100) NOT NULL, "
            sSQL = sSQL & " adrg_ldrgcode VARCHAR(8) DEFAULT '', "
            sSQL = sSQL & " adrg_adlstep INTEGER DEFAULT 0, "
            sSQL = sSQL & " adrg_adlmin INTEGER DEFAULT 0, "
            sSQL = sSQL & " adrg_adlmax INTEGER DEFAULT 0, "
            sSQL = sSQL & " adrg_etc1 VARCHAR(255) DEFAULT '', "
            sSQL = sSQL & " adrg_etc2 VARCHAR(255) DEFAULT '', "
            sSQL = sSQL & " adrg_etc3 VARCHAR(255) DEFAULT '', "
            sSQL = sSQL & " adrg_etc4 VARCHAR(255) DEFAULT '', "
            sSQL = sSQL & " adrg_etc5 VARCHAR(255) DEFAULT '', "
            ' adrg_myung is NOT NULL without a default, so every insert must name it even though
            ' it is not part of the key.
            sSQL = sSQL & " PRIMARY KEY ( adrg_index, adrg_code ))  "
            If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(sSQL)

            DB_EXECUTE(myCon, sSQL, DbName)
        Else
            ' An existing table is left unchanged, because this table has no upgrade step.
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' The key covers saup, weibgu, chart, yuhyung, jinchal and ymd, with ingtime outside it. Only
    ''' one row can exist for each such combination on a given ymd, and a second insert with a
    ''' different ingtime collides rather than adding a row.
    ''' </summary>
    Private Sub IngChartCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim sSQL As String = ""

        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then

            sSQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            sSQL = sSQL & " ing_saup VARCHAR(2) NOT NULL, "
            sSQL = sSQL & " ing_weibgu VARCHAR(1) NOT NULL, "
            sSQL = sSQL & " ing_chart VARCHAR(8) NOT NULL, "
            sSQL = sSQL & " ing_yuhyung VARCHAR(2) NOT NULL, "
            sSQL = sSQL & " ing_jinchal VARCHAR(2) NOT NULL, "
            sSQL = sSQL & " ing_ymd VARCHAR(8) NOT NULL, "
            sSQL = sSQL & " ing_ingtime VARCHAR(6) NOT NULL, "
            ' ing_suname is NOT NULL with no default, unlike the suname columns of the list
            ' tables, which default to ''.
            sSQL = sSQL & " ing_suname VARCHAR(50) NOT NULL, "
            sSQL = sSQL & " ing_comname VARCHAR(255) DEFAULT '', "
            sSQL = sSQL & " ing_usingname VARCHAR(255) DEFAULT '', "
            sSQL = sSQL & " ing_etc1 VARCHAR(255) DEFAULT '', "
            sSQL = sSQL & " ing_etc2 VARCHAR(255) DEFAULT '', "
            sSQL = sSQL & " ing_etc3 VARCHAR(255) DEFAULT '', "
            sSQL = sSQL & " PRIMARY KEY ( ing_saup, ing_weibgu, ing_chart, ing_yuhyung, ing_jinchal, ing_ymd ))  "
            If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(sSQL)

            DB_EXECUTE(myCon, sSQL, DbName)
        Else
            ' An existing table is left as it is, with no FieldExist check or ALTER for this
            ' table.
            Exit Sub
        End If

    End Sub

End Class
