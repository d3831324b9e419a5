' Makes sure the program log table and five exam tables exist in MySQL and carry the columns the
' code expects. Each routine uses the same steps. It exits when `_dataTable` is Nothing, and
' otherwise looks up the database/table pair in `_dataTable`. When no row matches, it runs a full
' CREATE TABLE through `DB_EXECUTE`, first passing it to `_dbEngineService.AppendEngineQuery` when
' `WSREC.DBEtc` is "4". When a row matches, it asks `FieldExist` for marker columns and runs ALTER
' TABLE statements that add any missing ones. The five exam routines build their key and shared
' columns from a `Logs` object made from the column prefix and an examlog flag.
Partial Public Class clsConnection
    Private Sub programLogCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal dbName As String, ByVal tbName As String)
        Dim Strsql = ""

        ' With no catalog loaded, the routine can neither create nor alter anything, so it returns
        ' silently and the table stays as it is.
        If _dataTable Is Nothing Then Exit Sub
        ' Zero matching rows means the table is not listed for this database, so it is created.
        ' One or more rows means it exists and only needs column upgrades. For example, dbName
        ' "log" with tbName "programlog" and no such row leads to the CREATE branch.
        Dim dr() = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", dbName, tbName))
        If dr.Length = 0 Then
            ' Only this statement uses IF NOT EXISTS, so it does not fail when the table exists
            ' but is missing from `_dataTable`. The exam tables use a plain CREATE TABLE.
            Strsql = String.Format(" CREATE TABLE IF NOT EXISTS {0} (
      pl_auto DOUBLE NOT NULL AUTO_INCREMENT, 
      pl_date VARCHAR(20) NOT NULL, 
      pl_gubun VARCHAR(20) NOT NULL, 
      pl_user VARCHAR(20) NOT NULL, 
      pl_username VARCHAR(50) NOT NULL, 
      pl_computer VARCHAR(100) NOT NULL, 
      pl_computerip VARCHAR(30) NOT NULL, 
      pl_program VARCHAR(255) NOT NULL, 
      pl_subprogram VARCHAR(255) NOT NULL, 
      pl_chart VARCHAR(8) NOT NULL DEFAULT '',
      pl_reason TEXT, 
      pl_bigo TEXT, 
      pl_etc1 VARCHAR(255) NOT NULL, 
      pl_etc2 VARCHAR(255) NOT NULL, 
      pl_etc3 VARCHAR(255) NOT NULL, 
      pl_etc4 VARCHAR(255) NOT NULL, 
      pl_etc5 VARCHAR(255) NOT NULL, 
      PRIMARY KEY( pl_auto ), 
      INDEX plindex_01 ( pl_gubun, pl_user, pl_date ) ) ", tbName)
            ' The statement is recorded with the engine service before it runs, and only when
            ' `WSREC.DBEtc` equals "4". ALTER statements are never recorded.
            If WSREC.DBEtc = "4" Then
                _dbEngineService.AppendEngineQuery(Strsql)
            End If
            ' `dbName` is passed along with the connection so the statement runs against the
            ' database that was checked in `_dataTable`.
            Call DB_EXECUTE(myCon, Strsql, dbName)
        Else
            ' Each upgrade checks the live schema for one column and adds it with AFTER, so
            ' upgraded tables get the same column order as new ones. `pl_chart` goes right after
            ' `pl_subprogram`.
            If Not FieldExist(dbName, tbName, "pl_chart") Then
                Strsql = " ALTER TABLE " & tbName & " "
                Strsql &= " ADD pl_chart VARCHAR(8) NOT NULL DEFAULT '' AFTER pl_subprogram "
                Call DB_EXECUTE(myCon, Strsql, dbName)
            End If
            ' `pl_bigo` is placed after `pl_reason`, which both CREATE and older tables have, so
            ' this step does not depend on the `pl_chart` step above it.
            If Not FieldExist(dbName, tbName, "pl_bigo") Then
                Strsql = " ALTER TABLE " & tbName & " "
                Strsql &= " ADD pl_bigo TEXT AFTER pl_reason "
                Call DB_EXECUTE(myCon, Strsql, dbName)
            End If
        End If
    End Sub

    Private Sub ExamInjukTableCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal dbName As String, ByVal tbName As String)
        Dim Strsql = ""

        If _dataTable Is Nothing Then Exit Sub
        Dim dr() = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", dbName, tbName))
        If dr.Length = 0 Then
            ' The comparison ignores case, so "ExamLog" also counts. A Nothing `dbName` yields a
            ' Nothing string, and VB compares that as empty, giving False.
            Dim isExamLog = (dbName?.ToLower() = "examlog")
            ' The `Logs` object fills placeholder {1}, which comes right after the opening
            ' parenthesis, and placeholder {2}, which follows the last ei column.
            Dim [lib] = New Logs("ei", isExamLog)
            Strsql = String.Format(" 
CREATE TABLE {0} ( 
{1}
ei_yyyy VARCHAR(4) NOT NULL,
ei_saup VARCHAR(2) NOT NULL DEFAULT '',
ei_name VARCHAR(40) NOT NULL DEFAULT '',
ei_jumin VARCHAR(96) NOT NULL, 
ei_birth VARCHAR(8) NOT NULL DEFAULT '', 
ei_sex VARCHAR(1) NOT NULL DEFAULT '', 
ei_chart VARCHAR(8) NOT NULL DEFAULT '',
ei_jisa VARCHAR(40) NOT NULL DEFAULT '',
ei_jungno VARCHAR(20) NOT NULL DEFAULT '',
ei_gubun VARCHAR(20) NOT NULL DEFAULT '',
ei_jindan_target VARCHAR(20) NOT NULL DEFAULT '',
ei_health_center_name VARCHAR(40) NOT NULL DEFAULT '',
ei_health_center_kiho VARCHAR(20) NOT NULL DEFAULT '',
ei_searchdate VARCHAR(14) NOT NULL DEFAULT '',
ei_zipcode VARCHAR(6) NOT NULL DEFAULT '',
ei_juso VARCHAR(100) NOT NULL DEFAULT '',
ei_detailjuso VARCHAR(100) NOT NULL DEFAULT '',
ei_email VARCHAR(50) NOT NULL DEFAULT '',
ei_phone VARCHAR(20) NOT NULL DEFAULT '',
ei_mobile VARCHAR(20) NOT NULL DEFAULT '',
ei_susin VARCHAR(1) NOT NULL DEFAULT '',
{2} ", tbName, [lib].GetField, [lib].GetPrimary)
            ' Tables outside the examlog database get a unique key on year plus `ei_jumin`. In
            ' examlog, repeated pairs are allowed.
            If Not isExamLog Then
                Strsql &= vbCrLf & "UNIQUE KEY uk( ei_yyyy, ei_jumin), "
            End If
            ' This index line carries the closing parenthesis of the CREATE TABLE, so it must be
            ' appended last in every case.
            Strsql &= vbCrLf & "Index eiindex01(ei_name, ei_jumin)) "
            If WSREC.DBEtc = "4" Then
                _dbEngineService.AppendEngineQuery(Strsql)
            End If
            Call DB_EXECUTE(myCon, Strsql, dbName)
        Else
            ' Only the presence of `ei_juso` decides whether all six contact columns are added
            ' together. If `ei_juso` exists, none of the other five are checked.
            If Not FieldExist(dbName, tbName, "ei_juso") Then
                Strsql = " ALTER TABLE " & tbName & " "
                Strsql &= " ADD ei_juso VARCHAR(100) NOT NULL DEFAULT '' AFTER ei_searchdate, "
                Strsql &= " ADD ei_detailjuso VARCHAR(100) NOT NULL DEFAULT '' AFTER ei_juso, "
                Strsql &= " ADD ei_email VARCHAR(50) NOT NULL DEFAULT '' AFTER ei_detailjuso, "
                Strsql &= " ADD ei_phone VARCHAR(20) NOT NULL DEFAULT '' AFTER ei_email, "
                Strsql &= " ADD ei_mobile VARCHAR(20) NOT NULL DEFAULT '' AFTER ei_phone, "
                Strsql &= " ADD ei_susin VARCHAR(1) NOT NULL DEFAULT '' AFTER ei_mobile "
                Call DB_EXECUTE(myCon, Strsql, dbName)
            End If
            ' This block runs after the contact block, so `ei_zipcode` goes in after
            ' `ei_searchdate` and ahead of `ei_juso`. That gives searchdate, zipcode, juso,
            ' matching the CREATE layout.
            If Not FieldExist(dbName, tbName, "ei_zipcode") Then
                Strsql = " ALTER TABLE " & tbName & " "
                Strsql &= " ADD ei_zipcode VARCHAR(6) NOT NULL DEFAULT '' AFTER ei_searchdate "
                Call DB_EXECUTE(myCon, Strsql, dbName)
            End If
            ' `ei_birth` must be added before the next block, because `ei_sex` is placed AFTER
            ' `ei_birth` and that ALTER fails if birth is missing.
            If Not FieldExist(dbName, tbName, "ei_birth") Then
                Strsql = " ALTER TABLE " & tbName & " "
                Strsql &= " ADD ei_birth VARCHAR(8) NOT NULL DEFAULT '' AFTER ei_jumin "
                Call DB_EXECUTE(myCon, Strsql, dbName)
            End If
            If Not FieldExist(dbName, tbName, "ei_sex") Then
                Strsql = " ALTER TABLE " & tbName & " "
                Strsql &= " ADD ei_sex VARCHAR(1) NOT NULL DEFAULT '' AFTER ei_birth "
                Call DB_EXECUTE(myCon, Strsql, dbName)
            End If
            ' `ei_jisa` follows `ei_chart`, which exists in both new and older layouts checked
            ' here.
            If Not FieldExist(dbName, tbName, "ei_jisa") Then
                Strsql = " ALTER TABLE " & tbName & " "
                Strsql &= " ADD ei_jisa VARCHAR(40) NOT NULL DEFAULT '' AFTER ei_chart "
                Call DB_EXECUTE(myCon, Strsql, dbName)
            End If
            ' `ei_saup` is inserted right after `ei_yyyy`, ahead of `ei_name`, as in the CREATE
            ' statement.
            If Not FieldExist(dbName, tbName, "ei_saup") Then
                Strsql = " ALTER TABLE " & tbName & " "
                Strsql &= " ADD ei_saup VARCHAR(2) NOT NULL DEFAULT '' AFTER ei_yyyy "
                Call DB_EXECUTE(myCon, Strsql, dbName)
            End If
        End If
    End Sub

    Private Sub ExamGumjinTableCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal dbName As String, ByVal tbName As String)
        Dim Strsql = ""

        If _dataTable Is Nothing Then Exit Sub
        Dim dr() = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", dbName, tbName))
        If dr.Length = 0 Then
            Dim isExamLog = (dbName?.ToLower() = "examlog")
            Dim [lib] = New Logs("eg", isExamLog)
            ' `eg_eiauto` is indexed at the end of the statement, so rows can be looked up by the
            ' ei row they refer to.
            Strsql = String.Format(" 
CREATE TABLE {0} ( 
{1}
eg_eiauto BIGINT NOT NULL,
eg_yyyy VARCHAR(4) NOT NULL, 
eg_yuhyung VARCHAR(20) NOT NULL DEFAULT '', 
eg_yuhyung_name VARCHAR(20) NOT NULL DEFAULT '', 
eg_pyam_pay_pttn_cd VARCHAR(20) NOT NULL DEFAULT '', 
eg_sba_rat_cd VARCHAR(20) NOT NULL DEFAULT '', 
eg_sugumyn VARCHAR(1) NOT NULL DEFAULT '', 
eg_symd VARCHAR(8) NOT NULL DEFAULT '', 
eg_eymd VARCHAR(8) NOT NULL DEFAULT '', 
eg_health_center_name VARCHAR(40) NOT NULL DEFAULT '', 
eg_limit_yn VARCHAR(1) NOT NULL DEFAULT '', 
eg_progress VARCHAR(1) NOT NULL DEFAULT '0',
eg_question BOOLEAN NOT NULL,
eg_ctype VARCHAR(1) NOT NULL DEFAULT '', 
eg_btype VARCHAR(1) NOT NULL DEFAULT '', 
eg_a101 VARCHAR(1) NOT NULL DEFAULT '', 
eg_a102 VARCHAR(1) NOT NULL DEFAULT '', 
eg_a103 VARCHAR(1) NOT NULL DEFAULT '', 
eg_a104 VARCHAR(1) NOT NULL DEFAULT '', 
eg_a105 VARCHAR(1) NOT NULL DEFAULT '', 
eg_a106 VARCHAR(1) NOT NULL DEFAULT '', 
eg_a107 VARCHAR(1) NOT NULL DEFAULT '', 
eg_a108 VARCHAR(1) NOT NULL DEFAULT '', 
eg_a109 VARCHAR(1) NOT NULL DEFAULT '', 
{2} 
Index egindex01(eg_eiauto)) ", tbName, [lib].GetField, [lib].GetPrimary)
            If WSREC.DBEtc = "4" Then
                _dbEngineService.AppendEngineQuery(Strsql)
            End If
            Call DB_EXECUTE(myCon, Strsql, dbName)
        Else
            ' The presence of `eg_progress` alone gates both columns. `eg_question` is added AFTER
            ' `eg_progress` in the same statement, which relies on the first ADD taking effect
            ' first.
            If Not FieldExist(dbName, tbName, "eg_progress") Then
                Strsql = " ALTER TABLE " & tbName & " "
                Strsql &= " ADD eg_progress VARCHAR(1) NOT NULL DEFAULT '0' AFTER eg_limit_yn, "
                Strsql &= " ADD eg_question BOOLEAN NOT NULL AFTER eg_progress "
                Call DB_EXECUTE(myCon, Strsql, dbName)
            End If
        End If
    End Sub
    
    ''' <summary>
    ''' This routine has no upgrade branch, so an existing sugum table is never altered here.
    ''' </summary>
    Private Sub ExamSugumTableCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal dbName As String, ByVal tbName As String)
        Dim Strsql = ""

        If _dataTable Is Nothing Then Exit Sub
        Dim dr() = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", dbName, tbName))
        If dr.Length = 0 Then
            Dim isExamLog = (dbName?.ToLower() = "examlog")
            Dim [lib] = New Logs("es", isExamLog)
            ' Result rows refer back to the ei table through `es_eiauto`, which the closing index
            ' covers.
            Strsql = String.Format(" 
CREATE TABLE {0} ( 
{1}
es_eiauto BIGINT NOT NULL,
es_exam_ymd VARCHAR(8) NOT NULL DEFAULT '',
es_exam_place VARCHAR(1) NOT NULL DEFAULT '',
es_exam_code VARCHAR(20) NOT NULL DEFAULT '',
es_exam_myung VARCHAR(40) NOT NULL DEFAULT '',
es_exam_jongryu VARCHAR(20) NOT NULL DEFAULT '',
{2} 
Index esindex01(es_eiauto)) ", tbName, [lib].GetField, [lib].GetPrimary)
            If WSREC.DBEtc = "4" Then
                _dbEngineService.AppendEngineQuery(Strsql)
            End If
            Call DB_EXECUTE(myCon, Strsql, dbName)
        End If
    End Sub
    
    Private Sub ExamJupsuTableCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal dbName As String, ByVal tbName As String)
        Dim Strsql = ""

        If _dataTable Is Nothing Then Exit Sub
        Dim dr() = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", dbName, tbName))
        If dr.Length = 0 Then
            Dim isExamLog = (dbName?.ToLower() = "examlog")
            Dim [lib] = New Logs("ej", isExamLog)
            ' `ej_state` has no NOT NULL, so a row inserted without it holds NULL rather than the
            ' first ENUM value.
            Strsql = String.Format(" 
CREATE TABLE {0} ( 
{1} 
ej_eiauto BIGINT NOT NULL,
ej_ymd VARCHAR(8) NOT NULL DEFAULT '',
ej_state ENUM('검진접수', '검진대기', '검진진행', '검진완료'),
ej_chart VARCHAR(8) NOT NULL DEFAULT '',
ej_yuhyung VARCHAR(20) NOT NULL DEFAULT '',
ej_jinchal VARCHAR(2) NOT NULL DEFAULT '',
ej_boryu VARCHAR(1) NOT NULL DEFAULT '',
ej_sayu VARCHAR(20) NOT NULL DEFAULT '',
ej_jupsuyn VARCHAR(1) NOT NULL DEFAULT '',
ej_inuser VARCHAR(20) NOT NULL DEFAULT '',
ej_indate VARCHAR(14) NOT NULL DEFAULT '',
ej_upuser VARCHAR(20) NOT NULL DEFAULT '',
ej_update VARCHAR(14) NOT NULL DEFAULT '',
ej_dc VARCHAR(1) NOT NULL DEFAULT '0',
ej_dcuser VARCHAR(20) NOT NULL DEFAULT '',
ej_dcdate VARCHAR(14) NOT NULL DEFAULT '',
{2} 
Index ejindex01(ej_eiauto)) ", tbName, [lib].GetField, [lib].GetPrimary)
            If WSREC.DBEtc = "4" Then
                _dbEngineService.AppendEngineQuery(Strsql)
            End If
            Call DB_EXECUTE(myCon, Strsql, dbName)
        Else
            ' The three dc columns are added as a group after `ej_update`, gated only on `ej_dc`.
            ' New rows default `ej_dc` to '0'.
            If Not FieldExist(dbName, tbName, "ej_dc") Then
                Strsql = " ALTER TABLE " & tbName & " "
                Strsql &= " ADD ej_dc VARCHAR(1) NOT NULL DEFAULT '0' AFTER ej_update, "
                Strsql &= " ADD ej_dcuser VARCHAR(20) NOT NULL DEFAULT '' AFTER ej_dc, "
                Strsql &= " ADD ej_dcdate VARCHAR(14) NOT NULL DEFAULT '' AFTER ej_dcuser "
                Call DB_EXECUTE(myCon, Strsql, dbName)
            End If
            ' The three `ej_jinchal`, `ej_boryu` and `ej_sayu` columns go after `ej_yuhyung` and
            ' are gated only on `ej_jinchal`. This block is independent of the dc block, because
            ' their anchor columns differ.
            If Not FieldExist(dbName, tbName, "ej_jinchal") Then
                Strsql = " ALTER TABLE " & tbName & " "
                Strsql &= " ADD ej_jinchal VARCHAR(2) NOT NULL DEFAULT '' AFTER ej_yuhyung, "
                Strsql &= " ADD ej_boryu VARCHAR(1) NOT NULL DEFAULT '' AFTER ej_jinchal, "
                Strsql &= " ADD ej_sayu VARCHAR(20) NOT NULL DEFAULT '' AFTER ej_boryu "
                Call DB_EXECUTE(myCon, Strsql, dbName)
            End If
        End If
    End Sub
    
    Private Sub ExamGumjinOrderTableCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal dbName As String, ByVal tbName As String)
        Dim Strsql = ""

        If _dataTable Is Nothing Then Exit Sub
        Dim dr() = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", dbName, tbName))
        If dr.Length = 0 Then
            Dim isExamLog = (dbName?.ToLower() = "examlog")
            Dim [lib] = New Logs("go", isExamLog)
            ' Each order row carries both `go_ejauto` and `go_eiauto`, but only `go_ejauto` is
            ' indexed.
            Strsql = String.Format(" 
CREATE TABLE {0} ( 
{1}
go_ejauto BIGINT NOT NULL,
go_eiauto BIGINT NOT NULL,
go_yuhyung VARCHAR(20) NOT NULL DEFAULT '', 
go_sebuyuhyung VARCHAR(20) NOT NULL DEFAULT '', 
go_inuser VARCHAR(20) NOT NULL DEFAULT '', 
go_indate VARCHAR(20) NOT NULL DEFAULT '', 
go_upuser VARCHAR(20) NOT NULL DEFAULT '', 
go_update VARCHAR(20) NOT NULL DEFAULT '',
go_dc VARCHAR(1) NOT NULL DEFAULT '0', 
go_dcuser VARCHAR(20) NOT NULL DEFAULT '', 
go_dcdate VARCHAR(20) NOT NULL DEFAULT '',
{2} 
Index goindex01(go_ejauto)) ", tbName, [lib].GetField, [lib].GetPrimary)
            If WSREC.DBEtc = "4" Then
                _dbEngineService.AppendEngineQuery(Strsql)
            End If
            Call DB_EXECUTE(myCon, Strsql, dbName)
        Else
            ' The dc columns come after `go_update`, mirroring the jupsu table's dc trio. Here,
            ' though, the date column is 20 characters wide instead of 14.
            If Not FieldExist(dbName, tbName, "go_dc") Then
                Strsql = " ALTER TABLE " & tbName & " "
                Strsql &= " ADD go_dc VARCHAR(1) NOT NULL DEFAULT '0' AFTER go_update, "
                Strsql &= " ADD go_dcuser VARCHAR(20) NOT NULL DEFAULT '' AFTER go_dc, "
                Strsql &= " ADD go_dcdate VARCHAR(20) NOT NULL DEFAULT '' AFTER go_dcuser "
                Call DB_EXECUTE(myCon, Strsql, dbName)
            End If
            ' The presence of `go_eiauto` alone decides whether both it and `go_sebuyuhyung` are
            ' added. `go_eiauto` is added as NOT NULL with no DEFAULT.
            If Not FieldExist(dbName, tbName, "go_eiauto") Then
                Strsql = " ALTER TABLE " & tbName & " "
                Strsql &= " ADD go_eiauto BIGINT NOT NULL AFTER go_ejauto, "
                Strsql &= " ADD go_sebuyuhyung VARCHAR(20) NOT NULL DEFAULT '' AFTER go_yuhyung "
                Call DB_EXECUTE(myCon, Strsql, dbName)
            End If
        End If
    End Sub
End Class
