' Creates or upgrades a family of MySQL tables, one private method per table layout, each taking
' an open connection, a database name and a table name. Every method first looks the pair up in
' the shared _dataTable. A missing entry leads to a CREATE TABLE IF NOT EXISTS. An existing entry
' either ends the call or, for some layouts, adds columns that FieldExist reports absent. Each
' generated statement runs through DB_EXECUTE, and only the CREATE statements are also handed to
' _dbEngineService when WSREC.DBEtc is "4". The primary keys nest: the four-column key of the 01
' layouts is extended by yeonno in the 02 layouts, by jilyun and milyun in the 03 layouts, and by
' gyobu, julno and dup in the 04 and 05 layouts.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient
Imports pelnodexVarSetup
Imports ConvenientLib
Partial Public Class clsConnection

    ''' <summary>
    ''' Builds the 0701 table with its four-column key, but only when _dataTable has no row for this
    ''' database and table; a listed table ends the call without any column check.
    ''' </summary>
    Private Sub F0701Create(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim SQL As String = ""

        ' With no _dataTable the method cannot tell whether the table is already known, so it
        ' changes nothing at all rather than issuing a CREATE.
        If _dataTable Is Nothing Then Exit Sub
        ' The filter keeps rows whose 데이터베이스 and 테이블명 columns equal DbName and tbName, e.g. "db1"
        ' and "t1" give 데이터베이스 = 'db1' AND 테이블명 = 't1'. The empty Then branch lets a count of 0
        ' fall through to creation, while a count of 1 or more exits.
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then Else Exit Sub

        ' Qualifying the table with DbName targets that database whatever the connection's current
        ' database is. IF NOT EXISTS makes this a no-op for a table that exists on the server but
        ' has no row in _dataTable, and such a table is not altered either.
        SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        ' The four NOT NULL columns without defaults are the primary key columns named below, so
        ' every insert must supply them; the remaining columns fall back to an empty string.
        SQL = SQL & " f0701_jchasu VARCHAR(8) NOT NULL, "
        SQL = SQL & " f0701_tymd VARCHAR(8) NOT NULL, "
        SQL = SQL & " f0701_jupsuno VARCHAR(8) NOT NULL, "
        SQL = SQL & " f0701_chilyun VARCHAR(3) NOT NULL, "
        SQL = SQL & " f0701_version VARCHAR(3) DEFAULT '', "
        SQL = SQL & " f0701_seosik VARCHAR(4) DEFAULT '', "
        SQL = SQL & " f0701_yoyangkiho VARCHAR(8) DEFAULT '', "
        SQL = SQL & " f0701_jiwoncode VARCHAR(2) DEFAULT '', "
        SQL = SQL & " f0701_simsachasu VARCHAR(8) DEFAULT '', "
        SQL = SQL & " f0701_mcnumber VARCHAR(5) DEFAULT '', "
        SQL = SQL & " f0701_jupsuyear VARCHAR(4) DEFAULT '', "
        SQL = SQL & " f0701_chungdanwi VARCHAR(1) DEFAULT '', "
        SQL = SQL & " f0701_bogubun VARCHAR(1) DEFAULT '', "
        SQL = SQL & " f0701_chungguno VARCHAR(15) DEFAULT '', "
        ' The first closing parenthesis ends the key list and the second ends the column list, so
        ' this piece has to stay last.
        SQL = SQL & " PRIMARY KEY ( f0701_jchasu, f0701_tymd, f0701_jupsuno, f0701_chilyun )) "

        ' The CREATE statement is passed to AppendEngineQuery only for DBEtc "4"; in every case it
        ' is still executed by DB_EXECUTE on the next step.
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(SQL)

        DB_EXECUTE(myCon, SQL, DbName)

    End Sub
    ''' <summary>
    ''' Creates the 0702 table with a five-column key, or, when _dataTable already lists it, adds
    ''' whichever of two column pairs FieldExist reports missing and stops there.
    ''' </summary>
    Private Sub F0702Create(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim SQL As String = ""

        If _dataTable Is Nothing Then Exit Sub
        ' A listed table takes the upgrade branch and exits at its end, so the CREATE below runs
        ' only for tables absent from _dataTable.
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            ' Only the first column of each pair is checked, so sbhbonminus and jbhbonminus are
            ' treated as added together: a table that has the first is assumed to have the second.
            If FieldExist(DbName, tbName, "f0702_sbhbonminus") = False Then
                ' Both ADD clauses share one ALTER, separated by a comma, so MySQL applies them as
                ' a single change; rows already in the table get 0, the implicit value for a NOT
                ' NULL DOUBLE with no default.
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                SQL = SQL & vbLf & " ADD f0702_sbhbonminus DOUBLE NOT NULL, "
                SQL = SQL & vbLf & " ADD f0702_jbhbonminus DOUBLE NOT NULL "
                DB_EXECUTE(myCon, SQL, DbName)
            End If
            ' The second pair is checked independently of the first, so a table lacking both pairs
            ' is altered twice, once per pair, and one lacking only swhankumak2 gets just this
            ' ALTER.
            If FieldExist(DbName, tbName, "f0702_swhankumak2") = False Then
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                SQL = SQL & vbLf & " ADD f0702_swhankumak2 DOUBLE NOT NULL, "
                SQL = SQL & vbLf & " ADD f0702_jwhankumak2 DOUBLE NOT NULL "
                DB_EXECUTE(myCon, SQL, DbName)
            End If
            Exit Sub
        End If

        SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        ' vbLf only splits the statement into lines, which MySQL reads as whitespace, so the
        ' result matches the single-line builders in the other methods.
        SQL = SQL & vbLf & " f0702_jchasu VARCHAR(8) NOT NULL, "
        SQL = SQL & vbLf & " f0702_tymd VARCHAR(8) NOT NULL, "
        SQL = SQL & vbLf & " f0702_jupsuno VARCHAR(8) NOT NULL, "
        SQL = SQL & vbLf & " f0702_chilyun VARCHAR(3) NOT NULL, "
        SQL = SQL & vbLf & " f0702_yeonno VARCHAR(10) NOT NULL, "
        SQL = SQL & vbLf & " f0702_simsagubun VARCHAR(3) DEFAULT '', "
        SQL = SQL & vbLf & " f0702_damdangbuseo VARCHAR(35) DEFAULT '', "
        SQL = SQL & vbLf & " f0702_damdangjo VARCHAR(35) DEFAULT '', "
        SQL = SQL & vbLf & " f0702_damdangja VARCHAR(35) DEFAULT '', "
        SQL = SQL & vbLf & " f0702_damdangnumber VARCHAR(2) DEFAULT '', "
        SQL = SQL & vbLf & " f0702_workname VARCHAR(50) DEFAULT '', "
        SQL = SQL & vbLf & " f0702_damdangtel VARCHAR(20) DEFAULT '', "
        SQL = SQL & vbLf & " f0702_swhankumak DOUBLE DEFAULT 0, "
        SQL = SQL & vbLf & " f0702_sjojungkumak DOUBLE DEFAULT 0, "
        SQL = SQL & vbLf & " f0702_saddkumak DOUBLE DEFAULT 0, "
        SQL = SQL & vbLf & " f0702_schungkumak DOUBLE DEFAULT 0, "
        SQL = SQL & vbLf & " f0702_sbchung DOUBLE DEFAULT 0, "
        SQL = SQL & vbLf & " f0702_ssimsakumak DOUBLE DEFAULT 0, "
        SQL = SQL & vbLf & " f0702_sgunsu INTEGER DEFAULT 0, "
        SQL = SQL & vbLf & " f0702_jwhankumak DOUBLE DEFAULT 0, "
        SQL = SQL & vbLf & " f0702_jjojungkumak DOUBLE DEFAULT 0, "
        SQL = SQL & vbLf & " f0702_jaddkumak DOUBLE DEFAULT 0, "
        SQL = SQL & vbLf & " f0702_jchungkumak DOUBLE DEFAULT 0, "
        SQL = SQL & vbLf & " f0702_jbchung DOUBLE DEFAULT 0, "
        SQL = SQL & vbLf & " f0702_jsimsakumak DOUBLE DEFAULT 0, "
        SQL = SQL & vbLf & " f0702_jungsanchaek DOUBLE DEFAULT 0, "
        SQL = SQL & vbLf & " f0702_jgunsu INTEGER DEFAULT 0, "
        ' TEXT is declared without a DEFAULT and is nullable, so a row inserted without this
        ' column stores NULL.
        SQL = SQL & vbLf & " f0702_chamgo TEXT, "
        SQL = SQL & vbLf & " f0702_chungguno VARCHAR(15) DEFAULT '', "
        SQL = SQL & vbLf & " f0702_workcode VARCHAR(2) DEFAULT '', "
        ' These two columns are NOT NULL with no declared default, unlike the amount columns
        ' above, so a new row gets no default value for them from the table definition; rows that
        ' were present when the ALTER branch added them got 0.
        SQL = SQL & vbLf & " f0702_sbhbonminus DOUBLE NOT NULL, "
        SQL = SQL & vbLf & " f0702_jbhbonminus DOUBLE NOT NULL, "
        SQL = SQL & vbLf & " f0702_swhankumak2 DOUBLE DEFAULT 0, "
        SQL = SQL & vbLf & " f0702_jwhankumak2 DOUBLE DEFAULT 0, "
        ' The key adds yeonno to the four columns of the 0701 layout, so rows sharing jchasu,
        ' tymd, jupsuno and chilyun are told apart by yeonno.
        SQL = SQL & vbLf & " PRIMARY KEY ( f0702_jchasu, f0702_tymd, f0702_jupsuno, f0702_chilyun, f0702_yeonno )) "

        ' Only the CREATE path reaches this point, so columns added by the ALTER branch above are
        ' never passed to AppendEngineQuery.
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(SQL)

        DB_EXECUTE(myCon, SQL, DbName)

    End Sub
    ''' <summary>
    ''' Follows the same create-or-upgrade pattern as F0702 for the 0703 layout, whose key extends
    ''' the 0702 key with jilyun and milyun.
    ''' </summary>
    Private Sub F0703Create(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim SQL As String = ""

        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            ' As in F0702, sbhbonminus stands for its pair: a table holding sbhbonminus but not
            ' jbhbonminus is left unchanged by this step.
            If FieldExist(DbName, tbName, "f0703_sbhbonminus") = False Then
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                SQL = SQL & vbLf & " ADD f0703_sbhbonminus DOUBLE NOT NULL, "
                SQL = SQL & vbLf & " ADD f0703_jbhbonminus DOUBLE NOT NULL "
                DB_EXECUTE(myCon, SQL, DbName)
            End If
            ' Checked separately, so this pair is added even when the first pair was already
            ' present.
            If FieldExist(DbName, tbName, "f0703_swhankumak2") = False Then
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                SQL = SQL & vbLf & " ADD f0703_swhankumak2 DOUBLE NOT NULL, "
                SQL = SQL & vbLf & " ADD f0703_jwhankumak2 DOUBLE NOT NULL "
                DB_EXECUTE(myCon, SQL, DbName)
            End If
            Exit Sub
        End If

        SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        SQL = SQL & vbLf & " f0703_jchasu VARCHAR(8) NOT NULL, "
        SQL = SQL & vbLf & " f0703_tymd VARCHAR(8) NOT NULL, "
        SQL = SQL & vbLf & " f0703_jupsuno VARCHAR(8) NOT NULL, "
        SQL = SQL & vbLf & " f0703_chilyun VARCHAR(3) NOT NULL, "
        SQL = SQL & vbLf & " f0703_yeonno VARCHAR(10) NOT NULL, "
        ' jilyun and milyun have no defaults because they join the primary key; an insert
        ' repeating all seven key values is rejected as a duplicate.
        SQL = SQL & vbLf & " f0703_jilyun VARCHAR(6) NOT NULL, "
        SQL = SQL & vbLf & " f0703_milyun VARCHAR(5) NOT NULL, "
        SQL = SQL & vbLf & " f0703_gubun VARCHAR(1) DEFAULT '', "
        SQL = SQL & vbLf & " f0703_suname VARCHAR(50) DEFAULT '', "
        SQL = SQL & vbLf & " f0703_saupkiho VARCHAR(11) DEFAULT '', "
        SQL = SQL & vbLf & " f0703_jungno VARCHAR(20) DEFAULT '', "
        SQL = SQL & vbLf & " f0703_jongbl VARCHAR(1) DEFAULT '', "
        SQL = SQL & vbLf & " f0703_swhankumak DOUBLE DEFAULT 0, "
        SQL = SQL & vbLf & " f0703_saddkumak DOUBLE DEFAULT 0, "
        SQL = SQL & vbLf & " f0703_schungkumak DOUBLE DEFAULT 0, "
        SQL = SQL & vbLf & " f0703_sbchung DOUBLE DEFAULT 0, "
        SQL = SQL & vbLf & " f0703_ssimsakumak DOUBLE DEFAULT 0, "
        SQL = SQL & vbLf & " f0703_jwhankumak DOUBLE DEFAULT 0, "
        SQL = SQL & vbLf & " f0703_jaddkumak DOUBLE DEFAULT 0, "
        SQL = SQL & vbLf & " f0703_jchungkumak DOUBLE DEFAULT 0, "
        SQL = SQL & vbLf & " f0703_jbchung DOUBLE DEFAULT 0, "
        SQL = SQL & vbLf & " f0703_jungsankumak DOUBLE DEFAULT 0, "
        SQL = SQL & vbLf & " f0703_jungsanchaek DOUBLE DEFAULT 0, "
        SQL = SQL & vbLf & " f0703_bigo TEXT, "
        SQL = SQL & vbLf & " f0703_piboname VARCHAR(50) DEFAULT '', "
        ' These two default to a single space rather than the empty string used by the other
        ' VARCHAR columns, so a test for '' will not match rows that took the default.
        SQL = SQL & vbLf & " f0703_sgongsang VARCHAR(1) DEFAULT ' ', "
        SQL = SQL & vbLf & " f0703_jgongsang VARCHAR(1) DEFAULT ' ', "
        SQL = SQL & vbLf & " f0703_sbhbonminus DOUBLE NOT NULL, "
        SQL = SQL & vbLf & " f0703_jbhbonminus DOUBLE NOT NULL, "
        SQL = SQL & vbLf & " f0703_swhankumak2 DOUBLE DEFAULT 0, "
        SQL = SQL & vbLf & " f0703_jwhankumak2 DOUBLE DEFAULT 0, "
        ' Seven key columns: the 0702 key plus jilyun and milyun.
        SQL = SQL & vbLf & " PRIMARY KEY ( f0703_jchasu, f0703_tymd, f0703_jupsuno, f0703_chilyun, f0703_yeonno, f0703_jilyun, f0703_milyun )) "

        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(SQL)

        DB_EXECUTE(myCon, SQL, DbName)

    End Sub
    ''' <summary>
    ''' Creates the 0704 table keyed on ten columns, or, for a table already listed in _dataTable,
    ''' moves it onto that ten-column key by adding dup when FieldExist reports it missing.
    ''' </summary>
    Private Sub F0704Create(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim SQL As String = ""

        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            ' DROP PRIMARY KEY, the new column and ADD PRIMARY KEY sit in one ALTER, so the table
            ' is never left keyless and the new key can already name dup. Existing rows all get
            ' dup 0. Because the old nine-column key kept them distinct, the new key stays unique:
            ' rows with julno "0001" and "0002" and dup 0 are still apart by julno. Afterwards two
            ' rows may share all nine older columns if their dup values differ, e.g. 0 and 1.
            If FieldExist(DbName, tbName, "f0704_dup") = False Then
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                SQL = SQL & " DROP PRIMARY KEY, "
                ' AFTER f0704_julno places dup where the CREATE below puts it, so upgraded and
                ' newly created tables share the same column order.
                SQL = SQL & " ADD f0704_dup INTEGER NOT NULL AFTER f0704_julno, "
                SQL = SQL & " ADD PRIMARY KEY ( f0704_jchasu, f0704_tymd, f0704_jupsuno, f0704_chilyun, f0704_yeonno, f0704_jilyun, f0704_milyun, f0704_gyobu, f0704_julno, f0704_dup ) "
                DB_EXECUTE(myCon, SQL, DbName)
            End If
            ' A listed table that already has dup exits here with no further checks.
            Exit Sub
        End If

        SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        SQL = SQL & " f0704_jchasu VARCHAR(8) NOT NULL, "
        SQL = SQL & " f0704_tymd VARCHAR(8) NOT NULL, "
        SQL = SQL & " f0704_jupsuno VARCHAR(8) NOT NULL, "
        SQL = SQL & " f0704_chilyun VARCHAR(3) NOT NULL, "
        SQL = SQL & " f0704_yeonno VARCHAR(10) NOT NULL, "
        SQL = SQL & " f0704_jilyun VARCHAR(6) NOT NULL, "
        SQL = SQL & " f0704_milyun VARCHAR(5) NOT NULL, "
        SQL = SQL & " f0704_gyobu VARCHAR(13) NOT NULL, "
        SQL = SQL & " f0704_julno VARCHAR(4) NOT NULL, "
        ' dup closes the key and has no default, so each writer must supply it; it lets rows
        ' repeat all nine other key values.
        SQL = SQL & " f0704_dup INTEGER NOT NULL, "
        SQL = SQL & " f0704_ssayu VARCHAR(2) DEFAULT '', "
        SQL = SQL & " f0704_sycode VARCHAR(9) DEFAULT '', "
        SQL = SQL & " f0704_shtoyak FLOAT DEFAULT 0, "
        SQL = SQL & " f0704_silto FLOAT DEFAULT 0, "
        SQL = SQL & " f0704_schongto INTEGER DEFAULT 0, "
        SQL = SQL & " f0704_sjokumak DOUBLE DEFAULT 0, "
        SQL = SQL & " f0704_simsakumak DOUBLE DEFAULT 0, "
        SQL = SQL & " f0704_jsayu VARCHAR(2) DEFAULT '', "
        SQL = SQL & " f0704_jycode VARCHAR(9) DEFAULT '', "
        SQL = SQL & " f0704_jhtoyak FLOAT DEFAULT 0, "
        SQL = SQL & " f0704_jilto FLOAT DEFAULT 0, "
        SQL = SQL & " f0704_jchongto INTEGER DEFAULT 0, "
        SQL = SQL & " f0704_jjokumak DOUBLE DEFAULT 0, "
        SQL = SQL & " f0704_jungsankumak DOUBLE DEFAULT 0, "
        SQL = SQL & " f0704_phamkiho VARCHAR(8) DEFAULT '', "
        SQL = SQL & " f0704_phammyung VARCHAR(50) DEFAULT '', "
        SQL = SQL & " f0704_phamjupsuno VARCHAR(7) DEFAULT '', "
        SQL = SQL & " f0704_phamjupsuyear VARCHAR(4) DEFAULT '', "
        SQL = SQL & " f0704_phammilyun VARCHAR(5) DEFAULT '', "
        ' bigo is a nullable TEXT column with no default, so it is NULL when an insert omits it.
        SQL = SQL & " f0704_bigo TEXT, "
        SQL = SQL & " f0704_ssebusayu VARCHAR(2) DEFAULT '', "
        SQL = SQL & " f0704_jsebusayu VARCHAR(2) DEFAULT '', "
        ' The key order matches the one rebuilt by the ALTER branch above, so both paths end with
        ' the same ten-column key.
        SQL = SQL & " PRIMARY KEY ( f0704_jchasu, f0704_tymd, f0704_jupsuno, f0704_chilyun, f0704_yeonno, f0704_jilyun, f0704_milyun, f0704_gyobu, f0704_julno, f0704_dup )) "

        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(SQL)

        DB_EXECUTE(myCon, SQL, DbName)

    End Sub
    ''' <summary>
    ''' Creates the 0705 table with the same ten-column key as 0704; a table already listed in
    ''' _dataTable is left as it is, since there is no upgrade branch.
    ''' </summary>
    Private Sub F0705Create(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim SQL As String = ""


        If _dataTable Is Nothing Then Exit Sub
        ' Any matching row ends the call, including a table whose columns differ from the list
        ' below.
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then Else Exit Sub

        SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        SQL = SQL & " f0705_jchasu VARCHAR(8) NOT NULL, "
        SQL = SQL & " f0705_tymd VARCHAR(8) NOT NULL, "
        SQL = SQL & " f0705_jupsuno VARCHAR(8) NOT NULL, "
        SQL = SQL & " f0705_chilyun VARCHAR(3) NOT NULL, "
        SQL = SQL & " f0705_yeonno VARCHAR(10) NOT NULL, "
        SQL = SQL & " f0705_jilyun VARCHAR(6) NOT NULL, "
        SQL = SQL & " f0705_milyun VARCHAR(5) NOT NULL, "
        SQL = SQL & " f0705_gyobu VARCHAR(13) NOT NULL, "
        SQL = SQL & " f0705_julno VARCHAR(4) NOT NULL, "
        ' dup belongs to the key from creation, so this layout needs no DROP and ADD PRIMARY KEY
        ' step like the one in F0704.
        SQL = SQL & " f0705_dup INTEGER NOT NULL, "
        SQL = SQL & " f0705_phamkiho VARCHAR(8) DEFAULT '', "
        SQL = SQL & " f0705_phammyung VARCHAR(50) DEFAULT '', "
        SQL = SQL & " f0705_phamjupsuno VARCHAR(7) DEFAULT '', "
        SQL = SQL & " f0705_phamjupsuyear VARCHAR(4) DEFAULT '', "
        SQL = SQL & " f0705_phammilyun VARCHAR(5) DEFAULT '', "
        ' The sayu columns here are VARCHAR(6), wider than the VARCHAR(2) sayu columns of the 0704
        ' layout, so values copied from this table into 0704 may not fit.
        SQL = SQL & " f0705_ssayu VARCHAR(6) DEFAULT '', "
        SQL = SQL & " f0705_sycode VARCHAR(9) DEFAULT '', "
        SQL = SQL & " f0705_shtoyak DOUBLE DEFAULT 0, "
        SQL = SQL & " f0705_silto DOUBLE DEFAULT 0, "
        SQL = SQL & " f0705_schongto INTEGER DEFAULT 0, "
        SQL = SQL & " f0705_skumak DOUBLE DEFAULT 0, "
        SQL = SQL & " f0705_jsayu VARCHAR(6) DEFAULT '', "
        SQL = SQL & " f0705_jycode VARCHAR(9) DEFAULT '', "
        SQL = SQL & " f0705_jhtoyak DOUBLE DEFAULT 0, "
        SQL = SQL & " f0705_jilto DOUBLE DEFAULT 0, "
        SQL = SQL & " f0705_jchongto INTEGER DEFAULT 0, "
        SQL = SQL & " f0705_jkumak DOUBLE DEFAULT 0, "
        SQL = SQL & " f0705_bigo TEXT, "
        SQL = SQL & " PRIMARY KEY ( f0705_jchasu, f0705_tymd, f0705_jupsuno, f0705_chilyun, f0705_yeonno, f0705_jilyun, f0705_milyun, f0705_gyobu, f0705_julno, f0705_dup )) "

        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(SQL)

        DB_EXECUTE(myCon, SQL, DbName)

    End Sub
    ''' <summary>
    ''' Same as F0701 for the 0801 layout: an identical column set under the f0801 prefix and a
    ''' four-column key, created only when _dataTable has no entry.
    ''' </summary>
    Private Sub F0801Create(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim SQL As String = ""

        If _dataTable Is Nothing Then Exit Sub
        ' A listed table exits at once, with no column check or ALTER.
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then Else Exit Sub

        SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        SQL = SQL & " f0801_jchasu VARCHAR(8) NOT NULL, "
        SQL = SQL & " f0801_tymd VARCHAR(8) NOT NULL, "
        SQL = SQL & " f0801_jupsuno VARCHAR(8) NOT NULL, "
        SQL = SQL & " f0801_chilyun VARCHAR(3) NOT NULL, "
        SQL = SQL & " f0801_version VARCHAR(3) DEFAULT '', "
        SQL = SQL & " f0801_seosik VARCHAR(4) DEFAULT '', "
        SQL = SQL & " f0801_yoyangkiho VARCHAR(8) DEFAULT '', "
        SQL = SQL & " f0801_jiwoncode VARCHAR(2) DEFAULT '', "
        SQL = SQL & " f0801_simsachasu VARCHAR(8) DEFAULT '', "
        SQL = SQL & " f0801_mcnumber VARCHAR(5) DEFAULT '', "
        SQL = SQL & " f0801_jupsuyear VARCHAR(4) DEFAULT '', "
        SQL = SQL & " f0801_chungdanwi VARCHAR(1) DEFAULT '', "
        SQL = SQL & " f0801_bogubun VARCHAR(1) DEFAULT '', "
        SQL = SQL & " f0801_chungguno VARCHAR(15) DEFAULT '', "
        ' Same four key columns as the 0701 layout.
        SQL = SQL & " PRIMARY KEY ( f0801_jchasu, f0801_tymd, f0801_jupsuno, f0801_chilyun )) "

        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(SQL)

        DB_EXECUTE(myCon, SQL, DbName)

    End Sub
    ''' <summary>
    ''' Creates or upgrades the 0802 layout, which keeps one set of amount columns where 0702 has s
    ''' and j pairs, so each upgrade step adds a single column.
    ''' </summary>
    Private Sub F0802Create(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim SQL As String = ""

        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else

            ' Each column has its own FieldExist check and ALTER, so a table missing both is
            ' altered twice and one missing only whankumak2 gets just the second ALTER.
            If FieldExist(DbName, tbName, "f0802_bhbonminus") = False Then
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                ' Added NOT NULL without a default, so rows already in the table take 0.
                SQL = SQL & vbLf & " ADD f0802_bhbonminus DOUBLE NOT NULL "
                DB_EXECUTE(myCon, SQL, DbName)
            End If

            If FieldExist(DbName, tbName, "f0802_whankumak2") = False Then
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                SQL = SQL & vbLf & " ADD f0802_whankumak2 DOUBLE NOT NULL "
                DB_EXECUTE(myCon, SQL, DbName)
            End If

            Exit Sub

        End If

        SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        SQL = SQL & vbLf & " f0802_jchasu VARCHAR(8) NOT NULL, "
        SQL = SQL & vbLf & " f0802_tymd VARCHAR(8) NOT NULL, "
        SQL = SQL & vbLf & " f0802_jupsuno VARCHAR(8) NOT NULL, "
        SQL = SQL & vbLf & " f0802_chilyun VARCHAR(3) NOT NULL, "
        SQL = SQL & vbLf & " f0802_yeonno VARCHAR(10) NOT NULL, "
        SQL = SQL & vbLf & " f0802_damdangbuseo VARCHAR(35) DEFAULT '', "
        SQL = SQL & vbLf & " f0802_damdangjo VARCHAR(35) DEFAULT '', "
        SQL = SQL & vbLf & " f0802_damdangja VARCHAR(35) DEFAULT '', "
        SQL = SQL & vbLf & " f0802_damdangnumber VARCHAR(2) DEFAULT '', "
        SQL = SQL & vbLf & " f0802_workname VARCHAR(50) DEFAULT '', "
        SQL = SQL & vbLf & " f0802_damdangtel VARCHAR(20) DEFAULT '', "
        SQL = SQL & vbLf & " f0802_whankumak DOUBLE DEFAULT 0, "
        SQL = SQL & vbLf & " f0802_alladdkumak DOUBLE DEFAULT 0, "
        SQL = SQL & vbLf & " f0802_addkumak DOUBLE DEFAULT 0, "
        SQL = SQL & vbLf & " f0802_chungkumak DOUBLE DEFAULT 0, "
        SQL = SQL & vbLf & " f0802_bchung DOUBLE DEFAULT 0, "
        SQL = SQL & vbLf & " f0802_simsakumak DOUBLE DEFAULT 0, "
        SQL = SQL & vbLf & " f0802_gunsu INTEGER DEFAULT 0, "
        SQL = SQL & vbLf & " f0802_chamgo TEXT, "
        SQL = SQL & vbLf & " f0802_chungguno VARCHAR(15) DEFAULT '', "
        SQL = SQL & vbLf & " f0802_workcode VARCHAR(2) DEFAULT '', "
        ' No default on bhbonminus, while whankumak2 on the next line defaults to 0 when the table
        ' is created here.
        SQL = SQL & vbLf & " f0802_bhbonminus DOUBLE NOT NULL, "
        SQL = SQL & vbLf & " f0802_whankumak2 DOUBLE DEFAULT 0, "
        ' Five key columns, matching the 0702 layout.
        SQL = SQL & vbLf & " PRIMARY KEY ( f0802_jchasu, f0802_tymd, f0802_jupsuno, f0802_chilyun, f0802_yeonno )) "

        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(SQL)

        DB_EXECUTE(myCon, SQL, DbName)

    End Sub
    ''' <summary>
    ''' Same pattern as F0802 for the 0803 layout, with the seven-column key also used by 0703.
    ''' </summary>
    Private Sub F0803Create(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim SQL As String = ""

        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else

            ' Checked and added on its own, independent of whankumak2 below.
            If FieldExist(DbName, tbName, "f0803_bhbonminus") = False Then
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                SQL = SQL & vbLf & " ADD f0803_bhbonminus DOUBLE NOT NULL "
                DB_EXECUTE(myCon, SQL, DbName)
            End If

            ' Runs even when bhbonminus already existed, so either column can be added without the
            ' other.
            If FieldExist(DbName, tbName, "f0803_whankumak2") = False Then
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                SQL = SQL & vbLf & " ADD f0803_whankumak2 DOUBLE NOT NULL "
                DB_EXECUTE(myCon, SQL, DbName)
            End If

            Exit Sub

        End If

        SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        SQL = SQL & vbLf & " f0803_jchasu VARCHAR(8) NOT NULL, "
        SQL = SQL & vbLf & " f0803_tymd VARCHAR(8) NOT NULL, "
        SQL = SQL & vbLf & " f0803_jupsuno VARCHAR(8) NOT NULL, "
        SQL = SQL & vbLf & " f0803_chilyun VARCHAR(3) NOT NULL, "
        SQL = SQL & vbLf & " f0803_yeonno VARCHAR(10) NOT NULL, "
        SQL = SQL & vbLf & " f0803_jilyun VARCHAR(6) NOT NULL, "
        SQL = SQL & vbLf & " f0803_milyun VARCHAR(5) NOT NULL, "
        SQL = SQL & vbLf & " f0803_suname VARCHAR(50) DEFAULT '', "
        SQL = SQL & vbLf & " f0803_saupkiho VARCHAR(11) DEFAULT '', "
        SQL = SQL & vbLf & " f0803_jungno VARCHAR(20) DEFAULT '', "
        SQL = SQL & vbLf & " f0803_jongbl VARCHAR(1) DEFAULT '', "
        SQL = SQL & vbLf & " f0803_whankumak DOUBLE DEFAULT 0, "
        SQL = SQL & vbLf & " f0803_addkumak DOUBLE DEFAULT 0, "
        SQL = SQL & vbLf & " f0803_chungkumak DOUBLE DEFAULT 0, "
        SQL = SQL & vbLf & " f0803_bchung DOUBLE DEFAULT 0, "
        SQL = SQL & vbLf & " f0803_simsakumak DOUBLE DEFAULT 0, "
        SQL = SQL & vbLf & " f0803_bigo TEXT, "
        SQL = SQL & vbLf & " f0803_piboname VARCHAR(50) DEFAULT '', "
        ' gongsang defaults to an empty string here, not the single space used by the two gongsang
        ' columns of the 0703 layout.
        SQL = SQL & vbLf & " f0803_gongsang VARCHAR(1) DEFAULT '', "
        SQL = SQL & vbLf & " f0803_bhbonminus DOUBLE NOT NULL, "
        SQL = SQL & vbLf & " f0803_whankumak2 DOUBLE DEFAULT 0, "
        ' Seven key columns, matching the 0703 layout.
        SQL = SQL & vbLf & " PRIMARY KEY ( f0803_jchasu, f0803_tymd, f0803_jupsuno, f0803_chilyun, f0803_yeonno, f0803_jilyun, f0803_milyun )) "

        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(SQL)

        DB_EXECUTE(myCon, SQL, DbName)

    End Sub
    ''' <summary>
    ''' Mirrors F0704 for the 0804 layout: it creates the table with the ten-column key, or swaps an
    ''' older key for one that includes dup.
    ''' </summary>
    Private Sub F0804Create(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim SQL As String = ""

        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else

            ' Same single-ALTER key swap as F0704: existing rows get dup 0 and stay unique under
            ' the new key because the old key already kept them apart.
            If FieldExist(DbName, tbName, "f0804_dup") = False Then
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                SQL = SQL & " DROP PRIMARY KEY, "
                SQL = SQL & " ADD f0804_dup INTEGER NOT NULL AFTER f0804_julno, "
                SQL = SQL & " ADD PRIMARY KEY ( f0804_jchasu, f0804_tymd, f0804_jupsuno, f0804_chilyun, f0804_yeonno, f0804_jilyun, f0804_milyun, f0804_gyobu, f0804_julno, f0804_dup ) "
                DB_EXECUTE(myCon, SQL, DbName)
            End If

            ' Tables that already have dup leave here unchanged.
            Exit Sub

        End If

        SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        SQL = SQL & " f0804_jchasu VARCHAR(8) NOT NULL, "
        SQL = SQL & " f0804_tymd VARCHAR(8) NOT NULL, "
        SQL = SQL & " f0804_jupsuno VARCHAR(8) NOT NULL, "
        SQL = SQL & " f0804_chilyun VARCHAR(3) NOT NULL, "
        SQL = SQL & " f0804_yeonno VARCHAR(10) NOT NULL, "
        SQL = SQL & " f0804_jilyun VARCHAR(6) NOT NULL, "
        SQL = SQL & " f0804_milyun VARCHAR(5) NOT NULL, "
        SQL = SQL & " f0804_gyobu VARCHAR(13) NOT NULL, "
        SQL = SQL & " f0804_julno VARCHAR(4) NOT NULL, "
        ' dup is the final key column with no default, so inserts supply it to separate rows that
        ' repeat the other nine key values.
        SQL = SQL & " f0804_dup INTEGER NOT NULL, "
        SQL = SQL & " f0804_sayu VARCHAR(2) DEFAULT '', "
        SQL = SQL & " f0804_ycode VARCHAR(9) DEFAULT '', "
        SQL = SQL & " f0804_htoyak FLOAT DEFAULT 0, "
        SQL = SQL & " f0804_ilto FLOAT DEFAULT 0, "
        SQL = SQL & " f0804_chongto INTEGER DEFAULT 0, "
        SQL = SQL & " f0804_addkumak DOUBLE DEFAULT 0, "
        SQL = SQL & " f0804_phamkiho VARCHAR(8) DEFAULT '', "
        SQL = SQL & " f0804_phammyung VARCHAR(50) DEFAULT '', "
        SQL = SQL & " f0804_phamjupsuno VARCHAR(7) DEFAULT '', "
        SQL = SQL & " f0804_phamjupsuyear VARCHAR(4) DEFAULT '', "
        SQL = SQL & " f0804_phammilyun VARCHAR(5) DEFAULT '', "
        SQL = SQL & " f0804_bigo TEXT, "
        SQL = SQL & " f0804_sebusayu VARCHAR(2) DEFAULT '', "
        SQL = SQL & " PRIMARY KEY ( f0804_jchasu, f0804_tymd, f0804_jupsuno, f0804_chilyun, f0804_yeonno, f0804_jilyun, f0804_milyun, f0804_gyobu, f0804_julno, f0804_dup )) "

        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(SQL)

        DB_EXECUTE(myCon, SQL, DbName)

    End Sub
    ''' <summary>
    ''' Mirrors F0705 for the 0805 layout: it only creates the table, with dup already in the
    ''' ten-column key.
    ''' </summary>
    Private Sub F0805Create(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim SQL As String = ""

        If _dataTable Is Nothing Then Exit Sub
        ' A listed table exits here, because this layout has no upgrade step.
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then Else Exit Sub

        SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        SQL = SQL & " f0805_jchasu VARCHAR(8) NOT NULL, "
        SQL = SQL & " f0805_tymd VARCHAR(8) NOT NULL, "
        SQL = SQL & " f0805_jupsuno VARCHAR(8) NOT NULL, "
        SQL = SQL & " f0805_chilyun VARCHAR(3) NOT NULL, "
        SQL = SQL & " f0805_yeonno VARCHAR(10) NOT NULL, "
        SQL = SQL & " f0805_jilyun VARCHAR(6) NOT NULL, "
        SQL = SQL & " f0805_milyun VARCHAR(5) NOT NULL, "
        SQL = SQL & " f0805_gyobu VARCHAR(13) NOT NULL, "
        SQL = SQL & " f0805_julno VARCHAR(4) NOT NULL, "
        SQL = SQL & " f0805_dup INTEGER NOT NULL, "
        SQL = SQL & " f0805_phamkiho VARCHAR(8) DEFAULT '', "
        SQL = SQL & " f0805_phammyung VARCHAR(50) DEFAULT '', "
        SQL = SQL & " f0805_phamjupsuno VARCHAR(7) DEFAULT '', "
        SQL = SQL & " f0805_phamjupsuyear VARCHAR(4) DEFAULT '', "
        SQL = SQL & " f0805_phammilyun VARCHAR(5) DEFAULT '', "
        SQL = SQL & " f0805_sayu VARCHAR(6) DEFAULT '', "
        SQL = SQL & " f0805_ycode VARCHAR(9) DEFAULT '', "
        SQL = SQL & " f0805_htoyak DOUBLE DEFAULT 0, "
        SQL = SQL & " f0805_ilto DOUBLE DEFAULT 0, "
        SQL = SQL & " f0805_chongto INTEGER DEFAULT 0, "
        SQL = SQL & " f0805_kumak DOUBLE DEFAULT 0, "
        SQL = SQL & " f0805_bigo TEXT, "
        ' Same ten key columns as the 0704, 0705 and 0804 layouts.
        SQL = SQL & " PRIMARY KEY ( f0805_jchasu, f0805_tymd, f0805_jupsuno, f0805_chilyun, f0805_yeonno, f0805_jilyun, f0805_milyun, f0805_gyobu, f0805_julno, f0805_dup )) "

        ' As in every method here, only the CREATE statement can reach AppendEngineQuery, and only
        ' for DBEtc "4".
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(SQL)

        DB_EXECUTE(myCon, SQL, DbName)

    End Sub

End Class
