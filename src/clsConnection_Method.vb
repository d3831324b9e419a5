' Creates or upgrades five MySQL tables whose columns are prefixed f0402 through f0406, with one
' private method per table, each given an open MySqlConnection plus a database name and a table
' name. Each method first looks for that name pair in the shared _dataTable. With no matching row
' it issues a CREATE TABLE IF NOT EXISTS statement. With a match it treats the table as existing:
' F0402, F0403 and F0404 then add missing columns with ALTER TABLE, while F0405 and F0406 stop.
' Each method returns without any database work while _dataTable is Nothing, so that table must be
' filled before these run. Every statement runs through DB_EXECUTE with the database name, and
' only CREATE statements also go to _dbEngineService.AppendEngineQuery when WSREC.DBEtc is "4".
Imports MySql.Data.MySqlClient
Imports System.Data.SqlClient
Imports syviRex.clsConnection

Imports System.Security.Cryptography
Imports System.Data.OleDb
Imports System.Data
Imports System.Windows.Forms
Imports System.Math
Imports pelnodexVarSetup

Partial Public Class clsConnection

#Region "Create Table"

    ''' <summary>
    ''' Builds the f0402 table, or brings an existing one up to date by adding four groups of NOT
    ''' NULL DOUBLE columns. Its five-column primary key is the leading key that the f0403 to f0406
    ''' tables repeat and extend.
    ''' </summary>
    Private Sub F0402Create(myCon As MySqlConnection,   DbName As String, tbName As String)
        Dim sql As String = ""

        ' Without _dataTable the method cannot tell a new table from an existing one, so it does
        ' nothing at all: no CREATE and no ALTER runs, and the caller gets no sign of this.
        If _dataTable Is Nothing Then
            Return
        End If

        ' The Then branch is empty on purpose. A zero count falls through to the CREATE below, and
        ' any matching row sends control to the upgrade steps, which end in Exit Sub. For example,
        ' with DbName "db1" and tbName "t1" the filter compares the two columns against 'db1' and
        ' 't1'.
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Count = 0 Then

        Else
            ' Each group is guarded only by its first column. That column's presence is taken to
            ' mean the whole group exists, because the group is added in one ALTER statement. The
            ' columns are NOT NULL with no DEFAULT, so MySQL fills rows that already exist with
            ' the type's implicit default, 0 for DOUBLE.
            If FieldExist(DbName, tbName, "f0402_sachongkumak") = False Then
                sql = " ALTER TABLE " & DbName & "." & tbName & " "
                sql = sql & " ADD f0402_sachongkumak      " & "DOUBLE" & " NOT NULL, "
                sql = sql & " ADD f0402_jachongkumak      " & "DOUBLE" & " NOT NULL "
                DB_EXECUTE(myCon, sql, DbName)
            End If
            ' This six-column group is an s-prefixed triple followed by a matching j-prefixed
            ' triple. It is keyed on f0402_sbhbonminus, so tables that already have it skip the
            ' whole block.
            If FieldExist(DbName, tbName, "f0402_sbhbonminus") = False Then
                sql = " ALTER TABLE " & DbName & "." & tbName & " "
                sql = sql & " ADD f0402_sbhbonminus         " & "DOUBLE" & " NOT NULL, "
                sql = sql & " ADD f0402_sbhbonadd           " & "DOUBLE" & " NOT NULL, "
                sql = sql & " ADD f0402_sbhbonkumak         " & "DOUBLE" & " NOT NULL, "
                sql = sql & " ADD f0402_jbhbonminus         " & "DOUBLE" & " NOT NULL, "
                sql = sql & " ADD f0402_jbhbonadd           " & "DOUBLE" & " NOT NULL, "
                sql = sql & " ADD f0402_jbhbonkumak         " & "DOUBLE" & " NOT NULL "
                DB_EXECUTE(myCon, sql, DbName)
            End If
            ' This twelve-column group adds six s-prefixed columns and six j-prefixed counterparts
            ' in one statement, appended after the columns added above.
            If FieldExist(DbName, tbName, "f0402_spbonminus") = False Then
                sql = " ALTER TABLE " & DbName & "." & tbName & " "
                sql = sql & " ADD f0402_spbonminus      " & "DOUBLE" & " NOT NULL, "
                sql = sql & " ADD f0402_spbonadd        " & "DOUBLE" & " NOT NULL, "
                sql = sql & " ADD f0402_spchongkumak    " & "DOUBLE" & " NOT NULL, "
                sql = sql & " ADD f0402_spbonkumak      " & "DOUBLE" & " NOT NULL, "
                sql = sql & " ADD f0402_spchungkumak    " & "DOUBLE" & " NOT NULL, "
                sql = sql & " ADD f0402_spbchungkumak   " & "DOUBLE" & " NOT NULL, "
                sql = sql & " ADD f0402_jpbonminus      " & "DOUBLE" & " NOT NULL, "
                sql = sql & " ADD f0402_jpbonadd        " & "DOUBLE" & " NOT NULL, "
                sql = sql & " ADD f0402_jpchongkumak    " & "DOUBLE" & " NOT NULL, "
                sql = sql & " ADD f0402_jpbonkumak      " & "DOUBLE" & " NOT NULL, "
                sql = sql & " ADD f0402_jpchungkumak    " & "DOUBLE" & " NOT NULL, "
                sql = sql & " ADD f0402_jpbchungkumak   " & "DOUBLE" & " NOT NULL "
                DB_EXECUTE(myCon, sql, DbName)
                ' This rename runs as a separate statement after the ADD and only in this branch,
                ' so it happens only when f0402_spbonminus was missing. It turns a column named
                ' f0202_jbhbonkumak into f0402_jbhbonkumak and keeps the type DOUBLE NOT NULL.
                sql = " ALTER TABLE " & DbName & "." & tbName & " "
                sql = sql & " CHANGE f0202_jbhbonkumak f0402_jbhbonkumak " & "DOUBLE" & " NOT NULL "
                DB_EXECUTE(myCon, sql, DbName)
            End If
            ' This last group adds two s and two j columns. The four blocks run in the order their
            ' columns appear at the end of the CREATE statement, so a table upgraded in one pass
            ' ends with the same trailing column order as a new one.
            If FieldExist(DbName, tbName, "f0402_ssbonminus") = False Then
                sql = " ALTER TABLE " & DbName & "." & tbName & " "
                sql = sql & " ADD f0402_ssbonminus      " & "DOUBLE" & " NOT NULL, "
                sql = sql & " ADD f0402_ssbonadd        " & "DOUBLE" & " NOT NULL, "
                sql = sql & " ADD f0402_jsbonminus      " & "DOUBLE" & " NOT NULL, "
                sql = sql & " ADD f0402_jsbonadd        " & "DOUBLE" & " NOT NULL "
                DB_EXECUTE(myCon, sql, DbName)
            End If

            ' Leaving here means an existing table's ALTER statements never reach
            ' AppendEngineQuery. Only the CREATE path below feeds that service.
            Exit Sub
        End If
        ' IF NOT EXISTS makes this a no-op when the table already exists in MySQL but is absent
        ' from _dataTable. In that case none of the upgrade columns are added, because the ALTER
        ' path only runs for tables listed there.
        sql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        ' The first five columns form the primary key. They are fixed-width VARCHARs declared NOT
        ' NULL without a default, so every insert must supply them.
        sql = sql & " f0402_jchasu              " & "VARCHAR(8)" & " NOT NULL, "
        sql = sql & " f0402_tymd          " & "VARCHAR(8)" & " NOT NULL, "
        sql = sql & " f0402_jupsuno            " & "VARCHAR(8)" & " NOT NULL, "
        sql = sql & " f0402_chilyun             " & "VARCHAR(3)" & " NOT NULL, "
        sql = sql & " f0402_yeonno           " & "VARCHAR(10)" & " NOT NULL, "
        ' These descriptive text columns default to an empty string rather than NULL, so reads can
        ' concatenate them without null checks.
        sql = sql & " f0402_simsagubun       " & "VARCHAR(3)" & " DEFAULT '', "
        sql = sql & " f0402_damdangbuseo     " & "VARCHAR(35)" & " DEFAULT '', "
        sql = sql & " f0402_damdangjo        " & "VARCHAR(35)" & " DEFAULT '', "
        sql = sql & " f0402_damdangja        " & "VARCHAR(35)" & " DEFAULT '', "
        sql = sql & " f0402_damdangnumber    " & "VARCHAR(2)" & " DEFAULT '', "
        sql = sql & " f0402_workname         " & "VARCHAR(50)" & " DEFAULT '', "
        sql = sql & " f0402_damdangtel       " & "VARCHAR(20)" & " DEFAULT '', "

        ' This s-prefixed block has eleven columns: ten DOUBLEs and the INTEGER count
        ' f0402_sgunsu. The j block below repeats the same eleven names with a j prefix and adds
        ' f0402_jungsanchaek, f0402_jungsankumak and f0402_jungsangunsu.
        sql = sql & " f0402_swhankumak      " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0402_saddkumak      " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0402_schongkumak     " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0402_sbonkumak         " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0402_ssangkumak         " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0402_ssangchakumak         " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0402_schungkumak         " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0402_sbchung          " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0402_ssimsakumak          " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0402_ssutakkumak          " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0402_sgunsu             " & "INTEGER" & " DEFAULT 0, "

        sql = sql & " f0402_jwhankumak      " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0402_jaddkumak      " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0402_jchongkumak     " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0402_jbonkumak         " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0402_jsangkumak         " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0402_jsangchakumak         " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0402_jchungkumak         " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0402_jbchung          " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0402_jsimsakumak          " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0402_jsutakkumak          " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0402_jungsanchaek          " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0402_jgunsu             " & "INTEGER" & " DEFAULT 0, "
        sql = sql & " f0402_jungsankumak      " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0402_jungsangunsu       " & "INTEGER" & " DEFAULT 0, "

        sql = sql & " f0402_schajisu       " & "DOUBLE" & " DEFAULT 0, "
        ' These jinhaesu, jinilsu and doccnt columns are FLOAT, which is single precision and
        ' holds roughly seven significant digits, unlike the DOUBLE amount columns around them.
        sql = sql & " f0402_sjinhaesu         " & "FLOAT" & " DEFAULT 0, "
        sql = sql & " f0402_sjinilsu         " & "FLOAT" & " DEFAULT 0, "
        sql = sql & " f0402_sdoccnt         " & "FLOAT" & " DEFAULT 0, "
        sql = sql & " f0402_sjinkumak       " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0402_schachung       " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0402_jchajisu       " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0402_jjinhaesu         " & "FLOAT" & " DEFAULT 0, "
        sql = sql & " f0402_jjinilsu         " & "FLOAT" & " DEFAULT 0, "
        sql = sql & " f0402_jdoccnt         " & "FLOAT" & " DEFAULT 0, "
        sql = sql & " f0402_jjinkumak       " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0402_jchachung       " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0402_chachaek       " & "DOUBLE" & " DEFAULT 0, "

        ' The TEXT column is declared with no DEFAULT and no NOT NULL, so it is the one column in
        ' this table that can be NULL.
        sql = sql & " f0402_chamgo          " & "TEXT" & ", "
        sql = sql & " f0402_chungguno     " & "VARCHAR(15)" & " DEFAULT '', "
        sql = sql & " f0402_workcode     " & "VARCHAR(2)" & " DEFAULT '', "
        sql = sql & " f0402_sjiwon      " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0402_jjiwon      " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0402_sjangkumak      " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0402_jjangkumak      " & "DOUBLE" & " DEFAULT 0, "

        sql = sql & " f0402_sdrugmargin DOUBLE DEFAULT 0, "
        sql = sql & " f0402_sschong  DOUBLE  DEFAULT 0, "
        sql = sql & " f0402_jdrugmargin DOUBLE DEFAULT 0, "
        sql = sql & " f0402_jschong  DOUBLE  DEFAULT 0, "
        sql = sql & " f0402_idrugmargin  DOUBLE  DEFAULT 0, "

        ' These 24 trailing columns are exactly the four ALTER groups above, in the same order.
        ' Unlike the columns before them they are NOT NULL with no DEFAULT, so under MySQL strict
        ' mode an insert that omits any of them fails.
        sql = sql & " f0402_sachongkumak      " & "DOUBLE" & " NOT NULL, "
        sql = sql & " f0402_jachongkumak      " & "DOUBLE" & " NOT NULL, "
        sql = sql & " f0402_sbhbonminus         " & "DOUBLE" & " NOT NULL, "
        sql = sql & " f0402_sbhbonadd           " & "DOUBLE" & " NOT NULL, "
        sql = sql & " f0402_sbhbonkumak         " & "DOUBLE" & " NOT NULL, "
        sql = sql & " f0402_jbhbonminus         " & "DOUBLE" & " NOT NULL, "
        sql = sql & " f0402_jbhbonadd           " & "DOUBLE" & " NOT NULL, "
        sql = sql & " f0402_jbhbonkumak         " & "DOUBLE" & " NOT NULL, "
        sql = sql & " f0402_spbonminus      " & "DOUBLE" & " NOT NULL, "
        sql = sql & " f0402_spbonadd        " & "DOUBLE" & " NOT NULL, "
        sql = sql & " f0402_spchongkumak    " & "DOUBLE" & " NOT NULL, "
        sql = sql & " f0402_spbonkumak      " & "DOUBLE" & " NOT NULL, "
        sql = sql & " f0402_spchungkumak    " & "DOUBLE" & " NOT NULL, "
        sql = sql & " f0402_spbchungkumak   " & "DOUBLE" & " NOT NULL, "
        sql = sql & " f0402_jpbonminus      " & "DOUBLE" & " NOT NULL, "
        sql = sql & " f0402_jpbonadd        " & "DOUBLE" & " NOT NULL, "
        sql = sql & " f0402_jpchongkumak    " & "DOUBLE" & " NOT NULL, "
        sql = sql & " f0402_jpbonkumak      " & "DOUBLE" & " NOT NULL, "
        sql = sql & " f0402_jpchungkumak    " & "DOUBLE" & " NOT NULL, "
        sql = sql & " f0402_jpbchungkumak   " & "DOUBLE" & " NOT NULL, "
        sql = sql & " f0402_ssbonminus      " & "DOUBLE" & " NOT NULL, "
        sql = sql & " f0402_ssbonadd        " & "DOUBLE" & " NOT NULL, "
        sql = sql & " f0402_jsbonminus      " & "DOUBLE" & " NOT NULL, "
        sql = sql & " f0402_jsbonadd        " & "DOUBLE" & " NOT NULL, "
        ' Rows are unique on all five key columns together. Two rows that match on jchasu, tymd,
        ' jupsuno and chilyun but differ in yeonno are both allowed.
        sql = sql & " PRIMARY KEY ( f0402_jchasu, f0402_tymd, f0402_jupsuno, f0402_chilyun, f0402_yeonno ))" & " ;"

        ' In mode "4" the CREATE text is also passed to AppendEngineQuery before it runs.
        ' DB_EXECUTE below is called in every mode, so the statement is executed either way.
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(sql)
        End If

        DB_EXECUTE(myCon, sql, DbName)
    End Sub

    ''' <summary>
    ''' Builds or upgrades the f0403 table. Its seven-column key starts with f0402's five key
    ''' columns and adds f0403_jilyun and f0403_milyun.
    ''' </summary>
    Private Sub F0403Create(myCon As MySqlConnection,   DbName As String, tbName As String)
        Dim sql As String = ""

        If _dataTable Is Nothing Then
            Return
        End If

        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Count = 0 Then

        Else
            ' The f0403 upgrade has five guarded groups. The first, the jaeryokumak pair, has no
            ' equivalent in f0402. The other four mirror the f0402 groups with the f0403 prefix.
            If FieldExist(DbName, tbName, "f0403_sjaeryokumak") = False Then
                sql = " ALTER TABLE " & DbName & "." & tbName & " "
                sql = sql & " ADD f0403_sjaeryokumak      " & "DOUBLE" & " NOT NULL, "
                sql = sql & " ADD f0403_jjaeryokumak      " & "DOUBLE" & " NOT NULL "
                DB_EXECUTE(myCon, sql, DbName)
            End If
            If FieldExist(DbName, tbName, "f0403_sachongkumak") = False Then
                sql = " ALTER TABLE " & DbName & "." & tbName & " "
                sql = sql & " ADD f0403_sachongkumak      " & "DOUBLE" & " NOT NULL, "
                sql = sql & " ADD f0403_jachongkumak      " & "DOUBLE" & " NOT NULL "
                DB_EXECUTE(myCon, sql, DbName)
            End If
            ' As in F0402, only the first column of each group is checked, and the group's columns
            ' are appended together in one ALTER statement.
            If FieldExist(DbName, tbName, "f0403_sbhbonminus") = False Then
                sql = " ALTER TABLE " & DbName & "." & tbName & " "
                sql = sql & " ADD f0403_sbhbonminus         " & "DOUBLE" & " NOT NULL, "
                sql = sql & " ADD f0403_sbhbonadd           " & "DOUBLE" & " NOT NULL, "
                sql = sql & " ADD f0403_sbhbonkumak         " & "DOUBLE" & " NOT NULL, "
                sql = sql & " ADD f0403_jbhbonminus         " & "DOUBLE" & " NOT NULL, "
                sql = sql & " ADD f0403_jbhbonadd           " & "DOUBLE" & " NOT NULL, "
                sql = sql & " ADD f0403_jbhbonkumak         " & "DOUBLE" & " NOT NULL "
                DB_EXECUTE(myCon, sql, DbName)
            End If
            ' This group has twelve columns. Unlike the matching f0402 block, no column rename
            ' follows it here.
            If FieldExist(DbName, tbName, "f0403_spbonminus") = False Then
                sql = " ALTER TABLE " & DbName & "." & tbName & " "
                sql = sql & " ADD f0403_spbonminus      " & "DOUBLE" & " NOT NULL, "
                sql = sql & " ADD f0403_spbonadd        " & "DOUBLE" & " NOT NULL, "
                sql = sql & " ADD f0403_spchongkumak    " & "DOUBLE" & " NOT NULL, "
                sql = sql & " ADD f0403_spbonkumak      " & "DOUBLE" & " NOT NULL, "
                sql = sql & " ADD f0403_spchungkumak    " & "DOUBLE" & " NOT NULL, "
                sql = sql & " ADD f0403_spbchungkumak   " & "DOUBLE" & " NOT NULL, "
                sql = sql & " ADD f0403_jpbonminus      " & "DOUBLE" & " NOT NULL, "
                sql = sql & " ADD f0403_jpbonadd        " & "DOUBLE" & " NOT NULL, "
                sql = sql & " ADD f0403_jpchongkumak    " & "DOUBLE" & " NOT NULL, "
                sql = sql & " ADD f0403_jpbonkumak      " & "DOUBLE" & " NOT NULL, "
                sql = sql & " ADD f0403_jpchungkumak    " & "DOUBLE" & " NOT NULL, "
                sql = sql & " ADD f0403_jpbchungkumak   " & "DOUBLE" & " NOT NULL "
                DB_EXECUTE(myCon, sql, DbName)
            End If
            ' This last group is the final four entries of the CREATE column list, so the upgrade
            ' sequence reproduces the trailing column order of a new table.
            If FieldExist(DbName, tbName, "f0403_ssbonminus") = False Then
                sql = " ALTER TABLE " & DbName & "." & tbName & " "
                sql = sql & " ADD f0403_ssbonminus      " & "DOUBLE" & " NOT NULL, "
                sql = sql & " ADD f0403_ssbonadd        " & "DOUBLE" & " NOT NULL, "
                sql = sql & " ADD f0403_jsbonminus      " & "DOUBLE" & " NOT NULL, "
                sql = sql & " ADD f0403_jsbonadd        " & "DOUBLE" & " NOT NULL "
                DB_EXECUTE(myCon, sql, DbName)
            End If
            ' Existing f0403 tables stop here after their upgrades, and none of the ALTER text is
            ' sent to AppendEngineQuery.
            Exit Sub
        End If
        sql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        sql = sql & " f0403_jchasu              " & "VARCHAR(8)" & " NOT NULL, "
        sql = sql & " f0403_tymd          " & "VARCHAR(8)" & " NOT NULL, "
        sql = sql & " f0403_jupsuno            " & "VARCHAR(8)" & " NOT NULL, "
        sql = sql & " f0403_chilyun             " & "VARCHAR(3)" & " NOT NULL, "
        sql = sql & " f0403_yeonno           " & "VARCHAR(10)" & " NOT NULL, "
        ' f0403_jilyun (6 characters) and f0403_milyun (5 characters) are the two key columns this
        ' table adds to the shared five, and both are NOT NULL with no default.
        sql = sql & " f0403_jilyun        " & "VARCHAR(6)" & " NOT NULL, "
        sql = sql & " f0403_milyun         " & "VARCHAR(5)" & " NOT NULL, "
        sql = sql & " f0403_suname          " & "VARCHAR(50)" & " DEFAULT '', "
        sql = sql & " f0403_saupkiho          " & "VARCHAR(11)" & " DEFAULT '', "
        sql = sql & " f0403_hyungtae         " & "VARCHAR(2)" & " DEFAULT '', "
        sql = sql & " f0403_gubun         " & "VARCHAR(1)" & " DEFAULT '', "
        sql = sql & " f0403_jungno          " & "VARCHAR(20)" & " DEFAULT '', "
        sql = sql & " f0403_jy               " & "VARCHAR(1)" & " DEFAULT '', "
        sql = sql & " f0403_gaesiil          " & "VARCHAR(8)" & " DEFAULT '', "
        sql = sql & " f0403_sspecailcode     " & "VARCHAR(4)" & " DEFAULT '', "
        sql = sql & " f0403_skcode           " & "VARCHAR(10)" & " DEFAULT '', "
        ' f0403_jokumak1 and f0403_jokumak2 have no s-prefixed partner, unlike most of the amount
        ' columns that follow.
        sql = sql & " f0403_jokumak1          " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0403_jokumak2          " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0403_swhankumak      " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0403_saddkumak      " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0403_schojin           " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0403_sjaejin           " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0403_schongkumak     " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0403_sbonkumak         " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0403_ssangkumak         " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0403_ssangchakumak         " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0403_schungkumak         " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0403_schong          " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0403_sbchung          " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0403_ssimsakumak          " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0403_ssutakkumak          " & "DOUBLE" & " DEFAULT 0, "
        ' The haesu, ilsu, kigan and cherhaesu counts are INTEGER, while the amount columns are
        ' DOUBLE.
        sql = sql & " f0403_schohaesu          " & "INTEGER" & " DEFAULT 0, "
        sql = sql & " f0403_ssimchohaesu       " & "INTEGER" & " DEFAULT 0, "
        sql = sql & " f0403_sjaehaesu          " & "INTEGER" & " DEFAULT 0, "
        sql = sql & " f0403_ssimjaehaesu       " & "INTEGER" & " DEFAULT 0, "
        sql = sql & " f0403_silsu              " & "INTEGER" & " DEFAULT 0, "
        sql = sql & " f0403_skigan              " & "INTEGER" & " DEFAULT 0, "
        sql = sql & " f0403_scherhaesu              " & "INTEGER" & " DEFAULT 0, "
        sql = sql & " f0403_jspecailcode     " & "VARCHAR(4)" & " DEFAULT '', "
        sql = sql & " f0403_jwhankumak      " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0403_jaddkumak      " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0403_jchojin           " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0403_jjaejin           " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0403_jchongkumak     " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0403_jbonkumak         " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0403_jsangkumak         " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0403_jsangchakumak         " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0403_jchungkumak         " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0403_jchong          " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0403_jbchung          " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0403_jungsankumak          " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0403_jsutakkumak          " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0403_jungsanchaek          " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0403_jchohaesu          " & "INTEGER" & " DEFAULT 0, "
        sql = sql & " f0403_jsimchohaesu       " & "INTEGER" & " DEFAULT 0, "
        sql = sql & " f0403_jjaehaesu          " & "INTEGER" & " DEFAULT 0, "
        sql = sql & " f0403_jsimjaehaesu       " & "INTEGER" & " DEFAULT 0, "
        sql = sql & " f0403_jilsu              " & "INTEGER" & " DEFAULT 0, "
        sql = sql & " f0403_jkigan              " & "INTEGER" & " DEFAULT 0, "
        sql = sql & " f0403_jcherhaesu              " & "INTEGER" & " DEFAULT 0, "
        ' f0403_bigo is TEXT with no default, so it is nullable like f0402_chamgo.
        sql = sql & " f0403_bigo             " & "TEXT" & ", "
        sql = sql & " f0403_piboname     " & "VARCHAR(50)" & " DEFAULT '', "
        sql = sql & " f0403_sdrgcode     " & "VARCHAR(6)" & " DEFAULT '', "
        sql = sql & " f0403_jdrgcode     " & "VARCHAR(6)" & " DEFAULT '', "
        sql = sql & " f0403_sgongsang    " & "VARCHAR(1)" & " DEFAULT '', "
        sql = sql & " f0403_sctkumak      " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0403_sachong      " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0403_sbchong      " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0403_jgongsang    " & "VARCHAR(1)" & " DEFAULT '', "
        sql = sql & " f0403_jctkumak      " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0403_jachong      " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0403_jbchong      " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0403_sjiwon      " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0403_jjiwon      " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0403_sjangkumak      " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0403_jjangkumak      " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0403_sdrugmargin DOUBLE DEFAULT 0, "
        sql = sql & " f0403_sschong  DOUBLE  DEFAULT 0, "
        sql = sql & " f0403_jdrugmargin DOUBLE DEFAULT 0, "
        sql = sql & " f0403_jschong  DOUBLE  DEFAULT 0, "
        ' These 26 trailing columns are the five ALTER groups in order: 2 + 2 + 6 + 12 + 4. They
        ' are NOT NULL without a default, so inserts are expected to supply every one of them.
        sql = sql & " f0403_sjaeryokumak      " & "DOUBLE" & " NOT NULL, "
        sql = sql & " f0403_jjaeryokumak      " & "DOUBLE" & " NOT NULL, "
        sql = sql & " f0403_sachongkumak      " & "DOUBLE" & " NOT NULL, "
        sql = sql & " f0403_jachongkumak      " & "DOUBLE" & " NOT NULL, "
        sql = sql & " f0403_sbhbonminus         " & "DOUBLE" & " NOT NULL, "
        sql = sql & " f0403_sbhbonadd           " & "DOUBLE" & " NOT NULL, "
        sql = sql & " f0403_sbhbonkumak         " & "DOUBLE" & " NOT NULL, "
        sql = sql & " f0403_jbhbonminus         " & "DOUBLE" & " NOT NULL, "
        sql = sql & " f0403_jbhbonadd           " & "DOUBLE" & " NOT NULL, "
        sql = sql & " f0403_jbhbonkumak         " & "DOUBLE" & " NOT NULL, "
        sql = sql & " f0403_spbonminus      " & "DOUBLE" & " NOT NULL, "
        sql = sql & " f0403_spbonadd        " & "DOUBLE" & " NOT NULL, "
        sql = sql & " f0403_spchongkumak    " & "DOUBLE" & " NOT NULL, "
        sql = sql & " f0403_spbonkumak      " & "DOUBLE" & " NOT NULL, "
        sql = sql & " f0403_spchungkumak    " & "DOUBLE" & " NOT NULL, "
        sql = sql & " f0403_spbchungkumak   " & "DOUBLE" & " NOT NULL, "
        sql = sql & " f0403_jpbonminus      " & "DOUBLE" & " NOT NULL, "
        sql = sql & " f0403_jpbonadd        " & "DOUBLE" & " NOT NULL, "
        sql = sql & " f0403_jpchongkumak    " & "DOUBLE" & " NOT NULL, "
        sql = sql & " f0403_jpbonkumak      " & "DOUBLE" & " NOT NULL, "
        sql = sql & " f0403_jpchungkumak    " & "DOUBLE" & " NOT NULL, "
        sql = sql & " f0403_jpbchungkumak   " & "DOUBLE" & " NOT NULL, "
        sql = sql & " f0403_ssbonminus      " & "DOUBLE" & " NOT NULL, "
        sql = sql & " f0403_ssbonadd        " & "DOUBLE" & " NOT NULL, "
        sql = sql & " f0403_jsbonminus      " & "DOUBLE" & " NOT NULL, "
        sql = sql & " f0403_jsbonadd        " & "DOUBLE" & " NOT NULL, "
        ' The key is the f0402 key plus f0403_jilyun and f0403_milyun, so one f0402 key value can
        ' appear on many f0403 rows.
        sql = sql & " PRIMARY KEY ( f0403_jchasu, f0403_tymd, f0403_jupsuno, f0403_chilyun, f0403_yeonno, f0403_jilyun, f0403_milyun ))" & " ;"


        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(sql)
        End If


        DB_EXECUTE(myCon, sql, DbName)
    End Sub

    ''' <summary>
    ''' Builds the f0404 table, or gives an existing one the f0404_hcode key column. The ten-column
    ''' key is f0403's seven plus f0404_hcode, f0404_julno and f0404_dup.
    ''' </summary>
    Private Sub F0404Create(myCon As MySqlConnection,   DbName As String, tbName As String)
        Dim sql As String = ""

        If _dataTable Is Nothing Then
            Return
        End If

        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Count = 0 Then

        Else
            ' Dropping the old key, adding the column and re-adding the wider key happen in one
            ' statement. Every existing row gets the same hcode, MySQL's implicit empty string for
            ' a NOT NULL VARCHAR, so the new key stays unique because the old nine-column key
            ' already was.
            If FieldExist(DbName, tbName, "f0404_hcode") = False Then
                sql = " ALTER TABLE " & DbName & "." & tbName & " "
                sql = sql & " DROP PRIMARY KEY, "
                ' AFTER f0404_milyun puts hcode in the same position the CREATE statement gives
                ' it, between milyun and julno, so upgraded and new tables have the same column
                ' order.
                sql = sql & " ADD f0404_hcode           " & "VARCHAR(2)" & " NOT NULL AFTER f0404_milyun, "
                sql = sql & " ADD PRIMARY KEY ( f0404_jchasu, f0404_tymd, f0404_jupsuno, f0404_chilyun, f0404_yeonno, f0404_jilyun, f0404_milyun, f0404_hcode, f0404_julno, f0404_dup ) "
                DB_EXECUTE(myCon, sql, DbName)
            End If
            ' This is the only upgrade for f0404. Columns added later in the CREATE list, such as
            ' f0404_shtoyak or the drugmargin columns, are never added to an existing table.
            Exit Sub
        End If
        sql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        sql = sql & " f0404_jchasu          " & "VARCHAR(8)" & " NOT NULL, "
        sql = sql & " f0404_tymd           " & "VARCHAR(8)" & " NOT NULL, "
        sql = sql & " f0404_jupsuno          " & "VARCHAR(8)" & " NOT NULL, "
        sql = sql & " f0404_chilyun       " & "VARCHAR(3)" & " NOT NULL, "
        sql = sql & " f0404_yeonno     " & "VARCHAR(10)" & " NOT NULL, "
        sql = sql & " f0404_jilyun       " & "VARCHAR(6)" & " NOT NULL, "
        sql = sql & " f0404_milyun     " & "VARCHAR(5)" & " NOT NULL, "
        ' f0404_hcode, f0404_julno and f0404_dup complete the key. Because f0404_dup is an INTEGER
        ' key part, several rows can share one julno, for example julno "0001" with dup 1 and dup
        ' 2.
        sql = sql & " f0404_hcode     " & "VARCHAR(2)" & " NOT NULL, "
        sql = sql & " f0404_julno     " & "VARCHAR(4)" & " NOT NULL, "
        sql = sql & " f0404_dup     " & "INTEGER" & " NOT NULL, "
        sql = sql & " f0404_ssayu         " & "VARCHAR(2)" & " DEFAULT '', "
        sql = sql & " f0404_sgasan         " & "VARCHAR(1)" & " DEFAULT '', "
        sql = sql & " f0404_sycode         " & "VARCHAR(9)" & " DEFAULT '', "
        sql = sql & " f0404_sdanga         " & "DOUBLE" & " DEFAULT 0, "
        ' f0404_silto and f0404_jilto are FLOAT, while the matching f0404_schongto and
        ' f0404_jchongto totals are INTEGER.
        sql = sql & " f0404_silto          " & "FLOAT" & " DEFAULT 0, "
        sql = sql & " f0404_schongto       " & "INTEGER" & " DEFAULT 0, "
        sql = sql & " f0404_sjokumak      " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0404_simsakumak      " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0404_sgungeo        " & "VARCHAR(2)" & " DEFAULT '', "
        sql = sql & " f0404_jsayu         " & "VARCHAR(2)" & " DEFAULT '', "
        sql = sql & " f0404_jycode         " & "VARCHAR(9)" & " DEFAULT '', "
        sql = sql & " f0404_jdanga         " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0404_jilto          " & "FLOAT" & " DEFAULT 0, "
        sql = sql & " f0404_jchongto       " & "INTEGER" & " DEFAULT 0, "
        sql = sql & " f0404_jjokumak      " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0404_jungsankumak       " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0404_bigo          " & "TEXT" & ", "

        ' Every column from here on has a default, so inserts may leave these out. htoyak is FLOAT
        ' here, while the same-named columns in f0406 are DOUBLE.
        sql = sql & " f0404_shtoyak           " & "FLOAT" & " DEFAULT 0, "
        sql = sql & " f0404_jhtoyak           " & "FLOAT" & " DEFAULT 0, "
        sql = sql & " f0404_ssebusayu     " & "VARCHAR(2)" & " DEFAULT '', "
        sql = sql & " f0404_jsebusayu     " & "VARCHAR(2)" & " DEFAULT '', "
        sql = sql & " f0404_smdanga      " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0404_sdrugmargin      " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0404_sjdrugmargin      " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0404_jmdanga      " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0404_jidrugmargin      " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0404_jjdrugmargin      " & "DOUBLE" & " DEFAULT 0, "

        ' The key has ten parts, and f0404_hcode is the eighth, matching the order used by the
        ' upgrade statement above.
        sql = sql & " PRIMARY KEY ( f0404_jchasu, f0404_tymd, f0404_jupsuno, f0404_chilyun, f0404_yeonno, f0404_jilyun, f0404_milyun, f0404_hcode, f0404_julno, f0404_dup ))" & " ;"


        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(sql)
        End If


        DB_EXECUTE(myCon, sql, DbName)
    End Sub

    ''' <summary>
    ''' Builds the f0405 table only. There is no upgrade path, so an existing table is left exactly
    ''' as it is. Its eight-column key is f0403's seven plus f0405_julno, with no hcode or dup.
    ''' </summary>
    Private Sub F0405Create(myCon As MySqlConnection,   DbName As String, tbName As String)
        Dim sql As String = ""

        If _dataTable Is Nothing Then
            Return
        End If

        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Count = 0 Then

        Else
            ' Because this branch changes nothing, any column added to the CREATE list below
            ' reaches new tables only.
            Exit Sub
        End If
        sql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        sql = sql & " f0405_jchasu          " & "VARCHAR(8)" & " NOT NULL, "
        sql = sql & " f0405_tymd           " & "VARCHAR(8)" & " NOT NULL, "
        sql = sql & " f0405_jupsuno          " & "VARCHAR(8)" & " NOT NULL, "
        sql = sql & " f0405_chilyun       " & "VARCHAR(3)" & " NOT NULL, "
        sql = sql & " f0405_yeonno     " & "VARCHAR(10)" & " NOT NULL, "
        sql = sql & " f0405_jilyun       " & "VARCHAR(6)" & " NOT NULL, "
        sql = sql & " f0405_milyun     " & "VARCHAR(5)" & " NOT NULL, "
        ' f0405_julno is the last key column. Without a dup column, each julno value can appear
        ' only once for a given set of the other seven key values.
        sql = sql & " f0405_julno     " & "VARCHAR(4)" & " NOT NULL, "
        sql = sql & " f0405_sutakkiho     " & "VARCHAR(8)" & " DEFAULT '', "
        sql = sql & " f0405_sutakkumak       " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0405_jcode       " & "VARCHAR(2)" & " DEFAULT '', "
        ' f0405_bigo is the only nullable column. The other non-key columns default to '' or 0.
        sql = sql & " f0405_bigo          " & "TEXT" & ", "
        ' The key is the f0405 versions of f0403's seven key columns plus f0405_julno.
        sql = sql & " PRIMARY KEY ( f0405_jchasu, f0405_tymd, f0405_jupsuno, f0405_chilyun, f0405_yeonno, f0405_jilyun, f0405_milyun, f0405_julno ))" & " ;"


        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(sql)
        End If


        DB_EXECUTE(myCon, sql, DbName)
    End Sub

    ''' <summary>
    ''' Builds the f0406 table only, with no upgrade path for existing tables. Its nine-column key
    ''' is f0405's eight plus f0406_dup.
    ''' </summary>
    Private Sub F0406Create(myCon As MySqlConnection,   DbName As String, tbName As String)
        Dim sql As String = ""

        If _dataTable Is Nothing Then
            Return
        End If

        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Count = 0 Then

        Else
            Exit Sub
        End If
        sql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        sql = sql & " f0406_jchasu          " & "VARCHAR(8)" & " NOT NULL, "
        sql = sql & " f0406_tymd           " & "VARCHAR(8)" & " NOT NULL, "
        sql = sql & " f0406_jupsuno          " & "VARCHAR(8)" & " NOT NULL, "
        sql = sql & " f0406_chilyun       " & "VARCHAR(3)" & " NOT NULL, "
        sql = sql & " f0406_yeonno     " & "VARCHAR(10)" & " NOT NULL, "
        sql = sql & " f0406_jilyun       " & "VARCHAR(6)" & " NOT NULL, "
        sql = sql & " f0406_milyun     " & "VARCHAR(5)" & " NOT NULL, "
        sql = sql & " f0406_julno     " & "VARCHAR(4)" & " NOT NULL, "
        sql = sql & " f0406_dup     " & "INTEGER" & " NOT NULL, "
        sql = sql & " f0406_ssayu         " & "VARCHAR(6)" & " DEFAULT '', "
        ' f0406_shcode and f0406_jhcode are NOT NULL with no default but are not part of the key.
        ' This differs from f0404, where the single hcode column is a key column.
        sql = sql & " f0406_shcode         " & "VARCHAR(2)" & " NOT NULL, "
        sql = sql & " f0406_sycode         " & "VARCHAR(9)" & " DEFAULT '', "
        sql = sql & " f0406_sdanga         " & "DOUBLE" & " DEFAULT 0, "
        ' In this table the htoyak and ilto columns are DOUBLE, while the same-named columns in
        ' f0404 are FLOAT.
        sql = sql & " f0406_shtoyak          " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0406_silto          " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0406_schongto       " & "INTEGER" & " DEFAULT 0, "
        sql = sql & " f0406_skumak      " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0406_jsayu         " & "VARCHAR(6)" & " DEFAULT '', "
        sql = sql & " f0406_jhcode         " & "VARCHAR(2)" & " NOT NULL, "
        sql = sql & " f0406_jycode         " & "VARCHAR(9)" & " DEFAULT '', "
        sql = sql & " f0406_jdanga         " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0406_jhtoyak          " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0406_jilto          " & "DOUBLE" & " DEFAULT 0, "
        sql = sql & " f0406_jchongto       " & "INTEGER" & " DEFAULT 0, "
        sql = sql & " f0406_jkumak      " & "DOUBLE" & " DEFAULT 0, "
        ' f0406_bigo has no default and is the only column here that can be NULL.
        sql = sql & " f0406_bigo          " & "TEXT" & ", "

        ' With f0406_dup in the key, several rows can share the same julno, as in f0404, but f0406
        ' has no hcode key part.
        sql = sql & " PRIMARY KEY ( f0406_jchasu, f0406_tymd, f0406_jupsuno, f0406_chilyun, f0406_yeonno, f0406_jilyun, f0406_milyun, f0406_julno, f0406_dup ))" & " ;"


        ' As in the other methods, only the CREATE text goes to AppendEngineQuery in mode "4".
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(sql)
        End If


        ' DB_EXECUTE receives the database name as well as the statement, which already names the
        ' table as DbName.tbName.
        DB_EXECUTE(myCon, sql, DbName)
    End Sub

#End Region

End Class
