' Creates or upgrades a set of MySQL tables, with one private routine per table; each routine
' takes an open connection, a database name and a table name. Each routine first looks the
' database/table pair up in the shared _dataTable. With no match, it composes a CREATE TABLE IF
' NOT EXISTS statement and runs it through DB_EXECUTE. With a match, it either returns at once or
' runs ALTER TABLE steps, each guarded by FieldExist, FieldTypeExist or IndexExist, so a repeated
' run does not reapply a step whose guard already passes. When WSREC.DBEtc is "4", each CREATE
' statement is also passed to _dbEngineService.AppendEngineQuery before it runs; no ALTER
' statement is passed there. Because each routine returns when _dataTable is Nothing, _dataTable
' must be loaded before any of them is called.
Imports MySql.Data.MySqlClient
Imports pelnodexVarSetup
Imports ConvenientLib
Imports System.Data.Odbc
Imports System.Data.SqlClient
Imports System.Windows.Forms

Partial Public Class clsConnection

#Region "EQVALUE"
    ''' <summary>
    ''' Sets up the equipment value table. A match in _dataTable counts as "table exists", which
    ''' leads only to the two upgrade checks below. No match leads to the full CREATE, which already
    ''' lists every column the upgrade adds.
    ''' </summary>
    Private Sub EqValueCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim SQLNEW As String = ""

        If _dataTable Is Nothing Then Exit Sub
        ' The filter matches the database and table-name columns of _dataTable. For example,
        ' DbName "lab" and tbName "eqvalue" produce the filter 데이터베이스 = 'lab' AND 테이블명 =
        ' 'eqvalue'.
        Dim dR() As DataRow = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))
        ' An empty match array means the table is treated as absent, so control falls through past
        ' the If to the CREATE statement.
        If dR.Length = 0 Then
        Else
            ' Only ev_check is tested, yet all five columns are added together in one ALTER. So a
            ' table that already has ev_check is left alone here even if the other four are
            ' absent.
            If Not FieldExist(DbName, tbName, "ev_check") Then
                SQLNEW = " ALTER TABLE " & DbName & "." & tbName & " "
                SQLNEW = SQLNEW & " ADD ev_check VARCHAR(1) DEFAULT '0', "
                SQLNEW = SQLNEW & " ADD ev_fcheck VARCHAR(1) DEFAULT '0', "
                SQLNEW = SQLNEW & " ADD ev_formula VARCHAR(255) DEFAULT '', "
                SQLNEW = SQLNEW & " ADD ev_etc4 VARCHAR(255) DEFAULT '', "
                SQLNEW = SQLNEW & " ADD ev_etc5 VARCHAR(255) DEFAULT '' "

                DB_EXECUTE(myCon, SQLNEW, DbName)
            End If
            ' This ALTER names the table without the database prefix, unlike the ADD statement
            ' above. It therefore relies only on the DbName argument given to DB_EXECUTE to reach
            ' the right schema.
            If Not FieldTypeExist(DbName, tbName, "ev_code", "VARCHAR(20)") Then
                SQLNEW = " ALTER TABLE " & tbName & " "
                SQLNEW = SQLNEW & " MODIFY ev_code VARCHAR(20) NOT NULL "
                DB_EXECUTE(myCon, SQLNEW, DbName)
            End If
            ' Returning here keeps an existing table from ever reaching the CREATE below, even
            ' though that CREATE would be a no-op under IF NOT EXISTS.
            Exit Sub
        End If
        '결과값정의
        SQLNEW = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        SQLNEW = SQLNEW & " ev_equipno INTEGER NOT NULL, "      '고유번호
        SQLNEW = SQLNEW & " ev_link INTEGER NOT NULL, "         '연결번호
        SQLNEW = SQLNEW & " ev_code VARCHAR(20) DEFAULT '', "   '코드
        SQLNEW = SQLNEW & " ev_subcode VARCHAR(8) DEFAULT '', " '부코드
        SQLNEW = SQLNEW & " ev_dup INTEGER DEFAULT 0, "         '중복건
        SQLNEW = SQLNEW & " ev_submyung VARCHAR(80) DEFAULT '', " '항목명
        SQLNEW = SQLNEW & " ev_format VARCHAR(1) DEFAULT '0', "  '결과형태
        SQLNEW = SQLNEW & " ev_digit INTEGER DEFAULT 0, "       '소수자리
        SQLNEW = SQLNEW & " ev_sampletype VARCHAR(8) DEFAULT '', "    '타입
        SQLNEW = SQLNEW & " ev_limitvalue VARCHAR(20) DEFAULT '', "   '이상한계
        SQLNEW = SQLNEW & " ev_posvalue VARCHAR(20) DEFAULT '', "   '이상(+)
        SQLNEW = SQLNEW & " ev_negvalue VARCHAR(20) DEFAULT '', "   '이상(-)
        SQLNEW = SQLNEW & " ev_etc1 VARCHAR(255) DEFAULT '', "
        SQLNEW = SQLNEW & " ev_etc2 VARCHAR(255) DEFAULT '', "
        SQLNEW = SQLNEW & " ev_etc3 VARCHAR(255) DEFAULT '', "
        SQLNEW = SQLNEW & " ev_check VARCHAR(1) DEFAULT '0', "
        SQLNEW = SQLNEW & " ev_fcheck VARCHAR(1) DEFAULT '0', "
        SQLNEW = SQLNEW & " ev_formula VARCHAR(255) DEFAULT '', "
        SQLNEW = SQLNEW & " ev_etc4 VARCHAR(255) DEFAULT '', "
        SQLNEW = SQLNEW & " ev_etc5 VARCHAR(255) DEFAULT '', "
        ' The key allows one row per (ev_equipno, ev_link) pair; ev_dup is not part of it, so two
        ' rows that differ only in ev_dup collide.
        SQLNEW = SQLNEW & " PRIMARY KEY ( ev_equipno, ev_link ))  "
        ' The exact CREATE text is handed over before execution, so the engine service sees the
        ' same statement that DB_EXECUTE runs.
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(SQLNEW)
        End If
        DB_EXECUTE(myCon, SQLNEW, DbName)

    End Sub
#End Region

#Region "EQRETURN"
    ''' <summary>
    ''' Sets up the return-layout table and has no upgrade path: if _dataTable already lists the
    ''' table, nothing is run. The integer columns come in groups of three, col/pos/len, for each of
    ''' the m, n, r and u prefixes, and all default to 0.
    ''' </summary>
    Private Sub EqReturnCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim SQLNEW As String = ""

        If _dataTable Is Nothing Then Exit Sub
        Dim dR() As DataRow = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))
        If dR.Length = 0 Then
        Else
            Exit Sub
        End If
        SQLNEW = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        SQLNEW = SQLNEW & " er_equipno INTEGER NOT NULL, "      '고유번호
        SQLNEW = SQLNEW & " er_line INTEGER NOT NULL, "         '라인
        SQLNEW = SQLNEW & " er_ilyun INTEGER NOT NULL, "
        SQLNEW = SQLNEW & " er_gubun VARCHAR(1) DEFAULT '', "   '구분
        SQLNEW = SQLNEW & " er_mcol INTEGER DEFAULT 0, "
        SQLNEW = SQLNEW & " er_mpos INTEGER DEFAULT 0, "
        SQLNEW = SQLNEW & " er_mlen INTEGER DEFAULT 0, "
        SQLNEW = SQLNEW & " er_ncol INTEGER DEFAULT 0, "
        SQLNEW = SQLNEW & " er_npos INTEGER DEFAULT 0, "
        SQLNEW = SQLNEW & " er_nlen INTEGER DEFAULT 0, "
        SQLNEW = SQLNEW & " er_rcol INTEGER DEFAULT 0, "
        SQLNEW = SQLNEW & " er_rpos INTEGER DEFAULT 0, "
        SQLNEW = SQLNEW & " er_rlen INTEGER DEFAULT 0, "
        SQLNEW = SQLNEW & " er_ucol INTEGER DEFAULT 0, "
        SQLNEW = SQLNEW & " er_upos INTEGER DEFAULT 0, "
        SQLNEW = SQLNEW & " er_ulen INTEGER DEFAULT 0, "
        SQLNEW = SQLNEW & " er_etc1 VARCHAR(80) DEFAULT '', "
        SQLNEW = SQLNEW & " er_etc2 VARCHAR(80) DEFAULT '', "
        ' Rows are unique per equipment, line and er_ilyun, so several rows can share one line if
        ' their er_ilyun values differ.
        SQLNEW = SQLNEW & " PRIMARY KEY ( er_equipno, er_line, er_ilyun ))  "
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(SQLNEW)
        End If
        DB_EXECUTE(myCon, SQLNEW, DbName)

    End Sub
#End Region

#Region "EQINTERFACE"
    ''' <summary>
    ''' Sets up the interface table with no upgrade path. The two TEXT columns carry no DEFAULT
    ''' clause, unlike the VARCHAR columns, so an insert that omits them leaves them NULL.
    ''' </summary>
    Private Sub EqIntfCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim SQLNEW As String = ""

        If _dataTable Is Nothing Then Exit Sub
        Dim dR() As DataRow = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))
        If dR.Length = 0 Then
        Else
            Exit Sub
        End If
        SQLNEW = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        SQLNEW = SQLNEW & " eif_equipno INTEGER NOT NULL, "      '고유번호
        SQLNEW = SQLNEW & " eif_intfcode VARCHAR(2) NOT NULL, " '인터페이스코드
        SQLNEW = SQLNEW & " eif_ilyun INTEGER NOT NULL, "
        SQLNEW = SQLNEW & " eif_gubun VARCHAR(2) DEFAULT '', "  '01 통신 02 테이블
        SQLNEW = SQLNEW & " eif_indata TEXT, "  '01 장비
        SQLNEW = SQLNEW & " eif_outdata TEXT, "  '02 LIS
        SQLNEW = SQLNEW & " eif_checksum VARCHAR(1) DEFAULT '0', "  '체크섬 검사
        SQLNEW = SQLNEW & " eif_etc1 VARCHAR(100) DEFAULT '', "
        SQLNEW = SQLNEW & " eif_etc2 VARCHAR(100) DEFAULT '', "
        ' eif_intfcode is a two-character part of the key, so one equipment can hold several
        ' interface codes, each with its own eif_ilyun sequence.
        SQLNEW = SQLNEW & " PRIMARY KEY ( eif_equipno, eif_intfcode, eif_ilyun ))  "
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(SQLNEW)
        End If
        DB_EXECUTE(myCon, SQLNEW, DbName)

    End Sub
#End Region

#Region "EQFORMULA"
    ''' <summary>
    ''' Sets up the formula link table with no upgrade path.
    ''' </summary>
    Private Sub EqFormulaCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim SQLNEW As String = ""

        If _dataTable Is Nothing Then Exit Sub
        Dim dR() As DataRow = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))
        If dR.Length = 0 Then
        Else
            Exit Sub
        End If
        SQLNEW = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        SQLNEW = SQLNEW & " ef_equipno INTEGER NOT NULL, "      '고유번호
        SQLNEW = SQLNEW & " ef_link INTEGER NOT NULL, "         '연결번호
        SQLNEW = SQLNEW & " ef_index VARCHAR(1) NOT NULL, "         '구분
        SQLNEW = SQLNEW & " ef_sublink INTEGER NOT NULL, "         '연결번호
        SQLNEW = SQLNEW & " ef_linkname VARCHAR(100) DEFAULT '', "
        SQLNEW = SQLNEW & " ef_sublinkname VARCHAR(100) DEFAULT '', "
        SQLNEW = SQLNEW & " ef_etc1 VARCHAR(255) DEFAULT '', "
        SQLNEW = SQLNEW & " ef_etc2 VARCHAR(255) DEFAULT '', "
        SQLNEW = SQLNEW & " ef_etc3 VARCHAR(255) DEFAULT '', "
        ' ef_index is NOT NULL but left out of the key, so two rows with the same equipment, link
        ' and sublink but a different ef_index violate the primary key.
        SQLNEW = SQLNEW & " PRIMARY KEY ( ef_equipno, ef_link, ef_sublink ))  "
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(SQLNEW)
        End If
        DB_EXECUTE(myCon, SQLNEW, DbName)

    End Sub
#End Region

#Region "YSICOLOR"
    ''' <summary>
    ''' Sets up the color table; its only upgrade widens yc_code to VARCHAR(20).
    ''' </summary>
    Private Sub YsColorCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim SQLNEW As String = ""

        If _dataTable Is Nothing Then Exit Sub
        Dim dR() As DataRow = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))
        If dR.Length = 0 Then
        Else
            ' MODIFY restates the column as NOT NULL, matching the CREATE below where yc_code is
            ' part of the primary key.
            If Not FieldTypeExist(DbName, tbName, "yc_code", "VARCHAR(20)") Then
                SQLNEW = " ALTER TABLE " & tbName & " "
                SQLNEW = SQLNEW & " MODIFY yc_code VARCHAR(20) NOT NULL "
                DB_EXECUTE(myCon, SQLNEW, DbName)
            End If
            Exit Sub
        End If
        SQLNEW = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        SQLNEW = SQLNEW & " yc_jinchal VARCHAR(2) NOT NULL, " '진찰과
        SQLNEW = SQLNEW & " yc_code VARCHAR(20) NOT NULL, " '코드
        SQLNEW = SQLNEW & " yc_color VARCHAR(20) DEFAULT '', " 'RGB
        ' Each yc_jinchal value can map a given yc_code to at most one color string.
        SQLNEW = SQLNEW & " PRIMARY KEY ( yc_jinchal, yc_code ))  "
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(SQLNEW)
        End If
        DB_EXECUTE(myCon, SQLNEW, DbName)

    End Sub
#End Region

#Region "INRO"
    ''' <summary>
    ''' Sets up the visit table with no upgrade path.
    ''' </summary>
    Private Sub InRollCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SQLNEW As String = ""
        If _dataTable Is Nothing Then Exit Sub
        Dim dR() As DataRow = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))
        If dR.Length = 0 Then
        Else
            Exit Sub
        End If

        SQLNEW = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        SQLNEW = SQLNEW & " ir_ymd VARCHAR(8) NOT NULL, "
        SQLNEW = SQLNEW & " ir_ilyun INTEGER NOT NULL, "
        SQLNEW = SQLNEW & " ir_dup INTEGER NOT NULL, "
        SQLNEW = SQLNEW & " ir_saup VARCHAR(2) DEFAULT '', " '사업장
        SQLNEW = SQLNEW & " ir_weibgu VARCHAR(1) DEFAULT '', " '1(외래) 2(입원)
        SQLNEW = SQLNEW & " ir_chart VARCHAR(8) DEFAULT '', " '차트번호
        SQLNEW = SQLNEW & " ir_yuhyung VARCHAR(2) DEFAULT '', " '내원경로:내원구분
        SQLNEW = SQLNEW & " ir_jinchal VARCHAR(2) DEFAULT '', " '진찰과
        ' A row is identified by ir_ymd, ir_ilyun and ir_dup together.
        SQLNEW = SQLNEW & " PRIMARY KEY ( ir_ymd, ir_ilyun, ir_dup ), "
        ' irindex orders its columns starting with ir_saup, so as a B-tree prefix it serves
        ' lookups that filter on ir_saup first. A lookup by ir_chart alone cannot use it as a
        ' leading prefix.
        SQLNEW = SQLNEW & " INDEX irindex (ir_saup, ir_weibgu, ir_chart, ir_yuhyung, ir_jinchal ))  "
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(SQLNEW)
        End If
        DB_EXECUTE(myCon, SQLNEW, DbName)
    End Sub
#End Region

#Region "ODR"
    ''' <summary>
    ''' Sets up the order table. On an existing table it runs a chain of upgrades whose order
    ''' matters, because later steps depend on indexes and columns that earlier steps create.
    ''' </summary>
    Private Sub OdrCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim SQLNEW As String = ""

        If _dataTable Is Nothing Then Exit Sub
        Dim dR() As DataRow = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))
        If dR.Length = 0 Then
        Else
            ' The ALTER drops the old primary key and adds or_auto as the first column, marked
            ' AUTO_INCREMENT. It then makes or_auto the new primary key in the same statement,
            ' since MySQL requires an AUTO_INCREMENT column to be indexed. Existing rows are
            ' numbered as the column is added.
            If Not FieldExist(DbName, tbName, "or_dc") Then
                SQLNEW = " ALTER TABLE " & DbName & "." & tbName & " "
                SQLNEW = SQLNEW & " DROP PRIMARY KEY, "
                SQLNEW = SQLNEW & " ADD or_auto BIGINT NOT NULL AUTO_INCREMENT FIRST, "
                SQLNEW = SQLNEW & " ADD or_dc VARCHAR(1) NOT NULL DEFAULT '0', "
                SQLNEW = SQLNEW & " ADD or_indate VARCHAR(20) DEFAULT '', "
                SQLNEW = SQLNEW & " ADD or_update VARCHAR(20) DEFAULT '', "
                SQLNEW = SQLNEW & " ADD or_dcdate VARCHAR(20) DEFAULT '', "
                SQLNEW = SQLNEW & " ADD or_upuser VARCHAR(20) DEFAULT '', "
                SQLNEW = SQLNEW & " ADD or_dcuser VARCHAR(20) DEFAULT '', "
                SQLNEW = SQLNEW & " ADD or_insign MEDIUMBLOB, "
                SQLNEW = SQLNEW & " ADD or_upsign MEDIUMBLOB, "
                SQLNEW = SQLNEW & " ADD or_dcsign MEDIUMBLOB, "
                SQLNEW = SQLNEW & " ADD or_incert TEXT, "
                SQLNEW = SQLNEW & " ADD or_upcert TEXT, "
                SQLNEW = SQLNEW & " ADD or_dccert TEXT, "
                SQLNEW = SQLNEW & " ADD or_etc1 VARCHAR(255) DEFAULT '', "
                SQLNEW = SQLNEW & " ADD or_etc2 VARCHAR(255) DEFAULT '', "
                SQLNEW = SQLNEW & " ADD or_etc3 VARCHAR(255) DEFAULT '', "
                SQLNEW = SQLNEW & " ADD or_etc4 VARCHAR(255) DEFAULT '', "
                SQLNEW = SQLNEW & " ADD or_etc5 VARCHAR(255) DEFAULT '', "
                SQLNEW = SQLNEW & " ADD PRIMARY KEY ( or_auto ), "
                ' This is the index the or_eymd step below drops, so that step needs it to exist
                ' first.
                SQLNEW = SQLNEW & " ADD INDEX emrodrindex ( or_saup, or_chart, or_ibymd, or_ymd, or_gubun, or_dup, or_dc ) "

                DB_EXECUTE(myCon, SQLNEW, DbName)
            End If

            ' This step must follow the or_dc step: DROP INDEX emrodrindex fails if the index is
            ' absent. It rebuilds the index without or_ibymd and or_dc, placing or_eymd after
            ' or_ymd. The new column gets a fixed default, so existing rows are filled with that
            ' value.
            If Not FieldExist(DbName, tbName, "or_eymd") Then
                SQLNEW = " ALTER TABLE " & DbName & "." & tbName & " "
                SQLNEW = SQLNEW & " DROP INDEX emrodrindex, "
                SQLNEW = SQLNEW & " ADD or_eymd VARCHAR(8) DEFAULT '99991231' AFTER or_ymd, "
                SQLNEW = SQLNEW & " ADD INDEX emrodrindex ( or_saup, or_chart, or_ymd, or_eymd, or_gubun, or_dup ) "
                DB_EXECUTE(myCon, SQLNEW, DbName)
            End If

            ' Like the other MODIFY steps, this ALTER uses the bare table name and depends on the
            ' DbName passed to DB_EXECUTE.
            If Not FieldTypeExist(DbName, tbName, "or_code", "VARCHAR(20)") Then
                SQLNEW = " ALTER TABLE " & tbName & " "
                SQLNEW = SQLNEW & " MODIFY or_code VARCHAR(20) NOT NULL "
                DB_EXECUTE(myCon, SQLNEW, DbName)
            End If

            ' Only or_myung is tested, but both or_myung and or_chamgo are converted to TEXT NOT
            ' NULL in one statement.
            If Not FieldTypeExist(DbName, tbName, "or_myung", "TEXT") Then
                SQLNEW = " ALTER TABLE " & tbName & " "
                SQLNEW = SQLNEW & " MODIFY or_myung TEXT NOT NULL, "
                SQLNEW = SQLNEW & " MODIFY or_chamgo TEXT NOT NULL "
                DB_EXECUTE(myCon, SQLNEW, DbName)
            End If


            ' Only odrindex01 is checked, yet odrindex01 and odrindex02 are created together. The
            ' two differ only in whether or_eymd or or_ymd comes first after or_chart and or_dc.
            If Not IndexExist(DbName, tbName, "odrindex01") Then
                SQLNEW = $" ALTER TABLE {tbName} 
                                     ADD INDEX odrindex01(or_chart, or_dc, or_eymd, or_ymd, or_saup),
                                     ADD INDEX odrindex02(or_chart, or_dc, or_ymd, or_eymd, or_saup)"
                DB_EXECUTE(myCon, SQLNEW, DbName)
            End If
            ' The three columns are NOT NULL with no DEFAULT. When MySQL adds such a column it
            ' fills existing rows with the type's implicit default, an empty string for VARCHAR.
            ' The AFTER clauses chain them in the order or_chamgo, or_onedose, or_interval,
            ' or_maxhaesu.
            If Not FieldExist(DbName, tbName, "or_onedose") Then
                SQLNEW = $"
ALTER TABLE {tbName} 
ADD COLUMN or_onedose VARCHAR(50) NOT NULL AFTER or_chamgo,
ADD COLUMN or_interval VARCHAR(50) NOT NULL AFTER or_onedose,
ADD COLUMN or_maxhaesu VARCHAR(50) NOT NULL AFTER or_interval "
                DB_EXECUTE(myCon, SQLNEW, DbName)
            End If
            ' Right after the add above, or_maxhaesu is already VARCHAR(50), so this step acts
            ' only when the column exists with some other type that FieldTypeExist does not match.
            If Not FieldTypeExist(DbName, tbName, "or_maxhaesu", "VARCHAR(50)") Then
                SQLNEW = $"
ALTER TABLE {tbName}
MODIFY COLUMN or_maxhaesu VARCHAR(50) NOT NULL"
                DB_EXECUTE(myCon, SQLNEW, DbName)
            End If
            ' Leaving here skips the CREATE for any table that _dataTable already lists, whether
            ' or not an upgrade ran.
            Exit Sub
        End If
        '처방기본
        SQLNEW = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        ' or_auto is the surrogate key. The fresh table already contains or_dc, or_eymd and the
        ' three dose columns, so those FieldExist checks find them on later runs.
        SQLNEW = SQLNEW & " or_auto BIGINT NOT NULL AUTO_INCREMENT, "
        SQLNEW = SQLNEW & " or_saup VARCHAR(2) NOT NULL, "
        SQLNEW = SQLNEW & " or_chart VARCHAR(8) NOT NULL, "
        SQLNEW = SQLNEW & " or_ibymd VARCHAR(8) NOT NULL, "
        SQLNEW = SQLNEW & " or_ymd VARCHAR(8) NOT NULL, "
        SQLNEW = SQLNEW & " or_eymd VARCHAR(8) NOT NULL, "
        SQLNEW = SQLNEW & " or_gubun VARCHAR(1) NOT NULL, "
        SQLNEW = SQLNEW & " or_dup INTEGER NOT NULL, "
        SQLNEW = SQLNEW & " or_code VARCHAR(20) DEFAULT '', "
        SQLNEW = SQLNEW & " or_myung TEXT NOT NULL, "
        SQLNEW = SQLNEW & " or_ilto DOUBLE DEFAULT 0, "
        SQLNEW = SQLNEW & " or_haesu INTEGER DEFAULT 0, "
        SQLNEW = SQLNEW & " or_chongto INTEGER DEFAULT 0, "
        SQLNEW = SQLNEW & " or_yongbup VARCHAR(100) DEFAULT '', "
        SQLNEW = SQLNEW & " or_chamgo TEXT NOT NULL, 
or_onedose VARCHAR(50) NOT NULL,
or_interval VARCHAR(50) NOT NULL,
or_maxhaesu VARCHAR(50) NOT NULL, "
        SQLNEW = SQLNEW & " or_hcode VARCHAR(2) DEFAULT '', "
        SQLNEW = SQLNEW & " or_mcode VARCHAR(2) DEFAULT '', "
        SQLNEW = SQLNEW & " or_username VARCHAR(20) DEFAULT '', "
        SQLNEW = SQLNEW & " or_dc VARCHAR(1) NOT NULL DEFAULT '0', "
        SQLNEW = SQLNEW & " or_indate VARCHAR(20) DEFAULT '', "
        SQLNEW = SQLNEW & " or_update VARCHAR(20) DEFAULT '', "
        SQLNEW = SQLNEW & " or_dcdate VARCHAR(20) DEFAULT '', "
        SQLNEW = SQLNEW & " or_upuser VARCHAR(20) DEFAULT '', "
        SQLNEW = SQLNEW & " or_dcuser VARCHAR(20) DEFAULT '', "
        SQLNEW = SQLNEW & " or_insign MEDIUMBLOB, "
        SQLNEW = SQLNEW & " or_upsign MEDIUMBLOB, "
        SQLNEW = SQLNEW & " or_dcsign MEDIUMBLOB, "
        SQLNEW = SQLNEW & " or_incert TEXT, "
        SQLNEW = SQLNEW & " or_upcert TEXT, "
        SQLNEW = SQLNEW & " or_dccert TEXT, "
        SQLNEW = SQLNEW & " or_etc1 VARCHAR(255) DEFAULT '', "
        SQLNEW = SQLNEW & " or_etc2 VARCHAR(255) DEFAULT '', "
        SQLNEW = SQLNEW & " or_etc3 VARCHAR(255) DEFAULT '', "
        SQLNEW = SQLNEW & " or_etc4 VARCHAR(255) DEFAULT '', "
        SQLNEW = SQLNEW & " or_etc5 VARCHAR(255) DEFAULT '', "
        SQLNEW = SQLNEW & " PRIMARY KEY ( or_auto ), "
        ' Fresh tables get emrodrindex with the column list used by the or_dc upgrade step, not
        ' the list the or_eymd step rebuilds. The two odrindex indexes are created here directly.
        SQLNEW = SQLNEW & " INDEX emrodrindex ( or_saup, or_chart, or_ibymd, or_ymd, or_gubun, or_dup, or_dc ), 
                                 INDEX odrindex01(or_chart, or_dc, or_eymd, or_ymd, or_saup),
                                 INDEX odrindex02(or_chart, or_dc, or_ymd, or_eymd, or_saup)) "
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(SQLNEW)
        End If
        DB_EXECUTE(myCon, SQLNEW, DbName)
    End Sub
#End Region

#Region "bar"
    ''' <summary>
    ''' Sets up the barcode list table; its only upgrade adds bar_bartype right after bar_gdauto.
    ''' </summary>
    Private Sub BarListCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim SQLNEW As String = ""

        If _dataTable Is Nothing Then Exit Sub
        Dim dR() As DataRow = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))
        If dR.Length = 0 Then
        Else
            ' The ALTER names the table without a database prefix and is run through DB_EXECUTE
            ' with WSREC.DBDir as the database argument instead of DbName.
            If Not FieldExist(DbName, tbName, "bar_bartype") Then
                SQLNEW = $"ALTER TABLE {tbName}
                                    ADD COLUMN bar_bartype VARCHAR(20) DEFAULT '' AFTER bar_gdauto "
                DB_EXECUTE(myCon, SQLNEW, WSREC.DBDir)
            End If
            Exit Sub
        End If
        SQLNEW = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        SQLNEW = SQLNEW & " bar_barno VARCHAR(15) NOT NULL, "
        SQLNEW = SQLNEW & " bar_ymd VARCHAR(8) DEFAULT '', "
        SQLNEW = SQLNEW & " bar_gdauto BIGINT DEFAULT 0, "
        SQLNEW = SQLNEW & " bar_bartype VARCHAR(20) DEFAULT '', "
        SQLNEW = SQLNEW & " bar_sampletype VARCHAR(100) DEFAULT '', "
        SQLNEW = SQLNEW & " bar_samplemyung VARCHAR(255) DEFAULT '', "
        SQLNEW = SQLNEW & " bar_midcode VARCHAR(255) DEFAULT '', "
        SQLNEW = SQLNEW & " bar_barcode VARCHAR(255) DEFAULT '', "
        SQLNEW = SQLNEW & " bar_key VARCHAR(40) DEFAULT '', "
        SQLNEW = SQLNEW & " bar_labs VARCHAR(255) DEFAULT '', "
        SQLNEW = SQLNEW & " bar_etc1 VARCHAR(80) DEFAULT '', "
        SQLNEW = SQLNEW & " bar_etc2 VARCHAR(80) DEFAULT '', "

        ' One row per barcode number.
        SQLNEW = SQLNEW & " PRIMARY KEY ( bar_barno ), "
        ' emrbarindex serves lookups by bar_gdauto. emrbarindex1 puts bar_key before bar_ymd, so
        ' it serves bar_key lookups with or without a date.
        SQLNEW = SQLNEW & " INDEX emrbarindex ( bar_gdauto ), "
        SQLNEW = SQLNEW & " INDEX emrbarindex1 ( bar_key, bar_ymd )) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(SQLNEW)
        End If
        DB_EXECUTE(myCon, SQLNEW, DbName)

    End Sub
#End Region


#Region "BLOODIN"
    ''' <summary>
    ''' Sets up the blood stock-in table, keyed by bar number, with no upgrade path. Its date fields
    ''' are VARCHAR(14) strings, not date types, and the flag columns default to '0'.
    ''' </summary>
    Private Sub BloodInCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim SQLNEW As String = ""

        If _dataTable Is Nothing Then Exit Sub
        Dim dR() As DataRow = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))
        If dR.Length = 0 Then
        Else
            Exit Sub
        End If
        SQLNEW = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        SQLNEW = SQLNEW & " bi_barno VARCHAR(20) NOT NULL, "
        SQLNEW = SQLNEW & " bi_used VARCHAR(1) DEFAULT '0', "
        SQLNEW = SQLNEW & " bi_conformed VARCHAR(1) DEFAULT '0', "
        SQLNEW = SQLNEW & " bi_type VARCHAR(10) DEFAULT '', "
        SQLNEW = SQLNEW & " bi_abotype VARCHAR(10) DEFAULT '', "
        SQLNEW = SQLNEW & " bi_rhotype VARCHAR(1) DEFAULT '', "
        SQLNEW = SQLNEW & " bi_unit VARCHAR(20) DEFAULT '', "
        SQLNEW = SQLNEW & " bi_danwi VARCHAR(20) DEFAULT '', "
        SQLNEW = SQLNEW & " bi_inymd VARCHAR(14) DEFAULT '', "
        SQLNEW = SQLNEW & " bi_validymd VARCHAR(14) DEFAULT '', "
        SQLNEW = SQLNEW & " bi_outymd VARCHAR(14) DEFAULT '', "
        SQLNEW = SQLNEW & " bi_testymd VARCHAR(14) DEFAULT '', "
        SQLNEW = SQLNEW & " bi_disused VARCHAR(1) DEFAULT '0', "
        SQLNEW = SQLNEW & " bi_disusedcause VARCHAR(255) DEFAULT '', "
        SQLNEW = SQLNEW & " bi_tester VARCHAR(20) DEFAULT '', "
        SQLNEW = SQLNEW & " bi_etc1 VARCHAR(255) DEFAULT '', "
        SQLNEW = SQLNEW & " bi_etc2 VARCHAR(255) DEFAULT '', "
        SQLNEW = SQLNEW & " bi_etc3 VARCHAR(255) DEFAULT '', "
        SQLNEW = SQLNEW & " PRIMARY KEY ( bi_barno ))  "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(SQLNEW)
        End If
        DB_EXECUTE(myCon, SQLNEW, DbName)

    End Sub
#End Region

#Region "bloodout"
    ''' <summary>
    ''' Sets up the blood stock-out table. Its single large upgrade is gated on bo_dc, followed by a
    ''' widening of bo_yscode.
    ''' </summary>
    Private Sub BloodOutCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim SQLNEW As String = ""

        If _dataTable Is Nothing Then Exit Sub
        Dim dR() As DataRow = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))
        If dR.Length = 0 Then
        Else
            ' Within one ALTER, emrboindex1 is dropped before it is re-added with bo_dc as a third
            ' column, so the name is free when the ADD runs. Only bo_dc is tested, so the
            ' seventeen added columns stand or fall together.
            If Not FieldExist(DbName, tbName, "bo_dc") Then
                SQLNEW = " ALTER TABLE " & DbName & "." & tbName & " "
                SQLNEW = SQLNEW & " DROP INDEX emrboindex1, "
                SQLNEW = SQLNEW & " ADD bo_dc VARCHAR(1) NOT NULL DEFAULT '0', "
                SQLNEW = SQLNEW & " ADD bo_oilto DOUBLE DEFAULT 0, "
                SQLNEW = SQLNEW & " ADD bo_opdate VARCHAR(20) DEFAULT '', "
                SQLNEW = SQLNEW & " ADD bo_opuser VARCHAR(20) DEFAULT '', "
                SQLNEW = SQLNEW & " ADD bo_acuser VARCHAR(20) DEFAULT '', "
                SQLNEW = SQLNEW & " ADD bo_opsign MEDIUMBLOB, "
                SQLNEW = SQLNEW & " ADD bo_acsign MEDIUMBLOB, "
                SQLNEW = SQLNEW & " ADD bo_opcert TEXT, "
                SQLNEW = SQLNEW & " ADD bo_accert TEXT, "
                SQLNEW = SQLNEW & " ADD bo_etc4 VARCHAR(255) DEFAULT '', "
                SQLNEW = SQLNEW & " ADD bo_etc5 VARCHAR(255) DEFAULT '', "
                SQLNEW = SQLNEW & " ADD bo_etc6 VARCHAR(255) DEFAULT '', "
                SQLNEW = SQLNEW & " ADD bo_etc7 VARCHAR(255) DEFAULT '', "
                SQLNEW = SQLNEW & " ADD bo_etc8 VARCHAR(255) DEFAULT '', "
                SQLNEW = SQLNEW & " ADD bo_etc9 VARCHAR(255) DEFAULT '', "
                SQLNEW = SQLNEW & " ADD bo_etc10 VARCHAR(255) DEFAULT '', "
                SQLNEW = SQLNEW & " ADD INDEX emrboindex1 ( bo_key, bo_dup, bo_dc ) "
                DB_EXECUTE(myCon, SQLNEW, DbName)
            End If
            ' Widens bo_yscode using the bare table name; the database comes only from DbName
            ' passed to DB_EXECUTE.
            If Not FieldTypeExist(DbName, tbName, "bo_yscode", "VARCHAR(20)") Then
                SQLNEW = " ALTER TABLE " & tbName & " "
                SQLNEW = SQLNEW & " MODIFY bo_yscode VARCHAR(20) NOT NULL "
                DB_EXECUTE(myCon, SQLNEW, DbName)
            End If
            Exit Sub
        End If
        SQLNEW = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        ' bo_auto is the surrogate primary key. The fresh definition already includes every column
        ' and the three-column emrboindex1 that the bo_dc upgrade adds.
        SQLNEW = SQLNEW & " bo_auto BIGINT NOT NULL AUTO_INCREMENT, "
        SQLNEW = SQLNEW & " bo_jrauto BIGINT DEFAULT 0, "  '의뢰키
        SQLNEW = SQLNEW & " bo_jyauto BIGINT DEFAULT 0, "  '결과키
        SQLNEW = SQLNEW & " bo_key VARCHAR(40) DEFAULT '', "      '키
        SQLNEW = SQLNEW & " bo_dup INTEGER DEFAULT 0, "
        SQLNEW = SQLNEW & " bo_chk VARCHAR(1) DEFAULT '0', "      '체크
        SQLNEW = SQLNEW & " bo_yscode VARCHAR(20) DEFAULT '', "
        SQLNEW = SQLNEW & " bo_myung VARCHAR(60) DEFAULT '', "
        SQLNEW = SQLNEW & " bo_outymd VARCHAR(14) DEFAULT '', "
        SQLNEW = SQLNEW & " bo_barno VARCHAR(20) DEFAULT '', "
        SQLNEW = SQLNEW & " bo_suname VARCHAR(50) DEFAULT '', "
        SQLNEW = SQLNEW & " bo_sex VARCHAR(1) DEFAULT '', "
        SQLNEW = SQLNEW & " bo_nai VARCHAR(3) DEFAULT '', "
        SQLNEW = SQLNEW & " bo_jumin VARCHAR(48) DEFAULT '', "
        SQLNEW = SQLNEW & " bo_byungsil VARCHAR(16) DEFAULT '', "
        SQLNEW = SQLNEW & " bo_abotype VARCHAR(10) DEFAULT '', "
        SQLNEW = SQLNEW & " bo_rhotype VARCHAR(1) DEFAULT '', "
        SQLNEW = SQLNEW & " bo_tester VARCHAR(20) DEFAULT '', "
        SQLNEW = SQLNEW & " bo_accepter VARCHAR(20) DEFAULT '', "
        SQLNEW = SQLNEW & " bo_etc1 VARCHAR(255) DEFAULT '', "
        SQLNEW = SQLNEW & " bo_etc2 VARCHAR(255) DEFAULT '', "
        SQLNEW = SQLNEW & " bo_etc3 VARCHAR(255) DEFAULT '', "
        SQLNEW = SQLNEW & " bo_dc VARCHAR(1) NOT NULL DEFAULT '0', "
        SQLNEW = SQLNEW & " bo_oilto DOUBLE DEFAULT 0, "
        SQLNEW = SQLNEW & " bo_opdate VARCHAR(20) DEFAULT '', "
        SQLNEW = SQLNEW & " bo_opuser VARCHAR(20) DEFAULT '', "
        SQLNEW = SQLNEW & " bo_acuser VARCHAR(20) DEFAULT '', "
        SQLNEW = SQLNEW & " bo_opsign MEDIUMBLOB, "
        SQLNEW = SQLNEW & " bo_acsign MEDIUMBLOB, "
        SQLNEW = SQLNEW & " bo_opcert TEXT, "
        SQLNEW = SQLNEW & " bo_accert TEXT, "
        SQLNEW = SQLNEW & " bo_etc4 VARCHAR(255) DEFAULT '', "
        SQLNEW = SQLNEW & " bo_etc5 VARCHAR(255) DEFAULT '', "
        SQLNEW = SQLNEW & " bo_etc6 VARCHAR(255) DEFAULT '', "
        SQLNEW = SQLNEW & " bo_etc7 VARCHAR(255) DEFAULT '', "
        SQLNEW = SQLNEW & " bo_etc8 VARCHAR(255) DEFAULT '', "
        SQLNEW = SQLNEW & " bo_etc9 VARCHAR(255) DEFAULT '', "
        SQLNEW = SQLNEW & " bo_etc10 VARCHAR(255) DEFAULT '', "

        SQLNEW = SQLNEW & " PRIMARY KEY ( bo_auto ), "
        ' emrboindex serves lookups by bo_jrauto, optionally narrowed by bo_jyauto; emrboindex1
        ' serves bo_key lookups, optionally with bo_dup and bo_dc.
        SQLNEW = SQLNEW & " INDEX emrboindex ( bo_jrauto, bo_jyauto ), "
        SQLNEW = SQLNEW & " INDEX emrboindex1 ( bo_key, bo_dup, bo_dc )) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(SQLNEW)
        End If
        DB_EXECUTE(myCon, SQLNEW, DbName)

    End Sub
#End Region

#Region "BLOODBASE"
    ''' <summary>
    ''' Sets up the blood base code table with no upgrade path.
    ''' </summary>
    Private Sub BloodBaseCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim SQLNEW As String = ""

        If _dataTable Is Nothing Then Exit Sub
        Dim dR() As DataRow = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))
        If dR.Length = 0 Then
        Else
            Exit Sub
        End If
        SQLNEW = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        SQLNEW = SQLNEW & " bb_index VARCHAR(1) NOT NULL, "
        SQLNEW = SQLNEW & " bb_code VARCHAR(20) NOT NULL, "      '코드
        SQLNEW = SQLNEW & " bb_myung VARCHAR(80) DEFAULT '', "
        SQLNEW = SQLNEW & " bb_type VARCHAR(10) DEFAULT '', "
        SQLNEW = SQLNEW & " bb_unit VARCHAR(10) DEFAULT '', "
        SQLNEW = SQLNEW & " bb_danwi VARCHAR(20) DEFAULT '', "
        SQLNEW = SQLNEW & " bb_etc1 VARCHAR(80) DEFAULT '', "
        SQLNEW = SQLNEW & " bb_etc2 VARCHAR(80) DEFAULT '', "
        SQLNEW = SQLNEW & " bb_etc3 VARCHAR(80) DEFAULT '', "
        ' A bb_code value may appear once for each distinct bb_index, since the pair forms the
        ' key.
        SQLNEW = SQLNEW & " PRIMARY KEY ( bb_index, bb_code ))  "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(SQLNEW)
        End If
        DB_EXECUTE(myCon, SQLNEW, DbName)

    End Sub
#End Region

#Region "BO"
    ''' <summary>
    ''' Sets up the table keyed by bo_kiho; its only upgrade widens that key column to VARCHAR(20).
    ''' </summary>
    Private Sub BoCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim SQLNEW As String = ""

        If _dataTable Is Nothing Then Exit Sub
        Dim dR() As DataRow = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))
        If dR.Length = 0 Then
        Else
            If Not FieldTypeExist(DbName, tbName, "bo_kiho", "VARCHAR(20)") Then
                ' No space follows tbName, but the next fragment begins with one, so a table named
                ' "bo" yields " ALTER TABLE bo MODIFY COLUMN bo_kiho VARCHAR(20) NOT NULL ".
                SQLNEW = " ALTER TABLE " & tbName
                SQLNEW = SQLNEW & " MODIFY COLUMN bo_kiho VARCHAR(20) NOT NULL "
                DB_EXECUTE(myCon, SQLNEW, DbName)
            End If
            Exit Sub
        End If
        SQLNEW = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        SQLNEW = SQLNEW & " bo_kiho VARCHAR(20) NOT NULL, "      '코드
        SQLNEW = SQLNEW & " bo_myung VARCHAR(100) DEFAULT '', "
        SQLNEW = SQLNEW & " bo_juso VARCHAR(200) DEFAULT '', "
        SQLNEW = SQLNEW & " bo_etc1 VARCHAR(30) DEFAULT '', "
        SQLNEW = SQLNEW & " bo_etc2 VARCHAR(30) DEFAULT '', "
        ' bo_kiho alone is the primary key, so each code holds one name and address row.
        SQLNEW = SQLNEW & " PRIMARY KEY ( bo_kiho ))  "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(SQLNEW)
        End If
        DB_EXECUTE(myCon, SQLNEW, DbName)

    End Sub
#End Region


End Class
