' Creates or upgrades MySQL tables on a given connection by building DDL text and passing it to
' DB_EXECUTE; the tables cover the TBJBD series, nMsgDis, PACS, iView_Report, MedInDate,
' Engjindan, TongJang and tongjangcare. Every builder relies on the shared _dataTable: if it is
' Nothing the builder does nothing, so it must be filled before these methods are called. A row
' matching the database and table-name columns marks the table as present; the builder then either
' exits or applies guarded ALTER statements. Otherwise a CREATE TABLE string is concatenated,
' passed to _dbEngineService.AppendEngineQuery when WSREC.DBEtc is "4", and then executed.
Imports MySql.Data.MySqlClient
Imports ConvenientLib

Partial Public Class clsConnection
#Region "Variables"
#End Region

  ''' <summary>
  ''' Creates the TBJBD43 layout, a pair of nine-character codes per validity start date, holding an
  ''' interval count, a unit type and a free-text dur_sd_eft; it only creates and never alters an
  ''' existing table.
  ''' </summary>
  Private Sub TBJBD43Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
    Dim mySql As String = ""
    ' Both guards rely on the shared _dataTable. With no table loaded nothing runs, and a Select
    ' hit exits early. For DbName "mydb" and tbName "t43", the filter compares the database column
    ' to 'mydb' and the table-name column to 't43'; one or more rows means skip.
    If _dataTable Is Nothing Then Exit Sub
    '테이블이 존재하면 종료 
    If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length > 0 Then Exit Sub
    ' Only the CREATE runs when the table is missing; with "mydb" and "t43" the text starts "
    ' CREATE TABLE IF NOT EXISTS mydb.t43 ( ". IF NOT EXISTS keeps the statement harmless if
    ' _dataTable listed the tables before this one was created.
    mySql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
    mySql = mySql & " dur_cd_a VARCHAR(9) NOT NULL, "
    mySql = mySql & " dur_cd_b VARCHAR(9) NOT NULL, "
    mySql = mySql & " adpt_fr_dt VARCHAR(8) NOT NULL, "
    mySql = mySql & " adpt_to_dt VARCHAR(8) NOT NULL, "
    mySql = mySql & " adpt_type VARCHAR(1) DEFAULT '0', "
    mySql = mySql & " div_cd3 VARCHAR(1) DEFAULT '', "
    mySql = mySql & " incomp_medc_dt INTEGER DEFAULT 0, "
    mySql = mySql & " unit_type VARCHAR(1) DEFAULT '', "
    mySql = mySql & " dur_sd_eft TEXT, "
    ' Because adpt_fr_dt is part of the key, the same code pair can have several rows with
    ' different start dates, for example ('A','B','20240101') and ('A','B','20240701'); inserting
    ' the same triple twice is rejected by MySQL.
    mySql = mySql & " PRIMARY KEY ( dur_cd_a, dur_cd_b, adpt_fr_dt )) "
    ' This is an exact string comparison, so only the value "4" sends the DDL text to the engine
    ' service. Any other value, including an empty one, skips the call. The append happens before
    ' execution, so the service receives the statement even if DB_EXECUTE then fails.
    If WSREC.DBEtc = "4" Then
      _dbEngineService.AppendEngineQuery(mySql)
    End If
    ' Execution does not depend on WSREC.DBEtc; every path that reaches here runs the CREATE
    ' through myCon, with DbName passed along.
    DB_EXECUTE(myCon, mySql, DbName)
  End Sub

  ''' <summary>
  ''' Creates TBJBD46, which lists medc_cd values under a code pair and start date; it has no
  ''' upgrade path for an existing table.
  ''' </summary>
  Private Sub TBJBD46Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
    Dim mySql As String = ""

    If _dataTable Is Nothing Then Exit Sub
    '테이블이 존재하면 종료 
    If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length > 0 Then Exit Sub

    mySql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
    mySql = mySql & " dur_cd_a VARCHAR(9) NOT NULL, "
    mySql = mySql & " dur_cd_b VARCHAR(9) NOT NULL, "
    mySql = mySql & " adpt_fr_dt VARCHAR(8) NOT NULL, "
    mySql = mySql & " adpt_to_dt VARCHAR(8) NOT NULL, "
    mySql = mySql & " medc_cd VARCHAR(9) NOT NULL, "
    mySql = mySql & " div_cd3 VARCHAR(1) DEFAULT '', "
    ' The key is the TBJBD43 key plus medc_cd, so one code pair and date may own many medc_cd
    ' rows, each appearing once.
    mySql = mySql & " PRIMARY KEY ( dur_cd_a, dur_cd_b, adpt_fr_dt, medc_cd )) "
    If WSREC.DBEtc = "4" Then
      _dbEngineService.AppendEngineQuery(mySql)
    End If
    DB_EXECUTE(myCon, mySql, DbName)
  End Sub

  ''' <summary>
  ''' Creates TBJBD44 or upgrades an existing one: an existing table gets five extra columns if it
  ''' lacks them, while a new table is created with them already in place.
  ''' </summary>
  Private Sub TBJBD44Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
    Dim mySql As String = ""

    If _dataTable Is Nothing Then Exit Sub
    '테이블이 존재하면 종료 
    If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length > 0 Then

      ' exm_type acts as the marker for all five columns. The single ALTER adds them together, so
      ' when exm_type is present the other four are taken to be present as well and no statement
      ' runs. This ALTER is executed directly and is not passed to the engine service.
      If FieldExist(DbName, tbName, "exm_type") = False Then
        mySql = " ALTER TABLE " & DbName & "." & tbName & " "
        mySql = mySql & " ADD exm_type VARCHAR(1), "
        mySql = mySql & " ADD offr_msg VARCHAR(200), "
        mySql = mySql & " ADD annce_dt VARCHAR(8), "
        mySql = mySql & " ADD annce_no VARCHAR(8),  "
        mySql = mySql & " ADD age_prs_cnd_cd VARCHAR(1)   "
        DB_EXECUTE(myCon, mySql, DbName)
      End If

      ' After the optional ALTER, the method leaves here, so the CREATE below runs only when
      ' _dataTable has no row for the table.
      Exit Sub
    End If

    ' The CREATE already includes exm_type through age_prs_cnd_cd, matching what the ALTER adds,
    ' so a new table and an upgraded one end up with the same columns.
    mySql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
    mySql = mySql & " gnl_nm_cd VARCHAR(9) NOT NULL, "
    mySql = mySql & " adpt_fr_dt VARCHAR(8) NOT NULL, "
    mySql = mySql & " adpt_to_dt VARCHAR(8) NOT NULL, "
    mySql = mySql & " spc_age VARCHAR(2) NOT NULL, "
    mySql = mySql & " spc_age_unit VARCHAR(1) NOT NULL, "
    mySql = mySql & " adpt_type VARCHAR(1) DEFAULT '0', "
    mySql = mySql & " age_sd_eft TEXT, "
    mySql = mySql & " exm_type VARCHAR(1), "
    mySql = mySql & " offr_msg VARCHAR(200), "
    mySql = mySql & " annce_dt VARCHAR(8), "
    mySql = mySql & " annce_no VARCHAR(8), "
    mySql = mySql & " age_prs_cnd_cd VARCHAR(1), "
    ' Rows are unique by code, start date, spc_age and spc_age_unit, so the same age value under
    ' two different units counts as two distinct rows.
    mySql = mySql & " PRIMARY KEY ( gnl_nm_cd, adpt_fr_dt, spc_age, spc_age_unit )) "
    If WSREC.DBEtc = "4" Then
      _dbEngineService.AppendEngineQuery(mySql)
    End If
    DB_EXECUTE(myCon, mySql, DbName)
  End Sub

  ''' <summary>
  ''' Creates TBJBD47 with create-only behaviour; an existing table is left untouched.
  ''' </summary>
  Private Sub TBJBD47Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
    Dim mySql As String = ""

    If _dataTable Is Nothing Then Exit Sub
    '테이블이 존재하면 종료 
    If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length > 0 Then Exit Sub

    mySql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
    mySql = mySql & " gnl_nm_cd VARCHAR(9) NOT NULL, "
    mySql = mySql & " adpt_fr_dt VARCHAR(8) NOT NULL, "
    mySql = mySql & " adpt_to_dt VARCHAR(8) NOT NULL, "
    mySql = mySql & " spc_age VARCHAR(2) NOT NULL, "
    mySql = mySql & " spc_age_unit VARCHAR(1) NOT NULL, "
    mySql = mySql & " medc_cd VARCHAR(9) NOT NULL, "
    ' The key is the TBJBD44 key plus medc_cd, giving one row per medc_cd for each code, date and
    ' age combination.
    mySql = mySql & " PRIMARY KEY ( gnl_nm_cd, adpt_fr_dt, spc_age, spc_age_unit, medc_cd )) "
    If WSREC.DBEtc = "4" Then
      _dbEngineService.AppendEngineQuery(mySql)
    End If
    DB_EXECUTE(myCon, mySql, DbName)
  End Sub

  ''' <summary>
  ''' Creates TBJBD48, keyed per information type and medc_cd, with a free-text rmk; it has no
  ''' upgrade step.
  ''' </summary>
  Private Sub TBJBD48Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
    Dim mySql As String = ""

    If _dataTable Is Nothing Then Exit Sub
    '테이블이 존재하면 종료 
    If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length > 0 Then Exit Sub

    mySql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
    mySql = mySql & " medc_inf_type VARCHAR(1) NOT NULL, "
    mySql = mySql & " medc_cd VARCHAR(9) NOT NULL, "
    mySql = mySql & " adpt_type VARCHAR(1) DEFAULT '0', "
    mySql = mySql & " adpt_fr_dt VARCHAR(8) NOT NULL, "
    mySql = mySql & " adpt_to_dt VARCHAR(8) NOT NULL, "
    mySql = mySql & " rmk TEXT, "
    ' adpt_to_dt is not in the key, so a row can only be told apart from another by medc_inf_type,
    ' medc_cd and start date; changing only the end date means updating the row rather than adding
    ' a new one.
    mySql = mySql & " PRIMARY KEY ( medc_inf_type, medc_cd, adpt_fr_dt )) "
    If WSREC.DBEtc = "4" Then
      _dbEngineService.AppendEngineQuery(mySql)
    End If
    DB_EXECUTE(myCon, mySql, DbName)
  End Sub

  ''' <summary>
  ''' Creates TBJBD52, which pairs a low-iqty code with a high-iqty code under a state type and
  ''' start date, plus an integer unit_cnt that defaults to 0.
  ''' </summary>
  Private Sub TBJBD52Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
    Dim mySql As String = ""

    If _dataTable Is Nothing Then Exit Sub
    '테이블이 존재하면 종료 
    If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length > 0 Then Exit Sub

    mySql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
    mySql = mySql & " low_iqty_medc_cd VARCHAR(9) NOT NULL, "
    mySql = mySql & " adpt_stat_type VARCHAR(1) NOT NULL, "
    mySql = mySql & " adpt_fr_dt VARCHAR(8) NOT NULL, "
    mySql = mySql & " adpt_to_dt VARCHAR(8) NOT NULL, "
    mySql = mySql & " unit_cnt INTEGER DEFAULT 0, "
    mySql = mySql & " high_iqty_medc_cd VARCHAR(9) NOT NULL, "
    ' Both codes are in the key, so one low code can map to several high codes within the same
    ' state and date.
    mySql = mySql & " PRIMARY KEY ( low_iqty_medc_cd, adpt_stat_type, adpt_fr_dt, high_iqty_medc_cd )) "
    If WSREC.DBEtc = "4" Then
      _dbEngineService.AppendEngineQuery(mySql)
    End If
    DB_EXECUTE(myCon, mySql, DbName)
  End Sub

  ''' <summary>
  ''' Creates TBJBD55, which holds per-code limits; it only creates and never alters.
  ''' </summary>
  Private Sub TBJBD55Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
    Dim mySql As String = ""

    If _dataTable Is Nothing Then Exit Sub
    '테이블이 존재하면 종료 
    If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length > 0 Then Exit Sub

    mySql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
    mySql = mySql & " gubun_cd VARCHAR(1) NOT NULL, "
    mySql = mySql & " gnl_nm_cd VARCHAR(9) NOT NULL, "
    mySql = mySql & " adpt_fr_dt VARCHAR(8) NOT NULL, "
    mySql = mySql & " adpt_to_dt VARCHAR(8) NOT NULL, "
    ' dd_max_qty_freq is FLOAT, so fractional values are stored approximately; max_mdc_term is an
    ' integer, and both default to 0 when an insert omits them.
    mySql = mySql & " dd_max_qty_freq FLOAT DEFAULT 0, "
    mySql = mySql & " max_mdc_term INTEGER DEFAULT 0, "
    mySql = mySql & " adpt_type VARCHAR(1) DEFAULT '0', "
    mySql = mySql & " PRIMARY KEY ( gubun_cd, gnl_nm_cd, adpt_fr_dt )) "
    If WSREC.DBEtc = "4" Then
      _dbEngineService.AppendEngineQuery(mySql)
    End If
    DB_EXECUTE(myCon, mySql, DbName)
  End Sub

  ''' <summary>
  ''' Creates TBJBD56, which attaches medc_cd rows to a gubun_cd and gnl_nm_cd; its key is the
  ''' TBJBD55 key with medc_cd added.
  ''' </summary>
  Private Sub TBJBD56Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
    Dim mySql As String = ""

    If _dataTable Is Nothing Then Exit Sub
    '테이블이 존재하면 종료 
    If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length > 0 Then Exit Sub

    mySql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
    mySql = mySql & " gubun_cd VARCHAR(1) NOT NULL, "
    mySql = mySql & " gnl_nm_cd VARCHAR(9) NOT NULL, "
    mySql = mySql & " medc_cd VARCHAR(9) NOT NULL, "
    mySql = mySql & " adpt_fr_dt VARCHAR(8) NOT NULL, "
    mySql = mySql & " adpt_to_dt VARCHAR(8) NOT NULL, "
    mySql = mySql & " PRIMARY KEY ( gubun_cd, gnl_nm_cd, medc_cd, adpt_fr_dt )) "
    If WSREC.DBEtc = "4" Then
      _dbEngineService.AppendEngineQuery(mySql)
    End If
    DB_EXECUTE(myCon, mySql, DbName)
  End Sub

  ''' <summary>
  ''' Creates TBJBD63, which holds one row per elmt_cd, exam_type and start date, along with a grade
  ''' and a free-text reason.
  ''' </summary>
  Private Sub TBJBD63Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
    Dim mySql As String = ""

    If _dataTable Is Nothing Then Exit Sub
    '테이블이 존재하면 종료 
    If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length > 0 Then Exit Sub

    mySql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
    mySql = mySql & " elmt_cd VARCHAR(9) NOT NULL, "
    mySql = mySql & " adpt_fr_dt VARCHAR(8) NOT NULL, "
    mySql = mySql & " adpt_to_dt VARCHAR(8) NOT NULL, "
    mySql = mySql & " exam_type VARCHAR(1) NOT NULL, "
    mySql = mySql & " contrad_grade VARCHAR(1) NOT NULL, "
    ' Unlike the other TBJBD tables, adpt_type here is NOT NULL with no default, so every insert
    ' into this table must supply it.
    mySql = mySql & " adpt_type VARCHAR(1) NOT NULL, "
    mySql = mySql & " incomp_reason TEXT, "
    ' contrad_grade is not part of the key, so a second grade for the same element, exam type and
    ' date replaces or conflicts with the first rather than adding a row.
    mySql = mySql & " PRIMARY KEY ( elmt_cd, exam_type, adpt_fr_dt )) "
    If WSREC.DBEtc = "4" Then
      _dbEngineService.AppendEngineQuery(mySql)
    End If
    DB_EXECUTE(myCon, mySql, DbName)
  End Sub
  '****************************************************************************************************
  'nMsgDis
  '****************************************************************************************************
  Public Sub nMsgDisCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
    ' This builder is Public, unlike the others here, and handles both creation and upgrade of the
    ' nMsgDis table; an existing table can receive two independent ALTERs in a single call.
    Dim mySql As String = ""
    If _dataTable Is Nothing Then Exit Sub
    '테이블이 존재하면 종료 
    If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length > 0 Then
      ' When FieldTypeExist returns False for ndis_number at VARCHAR(50), one MODIFY statement
      ' resets seven columns to their CREATE definitions, ndis_number at 50 and the six others at
      ' 20, each defaulting to ''.
      If FieldTypeExist(DbName, tbName, "ndis_number", "VARCHAR(50)") = False Then
        mySql = " ALTER TABLE " & DbName & "." & tbName & " "
        mySql = mySql & " MODIFY ndis_number VARCHAR(50) DEFAULT '', "
        mySql = mySql & " MODIFY ndis_specialkiho VARCHAR(20) DEFAULT '', "
        mySql = mySql & " MODIFY ndis_skcode1 VARCHAR(20) DEFAULT '', "
        mySql = mySql & " MODIFY ndis_skcode2 VARCHAR(20) DEFAULT '', "
        mySql = mySql & " MODIFY ndis_skcode3 VARCHAR(20) DEFAULT '', "
        mySql = mySql & " MODIFY ndis_skcode4 VARCHAR(20) DEFAULT '', "
        mySql = mySql & " MODIFY ndis_skcode5 VARCHAR(20) DEFAULT '' "
        DB_EXECUTE(myCon, mySql, DbName)
      End If
      ' This check does not depend on the first one, so in one call an existing table can get both
      ' the widened columns and the new ndis_enctype column, which defaults to 'Y', together with
      ' ndis_jumin redefined as VARCHAR(48) NOT NULL.
      If FieldExist(DbName, tbName, "ndis_enctype") = False Then
        mySql = " ALTER TABLE " & tbName & " "
        mySql = mySql & " ADD ndis_enctype VARCHAR(1) DEFAULT 'Y', "
        mySql = mySql & " MODIFY ndis_jumin VARCHAR(48) NOT NULL "
        DB_EXECUTE(myCon, mySql, DbName)
      End If
      ' An existing table never reaches the CREATE, whether or not either ALTER ran.
      Exit Sub
    End If

    mySql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
    mySql = mySql & " ndis_index VARCHAR(1) NOT NULL, "
    mySql = mySql & " ndis_jumin VARCHAR(48) NOT NULL, "
    mySql = mySql & " ndis_symd VARCHAR(8) NOT NULL, "
    mySql = mySql & " ndis_eymd VARCHAR(8) NOT NULL, "
    mySql = mySql & " ndis_suname VARCHAR(50) NOT NULL, "
    mySql = mySql & " ndis_specialkiho VARCHAR(20) DEFAULT '', "
    mySql = mySql & " ndis_gongsang VARCHAR(1) DEFAULT '0', "
    mySql = mySql & " ndis_jongbl VARCHAR(1) DEFAULT '', "
    mySql = mySql & " ndis_number VARCHAR(50) DEFAULT '', "
    mySql = mySql & " ndis_skcode1 VARCHAR(20) DEFAULT '', "
    mySql = mySql & " ndis_skcode2 VARCHAR(20) DEFAULT '', "
    mySql = mySql & " ndis_skcode3 VARCHAR(20) DEFAULT '', "
    mySql = mySql & " ndis_skcode4 VARCHAR(20) DEFAULT '', "
    mySql = mySql & " ndis_skcode5 VARCHAR(20) DEFAULT '', "
    mySql = mySql & " ndis_jymd01 VARCHAR(8) DEFAULT '', "
    mySql = mySql & " ndis_jymd02 VARCHAR(8) DEFAULT '', "
    mySql = mySql & " ndis_jymd03 VARCHAR(8) DEFAULT '', "
    mySql = mySql & " ndis_jymd04 VARCHAR(8) DEFAULT '', "
    mySql = mySql & " ndis_jymd05 VARCHAR(8) DEFAULT '', "
    mySql = mySql & " ndis_jymd06 VARCHAR(8) DEFAULT '', "
    mySql = mySql & " ndis_jymd07 VARCHAR(8) DEFAULT '', "
    mySql = mySql & " ndis_jymd08 VARCHAR(8) DEFAULT '', "
    mySql = mySql & " ndis_jymd09 VARCHAR(8) DEFAULT '', "
    mySql = mySql & " ndis_jymd10 VARCHAR(8) DEFAULT '', "
    mySql = mySql & " ndis_jymd11 VARCHAR(8) DEFAULT '', "
    mySql = mySql & " ndis_jymd12 VARCHAR(8) DEFAULT '', "
    mySql = mySql & " ndis_jymd13 VARCHAR(8) DEFAULT '', "
    mySql = mySql & " ndis_jymd14 VARCHAR(8) DEFAULT '', "
    mySql = mySql & " ndis_etc1 VARCHAR(255) DEFAULT '', "
    mySql = mySql & " ndis_etc2 VARCHAR(255) DEFAULT '', "
    mySql = mySql & " ndis_etc3 VARCHAR(255) DEFAULT '', "
    mySql = mySql & " ndis_etc4 VARCHAR(255) DEFAULT '', "
    mySql = mySql & " ndis_etc5 VARCHAR(255) DEFAULT '', "
    mySql = mySql & " ndis_enctype VARCHAR(1) DEFAULT 'Y', "
    ' The five-column key lets the same ndis_jumin appear once for each combination of index, name
    ' and start and end dates; a repeated identical period is rejected.
    mySql = mySql & " PRIMARY KEY ( ndis_index, ndis_jumin, ndis_suname, ndis_symd, ndis_eymd )) "
    If WSREC.DBEtc = "4" Then
      _dbEngineService.AppendEngineQuery(mySql)
    End If
    DB_EXECUTE(myCon, mySql, DbName)
  End Sub
  '****************************************************************************************************
  'PACS
  '****************************************************************************************************
  Private Sub PACSCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
    ' Creates the PACS order table keyed by accno, or adds doccode and status to an existing one.
    Dim mySql As String = ""
    If _dataTable Is Nothing Then Exit Sub

    '테이블이 존재하면 종료 
    If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length > 0 Then
      If FieldExist(DbName, tbName, "doccode") = False Then  '의사코드컬럼 추가 2025.02.26
        ' Both columns are added in one statement with NOT NULL and no default, and doccode alone
        ' decides whether the statement runs; that decision comes from the FieldExist result for
        ' it.
        mySql = " ALTER TABLE " & DbName & "." & tbName & " "
        mySql = mySql & " ADD doccode VARCHAR(64) NOT NULL, "
        mySql = mySql & " ADD status VARCHAR(1) NOT NULL "
        DB_EXECUTE(myCon, mySql, DbName)
      End If
      Exit Sub
    End If

    mySql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
    mySql = mySql & " accno VARCHAR(64) NOT NULL, "
    mySql = mySql & " chartno VARCHAR(64) NOT NULL, "
    mySql = mySql & " pname VARCHAR(64) NOT NULL, "
    mySql = mySql & " psex VARCHAR(1) DEFAULT '', "
    mySql = mySql & " page VARCHAR(8) DEFAULT '', "
    mySql = mySql & " pbirthdate VARCHAR(10) DEFAULT '', "
    mySql = mySql & " orddate VARCHAR(10) DEFAULT '', "
    mySql = mySql & " ordtime VARCHAR(8) DEFAULT '', "
    mySql = mySql & " ordcode VARCHAR(64) DEFAULT '', "
    mySql = mySql & " ordname VARCHAR(128) DEFAULT '', "
    mySql = mySql & " modality VARCHAR(8) DEFAULT '', "
    mySql = mySql & " docname VARCHAR(64) DEFAULT '', "
    mySql = mySql & " department VARCHAR(64) DEFAULT '', "
    mySql = mySql & " iscancel VARCHAR(1) DEFAULT '0', "
    mySql = mySql & " doccode VARCHAR(64) NOT NULL, "
    mySql = mySql & " status VARCHAR(1) NOT NULL, "
    ' accno alone is the key, so each accession value holds at most one row no matter how many
    ' chart or order fields differ.
    mySql = mySql & " PRIMARY KEY ( accno )) "
    If WSREC.DBEtc = "4" Then
      _dbEngineService.AppendEngineQuery(mySql)
    End If
    DB_EXECUTE(myCon, mySql, DbName)
  End Sub
  '****************************************************************************************************
  'iView_Report
  '****************************************************************************************************
  Private Sub IView_ReportCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
    ' Creates iView_Report with create-only behaviour, keyed by AccessionNumber.
    Dim mySql As String = ""
    ' The parameter is overwritten here, so both the existence check and the CREATE always use
    ' iView_Report whatever table name the caller passes.
    tbName = "iView_Report"
    If _dataTable Is Nothing Then Exit Sub
    '테이블이 존재하면 종료 
    If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length > 0 Then Exit Sub
    mySql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
    mySql = mySql & " AccessionNumber VARCHAR(128) NOT NULL, "
    mySql = mySql & " StudyID VARCHAR(128) NOT NULL, "
    mySql = mySql & " StudyName VARCHAR(128) NOT NULL, "
    mySql = mySql & " StudyDate VARCHAR(128) DEFAULT '', "
    mySql = mySql & " DoctorName VARCHAR(128) DEFAULT '', "
    mySql = mySql & " Reading TEXT, "
    mySql = mySql & " Conclusion TEXT, "
    mySql = mySql & " UpdateDate VARCHAR(128) DEFAULT '', "
    mySql = mySql & " Status VARCHAR(1) DEFAULT '', "
    mySql = mySql & " PRIMARY KEY (AccessionNumber), "
    ' The secondary index on Status supports lookups filtered by that single character column
    ' alone.
    mySql = mySql & " INDEX idx_status (Status) "
    mySql = mySql & " ) "
    If WSREC.DBEtc = "4" Then
      _dbEngineService.AppendEngineQuery(mySql)
    End If
    DB_EXECUTE(myCon, mySql, DbName)
  End Sub
  ''' <summary>
  ''' Creates MedInDate with create-only behaviour and an eight-column composite key.
  ''' </summary>
  Private Sub MedInDateCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
    Dim mySql As String = ""
    If _dataTable Is Nothing Then Exit Sub
    '테이블이 존재하면 종료 
    If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length > 0 Then Exit Sub

    mySql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
    mySql = mySql & " mid_saup VARCHAR(2) NOT NULL, "
    mySql = mySql & " mid_weibgu VARCHAR(1) NOT NULL, "
    mySql = mySql & " mid_chart VARCHAR(8) NOT NULL, "
    mySql = mySql & " mid_yuhyung VARCHAR(2) NOT NULL, "
    mySql = mySql & " mid_jinchal VARCHAR(2) NOT NULL, "
    mySql = mySql & " mid_ymd VARCHAR(8) NOT NULL, "
    mySql = mySql & " mid_sungilyun VARCHAR(4) NOT NULL, "
    mySql = mySql & " mid_sungtoyeo VARCHAR(1) NOT NULL, "
    mySql = mySql & " mid_chongto INTEGER DEFAULT 0, "
    mySql = mySql & " mid_eymd VARCHAR(8) DEFAULT '', "
    mySql = mySql & " mid_etc1 VARCHAR(255) DEFAULT '', "
    mySql = mySql & " mid_etc2 VARCHAR(255) DEFAULT '', "
    mySql = mySql & " mid_etc3 VARCHAR(255) DEFAULT '', "
    ' The key starts with mid_saup and mid_weibgu, so by MySQL's leftmost-prefix rule it cannot
    ' serve a lookup by mid_saup and mid_chart that skips mid_weibgu.
    mySql = mySql & " PRIMARY KEY ( mid_saup, mid_weibgu, mid_chart, mid_yuhyung, mid_jinchal, mid_ymd, mid_sungilyun, mid_sungtoyeo ), "
    ' midIndex covers that lookup, led by mid_saup and mid_chart, and carries mid_eymd as a
    ' trailing column.
    mySql = mySql & " INDEX midIndex ( mid_saup, mid_chart, mid_sungilyun, mid_sungtoyeo, mid_eymd )) "

    If WSREC.DBEtc = "4" Then
      _dbEngineService.AppendEngineQuery(mySql)
    End If
    DB_EXECUTE(myCon, mySql, DbName)
  End Sub

  ''' <summary>
  ''' Creates Engjindan or upgrades an existing one. The upgrade adds Eng_enctype with a default of
  ''' 'Y' and redefines Eng_sujumin as VARCHAR(48) NOT NULL in the same statement.
  ''' </summary>
  Private Sub EngjindanCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
    Dim mySql As String = ""

    If _dataTable Is Nothing Then Exit Sub

    '테이블이 존재하면 종료 
    If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length > 0 Then
      ' Eng_enctype acts as the upgrade marker; once it exists, the Eng_sujumin change is also
      ' taken as done and nothing runs.
      If FieldExist(DbName, tbName, "Eng_enctype") = False Then
        mySql = " ALTER TABLE " & tbName & " "
        mySql = mySql & " ADD Eng_enctype VARCHAR(1) DEFAULT 'Y', "
        mySql = mySql & " MODIFY Eng_sujumin VARCHAR(48) NOT NULL "
        DB_EXECUTE(myCon, mySql, DbName)
      End If
      Exit Sub
    End If

    mySql = "CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & "("
    mySql = mySql & " Eng_num VARCHAR(10) NOT NULL, "
    mySql = mySql & " Eng_chartnum VARCHAR(8) DEFAULT '', "
    mySql = mySql & " Eng_ymd VARCHAR(8) DEFAULT '', "
    mySql = mySql & " Eng_saupkiho VARCHAR(2) DEFAULT '', "
    mySql = mySql & " Eng_suname VARCHAR(50) DEFAULT '', "
    mySql = mySql & " Eng_sujumin VARCHAR(48) DEFAULT '', "
    mySql = mySql & " Eng_sutel VARCHAR(15) DEFAULT '', "
    mySql = mySql & " Eng_supost VARCHAR(6) DEFAULT '', "
    mySql = mySql & " Eng_subunji VARCHAR(100) DEFAULT '', "
    mySql = mySql & " Eng_balymd VARCHAR(8) DEFAULT '', "
    mySql = mySql & " Eng_check VARCHAR(1) DEFAULT '', "
    mySql = mySql & " Eng_chugacheck VARCHAR(1) DEFAULT '', "
    mySql = mySql & " Eng_byongname TEXT, "
    mySql = mySql & " Eng_chiryo TEXT, "
    mySql = mySql & " Eng_don VARCHAR(1) DEFAULT '', "
    mySql = mySql & " Eng_duration TEXT, "
    mySql = mySql & " Eng_balhang VARCHAR(8) DEFAULT '', "
    mySql = mySql & " Eng_meonheo VARCHAR(10) DEFAULT '', "
    mySql = mySql & " Eng_doctorname VARCHAR(10) DEFAULT '', "
    mySql = mySql & " Eng_username VARCHAR(20) DEFAULT '', "
    mySql = mySql & " Eng_yuhyung VARCHAR(2) DEFAULT '', "

    mySql = mySql & " Eng_skcode1 VARCHAR(10) DEFAULT '', "
    mySql = mySql & " Eng_skcode2 VARCHAR(10) DEFAULT '', "
    mySql = mySql & " Eng_skcode3 VARCHAR(10) DEFAULT '', "
    mySql = mySql & " Eng_skcode4 VARCHAR(10) DEFAULT '', "
    mySql = mySql & " Eng_skcode5 VARCHAR(10) DEFAULT '', "
    mySql = mySql & " Eng_skcode6 VARCHAR(10) DEFAULT '', "
    mySql = mySql & " Eng_skcode7 VARCHAR(10) DEFAULT '', "
    mySql = mySql & " Eng_skcode8 VARCHAR(10) DEFAULT '', "
    mySql = mySql & " Eng_skcode9 VARCHAR(10) DEFAULT '', "
    mySql = mySql & " Eng_skcode10 VARCHAR(10) DEFAULT '', "

    mySql = mySql & " Eng_enctype VARCHAR(1) DEFAULT 'Y', "

    mySql = mySql & " PRIMARY KEY ( Eng_num ), "
    ' Eng_num is the primary key on its own, so every Eng_num value is unique and the secondary
    ' index begins with that same column.
    mySql = mySql & " INDEX name(Eng_num,Eng_chartnum)) "

    If WSREC.DBEtc = "4" Then
      _dbEngineService.AppendEngineQuery(mySql)
    End If
    DB_EXECUTE(myCon, mySql, DbName)
  End Sub

  ''' <summary>
  ''' Handles TongJang, where an existing table gets two separate upgrades, each guarded by its own
  ''' check, while a missing table is created with both already in place.
  ''' </summary>
  Private Sub TongJangCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
    Dim mySql As String = ""
    If _dataTable Is Nothing Then Exit Sub

    '테이블이 존재하면 종료 
    If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length > 0 Then
      ' Each guard issues its own ALTER, so a table that lacks only the index still gets the index
      ' even though tj_num1 is already present.
      If FieldExist(DbName, tbName, "tj_num1") = False Then
        mySql = " ALTER TABLE " & DbName & "." & tbName & " "
        mySql = mySql & " ADD tj_num1 VARCHAR(13) DEFAULT '' "
        DB_EXECUTE(myCon, mySql, DbName)
      End If

      ' The index tjindex01 is the same one the CREATE defines, so new and upgraded tables share
      ' an index on (tj_ymd, tj_chart, tj_snauto).
      If IndexExist(DbName, tbName, "tjindex01") = False Then
        mySql = " ALTER TABLE " & DbName & "." & tbName & " "
        mySql = mySql & " ADD INDEX tjindex01 ( tj_ymd, tj_chart, tj_snauto ) "
        DB_EXECUTE(myCon, mySql, DbName)
      End If


      Exit Sub
    End If

    ' The CREATE text names the table literally as TongJang with no database prefix. DbName and
    ' tbName therefore only affect the existence check and the two ALTER statements.
    mySql = " CREATE TABLE IF NOT EXISTS TongJang ( "
    mySql = mySql & " tj_snauto VARCHAR(8) NOT NULL, "
    mySql = mySql & " tj_chart VARCHAR(8) NOT NULL, "
    mySql = mySql & " tj_ymd VARCHAR(8) NOT NULL, "
    mySql = mySql & " tj_indate VARCHAR(60) DEFAULT '', "
    mySql = mySql & " tj_inkumak DOUBLE default 0, "
    mySql = mySql & " tj_inname VARCHAR(60) DEFAULT '', "
    mySql = mySql & " tj_account VARCHAR(60) DEFAULT '', "
    mySql = mySql & " tj_bank VARCHAR(60) DEFAULT '', "
    mySql = mySql & " tj_accname VARCHAR(60) DEFAULT '', "
    mySql = mySql & " tj_etc1 DOUBLE DEFAULT 0, "
    mySql = mySql & " tj_etc2 DOUBLE DEFAULT 0, "
    mySql = mySql & " tj_etc3 VARCHAR(60) DEFAULT '', "
    mySql = mySql & " tj_etc4 VARCHAR(60) DEFAULT '', "
    mySql = mySql & " tj_etc5 VARCHAR(60) DEFAULT '', "
    mySql = mySql & " tj_num1 VARCHAR(13) DEFAULT '', "
    mySql = mySql & " PRIMARY KEY ( tj_snauto, tj_ymd ), "
    mySql = mySql & " INDEX tjindex01 ( tj_ymd, tj_chart, tj_snauto )) "
    If WSREC.DBEtc = "4" Then
      _dbEngineService.AppendEngineQuery(mySql)
    End If
    DB_EXECUTE(myCon, mySql, DbName)
  End Sub

  ''' <summary>
  ''' Creates tongjangcare; the table name in the DDL is fixed, and tbName only feeds the existence
  ''' check.
  ''' </summary>
  Private Sub TongJangCareCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
    Dim mySql As String = ""

    If _dataTable Is Nothing Then Exit Sub
    '테이블이 존재하면 종료 
    If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length > 0 Then Exit Sub

    ' The statement is built by appending to the empty initial value, so the starting "" must
    ' stay. The text lacks IF NOT EXISTS, so running it against a table that already exists relies
    ' on _dataTable having caught that first.
    mySql = mySql & " CREATE TABLE tongjangcare ("
    ' tj_auto is filled by MySQL through AUTO_INCREMENT and is the only key, so rows with
    ' identical content are still stored as separate entries.
    mySql = mySql & " tj_auto int(11) NOT NULL AUTO_INCREMENT,"
    mySql = mySql & " tj_ymd varchar(8) NOT NULL DEFAULT '',"
    mySql = mySql & " tj_gubun char(1) NOT NULL DEFAULT '',"
    mySql = mySql & " tj_gbauto int(11) NOT NULL DEFAULT 0,"
    mySql = mySql & " tj_chart varchar(8) NOT NULL DEFAULT '',"
    mySql = mySql & " tj_suname varchar(50) NOT NULL DEFAULT '',"
    mySql = mySql & " tj_snymd varchar(8) NOT NULL DEFAULT '',"
    mySql = mySql & " tj_indate varchar(14) NOT NULL DEFAULT '',"
    mySql = mySql & " tj_inkumak double NOT NULL DEFAULT 0,"
    mySql = mySql & " tj_inname varchar(60) NOT NULL DEFAULT '',"
    mySql = mySql & " tj_account varchar(60) NOT NULL DEFAULT '',"
    mySql = mySql & " tj_bank varchar(60) DEFAULT NULL,"
    mySql = mySql & " tj_accname varchar(60) NOT NULL DEFAULT '',"
    mySql = mySql & " tj_etc1 double NOT NULL DEFAULT 0,"
    mySql = mySql & " tj_etc2 double NOT NULL DEFAULT 0,"
    mySql = mySql & " tj_etc3 varchar(60) NOT NULL DEFAULT '',"
    mySql = mySql & " tj_etc4 varchar(60) NOT NULL DEFAULT '',"
    mySql = mySql & " tj_etc5 varchar(60) NOT NULL DEFAULT '',"
    mySql = mySql & " tj_num varchar(13) NOT NULL DEFAULT '',"
    mySql = mySql & " PRIMARY KEY (tj_auto),"
    ' tjindex1 leads with tj_chart and tjindex3 leads with tj_ymd over the same three columns, so
    ' lookups can start from a chart or from a date; tjindex2 serves lookups by tj_gbauto.
    mySql = mySql & " KEY tjindex1 (tj_chart,tj_ymd,tj_gubun),"
    mySql = mySql & " KEY tjindex2 (tj_gbauto),"
    mySql = mySql & " KEY tjindex3 (tj_ymd,tj_gubun,tj_chart))"

    ' Unlike the other builders, this one passes the statement to the engine service without
    ' checking WSREC.DBEtc, before executing it.
    _dbEngineService.AppendEngineQuery(mySql)
    DB_EXECUTE(myCon, mySql, DbName)
  End Sub

End Class
