' Creates or upgrades a set of MySQL tables on demand. Each table routine takes an open
' connection, a database name and a table name, and first checks the shared _dataTable list of
' existing tables. If the pair is absent, it builds a CREATE TABLE statement column by column; if
' present, it may add or alter columns and then returns. Statements run through DB_EXECUTE, and
' when WSREC.DBEtc is "4" each CREATE statement is also handed to
' _dbEngineService.AppendEngineQuery first. H0601Create's upgrade path calls H0601Conv, which uses
' saupFind to fill a newly added key column from the setup table.
Imports MySql.Data.MySqlClient
Partial Public Class clsConnection


#Region "보조금(f09)"
    ''' <summary>
    ''' Builds the table only when _dataTable has no row matching both DbName and tbName. A matching
    ''' row means the table already exists, and this routine then changes nothing. A Nothing
    ''' _dataTable skips all work, so the table list must be loaded before any of these routines
    ''' run.
    ''' </summary>
    Private Sub F0901Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strSQL As String = ""

        '[1]테이블 생성 체크
        If _dataTable Is Nothing Then Return
        ' The filter needs both the database and table columns to match. An empty result array
        ' falls through to creation, while any match returns at once; the empty Then branch exists
        ' only so the Else can hold the exit.
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length() = 0 Then
        Else
            Return
        End If

        '[2]테이블 생성
        strSQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        ' IF NOT EXISTS covers the case where _dataTable is stale and the table is already
        ' present: MySQL then skips creation instead of raising an error.
        strSQL &= " f0901_simsachasu VARCHAR(8) NOT NULL, "
        strSQL &= " f0901_tymd VARCHAR(8) NOT NULL, "
        strSQL &= " f0901_jupsuno VARCHAR(8) NOT NULL, "
        strSQL &= " f0901_chilyun VARCHAR(3) NOT NULL, "
        strSQL &= " f0901_version VARCHAR(3) DEFAULT '', "
        strSQL &= " f0901_seosik VARCHAR(4) DEFAULT '', "
        strSQL &= " f0901_yoyangkiho VARCHAR(8) DEFAULT '', "
        strSQL &= " f0901_jiwoncode VARCHAR(2) DEFAULT '', "
        strSQL &= " f0901_mcnumber VARCHAR(5) DEFAULT '', "
        strSQL &= " f0901_chungguno VARCHAR(15) DEFAULT '', "
        strSQL &= " f0901_jupsuyear VARCHAR(4) DEFAULT '', "
        strSQL &= " f0901_bogubun VARCHAR(1) DEFAULT '', "
        strSQL &= " f0901_damdangbuseo VARCHAR(35) DEFAULT '', "
        strSQL &= " f0901_damdangjo VARCHAR(35) DEFAULT '', "
        strSQL &= " f0901_damdangja VARCHAR(35) DEFAULT '', "
        strSQL &= " f0901_damdangtel VARCHAR(20) DEFAULT '', "
        strSQL &= " f0901_chamgo TEXT, "
        ' The four NOT NULL columns form the composite key, so two rows may share any three of
        ' them but not all four.
        strSQL &= " PRIMARY KEY ( f0901_simsachasu, f0901_tymd, f0901_jupsuno, f0901_chilyun )) "

        ' The CREATE text is passed to AppendEngineQuery only for engine setting "4". It is still
        ' executed on the connection below in every case.
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(strSQL)
        End If

        DB_EXECUTE(myCon, strSQL, DbName)

    End Sub

    ''' <summary>
    ''' Creates the table, or upgrades an existing one by adding the two DOUBLE columns that the
    ''' current layout includes. Each column is checked by FieldExist on its own name.
    ''' </summary>
    Private Sub F0902Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strSQL As String = ""

        '[1]테이블 생성 체크
        If _dataTable Is Nothing Then Return
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length() = 0 Then
        Else
            '건보액뺄셈 필드 추가 체크
            If FieldExist(DbName, tbName, "f0902_bhbonminus") = False Then
                ' Each column is tested and added separately. A table that already has
                ' f0902_bhbonminus but lacks f0902_whankumak2 therefore gets only the second
                ' ALTER.
                strSQL = " ALTER TABLE " & DbName & "." & tbName & " "
                strSQL &= vbLf & " ADD f0902_bhbonminus DOUBLE NOT NULL "
                DB_EXECUTE(myCon, strSQL, DbName)
            End If
            '환수금액2
            If FieldExist(DbName, tbName, "f0902_whankumak2") = False Then
                strSQL = " ALTER TABLE " & DbName & "." & tbName & " "
                strSQL &= vbLf & " ADD f0902_whankumak2 DOUBLE NOT NULL "
                DB_EXECUTE(myCon, strSQL, DbName)
            End If
            ' The upgrade branch returns without reaching CREATE, and its ALTER statements go
            ' straight to DB_EXECUTE without being passed to AppendEngineQuery.
            Return
        End If

        '[2]테이블 생성
        strSQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        ' The CREATE layout already contains both upgrade columns, so a freshly built table passes
        ' both FieldExist checks on a later run and needs no ALTER.
        strSQL &= vbLf & vbLf & " f0902_simsachasu VARCHAR(8) NOT NULL, "
        strSQL &= vbLf & " f0902_tymd VARCHAR(8) NOT NULL, "
        strSQL &= vbLf & " f0902_jupsuno VARCHAR(8) NOT NULL, "
        strSQL &= vbLf & " f0902_chilyun VARCHAR(3) NOT NULL, "
        strSQL &= vbLf & " f0902_gunsu INTEGER DEFAULT 0, "
        strSQL &= vbLf & " f0902_jokumak DOUBLE DEFAULT 0, "
        strSQL &= vbLf & " f0902_addkumak DOUBLE DEFAULT 0, "
        strSQL &= vbLf & " f0902_whankumak DOUBLE DEFAULT 0, "
        strSQL &= vbLf & " f0902_chungaddkumak DOUBLE DEFAULT 0, "
        strSQL &= vbLf & " f0902_bchungaddkumak DOUBLE DEFAULT 0, "
        strSQL &= vbLf & " f0902_chungguno VARCHAR(15) DEFAULT '', "
        strSQL &= vbLf & " f0902_bhbonminus DOUBLE NOT NULL, "
        strSQL &= vbLf & " f0902_whankumak2 DOUBLE DEFAULT 0, "
        strSQL &= vbLf & " PRIMARY KEY ( f0902_simsachasu, f0902_tymd, f0902_jupsuno, f0902_chilyun )) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(strSQL)
        End If

        DB_EXECUTE(myCon, strSQL, DbName)

    End Sub

    ''' <summary>
    ''' Follows the same create-or-upgrade pattern as F0902Create, with the same two upgrade
    ''' columns. Its key extends the four-part key shape with f0903_milyun.
    ''' </summary>
    Private Sub F0903Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strSQL As String = ""

        '[1]테이블 생성 체크
        If _dataTable Is Nothing Then Return
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length() = 0 Then
        Else
            '건보액뺄셈 필드 추가 체크
            If FieldExist(DbName, tbName, "f0903_bhbonminus") = False Then
                strSQL = " ALTER TABLE " & DbName & "." & tbName & " "
                strSQL &= vbLf & " ADD f0903_bhbonminus DOUBLE NOT NULL "
                DB_EXECUTE(myCon, strSQL, DbName)
            End If
            '환수금액2
            If FieldExist(DbName, tbName, "f0903_whankumak2") = False Then
                strSQL = " ALTER TABLE " & DbName & "." & tbName & " "
                strSQL &= vbLf & " ADD f0903_whankumak2 DOUBLE NOT NULL "
                DB_EXECUTE(myCon, strSQL, DbName)
            End If
            Return
        End If

        '[2]테이블 생성
        strSQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        strSQL &= vbLf & " f0903_simsachasu VARCHAR(8) NOT NULL, "
        strSQL &= vbLf & " f0903_tymd VARCHAR(8) NOT NULL, "
        strSQL &= vbLf & " f0903_jupsuno VARCHAR(8) NOT NULL, "
        strSQL &= vbLf & " f0903_chilyun VARCHAR(3) NOT NULL, "
        strSQL &= vbLf & " f0903_milyun VARCHAR(5) NOT NULL, "
        strSQL &= vbLf & " f0903_suname VARCHAR(50) DEFAULT '', "
        strSQL &= vbLf & " f0903_saupkiho VARCHAR(11) DEFAULT '', "
        strSQL &= vbLf & " f0903_jungno VARCHAR(20) DEFAULT '', "
        strSQL &= vbLf & " f0903_jongbl VARCHAR(1) DEFAULT '', "
        strSQL &= vbLf & " f0903_damdangjo VARCHAR(2) DEFAULT '', "
        strSQL &= vbLf & " f0903_addkumak DOUBLE DEFAULT 0, "
        strSQL &= vbLf & " f0903_whankumak DOUBLE DEFAULT 0, "
        strSQL &= vbLf & " f0903_chungaddkumak DOUBLE DEFAULT 0, "
        strSQL &= vbLf & " f0903_bchungaddkumak DOUBLE DEFAULT 0, "
        strSQL &= vbLf & " f0903_bigo TEXT, "
        strSQL &= vbLf & " f0903_gongsang VARCHAR(1) DEFAULT '', "
        strSQL &= vbLf & " f0903_bhbonminus DOUBLE NOT NULL, "
        strSQL &= vbLf & " f0903_whankumak2 DOUBLE DEFAULT 0, "
        ' Because f0903_milyun is part of the key, rows that agree on the first four key values
        ' can coexist when their milyun differs, e.g. '00001' and '00002'.
        strSQL &= vbLf & " PRIMARY KEY ( f0903_simsachasu, f0903_tymd, f0903_jupsuno, f0903_chilyun, f0903_milyun )) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(strSQL)
        End If

        DB_EXECUTE(myCon, strSQL, DbName)

    End Sub

    ''' <summary>
    ''' Creates the table with an eight-column key, or migrates an older table that lacks f0904_dup
    ''' by rebuilding its primary key in a single ALTER.
    ''' </summary>
    Private Sub F0904Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strSQL As String = ""

        '[1]테이블 생성 체크
        If _dataTable Is Nothing Then Return
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length() = 0 Then
        Else
            If FieldExist(DbName, tbName, "f0904_dup") = False Then
                ' Dropping the key, adding f0904_dup after f0904_julno and re-adding the key
                ' happen in one statement. Because the old seven key columns were already unique
                ' together, every existing row stays unique under the wider key whatever value
                ' f0904_dup receives.
                strSQL = " ALTER TABLE " & DbName & "." & tbName & " "
                strSQL &= " DROP PRIMARY KEY, "
                strSQL &= " ADD f0904_dup INTEGER NOT NULL AFTER f0904_julno, "
                strSQL &= " ADD PRIMARY KEY ( f0904_simsachasu, f0904_tymd, f0904_jupsuno, f0904_chilyun, f0904_milyun, f0904_gyobu, f0904_julno, f0904_dup ) "
                DB_EXECUTE(myCon, strSQL, DbName)
            End If
            Return
        End If

        '[2]테이블 생성
        strSQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        strSQL &= " f0904_simsachasu VARCHAR(8) NOT NULL, "
        strSQL &= " f0904_tymd VARCHAR(8) NOT NULL, "
        strSQL &= " f0904_jupsuno VARCHAR(8) NOT NULL, "
        strSQL &= " f0904_chilyun VARCHAR(3) NOT NULL, "
        strSQL &= " f0904_milyun VARCHAR(5) NOT NULL, "
        strSQL &= " f0904_gyobu VARCHAR(13) NOT NULL, "
        strSQL &= " f0904_julno VARCHAR(4) NOT NULL, "
        ' f0904_dup is the last key column, so rows that agree on all seven other key columns can
        ' still coexist, e.g. dup 1 and dup 2 under the same f0904_julno.
        strSQL &= " f0904_dup INTEGER NOT NULL, "
        strSQL &= " f0904_sayu VARCHAR(2) DEFAULT '', "
        strSQL &= " f0904_htoyak FLOAT DEFAULT 0, "
        strSQL &= " f0904_ilto FLOAT DEFAULT 0, "
        strSQL &= " f0904_chongto INTEGER DEFAULT 0, "
        strSQL &= " f0904_jokumak DOUBLE DEFAULT 0, "
        strSQL &= " f0904_ycode VARCHAR(9) DEFAULT '', "
        strSQL &= " f0904_phamkiho VARCHAR(8) DEFAULT '', "
        strSQL &= " f0904_phammyung VARCHAR(50) DEFAULT '', "
        strSQL &= " f0904_phamjupsuno VARCHAR(7) DEFAULT '', "
        strSQL &= " f0904_phamjupsuyear VARCHAR(4) DEFAULT '', "
        strSQL &= " f0904_phammilyun VARCHAR(5) DEFAULT '', "
        strSQL &= " f0904_bigo TEXT, "
        strSQL &= " f0904_sebusayu VARCHAR(2) DEFAULT '', "
        strSQL &= " PRIMARY KEY ( f0904_simsachasu, f0904_tymd, f0904_jupsuno, f0904_chilyun, f0904_milyun, f0904_gyobu, f0904_julno, f0904_dup )) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(strSQL)
        End If

        DB_EXECUTE(myCon, strSQL, DbName)

    End Sub

    ''' <summary>
    ''' Creates the table when absent and otherwise returns without altering it. Its key has the
    ''' same eight-column shape as F0904Create's table, ending with f0905_dup.
    ''' </summary>
    Private Sub F0905Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strSQL As String = ""

        '[1]테이블 생성 체크
        If _dataTable Is Nothing Then Return
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length() = 0 Then
        Else
            Return
        End If

        '[2]테이블 생성
        strSQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        strSQL &= " f0905_simsachasu VARCHAR(8) NOT NULL, "
        strSQL &= " f0905_tymd VARCHAR(8) NOT NULL, "
        strSQL &= " f0905_jupsuno VARCHAR(8) NOT NULL, "
        strSQL &= " f0905_chilyun VARCHAR(3) NOT NULL, "
        strSQL &= " f0905_milyun VARCHAR(5) NOT NULL, "
        strSQL &= " f0905_gyobu VARCHAR(13) NOT NULL, "
        strSQL &= " f0905_julno VARCHAR(4) NOT NULL, "
        strSQL &= " f0905_dup INTEGER NOT NULL, "
        strSQL &= " f0905_phamkiho VARCHAR(8) DEFAULT '', "
        strSQL &= " f0905_phammyung VARCHAR(50) DEFAULT '', "
        strSQL &= " f0905_phamjupsuno VARCHAR(7) DEFAULT '', "
        strSQL &= " f0905_phamjupsuyear VARCHAR(4) DEFAULT '', "
        strSQL &= " f0905_phammilyun VARCHAR(5) DEFAULT '', "
        ' f0905_sayu is declared VARCHAR(6), wider than the VARCHAR(2) f0904_sayu, so values are
        ' not interchangeable between the two tables without checking length.
        strSQL &= " f0905_sayu VARCHAR(6) DEFAULT '', "
        strSQL &= " f0905_htoyak DOUBLE DEFAULT 0, "
        strSQL &= " f0905_ilto DOUBLE DEFAULT 0, "
        strSQL &= " f0905_chongto INTEGER DEFAULT 0, "
        strSQL &= " f0905_kumak DOUBLE DEFAULT 0, "
        strSQL &= " f0905_ycode VARCHAR(9) DEFAULT '', "
        strSQL &= " f0905_bigo TEXT, "
        strSQL &= " PRIMARY KEY ( f0905_simsachasu, f0905_tymd, f0905_jupsuno, f0905_chilyun, f0905_milyun, f0905_gyobu, f0905_julno, f0905_dup )) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(strSQL)
        End If

        DB_EXECUTE(myCon, strSQL, DbName)
    End Sub

    ''' <summary>
    ''' Creates the table when absent; an existing table is returned from unchanged.
    ''' </summary>
    Private Sub F1101Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strSQL As String = ""

        '[1]테이블 생성 체크
        If _dataTable Is Nothing Then Return
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length() = 0 Then
        Else
            Return
        End If

        '[2]테이블 생성
        strSQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        strSQL &= " f1101_snum VARCHAR(4) NOT NULL, "
        strSQL &= " f1101_tnum VARCHAR(12) NOT NULL, "
        strSQL &= " f1101_version VARCHAR(3) NOT NULL, "
        strSQL &= " f1101_yoyangnum VARCHAR(8) NOT NULL, "
        strSQL &= " f1101_damdangtim VARCHAR(4) DEFAULT '', "
        strSQL &= " f1101_chamgo TEXT, "
        ' f1101_version is NOT NULL and part of the key, so the same snum, tnum and yoyangnum can
        ' be stored once per version value.
        strSQL &= " PRIMARY KEY ( f1101_snum, f1101_tnum, f1101_yoyangnum, f1101_version )) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(strSQL)
        End If

        DB_EXECUTE(myCon, strSQL, DbName)

    End Sub

    ''' <summary>
    ''' Creates the table when absent and otherwise returns without altering it.
    ''' </summary>
    Private Sub F1102Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strSQL As String = ""

        '[1]테이블 생성 체크
        If _dataTable Is Nothing Then Return
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length() = 0 Then
        Else
            Return
        End If

        '[2]테이블 생성
        strSQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        strSQL &= " f1102_tnum VARCHAR(12) NOT NULL, "
        strSQL &= " f1102_sinnum VARCHAR(12) NOT NULL, "
        strSQL &= " f1102_singubun VARCHAR(1) NOT NULL, "
        strSQL &= " f1102_julnum VARCHAR(3) NOT NULL, "
        strSQL &= " f1102_jojegubun VARCHAR(1) DEFAULT '', "
        strSQL &= " f1102_angubun VARCHAR(1) DEFAULT '', "
        strSQL &= " f1102_singocode VARCHAR(8) DEFAULT '', "
        strSQL &= " f1102_pumname VARCHAR(140) DEFAULT '', "
        strSQL &= " f1102_anneyuk TEXT, "
        strSQL &= " f1102_janeyuk TEXT, "
        strSQL &= " f1102_guib VARCHAR(7) DEFAULT '', "
        ' The key lists f1102_singubun before f1102_sinnum, the reverse of their column order. The
        ' set of columns decides uniqueness, while this order decides which leading-column lookups
        ' the key index can serve.
        strSQL &= " PRIMARY KEY ( f1102_tnum, f1102_singubun, f1102_sinnum, f1102_julnum )) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(strSQL)
        End If

        DB_EXECUTE(myCon, strSQL, DbName)

    End Sub

    ''' <summary>
    ''' Uses the same key columns, in the same order, as F1102Create's table and adds only
    ''' f1103_jagubun. An existing table is never altered.
    ''' </summary>
    Private Sub F1103Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strSQL As String = ""

        '[1]테이블 생성 체크
        If _dataTable Is Nothing Then Return
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length() = 0 Then
        Else
            Return
        End If

        '[2]테이블 생성
        strSQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        strSQL &= " f1103_tnum VARCHAR(12) NOT NULL, "
        strSQL &= " f1103_sinnum VARCHAR(12) NOT NULL, "
        strSQL &= " f1103_singubun VARCHAR(1) NOT NULL, "
        strSQL &= " f1103_julnum VARCHAR(3) NOT NULL, "
        strSQL &= " f1103_jagubun VARCHAR(3) DEFAULT '', "
        strSQL &= " PRIMARY KEY ( f1103_tnum, f1103_singubun, f1103_sinnum, f1103_julnum )) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(strSQL)
        End If

        DB_EXECUTE(myCon, strSQL, DbName)
    End Sub

    ''' <summary>
    ''' On an existing table, adds f1301_tongboja if it is missing. The CREATE layout already ends
    ''' with that column, so both paths leave the same set of columns.
    ''' </summary>
    Private Sub F1301Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strSQL As String = ""

        '[1]테이블 생성 체크
        If _dataTable Is Nothing Then Return
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length() = 0 Then
        Else
            If FieldExist(DbName, tbName, "f1301_tongboja") = False Then
                strSQL = " ALTER TABLE " & DbName & "." & tbName & " "
                ' Because the added column has DEFAULT '', rows already in the table read as empty
                ' strings rather than NULL.
                strSQL &= " ADD f1301_tongboja VARCHAR(35) DEFAULT '' "
                DB_EXECUTE(myCon, strSQL, DbName)
            End If
            Return
        End If

        '[2]테이블 생성
        strSQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        strSQL &= " f1301_jchasu VARCHAR(8) NOT NULL, "
        strSQL &= " f1301_tymd VARCHAR(8) NOT NULL, "
        strSQL &= " f1301_seosik VARCHAR(4) NOT NULL, "
        strSQL &= " f1301_jupsuno VARCHAR(8) NOT NULL, "
        strSQL &= " f1301_chilyun VARCHAR(3) NOT NULL, "
        strSQL &= " f1301_version VARCHAR(3) DEFAULT '', "
        strSQL &= " f1301_eymd VARCHAR(8) DEFAULT '', "
        strSQL &= " f1301_yoyangkiho VARCHAR(8) DEFAULT '', "
        strSQL &= " f1301_yoyangname VARCHAR(50) DEFAULT '', "
        strSQL &= " f1301_jiwoncode VARCHAR(2) DEFAULT '', "
        strSQL &= " f1301_simsachasu VARCHAR(8) DEFAULT '', "
        strSQL &= " f1301_chungguno VARCHAR(12) DEFAULT '', "
        strSQL &= " f1301_bojonggubun VARCHAR(1) DEFAULT '', "
        strSQL &= " f1301_docunumber VARCHAR(60) DEFAULT '', "
        strSQL &= " f1301_damdangbuseo VARCHAR(35) DEFAULT '', "
        strSQL &= " f1301_damdangja VARCHAR(35) DEFAULT '', "
        strSQL &= " f1301_damdangtel VARCHAR(20) DEFAULT '', "
        strSQL &= " f1301_chamgo TEXT, "
        strSQL &= " f1301_tongboja VARCHAR(35) DEFAULT '', "
        ' The five-column key places f1301_seosik third, between the two date-like columns and
        ' f1301_jupsuno, matching the NOT NULL columns declared above.
        strSQL &= " PRIMARY KEY ( f1301_jchasu, f1301_tymd, f1301_seosik, f1301_jupsuno, f1301_chilyun )) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(strSQL)
        End If

        DB_EXECUTE(myCon, strSQL, DbName)
    End Sub


    ''' <summary>
    ''' Creates the table with a six-column key, or adds five document and contact columns to an
    ''' older table that lacks them.
    ''' </summary>
    Private Sub F1302Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strSQL As String = ""

        '[1]테이블 생성 체크
        If _dataTable Is Nothing Then Return
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length() = 0 Then
        Else
            If FieldExist(DbName, tbName, "f1302_docno") = False Then
                ' Only f1302_docno is checked, and all five columns are added in one statement, so
                ' docno serves as the marker for the whole group.
                strSQL = " ALTER TABLE " & DbName & "." & tbName & " "
                strSQL &= " ADD f1302_docno VARCHAR(60) DEFAULT '', "
                strSQL &= " ADD f1302_docenddate VARCHAR(8) DEFAULT '', "
                strSQL &= " ADD f1302_damdangbuseo VARCHAR(35) DEFAULT '', "
                strSQL &= " ADD f1302_damdangja VARCHAR(35) DEFAULT '', "
                strSQL &= " ADD f1302_damdangtel VARCHAR(20) DEFAULT '' "
                DB_EXECUTE(myCon, strSQL, DbName)
            End If
            Return
        End If

        '[2]테이블 생성
        strSQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        strSQL &= " f1302_jchasu VARCHAR(8) NOT NULL, "
        strSQL &= " f1302_tymd VARCHAR(8) NOT NULL, "
        strSQL &= " f1302_seosik VARCHAR(4) NOT NULL, "
        strSQL &= " f1302_jupsuno VARCHAR(8) NOT NULL, "
        strSQL &= " f1302_chilyun VARCHAR(3) NOT NULL, "
        strSQL &= " f1302_yeonno VARCHAR(10) NOT NULL, "
        strSQL &= " f1302_kumak DOUBLE DEFAULT 0, "
        strSQL &= " f1302_reason TEXT, "
        strSQL &= " f1302_chamgo TEXT, "
        strSQL &= " f1302_docno VARCHAR(60) DEFAULT '', "
        strSQL &= " f1302_docenddate VARCHAR(8) DEFAULT '', "
        strSQL &= " f1302_damdangbuseo VARCHAR(35) DEFAULT '', "
        strSQL &= " f1302_damdangja VARCHAR(35) DEFAULT '', "
        strSQL &= " f1302_damdangtel VARCHAR(20) DEFAULT '', "
        ' f1302_yeonno is the sixth key part, letting several rows share the same five-part header
        ' when their yeonno differs, e.g. '1' and '2'.
        strSQL &= " PRIMARY KEY ( f1302_jchasu, f1302_tymd, f1302_seosik, f1302_jupsuno, f1302_chilyun, f1302_yeonno )) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(strSQL)
        End If

        DB_EXECUTE(myCon, strSQL, DbName)
    End Sub


    ''' <summary>
    ''' Creates the table, or upgrades an existing one in two independent column groups.
    ''' f1303_kumak1 marks the kumak1/kumak2 pair and f1303_jiwonchaek marks the four later amounts.
    ''' </summary>
    Private Sub F1303Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strSQL As String = ""

        '[1]테이블 생성 체크
        If _dataTable Is Nothing Then Return
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length() = 0 Then
        Else
            ' A table that already has the first group but not the second skips this ALTER and
            ' receives only the next one.
            If FieldExist(DbName, tbName, "f1303_kumak1") = False Then
                strSQL = " ALTER TABLE " & DbName & "." & tbName & " "
                strSQL &= " ADD f1303_kumak1 DOUBLE DEFAULT 0, "
                strSQL &= " ADD f1303_kumak2 DOUBLE DEFAULT 0 "
                DB_EXECUTE(myCon, strSQL, DbName)
            End If
            If FieldExist(DbName, tbName, "f1303_jiwonchaek") = False Then
                strSQL = " ALTER TABLE " & DbName & "." & tbName & " "
                strSQL &= " ADD f1303_jiwonchaek DOUBLE DEFAULT 0, "
                strSQL &= " ADD f1303_sangchaek DOUBLE DEFAULT 0, "
                strSQL &= " ADD f1303_jangchaek DOUBLE DEFAULT 0, "
                strSQL &= " ADD f1303_jkumak DOUBLE DEFAULT 0 "
                DB_EXECUTE(myCon, strSQL, DbName)
            End If
            Return
        End If

        '[2]테이블 생성
        strSQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        strSQL &= " f1303_jchasu VARCHAR(8) NOT NULL, "
        strSQL &= " f1303_tymd VARCHAR(8) NOT NULL, "
        strSQL &= " f1303_seosik VARCHAR(4) NOT NULL, "
        strSQL &= " f1303_jupsuno VARCHAR(8) NOT NULL, "
        strSQL &= " f1303_chilyun VARCHAR(3) NOT NULL, "
        strSQL &= " f1303_yeonno VARCHAR(10) NOT NULL, "
        strSQL &= " f1303_milyun VARCHAR(5) NOT NULL, "
        strSQL &= " f1303_suname VARCHAR(50) DEFAULT '', "
        strSQL &= " f1303_kumak DOUBLE DEFAULT 0, "
        strSQL &= " f1303_chamgo TEXT, "
        strSQL &= " f1303_kumak1 DOUBLE DEFAULT 0, "
        strSQL &= " f1303_kumak2 DOUBLE DEFAULT 0, "
        strSQL &= " f1303_jiwonchaek DOUBLE DEFAULT 0, "
        strSQL &= " f1303_sangchaek DOUBLE DEFAULT 0, "
        strSQL &= " f1303_jangchaek DOUBLE DEFAULT 0, "
        strSQL &= " f1303_jkumak DOUBLE DEFAULT 0, "
        ' The seven-column key is F1302Create's six-part key plus f1303_milyun, so each yeonno row
        ' can hold one row per milyun value.
        strSQL &= " PRIMARY KEY ( f1303_jchasu, f1303_tymd, f1303_seosik, f1303_jupsuno, f1303_chilyun, f1303_yeonno, f1303_milyun )) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(strSQL)
        End If

        DB_EXECUTE(myCon, strSQL, DbName)
    End Sub

    ''' <summary>
    ''' Returns the trimmed su_kwamok of a setup row with su_no '001' whose su_value equals the
    ''' given number, excluding su_kwamok '00'. If several rows match, the ascending sort picks the
    ''' smallest, e.g. '02' and '05' yield '02'. No match yields an empty string, which H0601Conv
    ''' treats as a skip.
    ''' </summary>
    Private Function saupFind(myCon As MySqlConnection, Yoyangkiho As String) As String
        Dim rtn As String = ""
        Dim strSQL As String

        ' EscapeString escapes quote and backslash characters so the value stays inside its quoted
        ' literal.
        strSQL = " SELECT su_kwamok FROM setup 
                WHERE su_kwamok <> '00' 
                AND su_no = '001' 
                AND su_value = '" & MySqlHelper.EscapeString(Yoyangkiho) & "' 
                ORDER BY su_kwamok ASC "

        ' The query runs against the database named by WSREC.DBDir, not against the DbName passed
        ' to the table routines.
        Dim dt1 As DataTable = DB_SELECT(myCon, strSQL, WSREC.DBDir)

        If dt1.Rows.Count < 1 Then
            rtn = ""
        Else
            ' Concatenating with an empty string turns a database null into "" before Trim, so a
            ' null su_kwamok also produces an empty result.
            rtn = Trim(dt1.Rows(0)("su_kwamok") & "")
        End If

        dt1.Dispose()
        dt1 = Nothing

        Return rtn
    End Function


    ''' <summary>
    ''' Fills h0601_saup for rows where it is still empty. For each distinct h0601_yoyangnum among
    ''' those rows, saupFind supplies a code and one UPDATE writes it. Example: pending numbers A
    ''' and B, where saupFind returns '03' for A and '' for B; only A's rows change, and B's rows
    ''' keep ''.
    ''' </summary>
    Private Sub H0601Conv(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)


        Dim dt As DataTable
        Dim strSQL As String

        strSQL = " SELECT DISTINCT h0601_yoyangnum FROM " & DbName & "." & tbName & "
                WHERE h0601_saup = '' "
        dt = DB_SELECT(myCon, strSQL, DbName)

        ' With no pending rows there is nothing to convert, so the table is released and the
        ' method ends early.
        If dt.Rows.Count < 1 Then
            dt.Dispose()
            dt = Nothing
            Return
        End If

        Dim yoyangkiho As String
        Dim saupkiho As String

        For Each Row As DataRow In dt.Rows

            yoyangkiho = Trim(Row("h0601_yoyangnum") & "")

            saupkiho = saupFind(myCon, yoyangkiho)

            ' An empty lookup result is skipped rather than written, so those rows stay empty and
            ' are selected again if this query runs later.
            If Trim(saupkiho) = "" Then
                Continue For
            End If

            ' The UPDATE names table h0601 directly and matches on h0601_yoyangnum alone, so every
            ' row with that number receives the code.
            strSQL = " UPDATE h0601 SET 
                        h0601_saup = '" & MySqlHelper.EscapeString(saupkiho) & "' 
                        WHERE h0601_yoyangnum = '" & MySqlHelper.EscapeString(yoyangkiho) & "' "

            DB_EXECUTE(myCon, strSQL, DbName)
        Next

        dt.Dispose()
        dt = Nothing

    End Sub


    ''' <summary>
    ''' Creates the table with h0601_saup leading its four-column key, or upgrades an older table
    ''' that lacks that column.
    ''' </summary>
    Private Sub H0601Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strSQL As String = ""

        '[1]테이블 생성 체크
        If _dataTable Is Nothing Then Return
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length() = 0 Then
        Else
            If FieldExist(DbName, tbName, "h0601_saup") = False Then
                ' In one ALTER, the key is dropped, h0601_saup is added as the first column, and
                ' the key is rebuilt with it in front. H0601Conv must run afterwards because it
                ' selects the rows whose new column is still empty. It runs only in this branch,
                ' when the column is first added.
                strSQL = " ALTER TABLE " & DbName & "." & tbName & " "
                strSQL &= " DROP PRIMARY KEY, "
                strSQL &= " ADD h0601_saup VARCHAR(2) NOT NULL FIRST, "
                strSQL &= " ADD PRIMARY KEY ( h0601_saup, h0601_sinnum, h0601_snum, h0601_yoyangnum ) "
                DB_EXECUTE(myCon, strSQL, DbName)
                H0601Conv(myCon, DbName, tbName)
            End If
            Return
        End If

        '[2]테이블 생성
        strSQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        strSQL &= " h0601_saup VARCHAR(2) NOT NULL, "
        strSQL &= " h0601_sinnum VARCHAR(12) NOT NULL, "
        strSQL &= " h0601_snum VARCHAR(4) NOT NULL, "
        strSQL &= " h0601_yoyangnum VARCHAR(8) NOT NULL, "
        strSQL &= " h0601_damdangname VARCHAR(20) DEFAULT '', "
        strSQL &= " h0601_chonggunsu VARCHAR(4) DEFAULT '', "
        strSQL &= " h0601_chamgo TEXT, "
        strSQL &= " PRIMARY KEY ( h0601_saup, h0601_sinnum, h0601_snum, h0601_yoyangnum )) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(strSQL)
        End If

        DB_EXECUTE(myCon, strSQL, DbName)

    End Sub


    ''' <summary>
    ''' On an existing table, h0602_code is redefined as VARCHAR(20) NOT NULL whenever
    ''' FieldTypeExist reports a different type. A new table gets the column as VARCHAR(20) with
    ''' DEFAULT ''.
    ''' </summary>
    Private Sub H0602Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strSQL As String = ""

        '[1]테이블 생성 체크
        If _dataTable Is Nothing Then Return
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length() = 0 Then
        Else
            If FieldTypeExist(DbName, tbName, "h0602_code", "VARCHAR(20)") = False Then
                ' MODIFY replaces the whole column definition, so NOT NULL here is what the column
                ' ends up with, and no earlier default is carried over.
                strSQL = " ALTER TABLE " & tbName & " "
                strSQL &= " MODIFY h0602_code VARCHAR(20) NOT NULL "
                DB_EXECUTE(myCon, strSQL, DbName)
            End If
            Return
        End If

        '[2]테이블 생성
        strSQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        strSQL &= " h0602_sinnum VARCHAR(12) NOT NULL, "
        strSQL &= " h0602_singubun VARCHAR(1) NOT NULL, "
        strSQL &= " h0602_julnum VARCHAR(3) NOT NULL, "
        strSQL &= " h0602_code  VARCHAR(20) DEFAULT '', "
        strSQL &= " h0602_pumcode VARCHAR(9) DEFAULT '', "
        strSQL &= " h0602_myung VARCHAR(140) DEFAULT '', "
        strSQL &= " h0602_size VARCHAR(140) DEFAULT '', "
        strSQL &= " h0602_danwi VARCHAR(70) DEFAULT '', "
        strSQL &= " h0602_saupnum VARCHAR(17) DEFAULT '', "
        strSQL &= " h0602_sangho VARCHAR(35) DEFAULT '', "
        strSQL &= " h0602_sungubun VARCHAR(1) DEFAULT '', "
        strSQL &= " h0602_ibymd VARCHAR(8) DEFAULT '', "
        ' The three DOUBLE columns have neither a DEFAULT nor NOT NULL, so an insert that omits
        ' them stores NULL, unlike the amount columns elsewhere here that default to 0.
        strSQL &= " h0602_ibsu DOUBLE, "
        strSQL &= " h0602_ibdanga DOUBLE, "
        strSQL &= " h0602_gdanga DOUBLE, "
        ' The three-column key makes f1102-style identifiers (sinnum, singubun, julnum) unique per
        ' row, in column order this time.
        strSQL &= " PRIMARY KEY ( h0602_sinnum, h0602_singubun, h0602_julnum )) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(strSQL)
        End If

        DB_EXECUTE(myCon, strSQL, DbName)

    End Sub


#End Region

End Class
