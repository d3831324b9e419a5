' Makes sure a set of MySQL tables exists, with one private method per table, each given an open
' connection, a database name and a table name. Every method first filters the class-level
' _dataTable on its columns 데이터베이스 and 테이블명. A null _dataTable stops the method before any SQL is
' built. When no row matches, the method concatenates a CREATE TABLE IF NOT EXISTS statement,
' passes it to _dbEngineService.AppendEngineQuery when WSREC.DBEtc is "4", then runs it through
' DB_EXECUTE. When a row matches, three methods issue ALTER TABLE statements gated by
' FieldTypeExist or FieldExist, and the rest return. With an empty _dataTable every method falls
' through to CREATE and no ALTER step runs.
Option Strict Off
Option Explicit On

Imports MySql.Data.MySqlClient

Partial Public Class clsConnection

    ''' <summary>
    ''' Creates the rp_ table only when the database and table pair is absent from _dataTable. There
    ''' is no upgrade branch, so an existing table is never altered. The name is qualified as
    ''' dbName.tbName, so MySQL resolves the statement against dbName. In the methods below the bare
    ''' tbName resolves against whatever database the connection is using when the statement runs.
    ''' </summary>
    Private Sub rvPrCreate(myCon As MySqlConnection, dbName As String, tbName As String)
        Dim qry As String = ""

        Dim nr As DataRow()
        ' A null _dataTable ends the call quietly: no statement is built or sent, and nothing
        ' reports that the table may be missing.
        If _dataTable Is Nothing Then Exit Sub

        ' DataTable.Select takes a filter expression, not SQL, and matches rows in memory without
        ' contacting the server. With dbName "db1" and tbName "t1" the filter reads 데이터베이스 = 'db1'
        ' AND 테이블명 = 't1'.
        nr = _dataTable.Select($"데이터베이스 = '{dbName}' AND 테이블명 = '{tbName}'")

        ' The empty Then branch means execution continues only when nothing matched. Any match
        ' exits, whether one row or several duplicates.
        If nr.Length = 0 Then
        Else
            Exit Sub
        End If

        ' The leading space and the vbCrLf separators only lay out the text; MySQL ignores them.
        ' rp_auto is the AUTO_INCREMENT primary key, so inserts leave it out and the server
        ' assigns it. rpindex02 can serve filters on its leftmost columns, such as rp_saup plus
        ' rp_weibgu, but not rp_chart alone.
        qry = " " &
              "CREATE TABLE IF NOT EXISTS " & dbName & "." & tbName & " ( " & vbCrLf &
              "      rp_auto DOUBLE NOT NULL AUTO_INCREMENT, " & vbCrLf &
              "      rp_rlauto DOUBLE NOT NULL, " & vbCrLf &
              "      rp_saup VARCHAR(2) NOT NULL, " & vbCrLf &
              "      rp_weibgu VARCHAR(1) NOT NULL, " & vbCrLf &
              "      rp_chart VARCHAR(8) NOT NULL, " & vbCrLf &
              "      rp_yuhyung VARCHAR(2) NOT NULL, " & vbCrLf &
              "      rp_jinchal VARCHAR(2) NOT NULL, " & vbCrLf &
              "      rp_dept VARCHAR(2) NOT NULL, " & vbCrLf &
              "      rp_ymd VARCHAR(8) NOT NULL, " & vbCrLf &
              "      rp_rvindex VARCHAR(10) NOT NULL, " & vbCrLf &
              "      rp_gyobu INTEGER NOT NULL, " & vbCrLf &
              "      rp_seq INTEGER NOT NULL, " & vbCrLf &
              "      rp_gigan INTEGER NOT NULL," & vbCrLf &
              "      rp_days INTEGER NOT NULL," & vbCrLf &
              "      rp_yscode VARCHAR(20) NOT NULL," & vbCrLf &
              "      rp_ycode VARCHAR(9) NOT NULL," & vbCrLf &
              "      rp_ysmyung TEXT," & vbCrLf &
              "      rp_yakgu VARCHAR(1) NOT NULL, " & vbCrLf &
              "      rp_htoyak DOUBLE NOT NULL,  " & vbCrLf &
              "      rp_ilto DOUBLE NOT NULL,  " & vbCrLf &
              "      rp_haesu INTEGER NOT NULL," & vbCrLf &
              "      rp_chongto INTEGER NOT NULL," & vbCrLf &
              "      rp_yongbup VARCHAR(10) NOT NULL," & vbCrLf &
              "      rp_yongbupname VARCHAR(255) NOT NULL," & vbCrLf &
              "      rp_gu VARCHAR(1) NOT NULL, " & vbCrLf &
              "      rp_bongubun VARCHAR(1) NOT NULL, " & vbCrLf &
              "      rp_dc VARCHAR(1) NOT NULL," & vbCrLf &
              "      rp_inuser VARCHAR(20) NOT NULL," & vbCrLf &
              "      rp_upuser VARCHAR(20) NOT NULL," & vbCrLf &
              "      rp_dcuser VARCHAR(20) NOT NULL," & vbCrLf &
              "      rp_indate VARCHAR(20) NOT NULL," & vbCrLf &
              "      rp_update VARCHAR(20) NOT NULL," & vbCrLf &
              "      rp_dcdate VARCHAR(20) NOT NULL," & vbCrLf &
              "      rp_etc1 VARCHAR(60) NOT NULL," & vbCrLf &
              "      rp_etc2 VARCHAR(60) NOT NULL," & vbCrLf &
              "      rp_etc3 VARCHAR(60) NOT NULL," & vbCrLf &
              "      rp_etc4 VARCHAR(60) NOT NULL," & vbCrLf &
              "      rp_etc5 VARCHAR(60) NOT NULL," & vbCrLf &
              "      rp_etc6 VARCHAR(60) NOT NULL," & vbCrLf &
              "      rp_etc7 VARCHAR(60) NOT NULL," & vbCrLf &
              "      rp_etc8 VARCHAR(60) NOT NULL," & vbCrLf &
              "      rp_etc9 VARCHAR(60) NOT NULL," & vbCrLf &
              "      rp_etc10 VARCHAR(60) NOT NULL," & vbCrLf &
              "      PRIMARY KEY ( rp_auto )," & vbCrLf &
              "      INDEX rpindex01 ( rp_rlauto ), " & vbCrLf &
              "      INDEX rpindex02 ( rp_saup, rp_weibgu, rp_chart, rp_yuhyung, rp_jinchal, rp_dept, rp_ymd, rp_rvindex, rp_gyobu, rp_seq, rp_dc ) " & vbCrLf &
              "      )"

        ' The unchanged query text goes to AppendEngineQuery first, and only when WSREC.DBEtc
        ' equals the string "4"; any other value skips the call.
        If WSREC.DBEtc = "4" Then Call _dbEngineService.AppendEngineQuery(qry)
        ' DB_EXECUTE receives dbName along with the connection. The same pair of calls closes
        ' every method in this class, so changing how statements are sent means editing each
        ' method.
        Call DB_EXECUTE(myCon, qry, dbName)
    End Sub

    '251117 빅업
    Private Sub bigupBaseCreate(myCon As MySqlConnection, dbName As String, tbName As String)
        ' Unlike the create-only methods, this one upgrades an already-known table in place. The
        ' CREATE further down already contains the widened and added columns, so a freshly created
        ' table needs neither upgrade.
        Dim qry As String = ""

        Dim nr As DataRow()
        If _dataTable Is Nothing Then Exit Sub

        nr = _dataTable.Select($"데이터베이스 = '{dbName}' AND 테이블명 = '{tbName}'")

        ' For a known table both upgrade checks run independently, and the method then exits
        ' without reaching CREATE.
        If nr.Length <> 0 Then
            ' Only bb_subjectname1 is tested, yet the statement changes three columns. If
            ' bb_subjectname1 already reports VARCHAR(60), bb_subjectname2 and bb_gubunname are
            ' left as they are.
            If FieldTypeExist(dbName, tbName, "bb_subjectname1", "VARCHAR(60)") = False Then
                ' MySQL accepts several comma-separated alterations in one ALTER TABLE. That is
                ' why every MODIFY except the last ends with a comma.
                qry = " ALTER TABLE " & tbName & " "
                qry = qry & " MODIFY bb_subjectname1 VARCHAR(60) NOT NULL, "
                qry = qry & " MODIFY bb_subjectname2 VARCHAR(60) NOT NULL, "
                qry = qry & " MODIFY bb_gubunname VARCHAR(60) NOT NULL "
                Call DB_EXECUTE(myCon, qry, dbName)
            End If

            ' The presence of bb_eymd alone decides whether all three columns are added. bb_hmcode
            ' and bb_hmname are therefore only ever added together with it.
            If FieldExist(dbName, tbName, "bb_eymd") = False Then
                ' The AFTER clauses need bb_ymd and bb_sclass to exist already. bb_hmname is
                ' placed after bb_hmcode, which this same statement adds one clause earlier, so
                ' the order of the ADD clauses must be kept.
                qry = " ALTER TABLE bigupbase" & vbCrLf &
                      "        ADD bb_eymd VARCHAR(8) NOT NULL AFTER bb_ymd, " & vbCrLf &
                      "        ADD bb_hmcode VARCHAR(4) NOT NULL AFTER bb_sclass, " & vbCrLf &
                      "        ADD bb_hmname VARCHAR(100) NOT NULL AFTER bb_hmcode "
                Call DB_EXECUTE(myCon, qry, dbName)
            End If

            Exit Sub
        Else
        End If

        ' Reached only when _dataTable has no row for the pair. The key (bb_code, bb_seq, bb_ymd)
        ' lets two rows share code and sequence if their bb_ymd differs; a second row repeating
        ' all three values is rejected.
        qry = " CREATE TABLE IF NOT EXISTS " & tbName & " ( "
        qry = qry & " bb_code VARCHAR(20) NOT NULL,"
        qry = qry & " bb_seq INTEGER NOT NULL,"
        qry = qry & " bb_ymd VARCHAR(8) NOT NULL,"
        qry = qry & " bb_eymd VARCHAR(8) NOT NULL,"
        qry = qry & " bb_name TEXT,"
        qry = qry & " bb_lclass VARCHAR(255) NOT NULL,"
        qry = qry & " bb_mclass VARCHAR(255) NOT NULL,"
        qry = qry & " bb_sclass VARCHAR(255) NOT NULL,"
        qry = qry & " bb_hmcode VARCHAR(4) NOT NULL,"
        qry = qry & " bb_hmname VARCHAR(100) NOT NULL,"
        qry = qry & " bb_subject VARCHAR(8) NOT NULL,"
        qry = qry & " bb_subjectname1 VARCHAR(60) NOT NULL,"
        qry = qry & " bb_subjectname2 VARCHAR(60) NOT NULL,"
        qry = qry & " bb_gubun VARCHAR(8) NOT NULL,"
        qry = qry & " bb_gubunname VARCHAR(60) NOT NULL,"
        qry = qry & " bb_medical VARCHAR(8) NOT NULL,"
        qry = qry & " bb_dental VARCHAR(8) NOT NULL,"
        qry = qry & " bb_herb VARCHAR(8) NOT NULL,"
        qry = qry & " bb_local VARCHAR(8) NOT NULL,"
        qry = qry & " bb_etc1 VARCHAR(255) NOT NULL,"
        qry = qry & " bb_etc2 VARCHAR(255) NOT NULL,"
        qry = qry & " bb_etc3 VARCHAR(255) NOT NULL,"
        qry = qry & " bb_etc4 VARCHAR(255) NOT NULL,"
        qry = qry & " bb_etc5 VARCHAR(255) NOT NULL,"
        qry = qry & " PRIMARY KEY ( bb_code, bb_seq, bb_ymd ))"

        If WSREC.DBEtc = "4" Then Call _dbEngineService.AppendEngineQuery(qry)
        Call DB_EXECUTE(myCon, qry, dbName)
    End Sub

    ''' <summary>
    ''' Creates the bmc_ table. For a known table it instead widens two columns when
    ''' bmc_subjectname1 does not report VARCHAR(60). bmc_gubunname is modified without being
    ''' checked, so the check and the MODIFY list have to change together.
    ''' </summary>
    Private Sub bigupMatchCodeCreate(myCon As MySqlConnection, dbName As String, tbName As String)
        Dim qry As String = ""

        Dim nr As DataRow()
        If _dataTable Is Nothing Then Exit Sub

        nr = _dataTable.Select($"데이터베이스 = '{dbName}' AND 테이블명 = '{tbName}'")

        ' Any matching row ends in Exit Sub after the optional ALTER, so the CREATE below never
        ' runs for a table that _dataTable already lists.
        If nr.Length <> 0 Then
            If FieldTypeExist(dbName, tbName, "bmc_subjectname1", "VARCHAR(60)") = False Then
                qry = " ALTER TABLE " & tbName & " "
                qry = qry & " MODIFY bmc_gubunname VARCHAR(60) NOT NULL, "
                qry = qry & " MODIFY bmc_subjectname1 VARCHAR(60) NOT NULL "
                Call DB_EXECUTE(myCon, qry, dbName)
            End If

            Exit Sub
        Else
        End If

        ' The key (bmc_exception, bmc_ycode) allows one row per pair. For example, ycode X can
        ' appear once under each distinct bmc_exception value, and a plain INSERT repeating a pair
        ' fails.
        qry = " CREATE TABLE IF NOT EXISTS " & tbName & " ( "
        qry = qry & " bmc_exception VARCHAR(8) NOT NULL,"
        qry = qry & " bmc_ycode VARCHAR(20) NOT NULL,"
        qry = qry & " bmc_len INTEGER NOT NULL,"
        qry = qry & " bmc_gubunname VARCHAR(60) NOT NULL,"
        qry = qry & " bmc_subjectname1 VARCHAR(60) NOT NULL,"
        qry = qry & " bmc_lclass VARCHAR(255) NOT NULL,"
        qry = qry & " bmc_mclass VARCHAR(255) NOT NULL,"
        qry = qry & " bmc_sclass VARCHAR(255) NOT NULL,"
        qry = qry & " bmc_subject VARCHAR(8) NOT NULL,"
        qry = qry & " bmc_code VARCHAR(20) NOT NULL,"
        qry = qry & " bmc_medical VARCHAR(8) NOT NULL,"
        qry = qry & " bmc_dental VARCHAR(8) NOT NULL,"
        qry = qry & " bmc_herb VARCHAR(8) NOT NULL,"
        qry = qry & " bmc_etc1 VARCHAR(255) NOT NULL,"
        qry = qry & " bmc_etc2 VARCHAR(255) NOT NULL,"
        qry = qry & " bmc_etc3 VARCHAR(255) NOT NULL,"
        qry = qry & " bmc_etc4 VARCHAR(255) NOT NULL,"
        qry = qry & " bmc_etc5 VARCHAR(255) NOT NULL,"
        qry = qry & " PRIMARY KEY ( bmc_exception, bmc_ycode ))"

        If WSREC.DBEtc = "4" Then Call _dbEngineService.AppendEngineQuery(qry)
        Call DB_EXECUTE(myCon, qry, dbName)
    End Sub

    ''' <summary>
    ''' Follows the same pattern as the method above. A known table gets bmk_gubunname widened when
    ''' FieldTypeExist says it is not VARCHAR(60); otherwise the table is created.
    ''' </summary>
    Private Sub bigupMatchKeywordCreate(myCon As MySqlConnection, dbName As String, tbName As String)
        Dim qry As String = ""

        Dim nr As DataRow()
        If _dataTable Is Nothing Then Exit Sub

        nr = _dataTable.Select($"데이터베이스 = '{dbName}' AND 테이블명 = '{tbName}'")

        If nr.Length <> 0 Then
            If FieldTypeExist(dbName, tbName, "bmk_gubunname", "VARCHAR(60)") = False Then
                qry = " ALTER TABLE " & tbName & " "
                qry = qry & " MODIFY bmk_gubunname VARCHAR(60) NOT NULL "
                Call DB_EXECUTE(myCon, qry, dbName)
            End If
            Exit Sub
        Else
        End If

        ' The key (bmk_code, bmk_seq) lets one code hold many numbered rows, for example seq 1, 2
        ' and 3 under the same bmk_code.
        qry = " CREATE TABLE IF NOT EXISTS " & tbName & " ( "
        qry = qry & " bmk_code VARCHAR(200) NOT NULL,"
        qry = qry & " bmk_seq INTEGER NOT NULL,"
        qry = qry & " bmk_index VARCHAR(8) NOT NULL,"
        qry = qry & " bmk_accuracy VARCHAR(10) NOT NULL,"
        qry = qry & " bmk_gubunname VARCHAR(60) NOT NULL,"
        qry = qry & " bmk_medical VARCHAR(8) NOT NULL,"
        qry = qry & " bmk_dental VARCHAR(8) NOT NULL,"
        qry = qry & " bmk_herb VARCHAR(8) NOT NULL,"
        qry = qry & " bmk_lclass VARCHAR(255) NOT NULL,"
        qry = qry & " bmk_mclass VARCHAR(255) NOT NULL,"
        qry = qry & " bmk_sclass VARCHAR(255) NOT NULL,"
        qry = qry & " bmk_etc1 VARCHAR(255) NOT NULL,"
        qry = qry & " bmk_etc2 VARCHAR(255) NOT NULL,"
        qry = qry & " bmk_etc3 VARCHAR(255) NOT NULL,"
        qry = qry & " bmk_etc4 VARCHAR(255) NOT NULL,"
        qry = qry & " bmk_etc5 VARCHAR(255) NOT NULL,"
        qry = qry & " PRIMARY KEY ( bmk_code, bmk_seq ))"

        If WSREC.DBEtc = "4" Then Call _dbEngineService.AppendEngineQuery(qry)
        Call DB_EXECUTE(myCon, qry, dbName)
    End Sub

    '251117 빅업
    Private Sub bigupMatchKeywordSubCreate(myCon As MySqlConnection, dbName As String, tbName As String)
        ' Create-only: a matching row returns at once, and nothing here alters a table that
        ' already exists.
        Dim qry As String = ""

        Dim nr As DataRow()
        If _dataTable Is Nothing Then Exit Sub

        nr = _dataTable.Select($"데이터베이스 = '{dbName}' AND 테이블명 = '{tbName}'")

        If nr.Length <> 0 Then
            Exit Sub
        Else
        End If

        ' The first two key columns mirror bmk_code and bmk_seq in type. bmks_kwdgubun and
        ' bmks_kwdseq then let one code and sequence pair hold several keywords per group, each
        ' numbered by bmks_kwdseq.
        qry = " CREATE TABLE IF NOT EXISTS " & tbName & " ( "
        qry = qry & " bmks_code VARCHAR(200) NOT NULL,"
        qry = qry & " bmks_seq INTEGER NOT NULL,"
        qry = qry & " bmks_kwdgubun VARCHAR(8) NOT NULL,"
        qry = qry & " bmks_kwdseq INTEGER NOT NULL,"
        qry = qry & " bmks_keyword VARCHAR(255) NOT NULL,"
        qry = qry & " bmks_etc1 VARCHAR(255) NOT NULL,"
        qry = qry & " bmks_etc2 VARCHAR(255) NOT NULL,"
        qry = qry & " bmks_etc3 VARCHAR(255) NOT NULL,"
        qry = qry & " bmks_etc4 VARCHAR(255) NOT NULL,"
        qry = qry & " bmks_etc5 VARCHAR(255) NOT NULL,"
        qry = qry & " PRIMARY KEY ( bmks_code, bmks_seq, bmks_kwdgubun, bmks_kwdseq ))"

        If WSREC.DBEtc = "4" Then Call _dbEngineService.AppendEngineQuery(qry)
        Call DB_EXECUTE(myCon, qry, dbName)
    End Sub

    '250509 (건강보험공단산정특례심사) 테이블 생성
    Private Sub nhicExSkCreate(myCon As MySqlConnection, dbName As String, tbName As String)
        ' Create-only, with the same _dataTable lookup and early exit as the other methods.
        Dim qry As String = ""

        Dim nr As DataRow()
        If _dataTable Is Nothing Then Exit Sub

        nr = _dataTable.Select($"데이터베이스 = '{dbName}' AND 테이블명 = '{tbName}'")

        If nr.Length <> 0 Then
            Exit Sub
        Else
        End If

        ' nes_seq is the whole primary key but has no AUTO_INCREMENT, so every insert must supply
        ' a distinct value. The two secondary indexes serve lookups on nes_skcode or nes_relcode
        ' alone, which the primary key cannot.
        qry = " CREATE TABLE IF NOT EXISTS " & tbName & " ( "
        qry = qry & " nes_seq INTEGER NOT NULL,"
        qry = qry & " nes_gubun VARCHAR(40) NOT NULL,"
        qry = qry & " nes_skcode VARCHAR(8) NOT NULL,"
        qry = qry & " nes_kname VARCHAR(255) NOT NULL,"
        qry = qry & " nes_ename VARCHAR(255) NOT NULL, "
        qry = qry & " nes_vcode VARCHAR(8) NOT NULL,"
        qry = qry & " nes_relcode VARCHAR(60) NOT NULL,"
        qry = qry & " nes_etc1 VARCHAR(255) NOT NULL,"
        qry = qry & " nes_etc2 VARCHAR(255) NOT NULL,"
        qry = qry & " nes_etc3 VARCHAR(255) NOT NULL,"
        qry = qry & " nes_etc4 VARCHAR(255) NOT NULL,"
        qry = qry & " nes_etc5 VARCHAR(255) NOT NULL,"
        qry = qry & " PRIMARY KEY ( nes_seq ), "
        qry = qry & " INDEX nes_index_01 ( nes_skcode )," '250926 detail 추가
        qry = qry & " INDEX nes_index_02 ( nes_relcode )) " '250926 key 추가

        If WSREC.DBEtc = "4" Then Call _dbEngineService.AppendEngineQuery(qry)
        Call DB_EXECUTE(myCon, qry, dbName)
    End Sub

    '250509 (건강보험공단산정특례심사) 테이블 생성
    Private Sub nhicBigupListCreate(myCon As MySqlConnection, dbName As String, tbName As String)
        ' Create-only. A known table returns immediately, so column changes here apply only to
        ' newly created tables.
        Dim qry As String = ""

        Dim nr As DataRow()
        If _dataTable Is Nothing Then Exit Sub

        nr = _dataTable.Select($"데이터베이스 = '{dbName}' AND 테이블명 = '{tbName}'")

        If nr.Length <> 0 Then
            Exit Sub
        Else
        End If

        ' nbl_auto is server-assigned, so the key never rejects duplicate data rows. nbl_index_01
        ' is a plain INDEX, so (nbl_ym, nbl_seqnumber) is not enforced as unique.
        qry = " CREATE TABLE IF NOT EXISTS " & tbName & " ( "
        qry = qry & " nbl_auto DOUBLE NOT NULL AUTO_INCREMENT,"
        qry = qry & " nbl_ym VARCHAR(6) NOT NULL,"
        qry = qry & " nbl_seqnumber INTEGER NOT NULL,"
        qry = qry & " nbl_yoyangkiho VARCHAR(8) NOT NULL,"
        qry = qry & " nbl_chart VARCHAR(8) NOT NULL,"
        qry = qry & " nbl_inymd VARCHAR(8) NOT NULL, "
        qry = qry & " nbl_yuhyung VARCHAR(8) NOT NULL,"
        qry = qry & " nbl_weibgu VARCHAR(1) NOT NULL,"
        qry = qry & " nbl_suname VARCHAR(8) NOT NULL,"
        qry = qry & " nbl_birthday VARCHAR(8) NOT NULL,"
        qry = qry & " nbl_nhicyuhyung VARCHAR(1) NOT NULL,"
        qry = qry & " nbl_dept VARCHAR(2) NOT NULL,"
        qry = qry & " nbl_ibdays INTEGER NOT NULL,"
        qry = qry & " nbl_yh VARCHAR(1) NOT NULL,"
        qry = qry & " nbl_subject VARCHAR(8) NOT NULL,"
        qry = qry & " nbl_subjectname VARCHAR(60) NOT NULL,"
        qry = qry & " nbl_code VARCHAR(20) NOT NULL,"
        qry = qry & " nbl_name TEXT,"
        qry = qry & " nbl_yscode VARCHAR(20) NOT NULL,"
        qry = qry & " nbl_ycode VARCHAR(9) NOT NULL,"
        qry = qry & " nbl_ysname TEXT,"
        qry = qry & " nbl_yakgu VARCHAR(1) NOT NULL,"
        qry = qry & " nbl_hmcode VARCHAR(2) NOT NULL,"
        qry = qry & " nbl_gubun VARCHAR(8) NOT NULL,"
        qry = qry & " nbl_gubunname VARCHAR(60) NOT NULL,"
        qry = qry & " nbl_danga DOUBLE NOT NULL,"
        qry = qry & " nbl_quantity DOUBLE NOT NULL,"
        qry = qry & " nbl_kumak DOUBLE NOT NULL,"
        qry = qry & " nbl_skcode1 VARCHAR(6) NOT NULL,"
        qry = qry & " nbl_skname1 VARCHAR(255) NOT NULL,"
        qry = qry & " nbl_skcode2 VARCHAR(6) NOT NULL,"
        qry = qry & " nbl_skname2 VARCHAR(255) NOT NULL,"
        qry = qry & " nbl_opcode VARCHAR(20) NOT NULL,"
        qry = qry & " nbl_opname VARCHAR(255) NOT NULL,"
        qry = qry & " nbl_etc1 VARCHAR(255) NOT NULL,"
        qry = qry & " nbl_etc2 VARCHAR(255) NOT NULL,"
        qry = qry & " nbl_etc3 VARCHAR(255) NOT NULL,"
        qry = qry & " nbl_etc4 VARCHAR(255) NOT NULL,"
        qry = qry & " nbl_etc5 VARCHAR(255) NOT NULL,"
        qry = qry & " PRIMARY KEY ( nbl_auto ), "
        qry = qry & " INDEX nbl_index_01 ( nbl_ym, nbl_seqnumber ), "
        ' MySQL uses nbl_index_02 only from its leftmost columns. A filter on nbl_ym and nbl_chart
        ' can use it, but one on nbl_chart alone cannot, so reordering its columns changes which
        ' queries it serves.
        qry = qry & " INDEX nbl_index_02 ( nbl_ym, nbl_chart, nbl_inymd, nbl_weibgu, nbl_yuhyung, nbl_yh, nbl_code, nbl_danga )) "

        If WSREC.DBEtc = "4" Then Call _dbEngineService.AppendEngineQuery(qry)
        Call DB_EXECUTE(myCon, qry, dbName)
    End Sub

    '250509 (건강보험공단산정특례심사) 테이블 생성
    Private Sub nhicBigupLogCreate(myCon As MySqlConnection, dbName As String, tbName As String)
        ' Create-only, like the list table above, and with the same early exit when _dataTable
        ' already lists the pair.
        Dim qry As String = ""

        Dim nr As DataRow()
        If _dataTable Is Nothing Then Exit Sub

        nr = _dataTable.Select($"데이터베이스 = '{dbName}' AND 테이블명 = '{tbName}'")

        If nr.Length <> 0 Then
            Exit Sub
        Else
        End If

        ' Reuses the nbl_ column prefix and the index name nbl_index_01 from the list table. MySQL
        ' scopes index names per table, so both tables can live in one database. The four count
        ' columns have no defaults, so every insert must give them.
        qry = " CREATE TABLE IF NOT EXISTS " & tbName & " ( "
        qry = qry & " nbl_auto DOUBLE NOT NULL AUTO_INCREMENT, "
        qry = qry & " nbl_saup VARCHAR(2) NOT NULL, "
        qry = qry & " nbl_ym VARCHAR(6) NOT NULL, "
        qry = qry & " nbl_computer VARCHAR(60) NOT NULL,"
        qry = qry & " nbl_userid VARCHAR(20) NOT NULL,"
        qry = qry & " nbl_sdate VARCHAR(20) NOT NULL,"
        qry = qry & " nbl_mdate VARCHAR(20) NOT NULL,"
        qry = qry & " nbl_edate VARCHAR(20) NOT NULL,"
        qry = qry & " nbl_totalcount INTEGER NOT NULL,"
        qry = qry & " nbl_bigupcount INTEGER NOT NULL,"
        qry = qry & " nbl_errorcount INTEGER NOT NULL,"
        qry = qry & " nbl_errorcodecount INTEGER NOT NULL,"
        qry = qry & " nbl_etc1 VARCHAR(255) NOT NULL,"
        qry = qry & " nbl_etc2 VARCHAR(255) NOT NULL,"
        qry = qry & " nbl_etc3 VARCHAR(255) NOT NULL,"
        qry = qry & " nbl_etc4 VARCHAR(255) NOT NULL,"
        qry = qry & " nbl_etc5 VARCHAR(255) NOT NULL,"
        qry = qry & " PRIMARY KEY ( nbl_auto ), "
        ' The index (nbl_saup, nbl_ym) serves lookups by nbl_saup alone or by both columns, for
        ' instance all rows of one nbl_saup within one nbl_ym.
        qry = qry & " INDEX nbl_index_01 ( nbl_saup, nbl_ym )) "

        If WSREC.DBEtc = "4" Then Call _dbEngineService.AppendEngineQuery(qry)
        Call DB_EXECUTE(myCon, qry, dbName)
    End Sub

    '250509 (지정감염병) 테이블 생성
    Private Sub infectBaseCreate(myCon As MySqlConnection, dbName As String, tbName As String)
        ' Create-only: an existing entry in _dataTable skips the statement entirely.
        Dim qry As String = ""

        Dim nr As DataRow()
        If _dataTable Is Nothing Then Exit Sub

        nr = _dataTable.Select($"데이터베이스 = '{dbName}' AND 테이블명 = '{tbName}'")

        If nr.Length <> 0 Then
            Exit Sub
        Else
        End If

        qry = " CREATE TABLE IF NOT EXISTS " & tbName & " ( "
        qry = qry & " ib_index VARCHAR(2) NOT NULL,"
        qry = qry & " ib_code VARCHAR(20) NOT NULL,"
        qry = qry & " ib_korname VARCHAR(255) NOT NULL,"
        qry = qry & " ib_engname VARCHAR(255) NOT NULL,"
        qry = qry & " ib_subject VARCHAR(6) NOT NULL,"
        qry = qry & " ib_subjectname VARCHAR(60) NOT NULL,"
        qry = qry & " ib_etc1 VARCHAR(255) NOT NULL,"
        qry = qry & " ib_etc2 VARCHAR(255) NOT NULL,"
        qry = qry & " ib_etc3 VARCHAR(255) NOT NULL,"
        qry = qry & " ib_etc4 VARCHAR(255) NOT NULL,"
        qry = qry & " ib_etc5 VARCHAR(255) NOT NULL,"
        ' Under the key (ib_index, ib_code), the same ib_code may appear once under each ib_index
        ' value.
        qry = qry & " PRIMARY KEY ( ib_index, ib_code )) "

        If WSREC.DBEtc = "4" Then Call _dbEngineService.AppendEngineQuery(qry)
        Call DB_EXECUTE(myCon, qry, dbName)
    End Sub

    '250509 (지정감염병) 테이블 생성
    Private Sub infectCodeCreate(myCon As MySqlConnection, dbName As String, tbName As String)
        ' Create-only, with the same lookup and early exit as the other create-only methods.
        Dim qry As String = ""

        Dim nr As DataRow()
        If _dataTable Is Nothing Then Exit Sub

        nr = _dataTable.Select($"데이터베이스 = '{dbName}' AND 테이블명 = '{tbName}'")

        If nr.Length <> 0 Then
            Exit Sub
        Else
        End If

        qry = " CREATE TABLE IF NOT EXISTS " & tbName & " ( "
        qry = qry & " ic_index VARCHAR(2) NOT NULL,"
        qry = qry & " ic_code VARCHAR(20) NOT NULL,"
        qry = qry & " ic_ymd VARCHAR(8) NOT NULL,"
        qry = qry & " ic_seq INTEGER NOT NULL,"
        qry = qry & " ic_skcode1 VARCHAR(6) NOT NULL,"
        qry = qry & " ic_skcode2 VARCHAR(6) NOT NULL,"
        qry = qry & " ic_name VARCHAR(255) NOT NULL,"
        qry = qry & " ic_korname1 VARCHAR(255) NOT NULL,"
        qry = qry & " ic_engname1 VARCHAR(255) NOT NULL,"
        qry = qry & " ic_korname2 VARCHAR(255) NOT NULL,"
        qry = qry & " ic_engname2 VARCHAR(255) NOT NULL,"
        qry = qry & " ic_etc1 VARCHAR(255) NOT NULL,"
        qry = qry & " ic_etc2 VARCHAR(255) NOT NULL,"
        qry = qry & " ic_etc3 VARCHAR(255) NOT NULL,"
        qry = qry & " ic_etc4 VARCHAR(255) NOT NULL,"
        qry = qry & " ic_etc5 VARCHAR(255) NOT NULL,"
        ' Two rows clash only when all five key columns match. ic_skcode2 lies outside the key, so
        ' rows that differ only in ic_skcode2 collide on insert.
        qry = qry & " PRIMARY KEY ( ic_index, ic_code, ic_ymd, ic_seq, ic_skcode1 )) "

        If WSREC.DBEtc = "4" Then Call _dbEngineService.AppendEngineQuery(qry)
        Call DB_EXECUTE(myCon, qry, dbName)
    End Sub

    '250509 (만성질환자 원격의료) 테이블 생성
    Private Sub chronicDisPatientCreate(myCon As MySqlConnection, dbName As String, tbName As String)
        ' Create-only. The table records rows per cdp_saup and cdp_chart, and a known table is
        ' left untouched.
        Dim qry As String = ""

        Dim nr As DataRow()
        If _dataTable Is Nothing Then Exit Sub

        nr = _dataTable.Select($"데이터베이스 = '{dbName}' AND 테이블명 = '{tbName}'")

        If nr.Length <> 0 Then
            Exit Sub
        Else
        End If

        qry = " CREATE TABLE IF NOT EXISTS " & tbName & " ( "
        ' cdp_auto is BIGINT AUTO_INCREMENT, while the other auto keys in this class are declared
        ' DOUBLE.
        qry = qry & " cdp_auto BIGINT NOT NULL AUTO_INCREMENT,"
        qry = qry & " cdp_saup VARCHAR(2) NOT NULL,"
        qry = qry & " cdp_chart VARCHAR(8) NOT NULL,"
        qry = qry & " cdp_cycono VARCHAR(20) NOT NULL,"
        qry = qry & " cdp_sno VARCHAR(20) NOT NULL,"
        ' Only cdp_indvinfmYn and cdp_dc carry DEFAULT '0', so inserts may leave out just those
        ' two. The other NOT NULL columns have no default and must be supplied when the server
        ' runs in strict mode.
        qry = qry & " cdp_indvinfmYn VARCHAR(1) NOT NULL DEFAULT '0',"
        qry = qry & " cdp_indvInfmagrmtdt VARCHAR(8) NOT NULL,"
        qry = qry & " cdp_cycstepcd VARCHAR(1) NOT NULL,"
        qry = qry & " cdp_patnm VARCHAR(50) NOT NULL,"
        qry = qry & " cdp_sextpcd VARCHAR(1) NOT NULL,"
        qry = qry & " cdp_patage VARCHAR(3) NOT NULL,"
        qry = qry & " cdp_patbth VARCHAR(8) NOT NULL,"
        qry = qry & " cdp_telno VARCHAR(20) NOT NULL,"
        qry = qry & " cdp_ykiho VARCHAR(10) NOT NULL,"
        qry = qry & " cdp_drnm VARCHAR(50) NOT NULL,"
        qry = qry & " cdp_drlcsno VARCHAR(10) NOT NULL,"
        qry = qry & " cdp_chrondscd VARCHAR(2) NOT NULL,"
        qry = qry & " cdp_riskmgmtlxtpcd VARCHAR(1) NOT NULL,"
        qry = qry & " cdp_icsnasmstatnm VARCHAR(20) NOT NULL,"
        qry = qry & " cdp_chcasmexecdd VARCHAR(8) NOT NULL,"
        qry = qry & " cdp_patmgmtexecdd VARCHAR(8) NOT NULL,"
        qry = qry & " cdp_educnslcnt INTEGER NOT NULL,"
        qry = qry & " cdp_mntrexecdd VARCHAR(8) NOT NULL,"
        qry = qry & " cdp_usetrm VARCHAR(40) NOT NULL,"
        qry = qry & " cdp_regenddd VARCHAR(8) NOT NULL,"
        qry = qry & " cdp_usestadd VARCHAR(8) NOT NULL,"
        qry = qry & " cdp_dc VARCHAR(1) NOT NULL DEFAULT '0',"
        qry = qry & " cdp_inuser VARCHAR(20) NOT NULL,"
        qry = qry & " cdp_upuser VARCHAR(20) NOT NULL,"
        qry = qry & " cdp_dcuser VARCHAR(20) NOT NULL,"
        qry = qry & " cdp_indate VARCHAR(20) NOT NULL,"
        qry = qry & " cdp_update VARCHAR(20) NOT NULL,"
        qry = qry & " cdp_dcdate VARCHAR(20) NOT NULL,"
        qry = qry & " cdp_etc1 VARCHAR(255) NOT NULL,"
        qry = qry & " cdp_etc2 VARCHAR(255) NOT NULL,"
        qry = qry & " cdp_etc3 VARCHAR(255) NOT NULL,"
        qry = qry & " cdp_etc4 VARCHAR(255) NOT NULL,"
        qry = qry & " cdp_etc5 VARCHAR(255) NOT NULL,"
        qry = qry & " PRIMARY KEY ( cdp_auto ), "
        ' This is a plain, non-unique index, so the same (cdp_saup, cdp_chart, cdp_cycono,
        ' cdp_sno) may occur in several rows, told apart only by cdp_auto.
        qry = qry & " INDEX cdp_index_01 ( cdp_saup, cdp_chart, cdp_cycono, cdp_sno )) "

        If WSREC.DBEtc = "4" Then Call _dbEngineService.AppendEngineQuery(qry)
        Call DB_EXECUTE(myCon, qry, dbName)
    End Sub

    '250509 (성장도표 LMS) 테이블 생성
    Private Sub growthTableCreate(myCon As MySqlConnection, dbName As String, tbName As String)
        ' Create-only: the table is built once, and later calls return as soon as _dataTable lists
        ' the pair.
        Dim qry As String = ""

        Dim nr As DataRow()
        If _dataTable Is Nothing Then Exit Sub

        nr = _dataTable.Select($"데이터베이스 = '{dbName}' AND 테이블명 = '{tbName}'")

        If nr.Length <> 0 Then
            Exit Sub
        Else
        End If

        qry = " CREATE TABLE IF NOT EXISTS " & tbName & " ( "
        qry = qry & " grow_gubun VARCHAR(1) NOT NULL,"
        qry = qry & " grow_sex VARCHAR(1) NOT NULL,"
        qry = qry & " grow_value1 DOUBLE NOT NULL,"
        qry = qry & " grow_value2 DOUBLE NOT NULL,"
        qry = qry & " grow_l DOUBLE NOT NULL,"
        qry = qry & " grow_m DOUBLE NOT NULL,"
        qry = qry & " grow_s DOUBLE NOT NULL,"
        qry = qry & " grow_1st DOUBLE NOT NULL,"
        qry = qry & " grow_3rd DOUBLE NOT NULL,"
        qry = qry & " grow_5th DOUBLE NOT NULL,"
        qry = qry & " grow_10th DOUBLE NOT NULL,"
        qry = qry & " grow_15th DOUBLE NOT NULL,"
        qry = qry & " grow_25th DOUBLE NOT NULL,"
        qry = qry & " grow_50th DOUBLE NOT NULL,"
        qry = qry & " grow_75th DOUBLE NOT NULL,"
        qry = qry & " grow_85th DOUBLE NOT NULL,"
        qry = qry & " grow_90th DOUBLE NOT NULL,"
        qry = qry & " grow_95th DOUBLE NOT NULL,"
        qry = qry & " grow_97th DOUBLE NOT NULL,"
        qry = qry & " grow_99th DOUBLE NOT NULL,"
        qry = qry & " grow_m3sd DOUBLE NOT NULL,"
        qry = qry & " grow_m2sd DOUBLE NOT NULL,"
        qry = qry & " grow_m1sd DOUBLE NOT NULL,"
        qry = qry & " grow_0sd DOUBLE NOT NULL,"
        qry = qry & " grow_p1sd DOUBLE NOT NULL,"
        qry = qry & " grow_p2sd DOUBLE NOT NULL,"
        qry = qry & " grow_p3sd DOUBLE NOT NULL,"
        qry = qry & " grow_etc1 VARCHAR(255) NOT NULL,"
        qry = qry & " grow_etc2 VARCHAR(255) NOT NULL,"
        qry = qry & " grow_etc3 VARCHAR(255) NOT NULL,"
        qry = qry & " grow_etc4 VARCHAR(255) NOT NULL,"
        qry = qry & " grow_etc5 VARCHAR(255) NOT NULL,"
        ' The key combines two VARCHAR(1) codes with two DOUBLE values. Key lookups and duplicate
        ' checks compare grow_value1 and grow_value2 exactly as stored, so 12.5 matches 12.5 but
        ' not a computed 12.4999999.
        qry = qry & " PRIMARY KEY ( grow_gubun, grow_sex, grow_value1, grow_value2 )) "

        If WSREC.DBEtc = "4" Then Call _dbEngineService.AppendEngineQuery(qry)
        Call DB_EXECUTE(myCon, qry, dbName)
    End Sub

End Class
