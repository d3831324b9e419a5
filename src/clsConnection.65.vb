' Creates the MySQL tables for a family of n-prefixed record tables and a program-settings table,
' and upgrades a few of them in place. Each method first checks the shared _dataTable, which lists
' existing database and table pairs. Depending on that check it returns, alters an existing table,
' or sends a CREATE TABLE IF NOT EXISTS statement through DB_EXECUTE on the caller's connection.
' When WSREC.DBEtc equals "4", each create statement is also passed to
' _dbEngineService.AppendEngineQuery before it runs. _dataTable must be filled before any of these
' methods is called; otherwise every method returns without touching the database.
Imports cspVarSetup.clsVarSetup
Imports MySql.Data
Imports MySql.Data.MySqlClient
Imports System.Security.Cryptography
Imports ConvenientLib

Partial Public Class clsConnection


    ''' <summary>
    ''' Creates the n0102 table, or adds n0102_version to a listed table that lacks it. DbName and
    ''' tbName are joined straight into the SQL text, so they must already be usable as identifiers.
    ''' myCon and DbName are passed through unchanged to every DB_EXECUTE call.
    ''' </summary>
    Private Sub N0102Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strSql As String = ""
        ' When _dataTable is Nothing, the existing tables are unknown, so the method neither
        ' alters nor creates anything.
        If _dataTable Is Nothing Then
            Exit Sub
        Else
            ' Select returns the rows whose 데이터베이스 and 테이블명 columns match this pair. With zero
            ' rows, the empty branch falls through to the CREATE statement below; any match takes
            ' the upgrade path instead.
            If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
            Else
                ' The upgrade runs only when FieldExist returns False for n0102_version, so
                ' calling this again on an upgraded table changes nothing.
                If Not FieldExist(DbName, tbName, "n0102_version") Then
                    ' In MySQL, adding a NOT NULL VARCHAR column without a default fills existing
                    ' rows with an empty string, and the UPDATE below depends on that.
                    strSql = " ALTER TABLE " & DbName & "." & tbName & " "
                    strSql = strSql & " ADD n0102_version VARCHAR(3) NOT NULL "
                    DB_EXECUTE(myCon, strSql, DbName)

                    ' Backfills the rows that the ALTER just gave an empty n0102_version. For
                    ' example, a table with 50 older rows ends with all 50 set to '010'. The WHERE
                    ' clause leaves alone any row that already holds a value.
                    strSql = " UPDATE " & DbName & "." & tbName & " SET "
                    strSql = strSql & " n0102_version = '010' "
                    strSql = strSql & " WHERE n0102_version = '' "
                    DB_EXECUTE(myCon, strSql, DbName)
                End If
                ' Once the table is listed, the method returns here whether or not an upgrade ran,
                ' so the CREATE statement is reached only for unlisted tables.
                Exit Sub
            End If
        End If

        ' IF NOT EXISTS makes this harmless when the table exists on the server but is missing
        ' from _dataTable. In that case nothing is created, and n0102_version is not added either,
        ' because the upgrade branch was skipped.
        strSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( " ''2021.12.27 add n0102_version
        strSql = strSql & " n0102_jabokiho VARCHAR(2) NOT NULL, "
        strSql = strSql & " n0102_acindex VARCHAR(1) NOT NULL, "
        ' Date-like columns such as n0102_acdate and n0102_ym are VARCHAR(8). They compare as
        ' text, which matches numeric order only when every value has the same width.
        strSql = strSql & " n0102_acdate VARCHAR(8) NOT NULL, "
        strSql = strSql & " n0102_acgubun VARCHAR(3) NOT NULL, "
        strSql = strSql & " n0102_acnumber VARCHAR(7) NOT NULL, "
        strSql = strSql & " n0102_bogubun VARCHAR(1) NOT NULL, "
        strSql = strSql & " n0102_chungguno VARCHAR(12) NOT NULL, "
        strSql = strSql & " n0102_syoyangkiho VARCHAR(8) NOT NULL, "
        strSql = strSql & " n0102_acsection VARCHAR(1) NOT NULL, "
        ' n0102_gunsu and n0102_chungkumak are the only numeric columns. Every column, numeric or
        ' text, is NOT NULL.
        strSql = strSql & " n0102_gunsu INTEGER NOT NULL, "
        strSql = strSql & " n0102_chungkumak DOUBLE NOT NULL, "
        strSql = strSql & " n0102_ym VARCHAR(8) NOT NULL, "
        strSql = strSql & " n0102_chunggu VARCHAR(1) NOT NULL, "
        strSql = strSql & " n0102_yoyangkiho VARCHAR(8) NOT NULL, "
        strSql = strSql & " n0102_version VARCHAR(3) NOT NULL, "
        ' Rows are unique on these six columns. n0102_version is outside the key, so two versions
        ' of the same key combination cannot be stored side by side.
        strSql = strSql & " PRIMARY KEY ( n0102_jabokiho, n0102_acindex, n0102_acdate, n0102_acgubun, n0102_acnumber, n0102_chungguno )) "

        ' The statement is recorded through _dbEngineService.AppendEngineQuery only when
        ' WSREC.DBEtc is "4". The recording happens before DB_EXECUTE runs, whatever that call's
        ' outcome.
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(strSql)
        DB_EXECUTE(myCon, strSql, DbName)
    End Sub

    ''' <summary>
    ''' Creates the n0103 table, or, for a listed table that lacks n0103_acnumber, rebuilds its
    ''' primary key around that new column.
    ''' </summary>
    Private Sub N0103Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strSql As String = ""
        If _dataTable Is Nothing Then
            Exit Sub
        Else
            If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
            Else
                ' The absence of n0103_acnumber alone triggers the whole upgrade, including the
                ' key change and the resize of n0103_bigo.
                If Not FieldExist(DbName, tbName, "n0103_acnumber") Then
                    strSql = " ALTER TABLE " & DbName & "." & tbName & " "
                    ' The primary key is dropped, the column is added after n0103_acdate,
                    ' n0103_bigo is resized, and the new six-column key is added, all in one ALTER
                    ' statement. The old key therefore never has to be dropped in a separate step,
                    ' and existing rows receive an empty n0103_acnumber.
                    strSql = strSql & " DROP PRIMARY KEY, "
                    strSql = strSql & " ADD n0103_acnumber VARCHAR(7) NOT NULL AFTER n0103_acdate, "
                    strSql = strSql & " MODIFY n0103_bigo VARCHAR(100) NOT NULL, "
                    strSql = strSql & " ADD PRIMARY KEY ( n0103_jabokiho, n0103_acindex, n0103_acdate, n0103_acnumber, n0103_chungguno, n0103_milyun ) "
                    DB_EXECUTE(myCon, strSql, DbName)
                End If
                ' Unlike N0102Create, no backfill follows the ALTER; every listed table returns
                ' here.
                Exit Sub
            End If
        End If

        ' For the columns the ALTER above touches, this layout matches the upgraded one:
        ' n0103_acnumber follows n0103_acdate, and n0103_bigo holds 100 characters.
        strSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        strSql = strSql & " n0103_jabokiho VARCHAR(2) NOT NULL, "
        strSql = strSql & " n0103_acindex VARCHAR(1) NOT NULL, "
        strSql = strSql & " n0103_acdate VARCHAR(8) NOT NULL, "
        strSql = strSql & " n0103_acnumber VARCHAR(7) NOT NULL, "
        strSql = strSql & " n0103_chungguno VARCHAR(12) NOT NULL, "
        strSql = strSql & " n0103_milyun VARCHAR(5) NOT NULL, "
        strSql = strSql & " n0103_sayu VARCHAR(70) NOT NULL, "
        strSql = strSql & " n0103_bigo VARCHAR(100) NOT NULL, "
        ' The key includes n0103_milyun, so several rows can share the other five key values and
        ' differ only in that column.
        strSql = strSql & " PRIMARY KEY ( n0103_jabokiho, n0103_acindex, n0103_acdate, n0103_acnumber, n0103_chungguno, n0103_milyun )) "

        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(strSql)
        DB_EXECUTE(myCon, strSql, DbName)
    End Sub

    ''' <summary>
    ''' Creates the n0201 table only when it is not listed. A listed table is left exactly as it is,
    ''' with no column check.
    ''' </summary>
    Private Sub N0201Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strSql As String = ""
        If _dataTable Is Nothing Then
            Exit Sub
        Else
            If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
            Else
                Exit Sub
            End If
        End If

        ' n0201_version is the first column but, unlike in the N0102 path, no code here adds it to
        ' an existing table.
        strSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        strSql = strSql & " n0201_version VARCHAR(3) NOT NULL, "
        strSql = strSql & " n0201_jabokiho VARCHAR(2) NOT NULL, "
        strSql = strSql & " n0201_schasu VARCHAR(8) NOT NULL, "
        strSql = strSql & " n0201_seosik VARCHAR(4) NOT NULL, "
        strSql = strSql & " n0201_tdate VARCHAR(8) NOT NULL, "
        strSql = strSql & " n0201_yoyangkiho VARCHAR(8) NOT NULL, "
        strSql = strSql & " n0201_acnumber VARCHAR(7) NOT NULL, "
        strSql = strSql & " n0201_mcnumber VARCHAR(5) NOT NULL, "
        strSql = strSql & " n0201_cilyun VARCHAR(3) NOT NULL, "
        strSql = strSql & " n0201_chungguno VARCHAR(12) NOT NULL, "
        strSql = strSql & " n0201_gigan VARCHAR(16) NOT NULL, "
        strSql = strSql & " n0201_bogubun VARCHAR(1) NOT NULL, "
        strSql = strSql & " n0201_sendname VARCHAR(35) NOT NULL, "
        strSql = strSql & " n0201_buseo VARCHAR(35) NOT NULL, "
        strSql = strSql & " n0201_damdang VARCHAR(35) NOT NULL, "
        strSql = strSql & " n0201_tel VARCHAR(20) NOT NULL, "
        ' n0201_chamgo is the only column declared without NOT NULL, so it is the only one that
        ' may hold NULL.
        strSql = strSql & " n0201_chamgo TEXT, "
        ' The key has four columns. n0201_chungguno and n0201_mcnumber are outside it, so each
        ' combination of n0201_jabokiho, n0201_schasu, n0201_acnumber and n0201_cilyun holds one
        ' row.
        strSql = strSql & " PRIMARY KEY ( n0201_jabokiho, n0201_schasu, n0201_acnumber, n0201_cilyun )) "

        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(strSql)
        DB_EXECUTE(myCon, strSql, DbName)
    End Sub

    ''' <summary>
    ''' Creates the n0202 table, or adds n0202_vouchno to a listed table that lacks it.
    ''' </summary>
    Private Sub N0202Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strSql As String = ""
        If _dataTable Is Nothing Then
            Exit Sub
        Else
            If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
            Else
                If Not FieldExist(DbName, tbName, "n0202_vouchno") Then
                    strSql = " ALTER TABLE " & DbName & "." & tbName & " "
                    ' AFTER n0202_skcode puts the new column where the CREATE statement below
                    ' places it, so upgraded and new tables agree on the order of these two
                    ' columns.
                    strSql = strSql & " ADD n0202_vouchno VARCHAR(17) NOT NULL AFTER n0202_skcode "
                    ' MsgBox shows the ALTER text in a modal box, and DB_EXECUTE runs only after
                    ' the box is dismissed.
                    MsgBox(strSql)
                    DB_EXECUTE(myCon, strSql, DbName)
                End If
                Exit Sub
            End If
        End If

        ' Every amount column is DOUBLE NOT NULL and every count column is INTEGER NOT NULL.
        ' n0202_bigo is the only column that may hold NULL.
        strSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        strSql = strSql & " n0202_jabokiho VARCHAR(2) NOT NULL, "
        strSql = strSql & " n0202_schasu VARCHAR(8) NOT NULL, "                             'E
        strSql = strSql & " n0202_acnumber VARCHAR(7) NOT NULL, "                           'A
        strSql = strSql & " n0202_mcnumber VARCHAR(5) NOT NULL, "                           'E 우편물번호
        strSql = strSql & " n0202_cilyun VARCHAR(3) NOT NULL, "                             'A
        strSql = strSql & " n0202_chungguno VARCHAR(12) NOT NULL, "                         'A
        strSql = strSql & " n0202_milyun VARCHAR(5) NOT NULL, "                          'A
        strSql = strSql & " n0202_acceptno VARCHAR(30) NOT NULL, "                        'A
        strSql = strSql & " n0202_suname VARCHAR(20) NOT NULL, "                             'A
        strSql = strSql & " n0202_jtype VARCHAR(2) NOT NULL, "                          'A
        strSql = strSql & " n0202_chojin DOUBLE NOT NULL, "                          'I
        strSql = strSql & " n0202_jaejin DOUBLE NOT NULL, "                          'I 재진
        strSql = strSql & " n0202_cdrugmargin DOUBLE NOT NULL, "                          'I 추가약품비용
        strSql = strSql & " n0202_cchongkumak DOUBLE NOT NULL, "                          'I
        strSql = strSql & " n0202_cbonkumak DOUBLE NOT NULL, "                          'I
        strSql = strSql & " n0202_cchungkumak DOUBLE NOT NULL, "                          'I
        strSql = strSql & " n0202_jy VARCHAR(1) NOT NULL, "                          'A
        strSql = strSql & " n0202_ssutakkumak DOUBLE NOT NULL, "                          'B
        strSql = strSql & " n0202_sdrugmargin DOUBLE NOT NULL, "                          'B
        strSql = strSql & " n0202_schongkumak DOUBLE NOT NULL, "                          'B
        strSql = strSql & " n0202_sbonkumak DOUBLE NOT NULL, "                          'B
        strSql = strSql & " n0202_schungkumak DOUBLE NOT NULL, "                          'B
        strSql = strSql & " n0202_simsakumak DOUBLE NOT NULL, "                            'A  추가(2014.3)
        strSql = strSql & " n0202_chohaesu INTEGER NOT NULL, "                         'A 초재진
        strSql = strSql & " n0202_chosimhaesu INTEGER NOT NULL, "                         'A
        strSql = strSql & " n0202_jaehaesu INTEGER NOT NULL, "                         'A 재진
        strSql = strSql & " n0202_jaesimhaesu INTEGER NOT NULL, "                         'A
        strSql = strSql & " n0202_kigan INTEGER NOT NULL, "                         'A
        strSql = strSql & " n0202_ilsu INTEGER NOT NULL, "                         'E
        strSql = strSql & " n0202_chaesu INTEGER NOT NULL, "                         'A
        strSql = strSql & " n0202_ymd VARCHAR(8) NOT NULL, "                         'A
        strSql = strSql & " n0202_sbuseo VARCHAR(2) NOT NULL, "                                 'A 청구기관
        strSql = strSql & " n0202_skcode VARCHAR(6) NOT NULL, "                                'A 약품성분코드
        strSql = strSql & " n0202_vouchno VARCHAR(17) NOT NULL, "                            'A 전표번호(공단제출용)
        strSql = strSql & " n0202_bigo TEXT, "                             'A
        ' The key repeats the four n0201 key columns and adds n0202_milyun, so several rows can
        ' share those four values and differ only in n0202_milyun. No foreign key ties the two
        ' tables together.
        strSql = strSql & " PRIMARY KEY ( n0202_jabokiho, n0202_schasu, n0202_acnumber, n0202_cilyun, n0202_milyun )) "

        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(strSql)
        DB_EXECUTE(myCon, strSql, DbName)
    End Sub

    ''' <summary>
    ''' Creates the n0203 table only when it is not listed; there is no upgrade path.
    ''' </summary>
    Private Sub N0203Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strSql As String = ""
        If _dataTable Is Nothing Then
            Exit Sub
        Else
            If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
            Else
                Exit Sub
            End If
        End If

        strSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        strSql = strSql & " n0203_jabokiho VARCHAR(2) NOT NULL, "
        strSql = strSql & " n0203_schasu VARCHAR(8) NOT NULL, "                             'E
        strSql = strSql & " n0203_acnumber VARCHAR(7) NOT NULL, "                           'E
        strSql = strSql & " n0203_mcnumber VARCHAR(5) NOT NULL, "                           'E
        strSql = strSql & " n0203_cilyun VARCHAR(3) NOT NULL, "                             'E
        strSql = strSql & " n0203_chungguno VARCHAR(12) NOT NULL, "                         'E
        strSql = strSql & " n0203_milyun VARCHAR(5) NOT NULL, "                          'E
        strSql = strSql & " n0203_lineno INTEGER NOT NULL, "                        'E
        strSql = strSql & " n0203_dup INTEGER NOT NULL, "                        'E
        strSql = strSql & " n0203_ycode VARCHAR(9) NOT NULL, "                         'A
        strSql = strSql & " n0203_danga DOUBLE NOT NULL, "                           'A
        strSql = strSql & " n0203_ilto DOUBLE NOT NULL, "                          'E
        ' n0203_chongto is INTEGER while the neighbouring n0203_ilto is DOUBLE, so values written
        ' to n0203_chongto must be whole numbers.
        strSql = strSql & " n0203_chongto INTEGER NOT NULL, "                         'A
        strSql = strSql & " n0203_htoyak DOUBLE NOT NULL, "                          'A
        strSql = strSql & " n0203_mdanga DOUBLE NOT NULL, "                          'A
        strSql = strSql & " n0203_jdrugmargin DOUBLE NOT NULL, "                          'A 약품관리금액(2013.1.21)
        strSql = strSql & " n0203_sayu VARCHAR(2) NOT NULL, "                          'E
        strSql = strSql & " n0203_ssayu VARCHAR(2) NOT NULL, "                          'E
        strSql = strSql & " n0203_bsayu VARCHAR(2) NOT NULL, "                          'E
        strSql = strSql & " n0203_jokumak DOUBLE NOT NULL, "                          'A (2013.4.1)
        strSql = strSql & " n0203_bigo TEXT, "
        ' The key has seven columns, and n0203_lineno and n0203_dup follow n0203_milyun. One
        ' n0203_milyun value can therefore carry many lines, and two rows with the same line
        ' number differ only in n0203_dup, for example lineno 3 with dup 0 and dup 1.
        strSql = strSql & " PRIMARY KEY ( n0203_jabokiho, n0203_schasu, n0203_acnumber, n0203_cilyun, n0203_milyun, n0203_lineno, n0203_dup )) "

        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(strSql)
        DB_EXECUTE(myCon, strSql, DbName)
    End Sub

    ''' <summary>
    ''' Creates the n0204 table only when it is not listed. Every column is NOT NULL and there is no
    ''' TEXT column.
    ''' </summary>
    Private Sub N0204Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strSql As String = ""
        If _dataTable Is Nothing Then
            Exit Sub
        Else
            If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
            Else
                Exit Sub
            End If
        End If

        strSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        strSql = strSql & " n0204_jabokiho VARCHAR(2) NOT NULL, "
        strSql = strSql & " n0204_schasu VARCHAR(8) NOT NULL, "
        strSql = strSql & " n0204_acnumber VARCHAR(7) NOT NULL, "
        strSql = strSql & " n0204_mcnumber VARCHAR(5) NOT NULL, "
        strSql = strSql & " n0204_cilyun VARCHAR(3) NOT NULL, "
        strSql = strSql & " n0204_chungguno VARCHAR(12) NOT NULL, "
        ' Columns come in groups with the prefixes c, s, b and j. Each group opens with an INTEGER
        ' gunsu count followed by DOUBLE amounts, and n0204_simsakumak and n0204_jdrugmargin sit
        ' between the s and b groups.
        strSql = strSql & " n0204_cgunsu INTEGER NOT NULL, " '초
        strSql = strSql & " n0204_cdrugmargin DOUBLE NOT NULL, "
        strSql = strSql & " n0204_cchongkumak DOUBLE NOT NULL, "
        strSql = strSql & " n0204_cbonkumak DOUBLE NOT NULL, "
        strSql = strSql & " n0204_cchungkumak DOUBLE NOT NULL, "
        strSql = strSql & " n0204_sgunsu INTEGER NOT NULL, " '수
        strSql = strSql & " n0204_ssutakkumak DOUBLE NOT NULL, "
        strSql = strSql & " n0204_sdrugmargin DOUBLE NOT NULL, "
        strSql = strSql & " n0204_schongkumak DOUBLE NOT NULL, "
        strSql = strSql & " n0204_sbonkumak DOUBLE NOT NULL, "
        strSql = strSql & " n0204_schungkumak DOUBLE NOT NULL, "
        strSql = strSql & " n0204_simsakumak DOUBLE NOT NULL, "                          'A  추가(2014.3)
        strSql = strSql & " n0204_jdrugmargin DOUBLE NOT NULL, "
        strSql = strSql & " n0204_bgunsu INTEGER NOT NULL, " '보
        strSql = strSql & " n0204_bchongkumak DOUBLE NOT NULL, "
        strSql = strSql & " n0204_bbonkumak DOUBLE NOT NULL, "
        strSql = strSql & " n0204_bchungkumak DOUBLE NOT NULL, "
        strSql = strSql & " n0204_jgunsu INTEGER NOT NULL, " '제
        strSql = strSql & " n0204_jchongkumak DOUBLE NOT NULL, "
        strSql = strSql & " n0204_jbonkumak DOUBLE NOT NULL, "
        ' This comma is followed by the PRIMARY KEY clause, so the statement stays well formed
        ' even though this entry has no trailing space.
        strSql = strSql & " n0204_jchungkumak DOUBLE NOT NULL,"                         'A
        ' This table uses the same four key columns as n0201, so it holds at most one row for each
        ' such combination.
        strSql = strSql & " PRIMARY KEY ( n0204_jabokiho, n0204_schasu, n0204_acnumber, n0204_cilyun )) "

        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(strSql)
        DB_EXECUTE(myCon, strSql, DbName)
    End Sub

    ''' <summary>
    ''' Creates the n0205 table only when it is not listed.
    ''' </summary>
    Private Sub N0205Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strSql As String = ""
        If _dataTable Is Nothing Then
            Exit Sub
        Else
            If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
            Else
                Exit Sub
            End If
        End If

        strSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        strSql = strSql & " n0205_jabokiho VARCHAR(2) NOT NULL, "
        strSql = strSql & " n0205_schasu VARCHAR(8) NOT NULL, "
        strSql = strSql & " n0205_acnumber VARCHAR(7) NOT NULL, "
        strSql = strSql & " n0205_mcnumber VARCHAR(5) NOT NULL, "
        strSql = strSql & " n0205_cilyun VARCHAR(3) NOT NULL, "
        strSql = strSql & " n0205_chungguno VARCHAR(12) NOT NULL, "
        strSql = strSql & " n0205_milyun VARCHAR(5) NOT NULL, "
        strSql = strSql & " n0205_lineno INTEGER NOT NULL, " 'A
        strSql = strSql & " n0205_syoyangkiho VARCHAR(8) NOT NULL, "                'A
        strSql = strSql & " n0205_sutakkumak DOUBLE NOT NULL, "                               'A
        strSql = strSql & " n0205_bigo TEXT, "
        ' The six-column key ends in n0205_lineno. Unlike n0203, there is no dup column, so within
        ' one n0205_milyun each line number can appear only once.
        strSql = strSql & " PRIMARY KEY ( n0205_jabokiho, n0205_schasu, n0205_acnumber, n0205_cilyun, n0205_milyun, n0205_lineno )) "

        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(strSql)
        DB_EXECUTE(myCon, strSql, DbName)
    End Sub

    ''' <summary>
    ''' Creates the n0206 table only when it is not listed.
    ''' </summary>
    Private Sub N0206Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strSql As String = ""
        If _dataTable Is Nothing Then
            Exit Sub
        Else
            If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
            Else
                Exit Sub
            End If
        End If

        strSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        strSql = strSql & " n0206_jabokiho VARCHAR(2) NOT NULL, "
        strSql = strSql & " n0206_schasu VARCHAR(8) NOT NULL, "
        strSql = strSql & " n0206_acnumber VARCHAR(7) NOT NULL, "                      'A
        strSql = strSql & " n0206_mcnumber VARCHAR(5) NOT NULL, "                      'A
        strSql = strSql & " n0206_cilyun VARCHAR(3) NOT NULL, "
        strSql = strSql & " n0206_chungguno VARCHAR(12) NOT NULL, "
        strSql = strSql & " n0206_milyun VARCHAR(5) NOT NULL, "
        strSql = strSql & " n0206_gyobu VARCHAR(13) NOT NULL, "
        strSql = strSql & " n0206_lineno INTEGER NOT NULL, " 'A
        strSql = strSql & " n0206_dup INTEGER NOT NULL, " 'A
        strSql = strSql & " n0206_johaesu INTEGER NOT NULL, " 'A
        strSql = strSql & " n0206_sayu VARCHAR(2) NOT NULL, " 'A
        strSql = strSql & " n0206_bigo TEXT, "
        ' The eight-column key places n0206_gyobu between n0206_milyun and n0206_lineno, so the
        ' same lineno and dup pair can repeat under different n0206_gyobu values.
        strSql = strSql & " PRIMARY KEY ( n0206_jabokiho, n0206_schasu, n0206_acnumber, n0206_cilyun, n0206_milyun, n0206_gyobu, n0206_lineno, n0206_dup )) "

        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(strSql)
        DB_EXECUTE(myCon, strSql, DbName)
    End Sub

    ''' <summary>
    ''' Creates the n1101 table only when it is not listed. Unlike N0102Create, no path adds
    ''' n1101_version to an existing table.
    ''' </summary>
    Private Sub N1101Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strSql As String = ""
        If _dataTable Is Nothing Then
            Exit Sub
        Else
            If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
            Else
                Exit Sub
            End If
        End If

        strSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( " ''2021.12.27 add n1101_version
        strSql = strSql & " n1101_version VARCHAR(3) NOT NULL, "
        strSql = strSql & " n1101_tnumber VARCHAR(12) NOT NULL, "
        strSql = strSql & " n1101_seosik VARCHAR(4) NOT NULL, "
        strSql = strSql & " n1101_yoyangkiho VARCHAR(8) NOT NULL, "
        strSql = strSql & " n1101_buseo VARCHAR(35) NOT NULL, "
        strSql = strSql & " n1101_chamgo TEXT, "
        ' The key is n1101_tnumber, n1101_seosik and n1101_yoyangkiho. None of the jabokiho-based
        ' key columns used by the n01 and n02 tables appear here.
        strSql = strSql & " PRIMARY KEY ( n1101_tnumber, n1101_seosik, n1101_yoyangkiho )) "

        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(strSql)
        DB_EXECUTE(myCon, strSql, DbName)
    End Sub

    ''' <summary>
    ''' Creates the n1102 table only when it is not listed.
    ''' </summary>
    Private Sub N1102Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strSql As String = ""
        If _dataTable Is Nothing Then
            Exit Sub
        Else
            If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
            Else
                Exit Sub
            End If
        End If

        strSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        strSql = strSql & " n1102_tnumber VARCHAR(12) NOT NULL, "
        strSql = strSql & " n1102_tsnumber VARCHAR(12) NOT NULL, "
        strSql = strSql & " n1102_tgubun VARCHAR(1) NOT NULL, "
        ' n1102_lineno is VARCHAR(3), so it sorts as text: '10' comes before '9' unless the values
        ' are zero-padded, as in '009'.
        strSql = strSql & " n1102_lineno VARCHAR(3) NOT NULL, "
        strSql = strSql & " n1102_jgubun VARCHAR(1) NOT NULL, "
        strSql = strSql & " n1102_igubun VARCHAR(1) NOT NULL, "
        strSql = strSql & " n1102_ycode VARCHAR(9) NOT NULL, "
        strSql = strSql & " n1102_name VARCHAR(140) NOT NULL, "
        strSql = strSql & " n1102_info1 TEXT, "
        strSql = strSql & " n1102_info2 TEXT, "
        ' n1102_cnt is NOT NULL with no default, unlike the two TEXT info columns above it, which
        ' may hold NULL.
        strSql = strSql & " n1102_cnt INTEGER NOT NULL, " '2015.05.08
        ' Rows are unique on n1102_tnumber, n1102_tsnumber, n1102_tgubun and n1102_lineno.
        strSql = strSql & " PRIMARY KEY ( n1102_tnumber, n1102_tsnumber, n1102_tgubun, n1102_lineno )) "


        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(strSql)
        DB_EXECUTE(myCon, strSql, DbName)
    End Sub

    ''' <summary>
    ''' Creates the n1103 table only when it is not listed. Its four key columns carry the same
    ''' names and sizes as those of n1102, while n1103_jgubun is VARCHAR(3) rather than VARCHAR(1).
    ''' </summary>
    Private Sub N1103Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strSql As String = ""
        If _dataTable Is Nothing Then
            Exit Sub
        Else
            If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
            Else
                Exit Sub
            End If
        End If

        strSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        strSql = strSql & " n1103_tnumber VARCHAR(12) NOT NULL, "
        strSql = strSql & " n1103_tsnumber VARCHAR(12) NOT NULL, "
        strSql = strSql & " n1103_tgubun VARCHAR(1) NOT NULL, "
        strSql = strSql & " n1103_lineno VARCHAR(3) NOT NULL, "
        strSql = strSql & " n1103_jgubun VARCHAR(3) NOT NULL, "
        strSql = strSql & " PRIMARY KEY ( n1103_tnumber, n1103_tsnumber, n1103_tgubun, n1103_lineno )) "

        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(strSql)
        DB_EXECUTE(myCon, strSql, DbName)
    End Sub

    ''' <summary>
    ''' Creates the n1301 table only when it is not listed.
    ''' </summary>
    Private Sub N1301Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strSql As String = ""
        If _dataTable Is Nothing Then
            Exit Sub
        Else
            If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
            Else
                Exit Sub
            End If
        End If

        strSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "   '2023.01.11 add version
        ' n1301_version is the first column but is outside the key, and no code here adds it to an
        ' existing table.
        strSql = strSql & " n1301_version VARCHAR(3) NOT NULL, "
        strSql = strSql & " n1301_jabokiho VARCHAR(2) NOT NULL, "
        strSql = strSql & " n1301_jchasu VARCHAR(8) NOT NULL, "
        strSql = strSql & " n1301_tdate VARCHAR(8) NOT NULL, "
        strSql = strSql & " n1301_seosik VARCHAR(4) NOT NULL, "
        strSql = strSql & " n1301_acnumber VARCHAR(7) NOT NULL, "
        strSql = strSql & " n1301_cilyun VARCHAR(3) NOT NULL, "
        strSql = strSql & " n1301_yoyangkiho VARCHAR(8) NOT NULL, "
        strSql = strSql & " n1301_yoyangname VARCHAR(50) NOT NULL, "
        strSql = strSql & " n1301_schasu VARCHAR(8) NOT NULL, "
        strSql = strSql & " n1301_chungguno VARCHAR(12) NOT NULL, "
        strSql = strSql & " n1301_bogubun VARCHAR(1) NOT NULL, "
        strSql = strSql & " n1301_tname VARCHAR(35) NOT NULL, "
        strSql = strSql & " n1301_chamgo TEXT, "
        ' The key has six columns. n1301_schasu, n1301_chungguno and n1301_yoyangkiho are outside
        ' it, so a second row with the same key values but a different n1301_schasu would be
        ' rejected.
        strSql = strSql & " PRIMARY KEY ( n1301_jabokiho, n1301_seosik, n1301_jchasu, n1301_tdate, n1301_acnumber, n1301_cilyun )) "

        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(strSql)
        DB_EXECUTE(myCon, strSql, DbName)
    End Sub

    ''' <summary>
    ''' Creates the n1302 table only when it is not listed.
    ''' </summary>
    Private Sub N1302Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strSql As String = ""
        If _dataTable Is Nothing Then
            Exit Sub
        Else
            If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
            Else
                Exit Sub
            End If
        End If

        strSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        strSql = strSql & " n1302_jabokiho VARCHAR(2) NOT NULL, "
        strSql = strSql & " n1302_jchasu VARCHAR(8) NOT NULL, "
        strSql = strSql & " n1302_tdate VARCHAR(8) NOT NULL, "
        strSql = strSql & " n1302_seosik VARCHAR(4) NOT NULL, "
        strSql = strSql & " n1302_acnumber VARCHAR(7) NOT NULL, "
        strSql = strSql & " n1302_cilyun VARCHAR(3) NOT NULL, "
        strSql = strSql & " n1302_jsnumber VARCHAR(10) NOT NULL, "
        strSql = strSql & " n1302_docnumber VARCHAR(60) NOT NULL, "
        strSql = strSql & " n1302_docedate VARCHAR(8) NOT NULL, "
        strSql = strSql & " n1302_buseo VARCHAR(35) NOT NULL, "
        strSql = strSql & " n1302_damdang VARCHAR(35) NOT NULL, "
        strSql = strSql & " n1302_tel VARCHAR(20) NOT NULL, "
        strSql = strSql & " n1302_jchongkumak DOUBLE NOT NULL, "
        strSql = strSql & " n1302_jbonkumak DOUBLE NOT NULL, "
        strSql = strSql & " n1302_jchakumak DOUBLE NOT NULL, "
        strSql = strSql & " n1302_reason TEXT, "
        strSql = strSql & " n1302_bigo TEXT, "
        ' The key repeats the six n1301 key columns and adds n1302_jsnumber, so one n1301-style
        ' combination can hold several rows told apart by n1302_jsnumber.
        strSql = strSql & " PRIMARY KEY ( n1302_jabokiho, n1302_seosik, n1302_jchasu, n1302_tdate, n1302_acnumber, n1302_cilyun, n1302_jsnumber )) "

        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(strSql)
        DB_EXECUTE(myCon, strSql, DbName)
    End Sub

    ''' <summary>
    ''' Creates the n1303 table only when it is not listed.
    ''' </summary>
    Private Sub N1303Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strSql As String = ""
        If _dataTable Is Nothing Then
            Exit Sub
        Else
            If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
            Else
                Exit Sub
            End If
        End If

        strSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        strSql = strSql & " n1303_jabokiho VARCHAR(2) NOT NULL, "
        strSql = strSql & " n1303_jchasu VARCHAR(8) NOT NULL, "
        strSql = strSql & " n1303_tdate VARCHAR(8) NOT NULL, "
        strSql = strSql & " n1303_seosik VARCHAR(4) NOT NULL, "
        strSql = strSql & " n1303_acnumber VARCHAR(7) NOT NULL, "
        strSql = strSql & " n1303_cilyun VARCHAR(3) NOT NULL, "
        strSql = strSql & " n1303_jsnumber VARCHAR(10) NOT NULL, "
        strSql = strSql & " n1303_milyun VARCHAR(5) NOT NULL, "
        strSql = strSql & " n1303_acceptno VARCHAR(30) NOT NULL, "
        strSql = strSql & " n1303_suname VARCHAR(20) NOT NULL, "
        strSql = strSql & " n1303_jchongkumak DOUBLE NOT NULL, "
        strSql = strSql & " n1303_jbonkumak DOUBLE NOT NULL, "
        strSql = strSql & " n1303_jchakumak DOUBLE NOT NULL, "
        strSql = strSql & " n1303_jkumak1 DOUBLE NOT NULL, "
        strSql = strSql & " n1303_jkumak2 DOUBLE NOT NULL, "
        strSql = strSql & " n1303_reason TEXT, "
        ' The key extends the seven-column n1302 key with n1303_milyun, for eight columns in all.
        ' Rows under one n1303_jsnumber are therefore told apart by n1303_milyun.
        strSql = strSql & " PRIMARY KEY ( n1303_jabokiho, n1303_seosik, n1303_jchasu, n1303_tdate, n1303_acnumber, n1303_cilyun, n1303_jsnumber, n1303_milyun )) "

        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(strSql)
        DB_EXECUTE(myCon, strSql, DbName)
    End Sub

    ''' <summary>
    ''' Creates the program-settings table only when it is not listed. It follows the same
    ''' _dataTable check and the same DBEtc "4" recording as the record tables.
    ''' </summary>
    Private Sub progSetCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strSql As String = ""
        If _dataTable Is Nothing Then
            Exit Sub
        Else
            If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
            Else
                Exit Sub
            End If
        End If

        strSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        strSql = strSql & " ps_computer VARCHAR(50) NOT NULL, " 'key
        strSql = strSql & " ps_program VARCHAR(50) NOT NULL, " 'key
        strSql = strSql & " ps_name VARCHAR(50) NOT NULL, " 'key
        strSql = strSql & " ps_index VARCHAR(5) NOT NULL, " 'key
        strSql = strSql & " ps_sheet INTEGER NOT NULL, " 'key
        strSql = strSql & " ps_attribute VARCHAR(50) NOT NULL, " 'key
        strSql = strSql & " ps_value TEXT, "
        ' Each row stores one value for a combination of ps_computer, ps_program, ps_name,
        ' ps_index, ps_sheet and ps_attribute. ps_value is the only non-key column and may hold
        ' NULL, and inserting the same six key values twice breaks the key rather than adding a
        ' second row.
        strSql = strSql & " PRIMARY KEY ( ps_computer, ps_program, ps_name, ps_index, ps_sheet, ps_attribute )) "

        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(strSql)
        DB_EXECUTE(myCon, strSql, DbName)
    End Sub

End Class
