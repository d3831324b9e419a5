' Creates or upgrades MySQL tables, one routine per table family, each given an open connection, a
' database name and a table name. Every routine looks the database and table pair up in
' _dataTable. No matching row means the table is built with CREATE TABLE IF NOT EXISTS; a match
' means the routine either returns at once or runs ALTER statements guarded by FieldExist,
' FieldTypeExist, PrimaryKeyExist or isAutoIncrementField. PaySubmitLogCreate ignores the lookup
' result. When WSREC.DBEtc is "4", each CREATE statement is also passed to
' _dbEngineService.AppendEngineQuery before DB_EXECUTE runs it, while ALTER statements are only
' executed; nothing at all happens while _dataTable is Nothing.
Imports MySql.Data.MySqlClient

Partial Public Class clsConnection

    ''' <summary>
    ''' Builds one table for the "tr" column family, either as a normal table or as a log table. The
    ''' log variant takes extra leading columns and its key from a Logs object, and a non-unique
    ''' index on tr_gdauto, so a log table can hold many rows per tr_gdauto.
    ''' </summary>
    Private Sub ToorecordCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim Query As String = ""
        Dim TooLog As Boolean
        ' Right returns the last three characters, or the whole string if it is shorter, and the
        ' comparison is case-sensitive. So "tr_log" gives True, while "trLOG" and "tr" give False.
        TooLog = If(Microsoft.VisualBasic.Right(tbName, 3) = "log", True, False)

        ' A missing catalog table means existence cannot be checked, so the routine creates
        ' nothing rather than guess.
        If _dataTable Is Nothing Then Exit Sub

        ' DbName and tbName go into the filter expression inside single quotes with no escaping,
        ' so a name containing a quote breaks the expression and Select throws. The same lookup
        ' opens every routine below.
        Dim dRow As DataRow() = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))
        ' The empty Then branch is the create path. Any matching row means the table is already
        ' known, and this routine makes no changes to it.
        If dRow.Length = 0 Then
        Else
            Exit Sub
        End If

        ' The Logs object supplies the text for placeholders {2} and {3}. Its field and
        ' primary-key fragments depend on whether the table is a log table.
        Dim Log As New Logs("tr", TooLog)

        ' Placeholder {3} sits between the comma after tr_update and the key clause in {4}, so the
        ' GetPrimary text must keep the column list well-formed. Non-log tables get UNIQUE KEY
        ' (tr_gdauto), which rejects a second row with the same tr_gdauto. Log tables get a plain
        ' index named tooIndex01 instead.
        Query = String.Format(" CREATE TABLE IF NOT EXISTS {0}.{1} ( 
    {2}
    tr_gdauto INT NOT NULL COMMENT 'gd20 auto',
    tr_machine VARCHAR(20) NOT NULL DEFAULT '' COMMENT '투석 기기',
    tr_stime VARCHAR(4) NOT NULL DEFAULT '' COMMENT '시작 시간 (HHMM)',
    tr_snurse VARCHAR(20) NOT NULL DEFAULT '' COMMENT '시작 간호사',
    tr_place VARCHAR(20) NOT NULL DEFAULT '' COMMENT '투석 장소',
    tr_bloodkind VARCHAR(20) NOT NULL DEFAULT '' COMMENT '혈관 종류',
    tr_priming VARCHAR(20) NOT NULL DEFAULT '' COMMENT 'Priming',
    tr_anticoagulant VARCHAR(20) NOT NULL DEFAULT '' COMMENT '항응고제 종류',
    tr_initial VARCHAR(20) NOT NULL DEFAULT '' COMMENT '초기사용량',
    tr_maintenance VARCHAR(20) NOT NULL DEFAULT '' COMMENT '유지량',
    tr_total VARCHAR(20) NOT NULL DEFAULT '' COMMENT '총 사용량',
    tr_dialyzer VARCHAR(20) NOT NULL DEFAULT '' COMMENT 'Dialyzer',
    tr_etime VARCHAR(4) NOT NULL DEFAULT '' COMMENT '종료 시간 (HHMM)',
    tr_enurse VARCHAR(20) NOT NULL DEFAULT '' COMMENT '종료 간호사',
    tr_type VARCHAR(20) NOT NULL DEFAULT '' COMMENT '투석 종류',
    tr_amount VARCHAR(20) NOT NULL DEFAULT '' COMMENT '투석액 종류',
    tr_epo VARCHAR(20) NOT NULL DEFAULT '' COMMENT 'EPO',
    tr_anticoagulant_stop_time VARCHAR(4) NOT NULL DEFAULT '' COMMENT '항응고제 중지시간 (HHMM)',
    tr_total_time INT NOT NULL DEFAULT 0 COMMENT '총 투석 시간 (분)',
    tr_drywt DECIMAL(4,1) NOT NULL DEFAULT 0.0 COMMENT '건체중 (kg)',
    tr_prewt DECIMAL(4,1) NOT NULL DEFAULT 0.0 COMMENT '투석 전 체중 (kg)',
    tr_postwt DECIMAL(4,1) NOT NULL DEFAULT 0.0 COMMENT '투석 후 체중 (kg)',
    tr_wt_gain DECIMAL(4,1) NOT NULL DEFAULT 0.0 COMMENT '체중 증가량 (kg)',
    tr_target_uf VARCHAR(20) NOT NULL DEFAULT ''  COMMENT '목표 UF (ml)',
    tr_total_uf VARCHAR(20) NOT NULL DEFAULT ''  COMMENT '총 UF (ml)',
    tr_record TEXT NOT NULL COMMENT '기록',
    tr_notes TEXT NOT NULL COMMENT '특이사항',
    tr_user  VARCHAR(20) NOT NULL DEFAULT '' COMMENT '사용자ID',
    tr_indate DATETIME DEFAULT CURRENT_TIMESTAMP COMMENT '생성일시',  
    tr_upuser  VARCHAR(20) NOT NULL DEFAULT '' COMMENT '수정한 사용자ID',
    tr_update DATETIME NULL COMMENT '수정일시',  
    {3} 
    {4} )
", DbName, tbName, Log.GetField, Log.GetPrimary, If(TooLog, "INDEX tooIndex01(tr_gdauto)", "UNIQUE KEY (tr_gdauto)"))

        ' Only the CREATE text is recorded here. Schema changes made later by ALTER paths in other
        ' routines never reach the engine service.
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(Query)
        End If

        ' IF NOT EXISTS makes this a no-op if the table exists but was missing from _dataTable.
        DB_EXECUTE(myCon, Query, DbName)

    End Sub

    ''' <summary>
    ''' Creates the tts table. It is never altered once it exists.
    ''' </summary>
    Private Sub TtsOrderCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim Query As String = ""

        If _dataTable Is Nothing Then Exit Sub

        Dim dRow As DataRow() = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))
        If dRow.Length = 0 Then
        Else
            Exit Sub
        End If

        Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        Query &= " tts_time VARCHAR(14) NOT NULL, "
        Query &= " tts_chart VARCHAR(8) NOT NULL, "
        Query &= " tts_suname VARCHAR(50), "
        Query &= " tts_ymd VARCHAR(8), "
        Query &= " tts_jinchal VARCHAR(2), "
        Query &= " tts_jinchalmyung VARCHAR(8), "
        Query &= " tts_etc1 VARCHAR(255), "
        Query &= " tts_etc2 VARCHAR(255), "
        Query &= " tts_etc3 VARCHAR(255), "
        Query &= " tts_etc4 VARCHAR(255), "
        ' The composite key allows one row per chart number for each tts_time value. Inserting the
        ' same pair twice fails.
        Query &= " PRIMARY KEY ( tts_time, tts_chart )) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(Query)
        End If

        DB_EXECUTE(myCon, Query, DbName)

    End Sub

    ''' <summary>
    ''' Creates the m0501 table. An existing one is left as is.
    ''' </summary>
    Private Sub M0501Create(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim Query As String = ""

        If _dataTable Is Nothing Then Exit Sub

        Dim dRow As DataRow() = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))
        If dRow.Length = 0 Then
        Else
            Exit Sub
        End If

        Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        Query &= " m0501_saup VARCHAR(2) NOT NULL, "
        Query &= " m0501_sinnum VARCHAR(12) NOT NULL, "
        Query &= " m0501_snum VARCHAR(4) DEFAULT '', "
        Query &= " m0501_yoyangkiho VARCHAR(8) DEFAULT '', "
        Query &= " m0501_damdang VARCHAR(20) DEFAULT '', "
        Query &= " m0501_chonggunsu INTEGER DEFAULT 0, "
        Query &= " m0501_chamgo TEXT, "
        ' Key is (saup, sinnum), so each sinnum is unique within a saup value.
        Query &= " PRIMARY KEY ( m0501_saup, m0501_sinnum )) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(Query)
        End If

        DB_EXECUTE(myCon, Query, DbName)

    End Sub

    ''' <summary>
    ''' On an existing table, brings m0502_code to VARCHAR(20) NOT NULL; otherwise creates the table
    ''' with that column already sized.
    ''' </summary>
    Private Sub M0502Create(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim Query As String = ""

        If _dataTable Is Nothing Then Exit Sub

        Dim dRow As DataRow() = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))
        If dRow.Length = 0 Then
        Else
            ' FieldTypeExist compares the column's current type with the given text. A column
            ' already at VARCHAR(20) is left untouched, so the MODIFY runs at most when the type
            ' differs.
            If Not FieldTypeExist(DbName, tbName, "m0502_code", "VARCHAR(20)") Then
                ' Unlike CREATE, the ALTER names the table without the database prefix, so it
                ' resolves in whatever database DB_EXECUTE runs it against, which receives DbName.
                Query = " ALTER TABLE " & tbName & " "
                Query &= " MODIFY m0502_code VARCHAR(20) NOT NULL "
                DB_EXECUTE(myCon, Query, DbName)
            End If
            Exit Sub
        End If

        ' The key (saup, sinnum, julnum) numbers lines within one sinnum, so the caller must
        ' supply a distinct m0502_julnum per line. Nothing here generates it.
        Query = "CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        Query &= " m0502_saup VARCHAR(2) NOT NULL, "
        Query &= " m0502_sinnum VARCHAR(12) NOT NULL, "
        Query &= " m0502_julnum INTEGER NOT NULL, "
        Query &= " m0502_singubun VARCHAR(1) DEFAULT '', "
        Query &= " m0502_code VARCHAR(20) DEFAULT '', "
        Query &= " m0502_ycode VARCHAR(9) DEFAULT '', "
        Query &= " m0502_myung VARCHAR(140) DEFAULT '', "
        Query &= " m0502_size VARCHAR(140) DEFAULT '', "
        Query &= " m0502_danwi VARCHAR(70) DEFAULT '', "
        Query &= " m0502_saupnum VARCHAR(17) DEFAULT '', "
        Query &= " m0502_sangho VARCHAR(35) DEFAULT '', "
        Query &= " m0502_sungubun VARCHAR(1) DEFAULT '', "
        Query &= " m0502_ibymd VARCHAR(8) DEFAULT '', "
        Query &= " m0502_ibsu INTEGER DEFAULT 0, "
        Query &= " m0502_ibdanga FLOAT DEFAULT 0, "
        Query &= " m0502_gdanga FLOAT DEFAULT 0, "
        Query &= " PRIMARY KEY ( m0502_saup, m0502_sinnum, m0502_julnum ))  "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(Query)
        End If

        DB_EXECUTE(myCon, Query, DbName)

    End Sub

    ''' <summary>
    ''' Creates the m0503 table, or for an existing one adds m0503_enctype together with widening
    ''' m0503_jumin to 48 characters.
    ''' </summary>
    Private Sub M0503Create(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim Query As String = ""

        If _dataTable Is Nothing Then Exit Sub

        Dim dRow As DataRow() = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))
        If dRow.Length = 0 Then
        Else
            ' The ADD and the MODIFY share one statement and are gated only on enctype being
            ' absent. A table that already has m0503_enctype is never checked for the jumin width.
            If Not FieldExist(DbName, tbName, "m0503_enctype") Then
                Query = " ALTER TABLE " & tbName & " "
                ' Adding the column with DEFAULT 'Y' gives every existing row the value 'Y',
                ' matching the default used for new tables.
                Query &= " ADD m0503_enctype VARCHAR(1) DEFAULT 'Y', "
                Query &= " MODIFY m0503_jumin VARCHAR(48) NOT NULL "
                DB_EXECUTE(myCon, Query, DbName)
            End If
            Exit Sub
        End If

        Query = "CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        Query &= " m0503_saup VARCHAR(2) NOT NULL, "
        Query &= " m0503_sinnum VARCHAR(12) NOT NULL, "
        Query &= " m0503_julnum VARCHAR(3) NOT NULL, "
        Query &= " m0503_chart VARCHAR(8) NOT NULL, "
        Query &= " m0503_useymd VARCHAR(8) NOT NULL, "
        Query &= " m0503_singubun VARCHAR(1) DEFAULT '', "
        Query &= " m0503_jumin VARCHAR(48) DEFAULT '', "
        Query &= " m0503_suname VARCHAR(50) DEFAULT '', "
        Query &= " m0503_enctype VARCHAR(1) DEFAULT 'Y', "
        Query &= " PRIMARY KEY ( m0503_saup, m0503_sinnum, m0503_julnum, m0503_chart, m0503_useymd ))  "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(Query)
        End If

        DB_EXECUTE(myCon, Query, DbName)

    End Sub

    ''' <summary>
    ''' Creates the psl list table. An existing one is left unchanged.
    ''' </summary>
    Private Sub PaySListCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim Query As String = ""

        If _dataTable Is Nothing Then Exit Sub

        Dim dRow As DataRow() = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))
        If dRow.Length = 0 Then
        Else
            Exit Sub
        End If

        Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        ' psl_no is assigned by the server on insert and is the sole key, so duplicate business
        ' data such as the same year and chasu is not rejected by the schema.
        Query &= " psl_no INTEGER NOT NULL AUTO_INCREMENT, "
        Query &= " psl_saup VARCHAR(2) DEFAULT '', "
        Query &= " psl_year VARCHAR(4) DEFAULT '', "
        Query &= " psl_chasu VARCHAR(1) DEFAULT '', "
        Query &= " psl_chasuilyun INTEGER DEFAULT 0, "
        Query &= " psl_addchasu VARCHAR(1) DEFAULT '', "
        Query &= " psl_saupno VARCHAR(10) NOT NULL, "
        Query &= " psl_yoyangkiho VARCHAR(8) NOT NULL, "
        Query &= " psl_sangho VARCHAR(50) NOT NULL, "
        Query &= " psl_daepyo VARCHAR(40) NOT NULL, "
        Query &= " psl_tel VARCHAR(20) NOT NULL, "
        Query &= " psl_ymd VARCHAR(8) NOT NULL, "
        Query &= " psl_buseo VARCHAR(50) DEFAULT '', "
        Query &= " psl_damdang VARCHAR(40) DEFAULT '', "
        Query &= " psl_damdangtel VARCHAR(20) DEFAULT '', "
        Query &= " psl_symd VARCHAR(8) DEFAULT '', "
        Query &= " psl_eymd VARCHAR(8) DEFAULT '', "
        Query &= " psl_fymd VARCHAR(8) DEFAULT '', "
        Query &= " psl_lymd VARCHAR(8) DEFAULT '', "
        Query &= " psl_gunsu INTEGER DEFAULT 0, "
        Query &= " psl_cash DOUBLE DEFAULT 0, "
        Query &= " psl_card DOUBLE DEFAULT 0, "
        Query &= " psl_cashyong DOUBLE DEFAULT 0, "
        Query &= " psl_sunap DOUBLE DEFAULT 0, "
        Query &= " psl_Jaryo VARCHAR(1) DEFAULT '', "
        Query &= " psl_Jiyeok VARCHAR(1) DEFAULT '', "
        Query &= " psl_etc1 VARCHAR(255) DEFAULT '', "
        Query &= " psl_etc2 VARCHAR(255) DEFAULT '', "
        Query &= " psl_etc3 VARCHAR(255) DEFAULT '', "
        Query &= " psl_etc4 VARCHAR(255) DEFAULT '', "
        Query &= " psl_etc5 VARCHAR(255) DEFAULT '', "
        Query &= " PRIMARY KEY ( psl_no ))  "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(Query)
        End If

        DB_EXECUTE(myCon, Query, DbName)

    End Sub

    ''' <summary>
    ''' Creates the ps table, or applies up to three independent upgrades to an existing one, in
    ''' order.
    ''' </summary>
    Private Sub PaySubmitCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim Query As String = ""

        If _dataTable Is Nothing Then Exit Sub

        Dim dRow As DataRow() = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))
        If dRow.Length = 0 Then
        Else
            ' First upgrade: a table without ps_enctype gains it with default 'Y', and ps_jumin is
            ' widened in the same statement.
            If Not FieldExist(DbName, tbName, "ps_enctype") Then
                Query = " ALTER TABLE " & tbName & " "
                Query &= " ADD ps_enctype VARCHAR(1) DEFAULT 'Y', "
                Query &= " MODIFY ps_jumin VARCHAR(48) NOT NULL "
                DB_EXECUTE(myCon, Query, DbName)
            End If
            ' Second upgrade covers tables that already had ps_enctype but still have a different
            ' ps_jumin type. This widening is not tied to the enctype check.
            If Not FieldTypeExist(DbName, tbName, "ps_jumin", "VARCHAR(48)") Then
                Query = " ALTER TABLE " & tbName & " "
                Query &= " MODIFY ps_jumin VARCHAR(48) NOT NULL "
                DB_EXECUTE(myCon, Query, DbName)
            End If
            ' Third upgrade removes AUTO_INCREMENT from ps_no by redefining it as a plain INTEGER
            ' NOT NULL. The statement names the table paysubmit literally rather than using
            ' tbName.
            If isAutoIncrementField(DbName, tbName, "ps_no") Then
                Query = " 
      ALTER TABLE paysubmit
      MODIFY ps_no INTEGER NOT NULL; "
                DB_EXECUTE(myCon, Query, DbName)
            End If
            Exit Sub
        End If

        Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        Query &= " ps_pslno INTEGER NOT NULL, "
        Query &= " ps_no INTEGER NOT NULL, "
        Query &= " ps_ilyun INTEGER, "
        Query &= " ps_yoyangkiho VARCHAR(8) DEFAULT '', "
        Query &= " ps_chart VARCHAR(8) DEFAULT '', "
        Query &= " ps_suname VARCHAR(40) DEFAULT '', "
        Query &= " ps_jumin VARCHAR(48) NOT NULL, "
        Query &= " ps_ymd VARCHAR(8) NOT NULL, "
        Query &= " ps_jiyeok VARCHAR(1) DEFAULT '', "
        Query &= " ps_cash DOUBLE DEFAULT 0, "
        Query &= " ps_card DOUBLE DEFAULT 0, "
        Query &= " ps_cashyong DOUBLE DEFAULT 0, "
        Query &= " ps_sunap DOUBLE DEFAULT 0, "
        Query &= " ps_bigup  DOUBLE DEFAULT 0, "
        Query &= " ps_status VARCHAR(1) DEFAULT '', "
        Query &= " ps_etc1 VARCHAR(255) DEFAULT '', "
        Query &= " ps_etc2 VARCHAR(255) DEFAULT '', "
        Query &= " ps_etc3 VARCHAR(255) DEFAULT '', "
        Query &= " ps_etc4 VARCHAR(255) DEFAULT '', "
        Query &= " ps_etc5 VARCHAR(255) DEFAULT '', "
        Query &= " ps_enctype VARCHAR(1) DEFAULT 'Y', "
        Query &= " PRIMARY KEY ( ps_pslno, ps_no ))  "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(Query)
        End If

        DB_EXECUTE(myCon, Query, DbName)

    End Sub

    ''' <summary>
    ''' Creates the ps log table. It reports a failure in a message box instead of letting the
    ''' exception reach the caller.
    ''' </summary>
    Private Sub PaySubmitLogCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim Query As String = ""

        If _dataTable Is Nothing Then Exit Sub

        Dim dRow As DataRow() = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))
        ' Both branches are empty, so the lookup has no effect. The CREATE below runs on every
        ' call, and it is also appended to the engine service when DBEtc is "4", even for a table
        ' that already exists.
        If dRow.Length = 0 Then
        Else

        End If


        Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( 
            ps_auto INTEGER NOT NULL AUTO_INCREMENT,
            ps_computer VARCHAR(20) NOT NULL,
            ps_symd VARCHAR(8) NOT NULL,
            ps_stime VARCHAR(6) NOT NULL,
            ps_eymd VARCHAR(8) NOT NULL,
            ps_etime VARCHAR(6) NOT NULL,
            ps_user VARCHAR(100) NOT NULL,
            ps_etc1 VARCHAR(255) DEFAULT '',
            ps_etc2 VARCHAR(255) DEFAULT '',
            ps_etc3 VARCHAR(255) DEFAULT '',
            PRIMARY KEY (ps_auto)) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(Query)
        End If

        ' Only this routine catches errors from DB_EXECUTE. The others let the exception propagate
        ' to their caller.
        Try
            DB_EXECUTE(myCon, Query, DbName)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' Creates the pa table, or for an existing one adds pa_enctype and makes sure pa_jumin is
    ''' VARCHAR(48) NOT NULL, as PaySubmitCreate does for its table.
    ''' </summary>
    Private Sub PayAddedCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim Query As String = ""

        If _dataTable Is Nothing Then Exit Sub
        Dim dRow As DataRow() = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))
        If dRow.Length = 0 Then
        Else
            ' When enctype is missing, the combined statement also widens pa_jumin. The separate
            ' type check below then covers tables that already had enctype.
            If Not FieldExist(DbName, tbName, "pa_enctype") Then
                Query = " ALTER TABLE " & tbName & " "
                Query &= " ADD pa_enctype VARCHAR(1) DEFAULT 'Y', "
                Query &= " MODIFY pa_jumin VARCHAR(48) NOT NULL "
                DB_EXECUTE(myCon, Query, DbName)
            End If
            If Not FieldTypeExist(DbName, tbName, "pa_jumin", "VARCHAR(48)") Then
                Query = " ALTER TABLE " & tbName & " "
                Query &= " MODIFY pa_jumin VARCHAR(48) NOT NULL "
                DB_EXECUTE(myCon, Query, DbName)
            End If


            Exit Sub
        End If


        Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        ' pa_no is a DOUBLE with AUTO_INCREMENT and is the sole key, so each inserted row receives
        ' the next server-assigned number.
        Query &= " pa_no DOUBLE NOT NULL AUTO_INCREMENT, "
        Query &= " pa_saup VARCHAR(2) DEFAULT '', "
        Query &= " pa_ymd VARCHAR(8) DEFAULT '', "
        Query &= " pa_chart VARCHAR(8) DEFAULT '', "
        Query &= " pa_suname VARCHAR(40) DEFAULT '', "
        Query &= " pa_jumin VARCHAR(48) NOT NULL, "
        Query &= " pa_jiyeok  VARCHAR(1) DEFAULT '', "
        Query &= " pa_cash DOUBLE DEFAULT 0, "
        Query &= " pa_card DOUBLE DEFAULT 0, "
        Query &= " pa_cashyong DOUBLE DEFAULT 0, "
        Query &= " pa_sunap DOUBLE DEFAULT 0, "
        Query &= " pa_bigup  DOUBLE DEFAULT 0, "
        Query &= " pa_status VARCHAR(1) DEFAULT '', "
        Query &= " pa_etc1 VARCHAR(255) DEFAULT '', "
        Query &= " pa_etc2 VARCHAR(20) DEFAULT '', "
        Query &= " pa_etc3 VARCHAR(20) DEFAULT '', "
        Query &= " pa_etc4 VARCHAR(255) DEFAULT '', "
        Query &= " pa_etc5 VARCHAR(255) DEFAULT '', "
        Query &= " pa_enctype VARCHAR(1) DEFAULT 'Y', "
        Query &= " PRIMARY KEY ( pa_no ), "
        ' The index columns are ordered etc2, etc3, ymd, chart. MySQL uses it for filters starting
        ' from pa_etc2, such as etc2 with etc3, but not for a filter on pa_ymd or pa_chart alone.
        Query &= " INDEX paindex ( pa_etc2, pa_etc3, pa_ymd, pa_chart)) "


        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(Query)
        End If

        DB_EXECUTE(myCon, Query, DbName)

    End Sub

    ''' <summary>
    ''' Creates the jin list table. An existing one is never altered.
    ''' </summary>
    Private Sub JindanlistCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim Query As String = ""

        If _dataTable Is Nothing Then Exit Sub

        Dim dRow As DataRow() = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))
        If dRow.Length = 0 Then
        Else
            Exit Sub
        End If

        Query = "CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        Query &= " jin_gubun VARCHAR(2) NOT NULL, "
        Query &= " jin_num VARCHAR(10) NOT NULL, "
        Query &= " jin_ymd VARCHAR(14) NOT NULL, "
        Query &= " jin_chartnum VARCHAR(10), "
        Query &= " jin_suname VARCHAR(50), "
        Query &= " jin_maesu DOUBLE DEFAULT 0, "
        Query &= " jin_doctor VARCHAR(10), "
        Query &= " jin_saupkiho VARCHAR(2), "
        Query &= " jin_username VARCHAR(20), "
        Query &= " jin_sayongname VARCHAR(20), "
        Query &= " jin_etc1 VARCHAR(50), "
        Query &= " jin_etc2 VARCHAR(50), "
        Query &= " jin_etc3 VARCHAR(50), "
        Query &= " jin_etc4 VARCHAR(50), "
        Query &= " jin_etc5 VARCHAR(50), "
        ' jin_ymd holds up to 14 characters and is part of the key, so one gubun and num pair can
        ' hold several rows that differ only in that value.
        Query &= " PRIMARY KEY (jin_gubun, jin_num, jin_ymd)) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(Query)
        End If

        DB_EXECUTE(myCon, Query, DbName)

    End Sub

    ''' <summary>
    ''' Public routine that creates the hyj table keyed by (hyj_gubun, hyj_code), or moves an
    ''' existing table toward that key in two steps.
    ''' </summary>
    Public Sub hyakjaeCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim Query As String = ""
        If _dataTable Is Nothing Then Exit Sub
        Dim dRow As DataRow() = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))

        If dRow.Length = 0 Then
        Else
            ' If the key is not just hyj_code, it is rebuilt as hyj_code, which fails if existing
            ' rows share a code. The table is named hyakjae literally here, not taken from tbName.
            If Not PrimaryKeyExist(DbName, tbName, {"hyj_code"}) Then
                Query = " ALTER TABLE hyakjae DROP PRIMARY KEY, ADD PRIMARY KEY(hyj_code) "
                DB_EXECUTE(myCon, Query, DbName)
            End If
            ' Adds hyj_gubun as the first column and extends the key. Every existing row gets
            ' gubun '0', so the new pair (gubun, code) stays unique whenever hyj_code was unique.
            ' DROP PRIMARY KEY requires a key to exist, which the step above provides.
            If Not FieldExist(DbName, tbName, "hyj_gubun") Then
                Query = String.Format(" ALTER TABLE {0}
         DROP PRIMARY KEY,
         ADD hyj_gubun VARCHAR(1) NOT NULL DEFAULT '0' FIRST,
         ADD PRIMARY KEY ( hyj_gubun, hyj_code ) ", tbName)
                DB_EXECUTE(myCon, Query, DbName)
            End If

            Exit Sub
        End If

        ' The CREATE uses the bare table name without the DbName prefix used by most other
        ' routines.
        Query = " CREATE TABLE IF NOT EXISTS " & tbName & " ( "
        Query &= " hyj_gubun VARCHAR(1) NOT NULL DEFAULT '0', "
        Query &= " hyj_code VARCHAR(8) NOT NULL, "
        Query &= " hyj_myung VARCHAR(30) NOT NULL DEFAULT '', "
        Query &= " hyj_autoin VARCHAR(1) NOT NULL DEFAULT '', "
        Query &= " hyj_sungbun VARCHAR(255) NOT NULL DEFAULT '', "
        Query &= " hyj_yongdo VARCHAR(255) NOT NULL DEFAULT '', "
        Query &= " hyj_yakri TEXT NOT NULL , "
        Query &= " hyj_chamgo TEXT NOT NULL , "
        Query &= " hyj_etc1 VARCHAR(255) NOT NULL DEFAULT '', "
        Query &= " hyj_etc2 VARCHAR(255) NOT NULL DEFAULT '', "
        Query &= " hyj_etc3 VARCHAR(255) NOT NULL DEFAULT '', "
        Query &= " hyj_etc4 VARCHAR(255) NOT NULL DEFAULT '', "
        Query &= " hyj_etc5 VARCHAR(255) NOT NULL DEFAULT '', "
        Query &= " PRIMARY KEY ( hyj_gubun, hyj_code )) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(Query)
        End If

        DB_EXECUTE(myCon, Query, DbName)

    End Sub

    ''' <summary>
    ''' Public routine that creates the cc table, or adds cc_myung2 and makes cc_myung TEXT on an
    ''' existing one.
    ''' </summary>
    Public Sub ccCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim Query As String = ""
        If _dataTable Is Nothing Then Exit Sub

        Dim dRow As DataRow() = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))
        If dRow.Length = 0 Then
        Else
            ' AFTER cc_myung places the new column next to cc_myung, so cc_myung must already
            ' exist for this statement to succeed.
            If Not FieldExist(DbName, tbName, "cc_myung2") Then
                Query = String.Format(" ALTER TABLE {0}
               ADD cc_myung2 TEXT NOT NULL AFTER cc_myung ", tbName)
                DB_EXECUTE(myCon, Query, DbName)
            End If

            ' FieldTypeExist is given lowercase "text" here, unlike the uppercase types passed
            ' elsewhere. When it reports a mismatch, MODIFY also drops any NOT NULL on cc_myung,
            ' because the new definition carries none.
            If Not FieldTypeExist(DbName, tbName, "cc_myung", "text") Then
                Query = String.Format(" ALTER TABLE {0}
               MODIFY COLUMN cc_myung TEXT ", tbName)
                DB_EXECUTE(myCon, Query, DbName)
            End If


            Exit Sub
        End If

        Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        Query &= " cc_gubun VARCHAR(2) NOT NULL, "
        Query &= " cc_code VARCHAR(8) NOT NULL, "
        Query &= " cc_bunryu VARCHAR(8) NOT NULL, "
        Query &= " cc_myung TEXT, "
        ' The key (cc_gubun, cc_code, cc_jinchal) lets the same code appear once for each gubun
        ' and jinchal pair.
        Query &= " cc_myung2 TEXT NOT NULL, "
        Query &= " cc_jinchal VARCHAR(2) NOT NULL, "
        Query &= " cc_username VARCHAR(8), "
        Query &= " cc_etc1 VARCHAR(255), "
        Query &= " cc_etc2 VARCHAR(255), "
        Query &= " cc_etc3 VARCHAR(255), "
        Query &= " cc_etc4 VARCHAR(255), "
        Query &= " cc_etc5 VARCHAR(255), "
        Query &= " PRIMARY KEY ( cc_gubun, cc_code, cc_jinchal )) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(Query)
        End If

        DB_EXECUTE(myCon, Query, DbName)

    End Sub


End Class
