' Creates MySQL tables for several record types and upgrades older copies of some of them in
' place. Each private sub takes an open MySqlConnection, a database name and a table name, and
' first looks in _dataTable, whose 데이터베이스 and 테이블명 columns list known tables. If the table is not
' listed, the sub builds a CREATE TABLE IF NOT EXISTS statement. If it is listed, the sub either
' stops or runs ALTER TABLE steps, each guarded by FieldExist, FieldTypeExist or IndexExist. Every
' statement runs through DB_EXECUTE, and CREATE statements are also passed to
' _dbEngineService.AppendEngineQuery when WSREC.DBEtc is "4". _dataTable must be loaded before any
' of these subs is called, or they return without issuing SQL.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Imports Microsoft.VisualBasic

Partial Public Class clsConnection

#Region "클래스 변수 선언"
#End Region

    '''<summary> 내시경 약물 리스트 </summary>
    Private Sub EdslBatchCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Rtn As String = ""

        ' _dataTable is the only source used to decide whether the table exists. When it is
        ' Nothing, the method returns without touching the database.
        If _dataTable Is Nothing Then
            Exit Sub
        End If

        ' Select takes a DataTable filter expression with both names quoted into it. For example,
        ' DbName "a" and tbName "b" give 데이터베이스 = 'a' AND 테이블명 = 'b'. Any matching row makes
        ' Length nonzero, and then nothing is created or changed, because this method has no
        ' upgrade branch.
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
            ' The name is qualified with DbName. IF NOT EXISTS keeps the statement from failing
            ' when the server already has the table even though _dataTable had no row for it.
            Rtn = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Rtn = Rtn & " ed_gubun CHAR(1) NOT NULL, "
            Rtn = Rtn & " ed_code VARCHAR(5) NOT NULL, "
            Rtn = Rtn & " ed_sebucode VARCHAR(5) NOT NULL, "
            Rtn = Rtn & " ed_myung VARCHAR(255), "
            Rtn = Rtn & " ed_yuhyung VARCHAR(50), "
            ' The three columns form the key together, so the same ed_code may appear again under
            ' a different ed_gubun or ed_sebucode.
            Rtn = Rtn & " PRIMARY KEY ( ed_gubun, ed_code, ed_sebucode )) "

            ' The CREATE text is appended to _dbEngineService before DB_EXECUTE runs it, and only
            ' when WSREC.DBEtc is "4".
            If WSREC.DBEtc = "4" Then
                _dbEngineService.AppendEngineQuery(Rtn)
            End If

            ' DB_EXECUTE receives DbName as well as the statement, which already names the
            ' database.
            DB_EXECUTE(myCon, Rtn, DbName)
        Else
            Exit Sub
        End If


    End Sub

    ''' <summary>
    ''' This follows the same check-then-create flow as EdslBatchCreate and has no upgrade path. If
    ''' _dataTable already lists the table, its columns are left as they are even when they differ
    ''' from the ones below.
    ''' </summary>
    Private Sub I0601Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Rtn As String = ""

        If _dataTable Is Nothing Then
            Exit Sub
        End If

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
            Rtn = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Rtn = Rtn & " i0601_tongno VARCHAR(10) NOT NULL, "
            Rtn = Rtn & " i0601_seosikno VARCHAR(4) NOT NULL, "
            Rtn = Rtn & " i0601_yoyangkiho VARCHAR(8) NOT NULL, "
            Rtn = Rtn & " i0601_damdang VARCHAR(20) DEFAULT '', "
            Rtn = Rtn & " i0601_chamjo TEXT , "
            ' The key is tongno, seosikno and yoyangkiho. i0601_damdang defaults to an empty
            ' string, while the TEXT column i0601_chamjo has no default and stays NULL when an
            ' insert omits it.
            Rtn = Rtn & " PRIMARY KEY ( i0601_tongno, i0601_seosikno, i0601_yoyangkiho )) "

            If WSREC.DBEtc = "4" Then
                _dbEngineService.AppendEngineQuery(Rtn)
            End If

            DB_EXECUTE(myCon, Rtn, DbName)
        Else
            Exit Sub
        End If


    End Sub

    ''' <summary>
    ''' This is also create-only. The four-column key allows many i0602_lineno rows under one
    ''' combination of tongno, sinno and singubun.
    ''' </summary>
    Private Sub I0602Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Rtn As String = ""

        If _dataTable Is Nothing Then
            Exit Sub
        End If

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
            Rtn = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Rtn = Rtn & " i0602_tongno VARCHAR(10) NOT NULL, "
            Rtn = Rtn & " i0602_sinno VARCHAR(10) NOT NULL, "
            Rtn = Rtn & " i0602_singubun VARCHAR(1) NOT NULL, "
            Rtn = Rtn & " i0602_lineno VARCHAR(3) NOT NULL, "
            Rtn = Rtn & " i0602_jojaegubun VARCHAR(1) DEFAULT '', "
            Rtn = Rtn & " i0602_infogubun VARCHAR(1) DEFAULT '', "
            Rtn = Rtn & " i0602_sinpcode VARCHAR(8) DEFAULT '', "
            Rtn = Rtn & " i0602_pmyung VARCHAR(140) DEFAULT '', "
            Rtn = Rtn & " i0602_infoneyong TEXT , "
            Rtn = Rtn & " i0602_dataneyong TEXT , "
            Rtn = Rtn & " i0602_guibsu VARCHAR(7) DEFAULT '', "
            ' i0602_lineno is VARCHAR(3), so it orders as text: '10' sorts before '9' unless
            ' values are zero-padded.
            Rtn = Rtn & " PRIMARY KEY ( i0602_tongno, i0602_sinno, i0602_singubun, i0602_lineno )) "

            If WSREC.DBEtc = "4" Then
                _dbEngineService.AppendEngineQuery(Rtn)
            End If

            DB_EXECUTE(myCon, Rtn, DbName)
        Else
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' This is create-only, with the same four-part key layout as I0602Create and a single data
    ''' column beyond the key.
    ''' </summary>
    Private Sub I0603Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Rtn As String = ""

        If _dataTable Is Nothing Then
            Exit Sub
        End If

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
            Rtn = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Rtn = Rtn & " i0603_tongno VARCHAR(10) NOT NULL, "
            Rtn = Rtn & " i0603_sinno VARCHAR(10) NOT NULL, "
            Rtn = Rtn & " i0603_singubun VARCHAR(1) NOT NULL, "
            Rtn = Rtn & " i0603_lineno VARCHAR(3) NOT NULL, "
            Rtn = Rtn & " i0603_datagubun VARCHAR(3) DEFAULT '', "
            Rtn = Rtn & " PRIMARY KEY ( i0603_tongno, i0603_sinno, i0603_singubun, i0603_lineno )) "

            If WSREC.DBEtc = "4" Then
                _dbEngineService.AppendEngineQuery(Rtn)
            End If

            DB_EXECUTE(myCon, Rtn, DbName)
        Else
            Exit Sub
        End If


    End Sub

    ''' <summary>
    ''' This creates the table, or upgrades an existing table that lacks bj_subindex to the
    ''' three-column key.
    ''' </summary>
    Private Sub BaseJumsuCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Rtn As String = ""

        If _dataTable Is Nothing Then
            Exit Sub
        End If

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
            Rtn = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Rtn = Rtn & " bj_index VARCHAR(1) NOT NULL, "
            Rtn = Rtn & " bj_subindex VARCHAR(1) NOT NULL DEFAULT '0', "
            Rtn = Rtn & " bj_ymd VARCHAR(8) NOT NULL, "
            ' bj_jumsu is DOUBLE, while the five bj_gasanyul columns are single-precision FLOAT
            ' and keep only about seven significant digits.
            Rtn = Rtn & " bj_jumsu DOUBLE DEFAULT 0, "
            Rtn = Rtn & " bj_gasanyul4 FLOAT DEFAULT 0, "
            Rtn = Rtn & " bj_gasanyul5 FLOAT DEFAULT 0, "
            Rtn = Rtn & " bj_gasanyul6 FLOAT DEFAULT 0, "
            Rtn = Rtn & " bj_gasanyul7 FLOAT DEFAULT 0, "
            Rtn = Rtn & " bj_gasanyul8 FLOAT DEFAULT 0, "
            Rtn = Rtn & " PRIMARY KEY ( bj_index, bj_subindex, bj_ymd )) "

            If WSREC.DBEtc = "4" Then
                _dbEngineService.AppendEngineQuery(Rtn)
            End If

            DB_EXECUTE(myCon, Rtn, DbName)
        Else
            ' A missing bj_subindex is taken as the sign of the older layout, so this ALTER runs
            ' at most once per table.
            If FieldExist(DbName, tbName, "bj_subindex") = False Then
                ' Dropping the key, adding the column and adding the new key happen in one ALTER
                ' statement. Existing rows take bj_subindex '0' from the DEFAULT before the wider
                ' key is built. For example, two rows with bj_index '1' and different bj_ymd
                ' values become ('1','0',first) and ('1','0',second), so they stay distinct.
                Rtn = " ALTER TABLE " & DbName & "." & tbName & " "
                Rtn = Rtn & " DROP PRIMARY KEY, "
                Rtn = Rtn & " ADD bj_subindex VARCHAR(1) NOT NULL DEFAULT '0' AFTER bj_index, "
                Rtn = Rtn & " ADD PRIMARY KEY ( bj_index, bj_subindex, bj_ymd ) "

                ' This ALTER goes only to DB_EXECUTE. It is not appended to _dbEngineService even
                ' when WSREC.DBEtc is "4".
                DB_EXECUTE(myCon, Rtn, DbName)
            End If

            Exit Sub
        End If


    End Sub


    ''' <summary>
    ''' This creates the table, or changes bc_yscode on an existing table to VARCHAR(20).
    ''' </summary>
    Private Sub BatchCodeCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Rtn As String = ""

        If _dataTable Is Nothing Then
            Exit Sub
        End If

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
            Rtn = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Rtn = Rtn & " bc_gubun VARCHAR(2) NOT NULL, "
            Rtn = Rtn & " bc_index VARCHAR(2) NOT NULL, "
            Rtn = Rtn & " bc_yscode VARCHAR(20) NOT NULL, "
            Rtn = Rtn & " bc_ysmyung VARCHAR(255) DEFAULT '', "
            Rtn = Rtn & " bc_myung VARCHAR(255) DEFAULT '', "
            Rtn = Rtn & " bc_etc1 VARCHAR(255) DEFAULT '', "
            Rtn = Rtn & " bc_etc2 VARCHAR(255) DEFAULT '', "
            Rtn = Rtn & " bc_etc3 VARCHAR(255) DEFAULT '', "
            Rtn = Rtn & " PRIMARY KEY ( bc_gubun, bc_index, bc_yscode )) "

            If WSREC.DBEtc = "4" Then
                _dbEngineService.AppendEngineQuery(Rtn)
            End If

            DB_EXECUTE(myCon, Rtn, DbName)
        Else
            ' The MODIFY below runs whenever FieldTypeExist does not report bc_yscode as having
            ' the type text "VARCHAR(20)".
            If FieldTypeExist(DbName, tbName, "bc_yscode", "VARCHAR(20)") = False Then

                ' MODIFY replaces the whole column definition, so NOT NULL is written again here.
                ' Unlike most statements in these methods, this one names the table without the
                ' DbName prefix.
                Rtn = " ALTER TABLE " & tbName & " "
                Rtn = Rtn & " MODIFY bc_yscode VARCHAR(20) NOT NULL "

                DB_EXECUTE(myCon, Rtn, DbName)
            End If

            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' This creates the table, or moves an older one forward through a fixed series of guarded
    ''' ALTER steps. Each step checks its own marker column, so none of them runs on a table that
    ''' already has the current layout.
    ''' </summary>
    Private Sub BesikCodeCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Rtn As String = ""

        If _dataTable Is Nothing Then
            Exit Sub
        End If

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
            Rtn = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Rtn = Rtn & " bc_yanghan CHAR(2) NOT NULL, "
            Rtn = Rtn & " bc_index VARCHAR(1) NOT NULL DEFAULT '0', "
            Rtn = Rtn & " bc_yuhyung VARCHAR(2) NOT NULL, "
            Rtn = Rtn & " bc_gubun VARCHAR(2) NOT NULL, "
            Rtn = Rtn & " bc_secode VARCHAR(2) NOT NULL, "
            Rtn = Rtn & " bc_startymd VARCHAR(8) NOT NULL DEFAULT '19950101', "
            Rtn = Rtn & " bc_semyung VARCHAR(255) DEFAULT '', "
            Rtn = Rtn & " bc_yscode1 VARCHAR(20) DEFAULT '', "
            Rtn = Rtn & " bc_yscode2 VARCHAR(20) DEFAULT '', "
            Rtn = Rtn & " bc_yscode VARCHAR(20) DEFAULT '', "
            Rtn = Rtn & " bc_syscode1 VARCHAR(20) DEFAULT '', "
            Rtn = Rtn & " bc_syscode2 VARCHAR(20) DEFAULT '', "
            Rtn = Rtn & " bc_sgubun VARCHAR(2) NOT NULL, "
            Rtn = Rtn & " bc_endymd VARCHAR(8) DEFAULT '99991231', "
            Rtn = Rtn & " bc_calory VARCHAR(20) DEFAULT '', "
            Rtn = Rtn & " bc_etc1 VARCHAR(255) DEFAULT '', "
            Rtn = Rtn & " bc_etc2 VARCHAR(255) DEFAULT '', "
            Rtn = Rtn & " bc_etc3 VARCHAR(255) DEFAULT '', "
            ' bc_startymd is part of the seven-column key, so one code combination can hold
            ' several rows with different start dates. bc_endymd is not part of the key.
            Rtn = Rtn & " PRIMARY KEY ( bc_yanghan, bc_index, bc_yuhyung, bc_gubun, bc_secode, bc_sgubun, bc_startymd )) "

            If WSREC.DBEtc = "4" Then
                _dbEngineService.AppendEngineQuery(Rtn)
            End If

            DB_EXECUTE(myCon, Rtn, DbName)
        Else
            ' This block must run before the bc_endymd step below. That step places bc_endymd
            ' AFTER bc_sgubun and could not do so while bc_sgubun is missing.
            If FieldExist(DbName, tbName, "bc_sgubun") = False Then
                Rtn = " ALTER TABLE " & DbName & "." & tbName & " "
                ' The key is dropped in a separate statement before bc_sgubun and the bc_etc
                ' columns are added. It is rebuilt with bc_sgubun in a third statement.
                Rtn = Rtn & " DROP PRIMARY KEY "
                DB_EXECUTE(myCon, Rtn, DbName)

                Rtn = " ALTER TABLE " & DbName & "." & tbName & " "
                Rtn = Rtn & " ADD bc_sgubun VARCHAR(2) NOT NULL, "
                Rtn = Rtn & " ADD bc_etc1 VARCHAR(255) DEFAULT '', "
                Rtn = Rtn & " ADD bc_etc2 VARCHAR(255) DEFAULT '', "
                Rtn = Rtn & " ADD bc_etc3 VARCHAR(255) DEFAULT '' "

                DB_EXECUTE(myCon, Rtn, DbName)

                Rtn = " ALTER TABLE " & DbName & "." & tbName & " "
                ' This six-column key is an intermediate form. On a table that also lacks
                ' bc_startymd, the step further down replaces it with the seven-column key.
                Rtn = Rtn & " ADD PRIMARY KEY ( bc_yanghan, bc_index, bc_yuhyung, bc_gubun, bc_secode, bc_sgubun ) "

                DB_EXECUTE(myCon, Rtn, DbName)
            End If

            ' bc_calory is placed AFTER bc_endymd, so these two steps must stay in this order.
            If FieldExist(DbName, tbName, "bc_endymd") = False Then

                Rtn = " ALTER TABLE " & DbName & "." & tbName & " "
                Rtn = Rtn & " ADD bc_endymd VARCHAR(8) DEFAULT '99991231' AFTER bc_sgubun "

                DB_EXECUTE(myCon, Rtn, DbName)
            End If
            If FieldExist(DbName, tbName, "bc_calory") = False Then

                Rtn = " ALTER TABLE " & DbName & "." & tbName & " "
                Rtn = Rtn & " ADD bc_calory VARCHAR(20) DEFAULT '' AFTER bc_endymd "

                DB_EXECUTE(myCon, Rtn, DbName)
            End If

            ' On a table with none of the newer columns, the steps run in this order: drop the
            ' key, add bc_sgubun and bc_etc1-3, build a six-column key, add bc_endymd and
            ' bc_calory, then here drop that key and build the seven-column one. Existing rows
            ' take bc_startymd from its DEFAULT, so keys that were unique stay unique.
            If FieldExist(DbName, tbName, "bc_startymd") = False Then
                Rtn = " ALTER TABLE " & DbName & "." & tbName & " "
                Rtn = Rtn & " DROP PRIMARY KEY, "
                Rtn = Rtn & " ADD bc_startymd VARCHAR(8) NOT NULL DEFAULT '19950101' AFTER bc_secode, "
                Rtn = Rtn & " ADD PRIMARY KEY ( bc_yanghan, bc_index, bc_yuhyung, bc_gubun, bc_secode, bc_sgubun, bc_startymd ) "

                DB_EXECUTE(myCon, Rtn, DbName)
            End If

            ' The type of bc_yscode1 alone decides whether all five code columns are modified, in
            ' one statement that names the table without DbName.
            If FieldTypeExist(DbName, tbName, "bc_yscode1", "VARCHAR(20)") = False Then

                Rtn = " ALTER TABLE " & tbName & " "
                Rtn = Rtn & " MODIFY bc_yscode1 VARCHAR(20) DEFAULT '', "
                Rtn = Rtn & " MODIFY bc_yscode2 VARCHAR(20) DEFAULT '', "
                Rtn = Rtn & " MODIFY bc_yscode VARCHAR(20) DEFAULT '', "
                Rtn = Rtn & " MODIFY bc_syscode1 VARCHAR(20) DEFAULT '', "
                Rtn = Rtn & " MODIFY bc_syscode2 VARCHAR(20) DEFAULT '' "

                DB_EXECUTE(myCon, Rtn, DbName)
            End If

            Exit Sub
        End If


    End Sub
    ''' <summary>
    ''' This creates the table with a column set built partly by the Logs helper, or upgrades an
    ''' existing one. Groups of indexes and columns are added, each group guarded by one marker.
    ''' </summary>
    Private Sub BesikListCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        ' IsLog(DbName) is evaluated before the _dataTable check, even on calls that then return
        ' early. Its result is passed to the Logs constructor together with the "bl" prefix.
        Dim IsLogBlField As Boolean = IsLog(DbName)
        Dim Rtn As String = ""


        If _dataTable Is Nothing Then
            Exit Sub
        End If

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
            ' objectLogs supplies two text fragments. GetField fills slot {2} ahead of bl_yh, and
            ' GetPrimary fills slot {3} between bl_etc15 and the INDEX list.
            Dim objectLogs As New Logs("bl", IsLogBlField)


            ' For the CREATE to parse, the GetField fragment must be empty or end with a comma,
            ' because bl_yh follows it directly. The GetPrimary fragment must also be empty or end
            ' with a comma, because bl_etc15's line already ends with one and the INDEX list
            ' follows. Any key comes only from GetPrimary, and the seven INDEX entries are
            ' non-unique.
            Rtn = String.Format(" " & vbCrLf &
                "CREATE TABLE IF NOT EXISTS {0}.{1} ( " & vbCrLf &
                "{2}" & vbCrLf &
                "bl_yh VARCHAR(1) DEFAULT '0', " & vbCrLf &
                "bl_saup VARCHAR(2) DEFAULT '', " & vbCrLf &
                "bl_chart VARCHAR(8) DEFAULT '', " & vbCrLf &
                "bl_ymd VARCHAR(8) NOT NULL, " & vbCrLf &
                "bl_ibymd VARCHAR(8) NOT NULL, " & vbCrLf &
                "bl_bscode VARCHAR(9) DEFAULT '', " & vbCrLf &
                "bl_suname VARCHAR(50) DEFAULT '', " & vbCrLf &
                "bl_sex VARCHAR(1) DEFAULT '', " & vbCrLf &
                "bl_nai VARCHAR(3) DEFAULT '', " & vbCrLf &
                "bl_b_chk VARCHAR(1) DEFAULT '0', " & vbCrLf &
                "bl_b_gubun VARCHAR(20) DEFAULT '', " & vbCrLf &
                "bl_b_name VARCHAR(255) DEFAULT '', " & vbCrLf &
                "bl_b_bgubun VARCHAR(20) DEFAULT '', " & vbCrLf &
                "bl_b_bname VARCHAR(255) DEFAULT '', " & vbCrLf &
                "bl_b_calory VARCHAR(20) DEFAULT '', " & vbCrLf &
                "bl_b_inuser VARCHAR(20) DEFAULT '', " & vbCrLf &
                "bl_b_indate VARCHAR(20) DEFAULT '', " & vbCrLf &
                "bl_b_upuser VARCHAR(20) DEFAULT '', " & vbCrLf &
                "bl_b_update VARCHAR(20) DEFAULT '', " & vbCrLf &
                "bl_b_user VARCHAR(20) DEFAULT '', " & vbCrLf &
                "bl_b_date VARCHAR(20) DEFAULT '', " & vbCrLf &
                "bl_b_cancel VARCHAR(1) DEFAULT '0', " & vbCrLf &
                "bl_b_causer VARCHAR(20) DEFAULT '', " & vbCrLf &
                "bl_b_cadate VARCHAR(20) DEFAULT '', " & vbCrLf &
                "bl_b_memo VARCHAR(255) DEFAULT '', " & vbCrLf &
                "bl_b_rein VARCHAR(1) NOT NULL DEFAULT '0'," & vbCrLf &
                "bl_l_chk VARCHAR(1) DEFAULT '0', " & vbCrLf &
                "bl_l_gubun VARCHAR(20) DEFAULT '', " & vbCrLf &
                "bl_l_name VARCHAR(255) DEFAULT '', " & vbCrLf &
                "bl_l_bgubun VARCHAR(20) DEFAULT '', " & vbCrLf &
                "bl_l_bname VARCHAR(255) DEFAULT '', " & vbCrLf &
                "bl_l_calory VARCHAR(20) DEFAULT '', " & vbCrLf &
                "bl_l_inuser VARCHAR(20) DEFAULT '', " & vbCrLf &
                "bl_l_indate VARCHAR(20) DEFAULT '', " & vbCrLf &
                "bl_l_upuser VARCHAR(20) DEFAULT '', " & vbCrLf &
                "bl_l_update VARCHAR(20) DEFAULT '', " & vbCrLf &
                "bl_l_user VARCHAR(20) DEFAULT '', " & vbCrLf &
                "bl_l_date VARCHAR(20) DEFAULT '', " & vbCrLf &
                "bl_l_cancel VARCHAR(1) DEFAULT '0', " & vbCrLf &
                "bl_l_causer VARCHAR(20) DEFAULT '', " & vbCrLf &
                "bl_l_cadate VARCHAR(20) DEFAULT '', " & vbCrLf &
                "bl_l_memo VARCHAR(255) DEFAULT '', " & vbCrLf &
                "bl_l_rein VARCHAR(1) NOT NULL DEFAULT '0'," & vbCrLf &
                "bl_d_chk VARCHAR(1) DEFAULT '0', " & vbCrLf &
                "bl_d_gubun VARCHAR(20) DEFAULT '', " & vbCrLf &
                "bl_d_name VARCHAR(255) DEFAULT '', " & vbCrLf &
                "bl_d_bgubun VARCHAR(20) DEFAULT '', " & vbCrLf &
                "bl_d_bname VARCHAR(255) DEFAULT '', " & vbCrLf &
                "bl_d_calory VARCHAR(20) DEFAULT '', " & vbCrLf &
                "bl_d_inuser VARCHAR(20) DEFAULT '', " & vbCrLf &
                "bl_d_indate VARCHAR(20) DEFAULT '', " & vbCrLf &
                "bl_d_upuser VARCHAR(20) DEFAULT '', " & vbCrLf &
                "bl_d_update VARCHAR(20) DEFAULT '', " & vbCrLf &
                "bl_d_user VARCHAR(20) DEFAULT '', " & vbCrLf &
                "bl_d_date VARCHAR(20) DEFAULT '', " & vbCrLf &
                "bl_d_cancel VARCHAR(1) DEFAULT '0', " & vbCrLf &
                "bl_d_causer VARCHAR(20) DEFAULT '', " & vbCrLf &
                "bl_d_cadate VARCHAR(20) DEFAULT '', " & vbCrLf &
                "bl_d_memo VARCHAR(255) DEFAULT '', " & vbCrLf &
                "bl_d_rein VARCHAR(1) NOT NULL DEFAULT '0'," & vbCrLf &
                "bl_k_chk VARCHAR(1) DEFAULT '0', " & vbCrLf &
                "bl_k_gubun VARCHAR(20) DEFAULT '', " & vbCrLf &
                "bl_k_name VARCHAR(255) DEFAULT '', " & vbCrLf &
                "bl_k_bgubun VARCHAR(20) DEFAULT '', " & vbCrLf &
                "bl_k_bname VARCHAR(255) DEFAULT '', " & vbCrLf &
                "bl_k_calory VARCHAR(20) DEFAULT '', " & vbCrLf &
                "bl_k_inuser VARCHAR(20) DEFAULT '', " & vbCrLf &
                "bl_k_indate VARCHAR(20) DEFAULT '', " & vbCrLf &
                "bl_k_upuser VARCHAR(20) DEFAULT '', " & vbCrLf &
                "bl_k_update VARCHAR(20) DEFAULT '', " & vbCrLf &
                "bl_k_user VARCHAR(20) DEFAULT '', " & vbCrLf &
                "bl_k_date VARCHAR(20) DEFAULT '', " & vbCrLf &
                "bl_k_cancel VARCHAR(1) DEFAULT '0', " & vbCrLf &
                "bl_k_causer VARCHAR(20) DEFAULT '', " & vbCrLf &
                "bl_k_cadate VARCHAR(20) DEFAULT '', " & vbCrLf &
                "bl_k_memo VARCHAR(255) DEFAULT '', " & vbCrLf &
                "bl_k_rein VARCHAR(1) NOT NULL DEFAULT '0'," & vbCrLf &
                "bl_ycheck VARCHAR(1) DEFAULT '0', " & vbCrLf &
                "bl_yuser VARCHAR(20) DEFAULT '', " & vbCrLf &
                "bl_ydate VARCHAR(20) DEFAULT '' , " & vbCrLf &
                "bl_ymemo VARCHAR(255) DEFAULT '', " & vbCrLf &
                "bl_yupuser VARCHAR(20) DEFAULT '', " & vbCrLf &
                "bl_yupdate VARCHAR(20) DEFAULT '', " & vbCrLf &
                "bl_ydc VARCHAR(1) DEFAULT '0', " & vbCrLf &
                "bl_ydcuser VARCHAR(20) DEFAULT '', " & vbCrLf &
                "bl_ydcdate VARCHAR(20) DEFAULT '', " & vbCrLf &
                "bl_etc1 VARCHAR(255) DEFAULT '', " & vbCrLf &
                "bl_etc2 VARCHAR(255) DEFAULT '', " & vbCrLf &
                "bl_etc3 VARCHAR(255) DEFAULT '', " & vbCrLf &
                "bl_etc4 VARCHAR(255) DEFAULT '', " & vbCrLf &
                "bl_etc5 VARCHAR(255) DEFAULT '', " & vbCrLf &
                "bl_etc6 VARCHAR(255) DEFAULT '', " & vbCrLf &
                "bl_etc7 VARCHAR(255) DEFAULT '', " & vbCrLf &
                "bl_etc8 VARCHAR(255) DEFAULT '', " & vbCrLf &
                "bl_etc9 VARCHAR(255) DEFAULT '', " & vbCrLf &
                "bl_etc10 VARCHAR(255) DEFAULT '', " & vbCrLf &
                "bl_etc11 VARCHAR(50) NOT NULL, " & vbCrLf &
                "bl_etc12 VARCHAR(50) NOT NULL, " & vbCrLf &
                "bl_etc13 VARCHAR(50) NOT NULL, " & vbCrLf &
                "bl_etc14 VARCHAR(50) NOT NULL, " & vbCrLf &
                "bl_etc15 VARCHAR(50) NOT NULL," & vbCrLf &
                "{3}" & vbCrLf &
                "INDEX blIndex ( bl_yh, bl_saup, bl_ymd, bl_bscode, bl_chart )," & vbCrLf &
                "INDEX blIndex2 ( bl_saup, bl_chart, bl_ymd ), " & vbCrLf &
                "INDEX emrblindex1 ( bl_ymd, bl_b_gubun, bl_b_bgubun, bl_b_cancel ), " & vbCrLf &
                "INDEX emrblindex2 ( bl_ymd, bl_d_gubun, bl_d_bgubun, bl_d_cancel ), " & vbCrLf &
                "INDEX emrblindex3 ( bl_ymd, bl_l_gubun, bl_l_bgubun, bl_l_cancel ), " & vbCrLf &
                "INDEX emrblindex4 ( bl_ymd, bl_k_gubun, bl_k_bgubun, bl_k_cancel ), " & vbCrLf &
                "INDEX blindex01(bl_ibymd)) ", DbName, tbName, objectLogs.GetField, objectLogs.GetPrimary)

            ' Only this CREATE is appended for DBEtc "4". None of the ALTER statements in the
            ' branch below are.
            If WSREC.DBEtc = "4" Then
                _dbEngineService.AppendEngineQuery(Rtn)
            End If

            DB_EXECUTE(myCon, Rtn, DbName)
        Else
            ' emrblindex2 is the marker for all four emr indexes, which are added together in one
            ' ALTER. blIndex, blIndex2 and blindex01 are not checked here.
            If IndexExist(DbName, tbName, "emrblindex2") = False Then
                Rtn = " ALTER TABLE " & DbName & "." & tbName & " "
                Rtn = Rtn & " ADD INDEX emrblindex1 ( bl_ymd, bl_b_gubun, bl_b_bgubun, bl_b_cancel ), "
                Rtn = Rtn & " ADD INDEX emrblindex2 ( bl_ymd, bl_d_gubun, bl_d_bgubun, bl_d_cancel ), "
                Rtn = Rtn & " ADD INDEX emrblindex3 ( bl_ymd, bl_l_gubun, bl_l_bgubun, bl_l_cancel ), "
                Rtn = Rtn & " ADD INDEX emrblindex4 ( bl_ymd, bl_k_gubun, bl_k_bgubun, bl_k_cancel ) "
                DB_EXECUTE(myCon, Rtn, DbName)
            End If

            ' bl_b_calory is the marker for the calory group. Each of the four columns is placed
            ' after its matching _bname column.
            If FieldExist(DbName, tbName, "bl_b_calory") = False Then
                Rtn = " ALTER TABLE " & DbName & "." & tbName & " "
                Rtn = Rtn & " ADD bl_b_calory VARCHAR(20) DEFAULT '' AFTER bl_b_bname, "
                Rtn = Rtn & " ADD bl_l_calory VARCHAR(20) DEFAULT '' AFTER bl_l_bname, "
                Rtn = Rtn & " ADD bl_d_calory VARCHAR(20) DEFAULT '' AFTER bl_d_bname, "
                Rtn = Rtn & " ADD bl_k_calory VARCHAR(20) DEFAULT '' AFTER bl_k_bname "
                DB_EXECUTE(myCon, Rtn, DbName)
            End If

            ' bl_ycheck is the marker for nine columns chained with AFTER. Each column is placed
            ' after the one added just before it in the same statement, starting after bl_k_memo.
            If FieldExist(DbName, tbName, "bl_ycheck") = False Then
                Rtn = " ALTER TABLE " & DbName & "." & tbName & " "
                Rtn = Rtn & " ADD bl_ycheck VARCHAR(1) DEFAULT '0' AFTER bl_k_memo, "
                Rtn = Rtn & " ADD bl_yuser VARCHAR(20) DEFAULT '' AFTER bl_ycheck, "
                Rtn = Rtn & " ADD bl_ydate VARCHAR(20) DEFAULT '' AFTER bl_yuser, "
                Rtn = Rtn & " ADD bl_ymemo VARCHAR(255) DEFAULT '' AFTER bl_ydate,  "
                Rtn = Rtn & " ADD bl_yupuser VARCHAR(20) DEFAULT '' AFTER bl_ymemo, "
                Rtn = Rtn & " ADD bl_yupdate VARCHAR(20) DEFAULT '' AFTER bl_yupuser, "
                Rtn = Rtn & " ADD bl_ydc VARCHAR(1) DEFAULT '0' AFTER bl_yupdate, "
                Rtn = Rtn & " ADD bl_ydcuser VARCHAR(20) DEFAULT '' AFTER bl_ydc, "
                Rtn = Rtn & " ADD bl_ydcdate VARCHAR(20) DEFAULT '' AFTER bl_ydcuser "
                DB_EXECUTE(myCon, Rtn, DbName)
            End If

            ' bl_ibymd is added NOT NULL with no DEFAULT, together with its blindex01 index. This
            ' statement names the table without the DbName prefix.
            If FieldExist(DbName, tbName, "bl_ibymd") = False Then
                Rtn = " ALTER TABLE " & tbName & " "
                Rtn = Rtn & " ADD bl_ibymd VARCHAR(8) NOT NULL AFTER bl_ymd, "
                Rtn = Rtn & " ADD INDEX blindex01(bl_ibymd) "
                DB_EXECUTE(myCon, Rtn, DbName)
            End If

            ' bl_b_rein is the marker for nine columns. The four rein flags go after their _memo
            ' columns. bl_etc11 to bl_etc15 are NOT NULL with no DEFAULT and, having no AFTER
            ' clause, go to the end of the table.
            If FieldExist(DbName, tbName, "bl_b_rein") = False Then
                Rtn = " " & vbCrLf &
                    "ALTER TABLE " & tbName & " " & vbCrLf &
                    "ADD bl_b_rein VARCHAR(1) NOT NULL DEFAULT '0' AFTER bl_b_memo, " & vbCrLf &
                    "ADD bl_l_rein VARCHAR(1) NOT NULL DEFAULT '0' AFTER bl_l_memo, " & vbCrLf &
                    "ADD bl_d_rein VARCHAR(1) NOT NULL DEFAULT '0' AFTER bl_d_memo, " & vbCrLf &
                    "ADD bl_k_rein VARCHAR(1) NOT NULL DEFAULT '0' AFTER bl_k_memo, " & vbCrLf &
                    "ADD bl_etc11 VARCHAR(50) NOT NULL, " & vbCrLf &
                    "ADD bl_etc12 VARCHAR(50) NOT NULL, " & vbCrLf &
                    "ADD bl_etc13 VARCHAR(50) NOT NULL, " & vbCrLf &
                    "ADD bl_etc14 VARCHAR(50) NOT NULL, " & vbCrLf &
                    "ADD bl_etc15 VARCHAR(50) NOT NULL "

                DB_EXECUTE(myCon, Rtn, DbName)
            End If

            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' This is create-only, like the I06 methods. An existing table is never altered here.
    ''' </summary>
    Private Sub DurReasonCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Rtn As String = ""

        If _dataTable Is Nothing Then
            Exit Sub
        End If

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
            Rtn = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Rtn = Rtn & " durr_saup VARCHAR(2) NOT NULL, "
            Rtn = Rtn & " durr_weibgu VARCHAR(1) NOT NULL, "
            Rtn = Rtn & " durr_chart VARCHAR(8) NOT NULL, "
            Rtn = Rtn & " durr_yuhyung VARCHAR(2) NOT NULL, "
            Rtn = Rtn & " durr_jinchal VARCHAR(2) NOT NULL, "
            Rtn = Rtn & " durr_ymd VARCHAR(8) NOT NULL, "
            Rtn = Rtn & " durr_ycode VARCHAR(9) NOT NULL, "
            Rtn = Rtn & " durr_dycode VARCHAR(9) NOT NULL, "
            Rtn = Rtn & " durr_type VARCHAR(1) NOT NULL DEFAULT '0', "
            Rtn = Rtn & " durr_durcnt INTEGER DEFAULT 0, "
            Rtn = Rtn & " durr_end VARCHAR(1) DEFAULT '0', "
            Rtn = Rtn & " durr_isurerType VARCHAR(1) DEFAULT '', "

            Rtn = Rtn & " durr_yoyangkiho VARCHAR(8) DEFAULT '', "
            Rtn = Rtn & " durr_suname VARCHAR(40) DEFAULT '', "
            Rtn = Rtn & " durr_jumin VARCHAR(48) DEFAULT '', "
            Rtn = Rtn & " durr_symd VARCHAR(8) DEFAULT '', "

            Rtn = Rtn & " durr_gyobukiho VARCHAR(8) DEFAULT '', "
            Rtn = Rtn & " durr_gyobu VARCHAR(13) DEFAULT '', "
            Rtn = Rtn & " durr_telephone VARCHAR(20) DEFAULT '', "
            Rtn = Rtn & " durr_message VARCHAR(255) DEFAULT '', "
            Rtn = Rtn & " durr_reason TEXT, "

            Rtn = Rtn & " durr_usetogether INTEGER DEFAULT 0, "
            Rtn = Rtn & " durr_agelimit VARCHAR(100) DEFAULT '', "
            Rtn = Rtn & " durr_agelimival VARCHAR(100) DEFAULT '', "
            Rtn = Rtn & " durr_agelimiunit VARCHAR(100) DEFAULT '', "
            Rtn = Rtn & " durr_safetype VARCHAR(100) DEFAULT '', "

            Rtn = Rtn & " durr_doubleycode VARCHAR(9) DEFAULT '', "
            Rtn = Rtn & " durr_yakgu VARCHAR(100) DEFAULT '', "
            Rtn = Rtn & " durr_wecode VARCHAR(2) DEFAULT '', "
            Rtn = Rtn & " durr_yname VARCHAR(255) DEFAULT '', "
            Rtn = Rtn & " durr_sungbun VARCHAR(9) DEFAULT '', "
            Rtn = Rtn & " durr_sungname VARCHAR(255) DEFAULT '', "
            ' The durr_d columns repeat the set from durr_yakgu to durr_chongto under a d prefix.
            ' In both sets the toyak value is FLOAT and the other numeric columns are INTEGER
            ' defaulting to 0.
            Rtn = Rtn & " durr_htoyak FLOAT DEFAULT 0, "
            Rtn = Rtn & " durr_haesu INTEGER DEFAULT 0, "
            Rtn = Rtn & " durr_chongto INTEGER DEFAULT 0, "
            Rtn = Rtn & " durr_dyakgu VARCHAR(100) DEFAULT '', "
            Rtn = Rtn & " durr_dwecode VARCHAR(2) DEFAULT '', "
            Rtn = Rtn & " durr_dyname VARCHAR(255) DEFAULT '', "
            Rtn = Rtn & " durr_dsungbun VARCHAR(9) DEFAULT '', "
            Rtn = Rtn & " durr_dsungname VARCHAR(255) DEFAULT '', "
            Rtn = Rtn & " durr_dhtoyak FLOAT DEFAULT 0, "
            Rtn = Rtn & " durr_dhaesu INTEGER DEFAULT 0, "
            Rtn = Rtn & " durr_dchongto INTEGER DEFAULT 0, "
            Rtn = Rtn & " durr_file VARCHAR(100) DEFAULT '', "
            Rtn = Rtn & " durr_etc1 VARCHAR(255) DEFAULT '', "
            Rtn = Rtn & " durr_etc2 VARCHAR(255) DEFAULT '', "
            Rtn = Rtn & " durr_etc3 VARCHAR(255) DEFAULT '', "
            Rtn = Rtn & " durr_etc4 VARCHAR(255) DEFAULT '', "
            Rtn = Rtn & " durr_etc5 VARCHAR(255) DEFAULT '', "
            ' Nine columns form the key. durr_type, defaulting to '0', separates records that
            ' otherwise share saup, weibgu, chart, yuhyung, jinchal, date and the pair of
            ' durr_ycode and durr_dycode.
            Rtn = Rtn & " PRIMARY KEY ( durr_saup, durr_weibgu, durr_chart, durr_yuhyung, durr_jinchal, durr_ymd, durr_ycode, durr_dycode, durr_type ))"

            If WSREC.DBEtc = "4" Then
                _dbEngineService.AppendEngineQuery(Rtn)
            End If

            DB_EXECUTE(myCon, Rtn, DbName)
        Else
            Exit Sub
        End If


    End Sub

End Class
