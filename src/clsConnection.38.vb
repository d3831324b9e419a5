' Keeps two MySQL tables per database in their expected layout, driven by `_dataTable`, a loaded
' catalog of database and table names. `JsCreate` either upgrades a listed table step by step or
' creates it with the full current layout. When it adds `js_jrauto`, it calls `jsAlter` straight
' away to fill that column for existing rows. `JyReduceCreate` drops a block of `jy_` columns from
' a listed table that still has them, then creates its `jyr_` table if absent. When `WSREC.DBEtc`
' is "4", each CREATE statement also goes to `_dbEngineService.AppendEngineQuery` before it runs.
Imports MySql.Data.MySqlClient
Imports System.Text.RegularExpressions
Imports System.Net.Mail
Imports System.Data.Odbc
Imports pelnodexVarSetup.clsVarSetup
Imports ConvenientLib.clsRequestManagement
Imports ConvenientLib.clsHelper

Partial Public Class clsConnection

    ''' <summary>
    ''' Each upgrade step is guarded by an existence check, so calling this repeatedly on the same
    ''' table only applies the steps still missing.
    ''' </summary>
    Public Sub JsCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim sQry As String = ""

        ' Without the catalog nothing runs, neither the upgrade steps nor the CREATE.
        If _dataTable Is Nothing Then Exit Sub
        ' A matching catalog row means the table already exists, so only the guarded ALTER steps
        ' run and the method returns before the CREATE below.
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length > 0 Then
            If IndexExist(DbName, tbName, "emrjsindex1") = False Then
                sQry = " ALTER TABLE " & DbName & "." & tbName & " "
                sQry = sQry & " ADD INDEX emrjsindex1 ( js_chart, js_saup, js_yuhyung, js_jinchal ) "
                DB_EXECUTE(myCon, sQry, DbName)
            End If

            ' Only `js_dockind` is checked, yet four columns are added together, so its presence
            ' is taken to mean all four exist.
            If FieldExist(DbName, tbName, "js_dockind") = False Then
                sQry = " ALTER TABLE " & DbName & "." & tbName & " "
                sQry = sQry & " ADD js_dockind VARCHAR(1) NOT NULL, "
                sQry = sQry & " ADD js_docmeonheo VARCHAR(10) NOT NULL, "
                sQry = sQry & " ADD js_etc4 VARCHAR(255) DEFAULT '', "
                sQry = sQry & " ADD js_etc5 VARCHAR(255) DEFAULT '' "
                DB_EXECUTE(myCon, sQry, DbName)
            End If

            ' The primary key is dropped and rebuilt in the same statement so that the new
            ' `js_jrauto` can lead it. Existing rows get 0 in this NOT NULL DOUBLE column, and
            ' `jsAlter` selects exactly those rows.
            If FieldExist(DbName, tbName, "js_jrauto") = False Then
                sQry = " ALTER TABLE " & tbName & " "
                sQry = sQry & " DROP PRIMARY KEY, "
                sQry = sQry & " ADD js_jrauto DOUBLE NOT NULL FIRST, "
                sQry = sQry & " ADD js_indate VARCHAR(20) DEFAULT '', "
                sQry = sQry & " ADD js_etc6 VARCHAR(255) DEFAULT '', "
                sQry = sQry & " ADD js_etc7 VARCHAR(255) DEFAULT '', "
                sQry = sQry & " ADD js_etc8 VARCHAR(255) DEFAULT '', "
                sQry = sQry & " ADD js_etc9 VARCHAR(255) DEFAULT '', "
                sQry = sQry & " ADD js_etc10 VARCHAR(255) DEFAULT '', "
                sQry = sQry & " ADD PRIMARY KEY ( js_jrauto, js_saup, js_weibgu, js_chart, js_yuhyung, js_jinchal, js_ymd, js_dup ) "
                DB_EXECUTE(myCon, sQry, DbName)
                ' This must follow the ALTER above, because the query in `jsAlter` reads
                ' `js_jrauto`.
                jsAlter(myCon, DbName, tbName)
            End If

            ' `js_ibymd` goes into the key between `js_ymd` and `js_dup`, giving the same
            ' nine-column key the CREATE below defines.
            If FieldExist(DbName, tbName, "js_ibymd") = False Then
                sQry = " ALTER TABLE " & tbName & " "
                sQry = sQry & " DROP PRIMARY KEY, "
                sQry = sQry & " ADD js_ibymd VARCHAR(8) NOT NULL AFTER js_ymd, "
                sQry = sQry & " ADD PRIMARY KEY ( js_jrauto, js_saup, js_weibgu, js_chart, js_yuhyung, js_jinchal, js_ymd, js_ibymd, js_dup ), "
                sQry = sQry & " ADD INDEX jsindex01(js_ibymd) "
                DB_EXECUTE(myCon, sQry, DbName)
            End If

            ' Without this exit a listed table would also reach the CREATE, which IF NOT EXISTS
            ' would turn into a no-op anyway.
            Exit Sub
        End If

        ' The column list and key match what a table has after every upgrade step above. IF NOT
        ' EXISTS covers a table that exists but is missing from the catalog.
        sQry = "  CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        sQry = sQry & " js_jrauto DOUBLE NOT NULL, "
        sQry = sQry & " js_saup VARCHAR(2) NOT NULL, "
        sQry = sQry & " js_weibgu VARCHAR(1) NOT NULL, "
        sQry = sQry & " js_chart VARCHAR(8) NOT NULL, "
        sQry = sQry & " js_yuhyung VARCHAR(2) NOT NULL, "
        sQry = sQry & " js_jinchal VARCHAR(2) NOT NULL, "
        sQry = sQry & " js_dd VARCHAR(2) NOT NULL, "
        sQry = sQry & " js_ymd VARCHAR(8) NOT NULL, "
        sQry = sQry & " js_ibymd VARCHAR(8) NOT NULL, "
        sQry = sQry & " js_dup INTEGER NOT NULL, "
        sQry = sQry & " js_skcode VARCHAR(6) DEFAULT '', "
        sQry = sQry & " js_kwamok VARCHAR(2) DEFAULT '', "
        sQry = sQry & " js_symd VARCHAR(8) DEFAULT '', "
        sQry = sQry & " js_sanghae VARCHAR(1) DEFAULT '', "
        sQry = sQry & " js_specialcode VARCHAR(4) DEFAULT '', "
        sQry = sQry & " js_result VARCHAR(3) DEFAULT '', "
        sQry = sQry & " js_username VARCHAR(20) DEFAULT '', "
        sQry = sQry & " js_part VARCHAR(1) DEFAULT '', "
        sQry = sQry & " js_etc1 VARCHAR(100) DEFAULT '', "
        sQry = sQry & " js_etc2 VARCHAR(100) DEFAULT '', "
        sQry = sQry & " js_etc3 VARCHAR(100) DEFAULT '', "
        sQry = sQry & " js_dockind VARCHAR(1) NOT NULL, "
        sQry = sQry & " js_docmeonheo VARCHAR(10) NOT NULL, "
        sQry = sQry & " js_etc4 VARCHAR(255) DEFAULT '', "
        sQry = sQry & " js_etc5 VARCHAR(255) DEFAULT '', "
        sQry = sQry & " js_indate VARCHAR(20) DEFAULT '', "
        sQry = sQry & " js_etc6 VARCHAR(255) DEFAULT '', "
        sQry = sQry & " js_etc7 VARCHAR(255) DEFAULT '', "
        sQry = sQry & " js_etc8 VARCHAR(255) DEFAULT '', "
        sQry = sQry & " js_etc9 VARCHAR(255) DEFAULT '', "
        sQry = sQry & " js_etc10 VARCHAR(255) DEFAULT '', "
        sQry = sQry & " PRIMARY KEY ( js_jrauto, js_saup, js_weibgu, js_chart, js_yuhyung, js_jinchal, js_ymd, js_ibymd, js_dup ), "
        sQry = sQry & " INDEX emrjsindex ( js_ymd )) "
        ' The statement is handed to the engine service before it is executed here.
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(sQry)
        End If
        DB_EXECUTE(myCon, sQry, DbName)
    End Sub

    ''' <summary>
    ''' Gives every group of rows still at `js_jrauto` = 0 the value that `jrAutoSeek` finds for
    ''' that group in a companion table.
    ''' </summary>
    Private Sub jsAlter(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim dT As DataTable
        Dim sQry As String
        Dim Auto As Double
        Dim tbJr As String
        Dim saup As String, weibgu As String, chart As String, yuhyung As String, jinchal As String, ymd As String

        ' The companion table name comes from `tbName`. For example, "jsAB1234" has length 8 and
        ' gives "jr" & "AB1234" = "jrAB1234". Any other length, such as "cjsAB1234", drops three
        ' characters and gives "cjrAB1234".
        If Len(tbName) = 8 Then tbJr = "jr" & Mid(tbName, 3) Else tbJr = "cjr" & Mid(tbName, 4)
        ' Grouping by the six fields makes `jrAutoSeek` run once per distinct group rather than
        ' once per row.
        sQry = " SELECT js_saup, js_weibgu, js_chart, js_yuhyung, js_jinchal, js_ymd FROM " & tbName & " "
        sQry = sQry & " WHERE js_jrauto = 0 "
        sQry = sQry & " GROUP BY js_saup, js_weibgu, js_chart, js_yuhyung, js_jinchal, js_ymd "
        dT = DB_SELECT(myCon, sQry, DbName)
        ' An empty result means nothing is left to fill.
        If dT.Rows.Count = 0 Then dT = Nothing : Exit Sub
        For Each dR As DataRow In dT.Rows
            ' Appending "" turns a DBNull into an empty string before Trim, so null columns
            ' compare as ''.
            saup = Trim(dR.Item("js_saup") & "")
            weibgu = Trim(dR.Item("js_weibgu") & "")
            chart = Trim(dR.Item("js_chart") & "")
            yuhyung = Trim(dR.Item("js_yuhyung") & "")
            jinchal = Trim(dR.Item("js_jinchal") & "")
            ymd = Trim(dR.Item("js_ymd") & "")
            Auto = jrAutoSeek(myCon, DbName, tbJr, saup, weibgu, chart, yuhyung, jinchal, ymd)
            ' The WHERE has no `js_jrauto` = 0 condition, so every row sharing these six values
            ' gets the new value. The text values are escaped, while `Auto` is appended as a
            ' number.
            sQry = " UPDATE " & tbName & " SET "
            sQry = sQry & " js_jrauto = " & Auto & " "
            sQry = sQry & " WHERE js_saup = '" & MySqlHelper.EscapeString(saup) & "' "
            sQry = sQry & " AND js_weibgu = '" & MySqlHelper.EscapeString(weibgu) & "' "
            sQry = sQry & " AND js_chart = '" & MySqlHelper.EscapeString(chart) & "' "
            sQry = sQry & " AND js_yuhyung = '" & MySqlHelper.EscapeString(yuhyung) & "' "
            sQry = sQry & " AND js_jinchal = '" & MySqlHelper.EscapeString(jinchal) & "' "
            sQry = sQry & " AND js_ymd = '" & MySqlHelper.EscapeString(ymd) & "' "
            DB_EXECUTE(myCon, sQry, DbName)
        Next
    End Sub

    ''' <summary>
    ''' Unlike `JsCreate`, the CREATE at the end runs whether or not the catalog lists the table.
    ''' </summary>
    Public Sub JyReduceCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim sQry As String = ""

        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length > 0 Then
            ' `jy_ordernumber` serves as the marker for the whole block, and all of these columns
            ' are dropped in one statement. If the column is absent, nothing is dropped.
            If FieldExist(DbName, tbName, "jy_ordernumber") Then
                sQry = " alter table " & DbName & "." & tbName & "
drop column jy_ordernumber,
drop column jy_durnumber,
drop column jy_etc16,
drop column jy_etc17, 
drop column jy_etc18, 
drop column jy_etc19,
drop column jy_etc20,
drop column jy_daycnt,
drop column jy_changeorder,
drop column jy_notpulv,
drop column jy_onotpulv,
drop column jy_etc21,
drop column jy_etc22,
drop column jy_etc23,
drop column jy_etc24,
drop column jy_etc25, 
drop column jy_jgubun, 
drop column jy_kind,
drop column jy_time1,
drop column jy_chk1,
drop column jy_user1,
drop column jy_time2,
drop column jy_chk2,
drop column jy_user2,
drop column jy_time3,
drop column jy_chk3,
drop column jy_user3,
drop column jy_time4,
drop column jy_chk4,
drop column jy_user4,
drop column jy_time5,
drop column jy_chk5,
drop column jy_user5,
drop column jy_time6,
drop column jy_chk6,
drop column jy_user6,
drop column jy_time7,
drop column jy_chk7,
drop column jy_user7,
drop column jy_time8,
drop column jy_chk8,
drop column jy_user8,
drop column jy_time9,
drop column jy_chk9,
drop column jy_user9,
drop column jy_time10,
drop column jy_chk10,
drop column jy_user10 "
                DB_EXECUTE(myCon, sQry, DbName)
            End If
        End If

        ' IF NOT EXISTS makes this a no-op for an existing table. `jyr_auto` is the only key
        ' column and numbers rows itself, while the `jyr_jrauto`, `jyr_jyauto` index serves
        ' lookups by those two values.
        sQry = String.Format(" CREATE TABLE IF NOT EXISTS {0}.{1} (
             jyr_auto BIGINT NOT NULL AUTO_INCREMENT,
             jyr_jrauto BIGINT DEFAULT 0,
             jyr_jyauto BIGINT DEFAULT 0,
             jyr_ymd VARCHAR(8) NOT NULL,
             jyr_ilto DOUBLE DEFAULT 0,
             jyr_haesu INTEGER DEFAULT 0,
             jyr_yongbup VARCHAR(100) DEFAULT '',
             jyr_oilto DOUBLE DEFAULT 0,
             jyr_ohaesu INTEGER DEFAULT 0,     
             jyr_oyongbup VARCHAR(100) DEFAULT '',
             jyr_user VARCHAR(10) DEFAULT '',
             jyr_date VARCHAR(20) DEFAULT '',
             PRIMARY KEY (jyr_auto),
             INDEX jyrindex (jyr_jrauto, jyr_jyauto)) ", DbName, tbName)
        ' As in `JsCreate`, database type "4" also receives the statement through the engine
        ' service before it runs.
        If (WSREC.DBEtc = "4") Then
            _dbEngineService.AppendEngineQuery(sQry)
        End If
        DB_EXECUTE(myCon, sQry, DbName)
    End Sub
End Class
