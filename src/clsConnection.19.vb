' Makes sure the MySQL tables behind several record types exist, creating each one when it is
' missing and adding or widening columns when it is already present. Every method follows the same
' path: if the shared _dataTable is Nothing it does nothing; otherwise it looks up the
' database/table pair in _dataTable. With no matching row it builds a CREATE TABLE IF NOT EXISTS
' statement and runs it through DB_EXECUTE, first passing the text to
' _dbEngineService.AppendEngineQuery when WSREC.DBEtc is "4". With a matching row it checks for
' marker columns with FieldExist and runs an ALTER only for the ones that are absent. _dataTable
' must therefore be loaded before these methods run, and a table created here is only seen as
' existing once _dataTable lists it.
Option Strict Off
Option Explicit On

Imports pelnodexVarSetup.clsVarSetup
Imports MySql.Data.MySqlClient

Partial Public Class clsConnection

    ''' <summary>
    ''' Creates the hilban table, or brings a listed one up to date by adding hilban_enctype and
    ''' widening hilban_sujumin to VARCHAR(48).
    ''' </summary>
    Private Sub HJindanCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim q As String = ""
        Dim DR() As DataRow

        ' Without the lookup table there is no way to choose between create and alter, so the
        ' method returns without touching the database.
        If _dataTable Is Nothing Then Exit Sub

        ' Each name is placed inside single quotes in the filter, so a name containing a quote
        ' would break the expression. Example: DbName "clinic" and tbName "t1" give a filter
        ' matching rows equal to 'clinic' and 't1' in the two columns.
        DR = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))

        ' An empty result means the table is not listed, so the create path runs; one or more rows
        ' send it to the alter path.
        If DR.Length = 0 Then
Create_: '테이블 생성하기
            ' IF NOT EXISTS makes this a no-op when the table exists but _dataTable does not list
            ' it yet, so a stale lookup causes no error. The table is qualified with DbName here.
            q = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            q = q & " hilban_num VARCHAR(10) NOT NULL, "
            q = q & " hilban_chartnum VARCHAR(8) DEFAULT '', "
            q = q & " hilban_ymd VARCHAR(8) DEFAULT '', "
            q = q & " hilban_saupkiho VARCHAR(2) DEFAULT '', "
            q = q & " hilban_suname VARCHAR(50) DEFAULT '', "
            q = q & " hilban_sujumin VARCHAR(13) DEFAULT '', "
            q = q & " hilban_sutel VARCHAR(15) DEFAULT '', "
            q = q & " hilban_supost VARCHAR(6) DEFAULT '', "
            q = q & " hilban_subunji VARCHAR(100) DEFAULT '', "
            q = q & " hilban_chiryo TEXT, "
            q = q & " hilban_bigo TEXT, "
            q = q & " hilban_yong VARCHAR(15) DEFAULT '', "
            q = q & " hilban_balhang VARCHAR(8) DEFAULT '', "
            q = q & " hilban_jinchal VARCHAR(2) DEFAULT '', "
            q = q & " hilban_meonheo VARCHAR(10) DEFAULT '', "
            q = q & " hilban_doctorname VARCHAR(10) DEFAULT '', "
            q = q & " hilban_gumsa1 VARCHAR(1) DEFAULT '', "
            q = q & " hilban_gumsa2 VARCHAR(1) DEFAULT '', "
            q = q & " hilban_gumsa3 VARCHAR(1) DEFAULT '', "
            q = q & " hilban_username VARCHAR(20) DEFAULT '', "
            q = q & " hilban_yuhyung VARCHAR(2) DEFAULT '', "
            ' hilban_num alone is the primary key, so each number can hold only one row, whatever
            ' chart number it has.
            q = q & " PRIMARY KEY ( hilban_num ), "
            q = q & " INDEX name ( hilban_num, hilban_chartnum )) "

            ' The statement text goes to the engine service only for this setting value and is
            ' then executed either way. The ALTER statements below are never passed to it.
            If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(q)

            ' DB_EXECUTE gets the connection, the finished statement and the database name. Its
            ' results are not checked here.
            DB_EXECUTE(myCon, q, DbName)
        Else
Alter_: '테이블 변경 내역이 있나 점검???

            ' hilban_enctype serves as the marker for this upgrade. The CREATE above does not
            ' include it, so a table created by this method gets this ALTER on a later call, once
            ' _dataTable lists it.
            If FieldExist(DbName, tbName, "hilban_enctype") = False Then

                ' The table name is not prefixed with DbName here, unlike in the CREATE, so the
                ' schema it refers to depends on how DB_EXECUTE uses its DbName argument.
                q = " ALTER TABLE " & tbName & " "
                ' ADD and MODIFY run in one ALTER, so the widening of hilban_sujumin from 13 to 48
                ' characters is tied to the new column. Once hilban_enctype exists, the MODIFY is
                ' never repeated.
                q = q & " ADD hilban_enctype VARCHAR(1) DEFAULT 'Y', "
                q = q & " MODIFY hilban_sujumin VARCHAR(48) NOT NULL "

                DB_EXECUTE(myCon, q, DbName)

            End If
        End If

    End Sub

    ''' <summary>
    ''' Creates the ma table when it is not listed in _dataTable. Unlike the other methods here it
    ''' has no upgrade path, so a listed table is never altered.
    ''' </summary>
    Private Sub MaCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim q As String = ""
        Dim DR() As DataRow

        If _dataTable Is Nothing Then Exit Sub

        DR = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))

        ' A listed table exits at the Else below without any column check, so a column added to
        ' this CREATE would not reach tables that already exist.
        If DR.Length = 0 Then
Create_: '테이블 생성하기

            q = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            ' The three NOT NULL columns ma_ymd, ma_chart and ma_num together make up the primary
            ' key declared at the end.
            q = q & " ma_ymd VARCHAR(8)NOT NULL, "
            q = q & " ma_chart VARCHAR(8) NOT NULL, "
            q = q & " ma_num VARCHAR(3) NOT NULL, "
            q = q & " ma_suname VARCHAR(50) DEFAULT '', "
            q = q & " ma_jumin VARCHAR(48) DEFAULT '', "
            q = q & " ma_printymd VARCHAR(8) DEFAULT '', "
            q = q & " ma_printtime VARCHAR(4) DEFAULT '', "
            q = q & " ma_pca VARCHAR(1) DEFAULT '', "
            ' ma_d1 through ma_d130 are 130 columns of the same shape, VARCHAR(80) defaulting to
            ' an empty string. A change to their size has to be repeated on each line.
            q = q & " ma_d1 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d2 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d3 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d4 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d5 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d6 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d7 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d8 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d9 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d10 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d11 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d12 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d13 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d14 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d15 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d16 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d17 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d18 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d19 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d20 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d21 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d22 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d23 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d24 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d25 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d26 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d27 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d28 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d29 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d30 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d31 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d32 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d33 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d34 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d35 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d36 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d37 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d38 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d39 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d40 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d41 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d42 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d43 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d44 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d45 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d46 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d47 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d48 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d49 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d50 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d51 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d52 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d53 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d54 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d55 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d56 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d57 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d58 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d59 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d60 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d61 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d62 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d63 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d64 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d65 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d66 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d67 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d68 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d69 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d70 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d71 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d72 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d73 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d74 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d75 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d76 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d77 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d78 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d79 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d80 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d81 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d82 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d83 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d84 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d85 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d86 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d87 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d88 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d89 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d90 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d91 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d92 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d93 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d94 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d95 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d96 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d97 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d98 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d99 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d100 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d101 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d102 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d103 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d104 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d105 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d106 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d107 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d108 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d109 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d110 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d111 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d112 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d113 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d114 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d115 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d116 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d117 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d118 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d119 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d120 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d121 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d122 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d123 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d124 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d125 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d126 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d127 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d128 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d129 VARCHAR(80) DEFAULT '', "
            q = q & " ma_d130 VARCHAR(80) DEFAULT '', "

            ' The fixed named columns follow the numbered block, and each one has an empty-string
            ' default, so an insert may leave it out.
            q = q & " ma_xray VARCHAR(255) DEFAULT '', "
            q = q & " ma_sim VARCHAR(255) DEFAULT '', "
            q = q & " ma_cho VARCHAR(255) DEFAULT '', "
            q = q & " ma_c VARCHAR(5) DEFAULT '', "
            q = q & " ma_mak VARCHAR(5) DEFAULT '', "
            q = q & " ma_hohup VARCHAR(5) DEFAULT '', "
            q = q & " ma_hulap VARCHAR(6) DEFAULT '', "
            q = q & " ma_tooth VARCHAR(1) DEFAULT '', "
            q = q & " ma_gsin VARCHAR(1) DEFAULT '', "
            q = q & " ma_gae VARCHAR(5) DEFAULT '', "
            q = q & " ma_mod VARCHAR(1) DEFAULT '', "
            q = q & " ma_tmd VARCHAR(5) DEFAULT '', "
            q = q & " ma_gil VARCHAR(255) DEFAULT '', "
            q = q & " ma_sumachi VARCHAR(255) DEFAULT '', "
            q = q & " ma_drug VARCHAR(255) DEFAULT '', "
            q = q & " ma_state VARCHAR(1) DEFAULT '', "
            q = q & " ma_junto VARCHAR(255) DEFAULT '', "
            q = q & " ma_chamgo VARCHAR(255) DEFAULT '', "
            q = q & " ma_machi VARCHAR(255) DEFAULT '', "
            q = q & " ma_iv VARCHAR(255) DEFAULT '', "
            q = q & " ma_load VARCHAR(255) DEFAULT '', "
            q = q & " ma_fen VARCHAR(10) DEFAULT '', "
            q = q & " ma_ke VARCHAR(10) DEFAULT '', "
            q = q & " ma_ond VARCHAR(10) DEFAULT '', "
            q = q & " ma_flow VARCHAR(10) DEFAULT '', "
            q = q & " ma_bol VARCHAR(10) DEFAULT '', "
            q = q & " ma_lock VARCHAR(10) DEFAULT '', "
            q = q & " ma_total VARCHAR(10) DEFAULT '', "
            q = q & " ma_tong VARCHAR(1) DEFAULT '', "
            q = q & " ma_pcasu VARCHAR(10) DEFAULT '', "
            q = q & " ma_bu VARCHAR(1) DEFAULT '', "
            q = q & " ma_kwangae VARCHAR(1) DEFAULT '', "
            q = q & " ma_piboname VARCHAR(50) DEFAULT '', "
            q = q & " ma_madoctor VARCHAR(10) DEFAULT '', "
            q = q & " ma_user VARCHAR(10) DEFAULT '', "
            q = q & " ma_etc1 VARCHAR(255) DEFAULT '', "
            q = q & " ma_etc2 VARCHAR(255) DEFAULT '', "
            q = q & " ma_etc3 VARCHAR(255) DEFAULT '', "
            q = q & " ma_etc4 VARCHAR(255) DEFAULT '', "
            q = q & " ma_etc5 VARCHAR(255) DEFAULT '', "

            ' Rows are unique per date, chart and number. The same ma_num may repeat under a
            ' different date or chart.
            q = q & " PRIMARY KEY ( ma_ymd, ma_chart, ma_num ), "
            ' The index keeps ma_ymd first, as the primary key does, but puts ma_num before
            ' ma_chart, which serves lookups by date and number without the chart.
            q = q & " INDEX name ( ma_ymd, ma_num, ma_chart )) "

            If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(q)

            DB_EXECUTE(myCon, q, DbName)
        Else
            ' Nothing happens for a table that is already listed.
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Creates the ilban table, or upgrades a listed one in two separate checks: first the version
    ''' and date columns, then the encryption flag and a wider ilban_sujumin.
    ''' </summary>
    Private Sub ilbanCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim q As String = ""
        Dim DR() As DataRow

        If _dataTable Is Nothing Then Exit Sub

        DR = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))

        If DR.Length = 0 Then
Create_: '테이블 생성하기
            ' The CREATE already contains ilban_version, ilban_ibymd, ilban_teymd and
            ' ilban_enctype, with ilban_sujumin at 48. A table created here therefore matches both
            ' FieldExist checks below and is never altered.
            q = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            q = q & " ilban_num VARCHAR(10) NOT NULL, "
            q = q & " ilban_chartnum VARCHAR(8) DEFAULT '', "
            q = q & " ilban_ymd VARCHAR(8) DEFAULT '', "
            q = q & " ilban_saupkiho VARCHAR(2) DEFAULT '', "
            q = q & " ilban_suname VARCHAR(50) DEFAULT '', "
            q = q & " ilban_sujumin VARCHAR(48) DEFAULT '', "
            q = q & " ilban_sutel VARCHAR(15) DEFAULT '', "
            q = q & " ilban_supost VARCHAR(6) DEFAULT '', "
            q = q & " ilban_subunji VARCHAR(100) DEFAULT '', "
            q = q & " ilban_balymd VARCHAR(8) DEFAULT '', "
            q = q & " ilban_check VARCHAR(1) DEFAULT '', "
            q = q & " ilban_chugacheck VARCHAR(1) DEFAULT '', "
            q = q & " ilban_byongname TEXT, "
            q = q & " ilban_chiryo TEXT, "
            q = q & " ilban_bigo TEXT, "
            q = q & " ilban_yong VARCHAR(15) DEFAULT '', "
            q = q & " ilban_balhang VARCHAR(8) DEFAULT '', "
            q = q & " ilban_meonheo VARCHAR(10) DEFAULT '', "
            q = q & " ilban_doctorname VARCHAR(10) DEFAULT '', "
            q = q & " ilban_username VARCHAR(20) DEFAULT '', "
            q = q & " ilban_yuhyung VARCHAR(2) DEFAULT '', "
            q = q & " ilban_skcode1 VARCHAR(10) DEFAULT '', "
            q = q & " ilban_skcode2 VARCHAR(10) DEFAULT '', "
            q = q & " ilban_skcode3 VARCHAR(10) DEFAULT '', "
            q = q & " ilban_skcode4 VARCHAR(10) DEFAULT '', "
            q = q & " ilban_skcode5 VARCHAR(10) DEFAULT '', "
            q = q & " ilban_skcode6 VARCHAR(10) DEFAULT '', "
            q = q & " ilban_skcode7 VARCHAR(10) DEFAULT '', "
            q = q & " ilban_skcode8 VARCHAR(10) DEFAULT '', "
            q = q & " ilban_skcode9 VARCHAR(10) DEFAULT '', "
            q = q & " ilban_skcode10 VARCHAR(10) DEFAULT '', "
            ' These three columns are NOT NULL with no default, so inserts into a table created
            ' here must supply them.
            q = q & " ilban_version VARCHAR(8) NOT NULL, "
            q = q & " ilban_ibymd VARCHAR(8) NOT NULL, "
            q = q & " ilban_teymd VARCHAR(8) NOT NULL, "
            ' New rows get 'Y' unless the insert gives another value. The ALTER below uses the
            ' same default for existing tables.
            q = q & " ilban_enctype VARCHAR(1) DEFAULT 'Y', "
            q = q & " PRIMARY KEY ( ilban_num ), "
            q = q & " INDEX name ( ilban_num, ilban_chartnum )) "

            If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(q)

            DB_EXECUTE(myCon, q, DbName)

        Else
Alter_: '테이블 변경 내역이 있나 점검???

            ' ilban_version alone stands for all three columns, so the ADD is skipped whenever
            ' that column exists, even if the other two are absent.
            If FieldExist(DbName, tbName, "ilban_version") = False Then
                ' Existing rows receive '2015' in ilban_version through the DEFAULT. The two date
                ' columns are added NOT NULL without a default.
                q = " ALTER TABLE " & DbName & "." & tbName & " "
                q = q & " ADD ilban_version VARCHAR(8) NOT NULL DEFAULT '2015', "
                q = q & " ADD ilban_ibymd VARCHAR(8) NOT NULL, "
                q = q & " ADD ilban_teymd VARCHAR(8) NOT NULL "
                DB_EXECUTE(myCon, q, DbName)
            End If

            ' This check runs independently of the version check, so a listed table lacking both
            ' markers gets two ALTER statements, one after the other.
            If FieldExist(DbName, tbName, "ilban_enctype") = False Then

                ' As in the other methods, the table name is not qualified with DbName here. In
                ' the ALTER just above it is.
                q = " ALTER TABLE " & tbName & " "
                q = q & " ADD ilban_enctype VARCHAR(1) DEFAULT 'Y', "
                q = q & " MODIFY ilban_sujumin VARCHAR(48) NOT NULL "

                DB_EXECUTE(myCon, q, DbName)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Creates the sanghei table, or upgrades a listed one: version and date columns first, then
    ''' the encryption flag together with a wider sanghei_sujumin.
    ''' </summary>
    Private Sub SangheiCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim q As String = ""
        Dim DR() As DataRow

        If _dataTable Is Nothing Then Exit Sub

        DR = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))

        If DR.Length = 0 Then
Create_: '테이블 생성하기
            q = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            q = q & " sanghei_num VARCHAR(10) NOT NULL, "
            q = q & " sanghei_chartnum VARCHAR(8) DEFAULT '', "
            q = q & " sanghei_ymd VARCHAR(8) DEFAULT '', "
            q = q & " sanghei_saupkiho VARCHAR(2) DEFAULT '', "
            q = q & " sanghei_suname VARCHAR(50) DEFAULT '', "
            ' sanghei_sujumin starts at 13 characters. The enctype ALTER below widens it to 48 on
            ' a later call, because the CREATE does not add sanghei_enctype.
            q = q & " sanghei_sujumin VARCHAR(13) DEFAULT '', "
            q = q & " sanghei_sutel VARCHAR(15) DEFAULT '', "
            q = q & " sanghei_supost VARCHAR(6) DEFAULT '', "
            q = q & " sanghei_subunji VARCHAR(100) DEFAULT '', "
            q = q & " sanghei_dongban VARCHAR(10) DEFAULT '', "
            q = q & " sanghei_sangheiymd VARCHAR(8) DEFAULT '', "
            q = q & " sanghei_check VARCHAR(1) DEFAULT '', "
            q = q & " sanghei_byongname TEXT, "
            q = q & " sanghei_cause TEXT, "
            q = q & " sanghei_symptom TEXT, "
            q = q & " sanghei_so1 VARCHAR(100) DEFAULT '', "
            q = q & " sanghei_so2 VARCHAR(100) DEFAULT '', "
            q = q & " sanghei_so3 VARCHAR(100) DEFAULT '', "
            q = q & " sanghei_so4 VARCHAR(100) DEFAULT '', "
            q = q & " sanghei_so5 VARCHAR(100) DEFAULT '', "
            q = q & " sanghei_gigan VARCHAR(8) DEFAULT '', "
            q = q & " sanghei_gigancheck VARCHAR(6) DEFAULT '', "
            q = q & " sanghei_chiryo1 VARCHAR(100) DEFAULT '', "
            q = q & " sanghei_chiryo2 VARCHAR(100) DEFAULT '', "
            q = q & " sanghei_bigo TEXT, "
            q = q & " sanghei_balhang VARCHAR(8) DEFAULT '', "
            q = q & " sanghei_meonheo VARCHAR(10) DEFAULT '', "
            q = q & " sanghei_doctorname VARCHAR(10) DEFAULT '', "
            q = q & " sanghei_yuhyung VARCHAR(2) DEFAULT '', "
            q = q & " sanghei_username VARCHAR(20) DEFAULT '', "
            q = q & " sanghei_skcode1 VARCHAR(10) DEFAULT '', "
            q = q & " sanghei_skcode2 VARCHAR(10) DEFAULT '', "
            q = q & " sanghei_skcode3 VARCHAR(10) DEFAULT '', "
            q = q & " sanghei_skcode4 VARCHAR(10) DEFAULT '', "
            q = q & " sanghei_skcode5 VARCHAR(10) DEFAULT '', "
            q = q & " sanghei_skcode6 VARCHAR(10) DEFAULT '', "
            q = q & " sanghei_skcode7 VARCHAR(10) DEFAULT '', "
            q = q & " sanghei_skcode8 VARCHAR(10) DEFAULT '', "
            q = q & " sanghei_skcode9 VARCHAR(10) DEFAULT '', "
            q = q & " sanghei_skcode10 VARCHAR(10) DEFAULT '', "
            ' The version and date columns are part of the CREATE, so the sanghei_version check
            ' below finds them on a table built here.
            q = q & " sanghei_version VARCHAR(8) NOT NULL, "
            q = q & " sanghei_ibymd VARCHAR(8) NOT NULL, "
            q = q & " sanghei_teymd VARCHAR(8) NOT NULL, "
            q = q & " PRIMARY KEY ( sanghei_num ), "
            ' The secondary index starts with the primary-key column and then adds chart, date and
            ' saupkiho. sanghei_num stays unique on its own through the primary key.
            q = q & " INDEX name ( sanghei_num, sanghei_chartnum, sanghei_ymd, sanghei_saupkiho )) "

            If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(q)

            DB_EXECUTE(myCon, q, DbName)
        Else
Alter_: '테이블 변경 내역이 있나 점검???

            ' Only tables listed in _dataTable without sanghei_version get the three columns.
            ' Existing rows get '2015' as their version.
            If FieldExist(DbName, tbName, "sanghei_version") = False Then
                q = " ALTER TABLE " & DbName & "." & tbName & " "
                q = q & " ADD sanghei_version VARCHAR(8) NOT NULL DEFAULT '2015', "
                q = q & " ADD sanghei_ibymd VARCHAR(8) NOT NULL, "
                q = q & " ADD sanghei_teymd VARCHAR(8) NOT NULL "
                DB_EXECUTE(myCon, q, DbName)
            End If


            ' Because the CREATE has no sanghei_enctype, this is the path by which every table
            ' from this method gains the column and the 48-character sanghei_sujumin.
            If FieldExist(DbName, tbName, "sanghei_enctype") = False Then

                q = " ALTER TABLE " & tbName & " "
                q = q & " ADD sanghei_enctype VARCHAR(1) DEFAULT 'Y', "
                q = q & " MODIFY sanghei_sujumin VARCHAR(48) NOT NULL "

                DB_EXECUTE(myCon, q, DbName)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Creates the so table, or adds so_enctype to a listed table that lacks it, widening
    ''' so_sujumin in the same statement.
    ''' </summary>
    Private Sub SogoenCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim q As String = ""
        Dim DR() As DataRow

        If _dataTable Is Nothing Then Exit Sub

        DR = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))

        If DR.Length = 0 Then
Create_:
            q = "CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            q = q & " so_num VARCHAR(10) NOT NULL, "
            q = q & " so_chartnum VARCHAR(8) DEFAULT '', "
            ' so_gubun is NOT NULL because it is the first part of the primary key.
            q = q & " so_gubun VARCHAR(4) NOT NULL, "
            q = q & " so_chymd VarChar(8) DEFAULT '', "
            q = q & " so_suname VARCHAR(50) DEFAULT '', "
            ' so_sujumin is already 48 characters here, so on a table created by this method the
            ' MODIFY below would change only nullability, and it does not run anyway since
            ' so_enctype exists.
            q = q & " so_sujumin VARCHAR(48) DEFAULT '', "
            q = q & " so_sutel VARCHAR(15) DEFAULT '', "
            q = q & " so_supost VARCHAR(6) DEFAULT '', "
            q = q & " so_subunji VARCHAR(100) DEFAULT '', "
            q = q & " so_fromymd VARCHAR(8) DEFAULT '', "
            q = q & " so_toymd VARCHAR(8) DEFAULT '', "
            q = q & " so_kwamok VARCHAR(2) DEFAULT '', "
            q = q & " so_byongname TEXT, "
            q = q & " so_views TEXT, "
            q = q & " so_edi VARCHAR(1) DEFAULT '', "
            q = q & " so_balhang VARCHAR(8) DEFAULT '', "
            q = q & " so_meonheo VARCHAR(10) DEFAULT '', "
            q = q & " so_doctorname VARCHAR(10) DEFAULT '', "
            q = q & " so_jinchal VARCHAR(2) DEFAULT '', "
            q = q & " so_user VARCHAR(10) DEFAULT '', "

            q = q & " so_code1 VARCHAR(10) DEFAULT '', "
            q = q & " so_code2 VARCHAR(10) DEFAULT '', "
            q = q & " so_code3 VARCHAR(10) DEFAULT '', "
            q = q & " so_code4 VARCHAR(10) DEFAULT '', "
            q = q & " so_code5 VARCHAR(10) DEFAULT '', "
            q = q & " so_code6 VARCHAR(10) DEFAULT '', "
            q = q & " so_code7 VARCHAR(10) DEFAULT '', "
            q = q & " so_code8 VARCHAR(10) DEFAULT '', "
            q = q & " so_code9 VARCHAR(10) DEFAULT '', "
            q = q & " so_code10 VARCHAR(10) DEFAULT '', "
            q = q & " so_check VARCHAR(1) DEFAULT '', "
            ' Including so_enctype in the CREATE means the Alter_ branch finds it and skips the
            ' ALTER for any table this method creates.
            q = q & " so_enctype VARCHAR(1) DEFAULT 'Y', "
            ' so_gubun leads the key, so the same so_num may appear once for each so_gubun value.
            q = q & " PRIMARY KEY(so_gubun , so_num), "
            ' The secondary index begins with so_num, which the primary key does not lead with, so
            ' it serves lookups by number alone or by number and chart.
            q = q & " INDEX name(so_num,so_chartnum)) "

            If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(q)

            DB_EXECUTE(myCon, q, DbName)
        Else
Alter_:
            ' The only upgrade check for this table is so_enctype. No other column is compared
            ' against the CREATE definition.
            If FieldExist(DbName, tbName, "so_enctype") = False Then

                ' The unqualified table name and the combined ADD/MODIFY follow the same pattern
                ' as the other enctype upgrades in this class.
                q = " ALTER TABLE " & tbName & " "
                q = q & " ADD so_enctype VARCHAR(1) DEFAULT 'Y', "
                q = q & " MODIFY so_sujumin VARCHAR(48) NOT NULL "

                DB_EXECUTE(myCon, q, DbName)

            End If
        End If

    End Sub

End Class
