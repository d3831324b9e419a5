' Creates or migrates the MySQL tables whose columns are prefixed jr, jc and js, one table per
' call, for the database and table name given. Each method first looks up the pair in the shared
' `_dataTable` catalogue by filtering on its database and table-name columns, and does nothing at
' all when that catalogue is Nothing. In `JrCreate` and `JcCreate`, a listed table gets a series
' of guarded ALTER TABLE steps, and an unlisted one gets a single CREATE TABLE IF NOT EXISTS with
' the full current layout. `NewJcCreate` and `NewJsCreate` only create tables and take part of
' their layout from `Logs`. When `WSREC.DBEtc` is "4", each CREATE statement is passed to
' `_dbEngineService.AppendEngineQuery` before `DB_EXECUTE` runs it, and `JcCreate` relies on
' `jcAlter` and `jrAutoSeek` to fill a newly added link column.
Imports MySql.Data.MySqlClient
Imports MySql.Data

Partial Public Class clsConnection


#Region "OTHERS"


    ''' <summary>
    ''' The ALTER statements below name only `tbName`, while the CREATE branch qualifies it as
    ''' `DbName.tbName`; `DbName` is also passed to every `DB_EXECUTE` call. The steps run in a
    ''' fixed order because later ones position columns AFTER columns that earlier ones add.
    ''' </summary>
    Public Sub JrCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim query As String = ""
        ' Without the catalogue the method cannot tell whether to migrate or create, so it returns
        ' without touching the database.
        If _dataTable Is Nothing Then Exit Sub

        ' A non-empty result means at least one catalogue row matches this database and table
        ' pair, so the table is migrated; zero rows sends control to the CREATE branch.
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length <> 0 Then

            ' Only `jr_enctype` is probed for this group. When it is absent, all six columns are
            ' added and `jr_jumin` is widened to VARCHAR(48) NOT NULL in one statement.
            If FieldExist(DbName, tbName, "jr_enctype") = False Then

                query = " ALTER TABLE " & tbName & " "
                query += " ADD jr_enctype VARCHAR(1) DEFAULT 'Y', "
                query += " ADD jr_etc16 VARCHAR(255) DEFAULT '', "
                query += " ADD jr_etc17 VARCHAR(255) DEFAULT '', "
                query += " ADD jr_etc18 VARCHAR(255) DEFAULT '', "
                query += " ADD jr_etc19 VARCHAR(255) DEFAULT '', "
                query += " ADD jr_etc20 VARCHAR(255) DEFAULT '', "
                query += " MODIFY jr_jumin VARCHAR(48) NOT NULL "
                DB_EXECUTE(myCon, query, DbName)

            End If

            If FieldExist(DbName, tbName, "jr_birthday") = False Then

                query = " ALTER TABLE " & tbName & " "
                query += " ADD jr_birthday VARCHAR(8) DEFAULT '' "
                DB_EXECUTE(myCon, query, DbName)

            End If

            ' `jr_skcode` is the probe for all three columns added here.
            If FieldExist(DbName, tbName, "jr_skcode") = False Then

                query = " ALTER TABLE " & tbName & " "
                query += " ADD jr_skcode VARCHAR(6) DEFAULT '', "
                query += " ADD jr_skkwamok VARCHAR(2) DEFAULT '', "
                query += " ADD jr_bohungubun VARCHAR(2) DEFAULT '' "
                DB_EXECUTE(myCon, query, DbName)

            End If

            ' These columns are NOT NULL with a '' default, so existing rows receive empty
            ' strings. The later steps that place columns AFTER `jr_pulv` or AFTER `jr_etc25`
            ' depend on this step having run first.
            If FieldExist(DbName, tbName, "jr_pulv") = False Then

                query = " ALTER TABLE " & tbName & " "
                query += " ADD jr_pulv VARCHAR(1) NOT NULL DEFAULT '', "
                query += " ADD jr_etc21 VARCHAR(255) NOT NULL DEFAULT '', "
                query += " ADD jr_etc22 VARCHAR(255) NOT NULL DEFAULT '', "
                query += " ADD jr_etc23 VARCHAR(255) NOT NULL DEFAULT '', "
                query += " ADD jr_etc24 VARCHAR(255) NOT NULL DEFAULT '', "
                query += " ADD jr_etc25 VARCHAR(255) NOT NULL DEFAULT '' "
                DB_EXECUTE(myCon, query, DbName)

            End If

            ' The presence of `jrindex2` is the sole signal that the old index set is still there.
            ' All nine indexes, `jrindex2` through `jrindex10`, are dropped in one statement, so
            ' after a successful run this block is skipped on later calls.
            If IndexExist(DbName, tbName, "jrindex2") = True Then

                query = " ALTER TABLE " & tbName & " "
                query += " DROP INDEX jrindex2, "
                query += " DROP INDEX jrindex3, "
                query += " DROP INDEX jrindex4, "
                query += " DROP INDEX jrindex5, "
                query += " DROP INDEX jrindex6, "
                query += " DROP INDEX jrindex7, "
                query += " DROP INDEX jrindex8, "
                query += " DROP INDEX jrindex9, "
                query += " DROP INDEX jrindex10 "
                ' Each appended clause starts with a comma because the DROP list above ends
                ' without one. The new indexes are added only if they are not already present.
                If IndexExist(DbName, tbName, "emrjrindex") = False Then query += " , ADD INDEX emrjrindex( jr_saup, jr_weibgu, jr_chart, jr_yuhyung, jr_jinchal, jr_dd, jr_ymd, jr_dc ) "
                ' This column list for `emrjrindex2` differs from the one checked by `KeyExist`
                ' further down. On a table that passes through both steps, the key is rebuilt
                ' there as (`jr_chart`, `jr_ymd`, `jr_weibgu`, `jr_yuhyung`).
                If IndexExist(DbName, tbName, "emrjrindex2") = False Then query += " , ADD INDEX emrjrindex2(jr_saup, jr_chart, jr_dc) "
                DB_EXECUTE(myCon, query, DbName)

            End If

            ' `jr_ibymd` is placed right after `jr_ymd` and has no default. Its index `jrindex11`
            ' is created in the same statement, so the column and its index always appear
            ' together.
            If FieldExist(DbName, tbName, "jr_ibymd") = False Then
                query = " ALTER TABLE " & tbName & " "
                query += " ADD jr_ibymd VARCHAR(8) NOT NULL AFTER jr_ymd, "
                query += " ADD INDEX jrindex11(jr_ibymd) "
                DB_EXECUTE(myCon, query, DbName)
            End If

            ' There are two cases. If `jr_rein` already exists, only `jr_herbs` is added.
            ' Otherwise `jr_herbs`, `jr_rein` and `jr_etc26` through `jr_etc30` are added
            ' together, positioned after `jr_pulv` and `jr_etc25` from the earlier steps.
            If FieldExist(DbName, tbName, "jr_herbs") = False Then
                If FieldExist(DbName, tbName, "jr_rein") = True Then
                    query = $" 
ALTER TABLE {tbName}
ADD jr_herbs VARCHAR(1) NOT NULL AFTER jr_pulv "
                    DB_EXECUTE(myCon, query, DbName)
                Else
                    query = $" 
ALTER TABLE {tbName}
ADD jr_herbs VARCHAR(1) NOT NULL AFTER jr_pulv,
ADD jr_rein VARCHAR(1) NOT NULL DEFAULT '0' AFTER jr_etc25, 
ADD jr_etc26 VARCHAR(50) NOT NULL,
ADD jr_etc27 VARCHAR(50) NOT NULL,
ADD jr_etc28 VARCHAR(50) NOT NULL,
ADD jr_etc29 VARCHAR(50) NOT NULL,
ADD jr_etc30 VARCHAR(50) NOT NULL "
                    DB_EXECUTE(myCon, query, DbName)

                End If

            End If

            ' This handles tables that already had `jr_herbs` but not `jr_rein`; its default of
            ' '0' matches the column added in the combined step above.
            If FieldExist(DbName, tbName, "jr_rein") = False Then
                query = $" 
ALTER TABLE {tbName}
ADD jr_rein VARCHAR(1) NOT NULL DEFAULT '0' AFTER jr_etc25 "
                DB_EXECUTE(myCon, query, DbName)
            End If

            ' `KeyExist` receives the expected column list, so a key that exists but has other
            ' columns (such as the one from the index step above) is also dropped and re-added in
            ' this order.
            If KeyExist(DbName, tbName, "emrjrindex2", {"jr_chart", "jr_ymd", "jr_weibgu", "jr_yuhyung"}) = False Then
                query = $" 
ALTER TABLE {tbName}
DROP KEY emrjrindex2,
ADD KEY emrjrindex2(jr_chart, jr_ymd, jr_weibgu, jr_yuhyung) "
                DB_EXECUTE(myCon, query, DbName)
            End If
        Else

            ' A fresh table gets every column that the migrations would add, in a single
            ' statement, so none of the ALTER steps are needed for it. `jr_auto` is the
            ' AUTO_INCREMENT primary key, and IF NOT EXISTS keeps the statement harmless if the
            ' catalogue missed an existing table.
            query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            query += " jr_auto BIGINT NOT NULL AUTO_INCREMENT, "
            query += " jr_saup VARCHAR(2) NOT NULL, "
            query += " jr_weibgu VARCHAR(1) NOT NULL, "
            query += " jr_chart VARCHAR(8) NOT NULL, "
            query += " jr_yuhyung VARCHAR(2) NOT NULL, "
            query += " jr_jinchal VARCHAR(2) NOT NULL, "
            query += " jr_dd VARCHAR(2) NOT NULL, "
            query += " jr_ymd VARCHAR(8) NOT NULL, "
            query += " jr_ibymd VARCHAR(8) NOT NULL, "
            query += " jr_chojae VARCHAR(1) DEFAULT '', "
            query += " jr_yewe VARCHAR(2) DEFAULT '', "
            query += " jr_time VARCHAR(4) DEFAULT '', "
            query += " jr_jy VARCHAR(1) DEFAULT '', "
            query += " jr_gongje VARCHAR(1) DEFAULT '', "
            query += " jr_gongsang VARCHAR(1) DEFAULT '', "
            query += " jr_toyak INTEGER DEFAULT 0, "
            query += " jr_chong DOUBLE DEFAULT 0, "
            query += " jr_bon DOUBLE DEFAULT 0, "
            query += " jr_chung DOUBLE DEFAULT 0, "
            query += " jr_bigupyeo DOUBLE DEFAULT 0, "
            query += " jr_gyobu INTEGER DEFAULT 0, "
            query += " jr_chongto INTEGER DEFAULT 0, "
            query += " jr_gigan INTEGER DEFAULT 0, "
            query += " jr_chktime VARCHAR(4) DEFAULT '', "
            query += " jr_username VARCHAR(20) DEFAULT '', "
            query += " jr_suname VARCHAR(50) DEFAULT '', "
            query += " jr_jumin VARCHAR(48) DEFAULT '', "
            query += " jr_sex VARCHAR(1) DEFAULT '', "
            query += " jr_age SMALLINT DEFAULT 0, "
            query += " jr_saupkiho VARCHAR(11) DEFAULT '', "
            query += " jr_jungno VARCHAR(20) DEFAULT '', "
            query += " jr_piboname VARCHAR(50) DEFAULT '', "
            query += " jr_jongbl VARCHAR(1) DEFAULT '', "
            query += " jr_kwamok VARCHAR(2) DEFAULT '0', "
            query += " jr_sisulkiho VARCHAR(20) DEFAULT '', "
            query += " jr_sjhuhyu VARCHAR(1) DEFAULT '0', "
            query += " jr_sjgubun VARCHAR(1) DEFAULT '0', "
            query += " jr_stat VARCHAR(1) DEFAULT '0', "
            query += " jr_simsa VARCHAR(1) DEFAULT '0', "
            query += " jr_gongdong VARCHAR(1) DEFAULT '0', "
            query += " jr_caltext VARCHAR(10) DEFAULT '', "
            query += " jr_etc1 VARCHAR(255) DEFAULT '', "
            query += " jr_etc2 VARCHAR(255) DEFAULT '', "
            query += " jr_etc3 VARCHAR(255) DEFAULT '', "
            query += " jr_etc4 VARCHAR(255) DEFAULT '', "
            query += " jr_etc5 VARCHAR(255) DEFAULT '', "
            query += " jr_dc VARCHAR(1) NOT NULL DEFAULT '0', "
            query += " jr_vcode VARCHAR(10) DEFAULT '', "
            query += " jr_np VARCHAR(1) DEFAULT '0', "
            query += " jr_disnumber VARCHAR(20) DEFAULT '', "
            query += " jr_techongto INTEGER DEFAULT 0, "
            query += " jr_indate VARCHAR(20) DEFAULT '', "
            query += " jr_docdate VARCHAR(20) DEFAULT '', "
            query += " jr_update VARCHAR(20) DEFAULT '', "
            query += " jr_dcdate VARCHAR(20) DEFAULT '', "
            query += " jr_docuser VARCHAR(20) DEFAULT '', "
            query += " jr_upuser VARCHAR(20) DEFAULT '', "
            query += " jr_dcuser VARCHAR(20) DEFAULT '', "
            query += " jr_insign MEDIUMBLOB, "
            query += " jr_docsign MEDIUMBLOB, "
            query += " jr_upsign MEDIUMBLOB, "
            query += " jr_dcsign MEDIUMBLOB, "
            query += " jr_incert TEXT, "
            query += " jr_doccert TEXT, "
            query += " jr_upcert TEXT, "
            query += " jr_dccert TEXT, "
            ' This multi-line literal continues the column list in one string. It ends with a
            ' comma so that the PRIMARY KEY clause appended next continues the same list.
            query += " jr_etc6 VARCHAR(255) DEFAULT '',  
jr_etc7 VARCHAR(255) DEFAULT '',  
jr_etc8 VARCHAR(255) DEFAULT '',  
jr_etc9 VARCHAR(255) DEFAULT '',  
jr_etc10 VARCHAR(255) DEFAULT '', 
jr_etc11 VARCHAR(255) DEFAULT '', 
jr_etc12 VARCHAR(255) DEFAULT '', 
jr_etc13 VARCHAR(255) DEFAULT '', 
jr_etc14 VARCHAR(255) DEFAULT '', 
jr_etc15 VARCHAR(255) DEFAULT '', 
jr_enctype VARCHAR(1) DEFAULT 'Y', 
jr_etc16 VARCHAR(255) DEFAULT '',  
jr_etc17 VARCHAR(255) DEFAULT '',  
jr_etc18 VARCHAR(255) DEFAULT '',  
jr_etc19 VARCHAR(255) DEFAULT '',  
jr_etc20 VARCHAR(255) DEFAULT '',  
jr_birthday VARCHAR(8) DEFAULT '', 
jr_skcode VARCHAR(6) DEFAULT '',  
jr_skkwamok VARCHAR(2) DEFAULT '',  
jr_bohungubun VARCHAR(2) DEFAULT '',  
jr_pulv VARCHAR(1) NOT NULL DEFAULT '', 
jr_herbs VARCHAR(1) NOT NULL,
jr_etc21 VARCHAR(255) NOT NULL DEFAULT '', 
jr_etc22 VARCHAR(255) NOT NULL DEFAULT '', 
jr_etc23 VARCHAR(255) NOT NULL DEFAULT '', 
jr_etc24 VARCHAR(255) NOT NULL DEFAULT '', 
jr_etc25 VARCHAR(255) NOT NULL DEFAULT '', 
jr_rein VARCHAR(1) NOT NULL DEFAULT '0',
jr_etc26 VARCHAR(50) NOT NULL,
jr_etc27 VARCHAR(50) NOT NULL,
jr_etc28 VARCHAR(50) NOT NULL,
jr_etc29 VARCHAR(50) NOT NULL,
jr_etc30 VARCHAR(50) NOT NULL,"
            query += " PRIMARY KEY ( jr_auto ), "
            query += " INDEX emrjrindex (jr_saup, jr_weibgu, jr_chart, jr_yuhyung, jr_jinchal, jr_dd, jr_ymd, jr_dc ), "
            ' The column order here matches the list that the migration path passes to `KeyExist`
            ' for `emrjrindex2`.
            query += " INDEX emrjrindex2 (jr_chart, jr_ymd, jr_weibgu, jr_yuhyung), "
            ' This clause closes both the `jrindex11` column list and the table definition's
            ' parenthesis.
            query += " INDEX jrindex11(jr_ibymd)) "
            If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(query)
            DB_EXECUTE(myCon, query, DbName)

        End If

    End Sub


    ''' <summary>
    ''' Unlike `JcCreate`, this method never migrates: a table found in the catalogue is left as it
    ''' is. `logInfo.GetField_NonText` is placed before the first column and `logInfo.GetPrimary`
    ''' before the index, so the primary key comes entirely from `Logs`. Several columns are CHAR
    ''' here, and `jc_jydup` is VARCHAR(8) where `JcCreate` uses BIGINT.
    ''' </summary>
    Public Sub NewJcCreate(ByVal myCon As MySqlConnection, ByVal DbNAme As String, ByVal tbName As String, Optional isLog As Boolean = False)
        Dim sql As String = ""

        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbNAme, tbName)).Length <> 0 Then Exit Sub

        Dim logInfo = New Logs("jc", isLog)
        sql = $" 
             CREATE TABLE IF NOT EXISTS {DbNAme}.{tbName} (  
             {logInfo.GetField_NonText}        
             jc_jrauto DOUBLE NOT NULL,
             jc_saup CHAR(2) NOT NULL,
             jc_weibgu CHAR(1) NOT NULL,
             jc_chart VARCHAR(8) NOT NULL,
             jc_yuhyung CHAR(2) NOT NULL,
             jc_jinchal CHAR(2) NOT NULL,
             jc_dd CHAR(2) NOT NULL,
             jc_ymd VARCHAR(8) NOT NULL,
             jc_dup INTEGER NOT NULL,
             jc_chgubun CHAR(1) DEFAULT '',
             jc_spgubun CHAR(1) DEFAULT '',
             jc_spcode VARCHAR(8) DEFAULT '',
             jc_yscode VARCHAR(20) DEFAULT '',
             jc_jydup VARCHAR(8) DEFAULT '',
             jc_chamgo TEXT,
             jc_username VARCHAR(20) DEFAULT '',
             jc_indate VARCHAR(20) DEFAULT '',
             jc_etc1 CHAR(1) DEFAULT '',
             jc_etc2 VARCHAR(255) DEFAULT '',
             jc_etc3 VARCHAR(255) DEFAULT '',
             jc_etc4 VARCHAR(255) DEFAULT '',
             jc_etc5 VARCHAR(255) DEFAULT '',
             {logInfo.GetPrimary}   
             INDEX jcindex (jc_jrauto, jc_saup, jc_weibgu, jc_chart, jc_yuhyung, jc_jinchal, jc_ymd, jc_dup)) "

        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(sql)

        DB_EXECUTE(myCon, sql, DbNAme)
    End Sub

    ''' <summary>
    ''' On an existing table without `jc_jrauto`, the old primary key is dropped and the key is
    ''' rebuilt with `jc_jrauto` first. Existing rows get `jc_jrauto` = 0, the implicit value for a
    ''' NOT NULL DOUBLE without a default, so until `jcAlter` runs, uniqueness of those rows rests
    ''' on the remaining key columns.
    ''' </summary>
    Public Sub JcCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim query As String = ""
        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length <> 0 Then

            If FieldExist(DbName, tbName, "jc_jrauto") = False Then

                query = " ALTER TABLE " & tbName & " "
                query += " DROP PRIMARY KEY, "
                query += " ADD jc_jrauto DOUBLE NOT NULL FIRST, "
                query += " ADD jc_indate VARCHAR(20) DEFAULT '', "
                query += " ADD jc_etc1 VARCHAR(255) DEFAULT '', "
                query += " ADD jc_etc2 VARCHAR(255) DEFAULT '', "
                query += " ADD jc_etc3 VARCHAR(255) DEFAULT '', "
                query += " ADD jc_etc4 VARCHAR(255) DEFAULT '', "
                query += " ADD jc_etc5 VARCHAR(255) DEFAULT '', "
                query += " ADD PRIMARY KEY ( jc_jrauto, jc_saup, jc_weibgu, jc_chart, jc_yuhyung, jc_jinchal, jc_ymd, jc_dup ) "
                DB_EXECUTE(myCon, query, DbName)

                ' This call must come after the ALTER, because `jcAlter` selects exactly the rows
                ' whose new `jc_jrauto` is still 0 and fills them in.
                jcAlter(myCon, DbName, tbName)

            End If

            ' `FieldTypeExist` compares the column's type with "VARCHAR(20)". On any mismatch the
            ' column is changed to VARCHAR(20) NOT NULL, so existing NULLs must be convertible
            ' under the server's mode.
            If FieldTypeExist(DbName, tbName, "jc_yscode", "VARCHAR(20)") = False Then

                query = " ALTER TABLE " & tbName & " "
                query += " MODIFY jc_yscode VARCHAR(20) NOT NULL "
                DB_EXECUTE(myCon, query, DbName)

            End If

        Else

            query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            query += " jc_jrauto DOUBLE NOT NULL, "
            query += " jc_saup VARCHAR(2) NOT NULL, "
            query += " jc_weibgu VARCHAR(1) NOT NULL, "
            query += " jc_chart VARCHAR(8) NOT NULL, "
            query += " jc_yuhyung VARCHAR(2) NOT NULL, "
            query += " jc_jinchal VARCHAR(2) NOT NULL, "
            query += " jc_dd  VARCHAR(2) NOT NULL, "
            query += " jc_ymd VARCHAR(8) NOT NULL, "
            query += " jc_dup INTEGER NOT NULL, "
            query += " jc_chgubun VARCHAR(1) DEFAULT '', "
            query += " jc_spgubun VARCHAR(1) DEFAULT '', "
            query += " jc_spcode VARCHAR(8) DEFAULT '', "
            query += " jc_yscode VARCHAR(20) DEFAULT '', "
            query += " jc_jydup BIGINT DEFAULT 0, "
            query += " jc_chamgo TEXT, "
            query += " jc_username VARCHAR(20) DEFAULT '', "
            query += " jc_indate VARCHAR(20) DEFAULT '', "
            query += " jc_etc1 VARCHAR(255) DEFAULT '', "
            query += " jc_etc2 VARCHAR(255) DEFAULT '', "
            query += " jc_etc3 VARCHAR(255) DEFAULT '', "
            query += " jc_etc4 VARCHAR(255) DEFAULT '', "
            query += " jc_etc5 VARCHAR(255) DEFAULT '', "
            ' A freshly created table's key uses `jc_dd` where the migrated key uses `jc_ymd`;
            ' `jc_ymd` is indexed separately through `emrjcindex`.
            query += " PRIMARY KEY ( jc_jrauto, jc_saup, jc_weibgu, jc_chart, jc_yuhyung, jc_jinchal, jc_dd, jc_dup ), "
            query += " INDEX emrjcindex ( jc_ymd )) "
            If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(query)
            DB_EXECUTE(myCon, query, DbName)

        End If

    End Sub

    ''' <summary>
    ''' Derives the matching jr table name from the jc table name. Example: "jc202401" has 8
    ''' characters, so Mid from position 3 gives "202401" and the result is "jr202401". A
    ''' 9-character "cjc202401" takes the other branch and gives "cjr202401".
    ''' </summary>
    Private Sub jcAlter(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim DT As DataTable
        Dim query As String
        Dim TR As DataRow
        Dim iAuto As Double
        Dim Query2 As String
        Dim strSaup As String
        Dim strWeibgu As String
        Dim strChart As String
        Dim strYuhyung As String
        Dim strJinchal As String
        Dim strymd As String
        Dim jrTable As String

        If Len(tbName) = 8 Then
            jrTable = "jr" & Mid(tbName, 3)
        Else
            jrTable = "cjr" & Mid(tbName, 4)
        End If

        ' Grouping by the six key columns yields one row per distinct combination, so each
        ' combination costs one `jrAutoSeek` lookup and one UPDATE that covers all its jc rows.
        query = " SELECT jc_saup, jc_weibgu, jc_chart, jc_yuhyung, jc_jinchal, jc_ymd FROM " & tbName & " "
        query += " WHERE jc_jrauto = 0 "
        query += " GROUP BY jc_saup, jc_weibgu, jc_chart, jc_yuhyung, jc_jinchal, jc_ymd "
        ' The read goes through `Connection2`, while the lookups and updates below use `myCon`.
        DT = DB_SELECT(Connection2, query, DbName)

        ' When no row still has `jc_jrauto` = 0, there is nothing to backfill and the method
        ' returns.
        If DT.Rows.Count = 0 Then
            DT = Nothing
            Exit Sub
        End If

        For Each TR In DT.Rows

            ' Appending "" turns a DBNull item into an empty string before Trim, so a null column
            ' becomes "" rather than raising an error.
            strSaup = Trim(TR.Item("jc_saup") & "")
            strWeibgu = Trim(TR.Item("jc_weibgu") & "")
            strChart = Trim(TR.Item("jc_chart") & "")
            strYuhyung = Trim(TR.Item("jc_yuhyung") & "")
            strJinchal = Trim(TR.Item("jc_jinchal") & "")
            strymd = Trim(TR.Item("jc_ymd") & "")

            ' `jrAutoSeek` receives the derived jr table name and the six key values, and its
            ' Double result becomes the new `jc_jrauto` for this group.
            iAuto = jrAutoSeek(myCon, DbName, jrTable, strSaup, strWeibgu, strChart, strYuhyung, strJinchal, strymd)

            ' The WHERE clause has no `jc_jrauto` = 0 condition, so every row matching the six key
            ' values is set to `iAuto`. Each string value is passed through
            ' `MySqlHelper.EscapeString` before being quoted, while the numeric `iAuto` is
            ' inserted unquoted.
            Query2 = " UPDATE " & tbName & " SET "
            Query2 += " jc_jrauto = " & iAuto & " "
            Query2 += " WHERE jc_saup = '" & MySqlHelper.EscapeString(strSaup) & "' "
            Query2 += " AND jc_weibgu = '" & MySqlHelper.EscapeString(strWeibgu) & "' "
            Query2 += " AND jc_chart = '" & MySqlHelper.EscapeString(strChart) & "' "
            Query2 += " AND jc_yuhyung = '" & MySqlHelper.EscapeString(strYuhyung) & "' "
            Query2 += " AND jc_jinchal = '" & MySqlHelper.EscapeString(strJinchal) & "' "
            Query2 += " AND jc_ymd = '" & MySqlHelper.EscapeString(strymd) & "' "
            DB_EXECUTE(myCon, Query2, DbName)

        Next TR

    End Sub
    ''' <summary>
    ''' Create-only counterpart of `NewJcCreate` for the js table: it exits if the catalogue lists
    ''' the table, and otherwise builds the CREATE from `Logs("js", isLog)` fragments plus the fixed
    ''' columns.
    ''' </summary>
    Public Sub NewJsCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String, Optional isLog As Boolean = False)
        Dim sql As String = ""

        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length <> 0 Then Exit Sub

        Dim logInfo = New Logs("js", isLog)
        sql = $" 
                CREATE TABLE IF NOT EXISTS {DbName}.{tbName} (  
                {logInfo.GetField_NonText}        
                js_jrauto DOUBLE NOT NULL,
                js_saup CHAR(2) NOT NULL,
                js_weibgu CHAR(1) NOT NULL,
                js_chart VARCHAR(8) NOT NULL,
                js_yuhyung CHAR(2) NOT NULL,
                js_jinchal CHAR(2) NOT NULL,
                js_dd CHAR(2) NOT NULL,
                js_ymd VARCHAR(8) NOT NULL,
                js_ibymd VARCHAR(8) NOT NULL,
                js_dup INTEGER NOT NULL,
                js_skcode VARCHAR(6) DEFAULT '',
                js_kwamok CHAR(2) DEFAULT '',
                js_symd VARCHAR(8) DEFAULT '',
                js_sanghae CHAR(1) DEFAULT '',
                js_specialcode VARCHAR(4) DEFAULT '',
                js_result CHAR(3) DEFAULT '',
                js_username VARCHAR(20) DEFAULT '',
                js_part CHAR(1) DEFAULT '',
                js_dockind CHAR(1) DEFAULT '',
                js_docmeonheo VARCHAR(10) DEFAULT '',
                js_indate VARCHAR(20) DEFAULT '',
                js_etc1 VARCHAR(100) DEFAULT '',
                js_etc2 VARCHAR(100) DEFAULT '',
                js_etc3 VARCHAR(255) DEFAULT '',
                js_etc4 VARCHAR(255) DEFAULT '',
                js_etc5 VARCHAR(255) DEFAULT '',
                js_etc6 CHAR(1) DEFAULT '',
                js_etc7 VARCHAR(20) DEFAULT '',
                js_etc8 VARCHAR(4) DEFAULT '',
                js_etc9 VARCHAR(20) DEFAULT '',
                js_etc10 VARCHAR(255) DEFAULT '',
                {logInfo.GetPrimary}    
                INDEX jsindex (js_jrauto, js_saup, js_weibgu, js_chart, js_yuhyung, js_jinchal, js_ymd, js_ibymd, js_dup )) "

        ' As in the other create paths, the statement is passed to `AppendEngineQuery` only when
        ' `DBEtc` is "4", and it is then executed regardless.
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(sql)

        DB_EXECUTE(myCon, sql, DbName)
    End Sub



#End Region

End Class
