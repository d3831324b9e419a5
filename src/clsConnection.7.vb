' Keeps a set of MySQL tables in their current layout: the auth tables and the kor, br, ij, su,
' pgs, mgs and gs tables. Each method looks up the target table in the shared _dataTable by
' database and table name. On a hit it runs ALTER steps, each guarded by FieldExist,
' FieldTypeExist or PrimaryKeyExist so that a step runs only when its check fails. On a miss it
' runs one CREATE TABLE IF NOT EXISTS with the full current layout. Every statement goes through
' DB_EXECUTE on the caller's connection, and _dataTable must be loaded first, because when it is
' Nothing every method returns without touching the database.
Imports pelnodexVarSetup.clsVarSetup
Imports MySql.Data.MySqlClient

Partial Public Class clsConnection


#Region "Create & check objects of auth, kor, br, ij, "

    ''' <summary>
    ''' Creates the auth table or brings an existing one through three ordered layout changes, each
    ''' detected by one column that the step adds.
    ''' </summary>
    Public Sub AuthCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim msg As String = ""

        If _dataTable Is Nothing Then Exit Sub

        Dim drr As DataRow() = _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'")
        ' A matching row counts as the table already being present, so the migration branch runs
        ' and then exits. Zero rows fall through to the CREATE statement below.
        If drr.Length = 0 Then
        Else
            ' A missing auth_index marks the oldest layout. This statement expects auth_user,
            ' auth_pro and auth_auth to exist already, because MODIFY and the index name them, and
            ' it expects a primary key to exist for DROP PRIMARY KEY. Existing rows take
            ' auth_index '1' from the column default.
            If FieldExist(DbName, tbName, "auth_index") = False Then
                'auth_select, auth_insert, auth_update, auth_delete 추가
                msg = " ALTER TABLE " & DbName & "." & tbName & " "
                msg += " DROP PRIMARY KEY, "
                msg += " ADD auth_index VARCHAR(1) NOT NULL DEFAULT '1' FIRST, "
                msg += " MODIFY auth_user VARCHAR(20) NOT NULL, "
                msg += " MODIFY auth_pro VARCHAR(255) NOT NULL, "
                msg += " ADD auth_select VARCHAR(1) NOT NULL, "
                msg += " ADD auth_insert VARCHAR(1) NOT NULL, "
                msg += " ADD auth_update VARCHAR(1) NOT NULL, "
                msg += " ADD auth_delete VARCHAR(1) NOT NULL, "
                ' After this step a row is unique by auth_index, auth_user and auth_pro together,
                ' so the same user and program may appear once for each auth_index value.
                msg += " ADD PRIMARY KEY ( auth_index, auth_user, auth_pro ), "
                msg += " ADD INDEX authindex ( auth_index, auth_user, auth_pro, auth_auth, auth_select, auth_insert, auth_update, auth_delete ) "
                DB_EXECUTE(myCon, msg, DbName)
            End If

            ' A missing auth_print marks the second layout. DROP INDEX authindex needs the index
            ' that the step above creates, so the two steps must keep this order. The index is
            ' then rebuilt with auth_print added.
            If FieldExist(DbName, tbName, "auth_print") = False Then
                'auth_auth varChar3 변경
                msg = " ALTER TABLE " & DbName & "." & tbName & " "
                msg += " DROP INDEX authindex, "
                msg += " MODIFY auth_auth VARCHAR(3) NOT NULL DEFAULT '', "
                msg += " MODIFY auth_select VARCHAR(1) NOT NULL DEFAULT '0', "
                msg += " MODIFY auth_insert VARCHAR(1) NOT NULL DEFAULT '0', "
                msg += " MODIFY auth_update VARCHAR(1) NOT NULL DEFAULT '0', "
                msg += " MODIFY auth_delete VARCHAR(1) NOT NULL DEFAULT '0', "
                msg += " ADD auth_print VARCHAR(1) NOT NULL DEFAULT '0', "
                msg += " ADD INDEX authindex ( auth_index, auth_user, auth_pro, auth_auth, auth_select, auth_insert, auth_update, auth_delete, auth_print) "
                DB_EXECUTE(myCon, msg, DbName)
                ' Runs after the ALTER because it sets auth_print, which exists only once that
                ' statement succeeds. For example, a row with auth_index '1' and auth_auth 'yes'
                ' ends with all five flags '0', while rows with any other auth_auth value keep
                ' their flags.
                msg = " UPDATE " & DbName & "." & tbName & " SET "
                msg += " auth_select = '0', "
                msg += " auth_insert = '0', "
                msg += " auth_update = '0', "
                msg += " auth_delete = '0', "
                msg += " auth_print = '0' "
                msg += " WHERE auth_index = '1' "
                msg += " AND auth_auth = 'yes' "
                DB_EXECUTE(myCon, msg, DbName)
            End If

            ' The three auth_etc columns are added together, so auth_etc1 stands for all of them.
            ' A table that held only some of them would make this ADD fail on the duplicate
            ' column.
            If FieldExist(DbName, tbName, "auth_etc1") = False Then
                msg = " ALTER TABLE " & DbName & "." & tbName & " "
                msg += " ADD auth_etc1 VARCHAR(255) NOT NULL, "
                msg += " ADD auth_etc2 VARCHAR(255) NOT NULL, "
                msg += " ADD auth_etc3 VARCHAR(255) NOT NULL "
                DB_EXECUTE(myCon, msg, DbName)
                ' Uses the same row filter as the previous UPDATE but also rewrites auth_auth. A
                ' row with auth_index '1' and auth_auth 'yes' becomes auth_auth '1' with all five
                ' flags '0', so afterwards no row with auth_index '1' keeps 'yes'.
                msg = " UPDATE " & DbName & "." & tbName & " SET "
                msg += " auth_auth = '1', "
                msg += " auth_select = '0', "
                msg += " auth_insert = '0', "
                msg += " auth_update = '0', "
                msg += " auth_delete = '0', "
                msg += " auth_print = '0' "
                msg += " WHERE auth_index = '1' "
                msg += " AND auth_auth = 'yes' "
                DB_EXECUTE(myCon, msg, DbName)
            End If


            ' Leaving here keeps the CREATE below from running against a table that was found in
            ' _dataTable.
            Exit Sub
        End If

        ' A fresh table already has every column that the three steps above add, including the
        ' nine-column authindex, so none of those guards fire for it later.
        msg = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        msg += " auth_index VARCHAR(1) NOT NULL DEFAULT '1', "
        msg += " auth_user VARCHAR(20) NOT NULL, "
        msg += " auth_pro VARCHAR(255) NOT NULL, "
        msg += " auth_auth VARCHAR(3) NOT NULL DEFAULT '0', "
        msg += " auth_select VARCHAR(1) NOT NULL DEFAULT '0', "
        msg += " auth_insert VARCHAR(1) NOT NULL DEFAULT '0', "
        msg += " auth_update VARCHAR(1) NOT NULL DEFAULT '0', "
        msg += " auth_delete VARCHAR(1) NOT NULL DEFAULT '0', "
        msg += " auth_print VARCHAR(1) NOT NULL DEFAULT '0', "
        msg += " auth_etc1 VARCHAR(255) NOT NULL, "
        msg += " auth_etc2 VARCHAR(255) NOT NULL, "
        msg += " auth_etc3 VARCHAR(255) NOT NULL, "
        msg += " PRIMARY KEY ( auth_index, auth_user, auth_pro ), "
        msg += " INDEX authindex ( auth_index, auth_user, auth_pro, auth_auth, auth_select, auth_insert, auth_update, auth_delete, auth_print )) "

        ' Only the CREATE text is handed to AppendEngineQuery, and only when WSREC.DBEtc is "4".
        ' The ALTER and UPDATE statements in the branch above are never passed to it.
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(msg)
        End If

        DB_EXECUTE(myCon, msg, DbName)
    End Sub


    ''' <summary>
    ''' Creates or migrates the auth log table. Rows in this table are keyed by an auto-increment
    ''' auth_auto instead of by date, user and program.
    ''' </summary>
    Public Sub AuthLogCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim msg As String = ""
        Dim sql As String = ""

        If _dataTable Is Nothing Then Exit Sub
        Dim drr As DataRow() = _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'")
        If drr.Length = 0 Then
        Else
            ' auth_inuser is placed AFTER auth_print, so this step relies on auth_print already
            ' existing in the table.
            If FieldExist(DbName, tbName, "auth_inuser") = False Then
                msg = " ALTER TABLE " & DbName & "." & tbName & " "
                msg += " ADD auth_inuser VARCHAR(20) NOT NULL AFTER auth_print "

                DB_EXECUTE(myCon, msg, DbName)
            End If

            ' These three steps chain their positions: auth_proseq goes after auth_pro,
            ' auth_promyung after auth_proseq, and auth_type after auth_promyung. They must
            ' therefore run in this order, because each AFTER clause names the column the previous
            ' step adds.
            If FieldExist(DbName, tbName, "auth_proseq") = False Then
                sql = $" ALTER TABLE {DbName}.{tbName} "
                sql += " ADD COLUMN auth_proseq INTEGER NOT NULL AFTER auth_pro"
                DB_EXECUTE(myCon, sql, DbName)
            End If

            If FieldExist(DbName, tbName, "auth_promyung") = False Then
                sql = $" ALTER TABLE {DbName}.{tbName} "
                sql += " ADD COLUMN auth_promyung VARCHAR(255) NOT NULL AFTER auth_proseq"
                DB_EXECUTE(myCon, sql, DbName)
            End If

            If FieldExist(DbName, tbName, "auth_type") = False Then
                sql = $" ALTER TABLE {DbName}.{tbName} "
                sql += " ADD COLUMN auth_type VARCHAR(1) NOT NULL DEFAULT 'A' AFTER auth_promyung"
                DB_EXECUTE(myCon, sql, DbName)
            End If

            ' Either of the two older composite keys triggers the switch to auth_auto. The new key
            ' holds only auth_auto, which is in neither list, so this step does not match again
            ' once it has run.
            If PrimaryKeyExist(DbName, tbName, {"auth_date", "auth_user", "auth_pro", "auth_promyung"}) OrElse PrimaryKeyExist(DbName, tbName, {"auth_date", "auth_user", "auth_pro"}) Then
                ' Dropping the old key and adding auth_auto with its key must happen in one
                ' statement, because MySQL requires an AUTO_INCREMENT column to be part of a key.
                ' FIRST puts auth_auto at the front, as in the CREATE layout below.
                sql = $"
ALTER TABLE {tbName}
DROP PRIMARY KEY ,
ADD COLUMN auth_auto bigint NOT NULL AUTO_INCREMENT first,
ADD PRIMARY KEY(auth_auto) "

                DB_EXECUTE(myCon, sql, DbName)
            End If

            Exit Sub
        End If

        ' authindex keeps the former key columns auth_date, auth_user and auth_pro as its leading
        ' columns, followed by auth_promyung and the flag columns.
        msg = " CREATE TABLE IF NOT EXISTS " & tbName & " ( "
        msg += " auth_auto BIGINT NOT NULL AUTO_INCREMENT, "
        msg += " auth_date VARCHAR(20) NOT NULL, "
        msg += " auth_user VARCHAR(20) NOT NULL, "
        msg += " auth_pro VARCHAR(15) NOT NULL, "
        msg += " auth_proseq INTEGER NOT NULL, "
        msg += " auth_promyung VARCHAR(255) NOT NULL, "
        msg += " auth_type VARCHAR(1) NOT NULL DEFAULT 'A', "
        msg += " auth_gubun VARCHAR(1) NOT NULL DEFAULT 'A', "
        msg += " auth_auth VARCHAR(3) NOT NULL DEFAULT '0', "
        msg += " auth_select VARCHAR(1) NOT NULL DEFAULT '0', "
        msg += " auth_insert VARCHAR(1) NOT NULL DEFAULT '0', "
        msg += " auth_update VARCHAR(1) NOT NULL DEFAULT '0', "
        msg += " auth_delete VARCHAR(1) NOT NULL DEFAULT '0', "
        msg += " auth_print VARCHAR(1) NOT NULL DEFAULT '0', "
        msg += " auth_inuser VARCHAR(20) NOT NULL,  "
        msg += " auth_etc1 VARCHAR(255) NOT NULL, "
        msg += " auth_etc2 VARCHAR(255) NOT NULL, "
        msg += " auth_etc3 VARCHAR(255) NOT NULL, "
        msg += " PRIMARY KEY ( auth_auto ), "
        msg += " INDEX authindex ( auth_date, auth_user, auth_pro, auth_promyung, auth_auth, auth_select, auth_insert, auth_update, auth_delete, auth_print )) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(msg)
        End If

        DB_EXECUTE(myCon, msg, DbName)
    End Sub

    ''' <summary>
    ''' Creates or migrates the auth table variant whose key uses auth_procode, auth_proseq and
    ''' auth_promyung in place of auth_pro.
    ''' </summary>
    Private Sub AuthNewCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim msg As String = ""


        If _dataTable Is Nothing Then Exit Sub

        Dim drr As DataRow() = _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'")
        If drr.Length = 0 Then
        Else
            ' auth_gubun goes AFTER auth_promyung and must be added before the auth_proSeq step,
            ' which places its column AFTER auth_gubun.
            If FieldExist(DbName, tbName, "auth_gubun") = False Then
                'auth_gubun 추가
                msg = $" ALTER TABLE {DbName}.{tbName} "
                msg += " ADD COLUMN auth_gubun VARCHAR(1) NOT NULL DEFAULT 'A' AFTER auth_promyung"
                DB_EXECUTE(myCon, msg, DbName)
            End If

            If FieldExist(DbName, tbName, "auth_procode") = False Then
                'auth_procode 추가
                msg = $" ALTER TABLE {DbName}.{tbName} "
                ' The rebuilt key names auth_proseq and auth_promyung, so the key is rebuilt here
                ' only when auth_proseq already exists; otherwise the auth_proSeq step below
                ' rebuilds it. MySQL column names are case-insensitive, so auth_proseq and
                ' auth_proSeq are the same column.
                msg += " ADD COLUMN auth_procode VARCHAR(15) NOT NULL AFTER auth_user"
                If FieldExist(DbName, tbName, "auth_proSeq") Then
                    msg += ",
               DROP PRIMARY KEY,
               ADD PRIMARY KEY ( auth_index, auth_user, auth_procode, auth_proseq, auth_promyung )"
                End If
                DB_EXECUTE(myCon, msg, DbName)
            End If

            ' The rebuilt primary key names auth_procode, which the step above adds first.
            ' Swapping these two steps would make this statement fail on the unknown column.
            If FieldExist(DbName, tbName, "auth_proSeq") = False Then
                'auth_proSeq 추가
                msg = $" ALTER TABLE {DbName}.{tbName} "
                msg += " ADD COLUMN auth_proSeq INT(4) NOT NULL AFTER auth_gubun,
               DROP PRIMARY KEY,
               ADD PRIMARY KEY ( auth_index, auth_user, auth_procode, auth_proseq, auth_promyung )"
                DB_EXECUTE(myCon, msg, DbName)
            End If

            ' Unlike the auth_inuser column in AuthLogCreate, this one is VARCHAR(255) with an
            ' explicit '' default, and it relies on auth_print already being present.
            If FieldExist(DbName, tbName, "auth_inuser") = False Then
                'auth_inuser 추가
                msg = $" ALTER TABLE {DbName}.{tbName} "
                msg += " ADD COLUMN auth_inuser VARCHAR(255) NOT NULL DEFAULT '' AFTER auth_print"
                DB_EXECUTE(myCon, msg, DbName)
            End If

            Exit Sub
        End If


        ' The five-column key lets one user and program code hold several rows that differ in
        ' auth_proseq or auth_promyung, each with its own flags.
        msg = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        msg += " auth_index VARCHAR(1) NOT NULL DEFAULT '1', "
        msg += " auth_user VARCHAR(20) NOT NULL, "
        msg += " auth_procode VARCHAR(15) NOT NULL, "
        msg += " auth_promyung VARCHAR(255) NOT NULL, "
        msg += " auth_proSeq INT(4) NOT NULL, "
        msg += " auth_gubun VARCHAR(1) NOT NULL DEFAULT 'A', "
        msg += " auth_auth VARCHAR(3) NOT NULL DEFAULT '', "
        msg += " auth_select VARCHAR(1) NOT NULL DEFAULT '0', "
        msg += " auth_insert VARCHAR(1) NOT NULL DEFAULT '0', "
        msg += " auth_update VARCHAR(1) NOT NULL DEFAULT '0', "
        msg += " auth_delete VARCHAR(1) NOT NULL DEFAULT '0', "
        msg += " auth_print VARCHAR(1) NOT NULL DEFAULT '0', "
        msg += " auth_inuser VARCHAR(255) NOT NULL DEFAULT '', "
        msg += " auth_etc1 VARCHAR(255) NOT NULL, "
        msg += " auth_etc2 VARCHAR(255) NOT NULL, "
        msg += " auth_etc3 VARCHAR(255) NOT NULL, "
        msg += " PRIMARY KEY ( auth_index, auth_user, auth_procode, auth_proseq, auth_promyung ), "
        msg += " INDEX authindex ( auth_index, auth_user, auth_procode, auth_promyung, auth_proseq, auth_auth, auth_select, auth_insert, auth_update, auth_delete, auth_print )) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(msg)
        End If

        DB_EXECUTE(myCon, msg, DbName)
    End Sub

    ''' <summary>
    ''' This method has no migration branch: a table found in _dataTable is left exactly as it is,
    ''' and only a missing table is created.
    ''' </summary>
    Private Sub KORCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim msg As String = ""

        If _dataTable Is Nothing Then Exit Sub

        Dim drr As DataRow() = _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'")
        If drr.Length = 0 Then
        Else
            Exit Sub
        End If


        msg = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        msg += " kor_jinchal VARCHAR(2) NOT NULL , "
        msg += " kor_gubun VARCHAR(1) NOT NULL , "
        msg += " kor_code VARCHAR(6) NOT NULL , "
        msg += " kor_myung VARCHAR(255) DEFAULT '', "
        msg += " kor_username VARCHAR(20) DEFAULT '', "
        msg += " kor_etc1 VARCHAR(60) DEFAULT '', "
        msg += " kor_etc2 VARCHAR(60) DEFAULT '', "
        ' The three-column key allows one row per kor_jinchal, kor_gubun and kor_code combination.
        ' The same kor_code can therefore appear under different kor_jinchal or kor_gubun values.
        msg += " PRIMARY KEY ( kor_jinchal, kor_gubun, kor_code )) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(msg)
        End If

        DB_EXECUTE(myCon, msg, DbName)
    End Sub

    Private Sub BrCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim msg As String = ""

        If _dataTable Is Nothing Then Exit Sub

        Dim drr As DataRow() = _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'")
        If drr.Length = 0 Then
        Else
            ' br_notused stands for all three columns added here. A table that already had only
            ' br_etc4 or br_etc5 would make the statement fail on the duplicate column.
            If FieldExist(DbName, tbName, "br_notused") = False Then
                msg = " ALTER TABLE " & DbName & "." & tbName & " "
                msg += " ADD br_notused VARCHAR(1) NOT NULL DEFAULT '0', "
                msg += " ADD br_etc4 VARCHAR(60) NOT NULL, "
                msg += " ADD br_etc5 VARCHAR(60) NOT NULL "
                DB_EXECUTE(myCon, msg, DbName)
            End If
            Exit Sub
        End If

        msg = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        msg += " br_code VARCHAR(8) NOT NULL, "      '검체코드
        msg += " br_myung VARCHAR(255) DEFAULT '', "         '검체명
        msg += " br_username VARCHAR(20) DEFAULT '', "       '사용자
        msg += " br_mcode VARCHAR(2) DEFAULT '', "
        msg += " br_toyak VARCHAR(30) DEFAULT '', "
        msg += " br_etc1 VARCHAR(255) DEFAULT '', "
        ' br_etc2 is TEXT with no default, while the other etc columns are VARCHAR.
        msg += " br_etc2 TEXT, "
        msg += " br_etc3 VARCHAR(255) DEFAULT '', "
        msg += " br_notused VARCHAR(1) NOT NULL DEFAULT '0', "
        msg += " br_etc4 VARCHAR(60) NOT NULL, "
        msg += " br_etc5 VARCHAR(60) NOT NULL, "
        msg += " PRIMARY KEY ( br_code )) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(msg)
        End If

        DB_EXECUTE(myCon, msg, DbName)
    End Sub

    Private Sub JaeryoCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim msg As String = ""


        If _dataTable Is Nothing Then Exit Sub

        Dim drr As DataRow() = _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'")
        If drr.Length = 0 Then
        Else
            ' ij_gupyeo is placed AFTER ij_suibsite, so that column must already exist. The
            ' ij_multiple step below sets no position, so its column lands at the end of the
            ' table.
            If FieldExist(DbName, tbName, "ij_gupyeo") = False Then
                msg = " ALTER TABLE " & DbName & "." & tbName & " "
                msg += " ADD ij_gupyeo VARCHAR(1) DEFAULT '' AFTER ij_suibsite "
                DB_EXECUTE(myCon, msg, DbName)
            End If

            If FieldExist(DbName, tbName, "ij_multiple") = False Then
                msg = " ALTER TABLE " & DbName & "." & tbName & " "
                msg += " ADD ij_multiple VARCHAR(1) DEFAULT '0' "
                DB_EXECUTE(myCon, msg, DbName)
            End If

            ' ij_classcode stands for all seven added columns. The same statement also widens
            ' ij_danga to VARCHAR(15), so a table that already has ij_classcode keeps its ij_danga
            ' type unchanged.
            If FieldExist(DbName, tbName, "ij_classcode") = False Then
                msg = " ALTER TABLE " & DbName & "." & tbName & " "
                msg += " ADD ij_classcode VARCHAR(20) NOT NULL, "     '재료 종류
                msg += " ADD ij_classname VARCHAR(255) NOT NULL, "    '재료 종류 명칭
                msg += " ADD ij_etc1 VARCHAR(255) NOT NULL, "
                msg += " ADD ij_etc2 VARCHAR(255) NOT NULL, "
                msg += " ADD ij_etc3 VARCHAR(255) NOT NULL, "
                msg += " ADD ij_etc4 VARCHAR(255) NOT NULL, "
                msg += " ADD ij_etc5 VARCHAR(255) NOT NULL, "
                msg += " MODIFY ij_danga VARCHAR(15) DEFAULT '0' "
                DB_EXECUTE(myCon, msg, DbName)
            End If

            Exit Sub
        End If

        msg = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        msg += " ij_code VARCHAR(9) NOT NULL, "
        msg += " ij_ymd VARCHAR(8) NOT NULL, "
        msg += " ij_myung VARCHAR(255) DEFAULT '', "
        msg += " ij_size VARCHAR(60) DEFAULT '', "
        msg += " ij_danwi VARCHAR(60) DEFAULT '', "
        msg += " ij_danga VARCHAR(15) DEFAULT '0', "    'VARCHAR(8) -> VARCHAR(15) 2.1.2020
        msg += " ij_site VARCHAR(100) DEFAULT '', "
        msg += " ij_jaejil VARCHAR(100) DEFAULT '', "
        msg += " ij_suibsite VARCHAR(100) DEFAULT '', "
        msg += " ij_gupyeo VARCHAR(1) DEFAULT '', "
        msg += " ij_multiple VARCHAR(1) DEFAULT '0', "
        msg += " ij_classcode VARCHAR(20) NOT NULL, "     '재료 종류
        msg += " ij_classname VARCHAR(255) NOT NULL, "    '재료 종류 명칭
        msg += " ij_etc1 VARCHAR(255) NOT NULL, "
        msg += " ij_etc2 VARCHAR(255) NOT NULL, "
        msg += " ij_etc3 VARCHAR(255) NOT NULL, "
        msg += " ij_etc4 VARCHAR(255) NOT NULL, "
        msg += " ij_etc5 VARCHAR(255) NOT NULL, "
        ' With this key the same ij_code can hold one row per ij_ymd value, and INDEX name extends
        ' that pair with ij_suibsite.
        msg += " PRIMARY KEY (ij_code, ij_ymd), "
        msg += " INDEX name ( ij_code, ij_ymd, ij_suibsite )) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(msg)
        End If

        DB_EXECUTE(myCon, msg, DbName)
    End Sub

    Private Sub SugaCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim msg As String = ""


        If _dataTable Is Nothing Then Exit Sub

        Dim drr As DataRow() = _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'")
        If drr.Length = 0 Then
        Else
            ' This type check runs independently of the column checks below, so su_jumsu is
            ' converted to DOUBLE whenever FieldTypeExist does not report that type, even on a
            ' table that needs no other change.
            If FieldTypeExist(DbName, tbName, "su_jumsu", "DOUBLE") = False Then
                msg = " ALTER TABLE " & DbName & "." & tbName & " "
                msg += " MODIFY su_jumsu DOUBLE DEFAULT 0 "
                DB_EXECUTE(myCon, msg, DbName)
            End If

            ' su_hcode stands for all nineteen columns added in this one statement. On the same
            ' basis as the other marker steps, a partial set of these columns would make the ADD
            ' fail.
            If FieldExist(DbName, tbName, "su_hcode") = False Then
                msg = " ALTER TABLE " & tbName & " "
                msg += " ADD su_hcode VARCHAR(2) NOT NULL, "
                msg += " ADD su_mcode VARCHAR(2) NOT NULL, "
                msg += " ADD su_multiple VARCHAR(1) NOT NULL, "
                msg += " ADD su_gonghyu VARCHAR(1) NOT NULL, "
                msg += " ADD su_simya VARCHAR(1) NOT NULL, "
                msg += " ADD su_nai VARCHAR(1) NOT NULL, "
                msg += " ADD su_noin VARCHAR(1) NOT NULL, "
                msg += " ADD su_ilban VARCHAR(1) NOT NULL, "
                msg += " ADD su_hyungbu VARCHAR(1) NOT NULL, "
                msg += " ADD su_sunghyung VARCHAR(1) NOT NULL, "
                msg += " ADD su_neuro VARCHAR(1) NOT NULL, "
                msg += " ADD su_ldrg VARCHAR(1) NOT NULL, "
                msg += " ADD su_wdrg VARCHAR(1) NOT NULL, "
                msg += " ADD su_er VARCHAR(1) NOT NULL, "
                msg += " ADD su_drg VARCHAR(1) NOT NULL, "
                msg += " ADD su_notjabo VARCHAR(1) NOT NULL, "
                msg += " ADD su_quality VARCHAR(1) NOT NULL, "
                msg += " ADD su_xray VARCHAR(1) NOT NULL, "
                msg += " ADD su_spcode VARCHAR(4) NOT NULL "
                DB_EXECUTE(myCon, msg, DbName)
            End If

            ' su_code is part of the primary key, and this step widens it to VARCHAR(9). Note that
            ' the MODIFY clause restates it with DEFAULT '' and no NOT NULL.
            If FieldTypeExist(DbName, tbName, "su_code", "VARCHAR(9)") = False Then
                msg = " ALTER TABLE " & tbName & " "
                msg += " MODIFY su_code VARCHAR(9) DEFAULT '' "
                DB_EXECUTE(myCon, msg, DbName)
            End If

            ' su_ydanga is placed AFTER su_ldanga, so it sits between su_ldanga and su_danga,
            ' matching the column order of the CREATE statement below.
            If FieldExist(DbName, tbName, "su_ydanga") = False Then
                msg = " ALTER TABLE " & tbName & " "
                msg += " ADD su_ydanga DOUBLE NOT NULL AFTER su_ldanga "
                DB_EXECUTE(myCon, msg, DbName)
            End If

            Exit Sub
        End If

        msg = " CREATE TABLE IF NOT EXISTS  " & DbName & "." & tbName & " ( "
        msg += " su_code VARCHAR(9) NOT NULL, "
        msg += " su_ymd VARCHAR(8) NOT NULL, "
        msg += " su_bunryu VARCHAR(100) DEFAULT '', "
        msg += " su_kormyung VARCHAR(255) DEFAULT '', "
        msg += " su_engmyung VARCHAR(255) DEFAULT '', "
        msg += " su_gasan VARCHAR(1) DEFAULT '', "
        msg += " su_susul VARCHAR(1) DEFAULT '', "
        msg += " su_ldanga DOUBLE DEFAULT 0, "
        msg += " su_danga DOUBLE DEFAULT 0, "
        msg += " su_ydanga DOUBLE NOT NULL, "
        msg += " su_jumsu DOUBLE DEFAULT 0, "
        msg += " su_sanmyung VARCHAR(255) DEFAULT '', "
        msg += " su_jang VARCHAR(50) DEFAULT '', "
        msg += " su_gu VARCHAR(1) DEFAULT '0', "
        msg += " su_jungji VARCHAR(8) DEFAULT '', "
        msg += " su_hcode VARCHAR(2) NOT NULL, "
        msg += " su_mcode VARCHAR(2) NOT NULL, "
        msg += " su_multiple VARCHAR(1) NOT NULL, "
        msg += " su_gonghyu VARCHAR(1) NOT NULL, "
        msg += " su_simya VARCHAR(1) NOT NULL, "
        msg += " su_nai VARCHAR(1) NOT NULL, "
        msg += " su_noin VARCHAR(1) NOT NULL, "
        msg += " su_ilban VARCHAR(1) NOT NULL, "
        msg += " su_hyungbu VARCHAR(1) NOT NULL, "
        msg += " su_sunghyung VARCHAR(1) NOT NULL, "
        msg += " su_neuro VARCHAR(1) NOT NULL, "
        msg += " su_ldrg VARCHAR(1) NOT NULL, "
        msg += " su_wdrg VARCHAR(1) NOT NULL, "
        msg += " su_er VARCHAR(1) NOT NULL, "
        msg += " su_drg VARCHAR(1) NOT NULL, "
        msg += " su_notjabo VARCHAR(1) NOT NULL, "
        msg += " su_quality VARCHAR(1) NOT NULL, "
        msg += " su_xray VARCHAR(1) NOT NULL, "
        msg += " su_spcode VARCHAR(4) NOT NULL, "
        ' The su_code and su_ymd pair is the key, so one code can hold a separate row for each
        ' su_ymd value.
        msg += " PRIMARY KEY ( su_code, su_ymd)) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(msg)
        End If

        DB_EXECUTE(myCon, msg, DbName)
    End Sub

    Private Sub PGsCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim msg As String = ""


        If _dataTable Is Nothing Then Exit Sub

        Dim drr As DataRow() = _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'")
        If drr.Length = 0 Then
        Else
            ' The MODIFY restates pgs_yscode as VARCHAR(20) NOT NULL, which differs from the
            ' CREATE layout below, where the column has DEFAULT ''.
            If FieldTypeExist(DbName, tbName, "pgs_yscode", "VARCHAR(20)") = False Then
                msg = " ALTER TABLE " & tbName & " "
                msg += " MODIFY pgs_yscode VARCHAR(20) NOT NULL "
                DB_EXECUTE(myCon, msg, DbName)
            End If

            Exit Sub
        End If

        msg = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        msg += " pgs_left VARCHAR(3) NOT NULL, "     ' Main Form left
        msg += " pgs_top VARCHAR(3) NOT NULL, "       ' Main Form Top
        msg += " pgs_gubun VARCHAR(1) DEFAULT '', "
        msg += " pgs_yscode VARCHAR(20) DEFAULT '', "
        msg += " pgs_kgscode VARCHAR(8) DEFAULT '', "
        msg += " pgs_kgsmyung VARCHAR(80) DEFAULT '', "
        ' Each pgs_left and pgs_top pair holds at most one row. For example, '10' with '20' can
        ' appear once, while '10' with '30' is a separate row.
        msg += " PRIMARY KEY ( pgs_left, pgs_top )) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(msg)
        End If

        DB_EXECUTE(myCon, msg, DbName)
    End Sub

    ''' <summary>
    ''' Like KORCreate, this method only creates: an mgs table found in _dataTable is never altered.
    ''' </summary>
    Private Sub MGsCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim msg As String = ""

        If _dataTable Is Nothing Then Exit Sub

        Dim drr As DataRow() = _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'")
        If drr.Length = 0 Then
        Else
            Exit Sub
        End If

        msg = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        msg += " mgs_code VARCHAR(2) NOT NULL, "
        msg += " mgs_myung VARCHAR(60) DEFAULT '', "
        msg += " PRIMARY KEY ( mgs_code )) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(msg)
        End If

        DB_EXECUTE(myCon, msg, DbName)
    End Sub

    Private Sub KGsCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim msg As String = ""


        If _dataTable Is Nothing Then Exit Sub

        Dim drr As DataRow() = _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'")
        If drr.Length = 0 Then
        Else
            ' gs_code is the first key column. Changing its type rewrites the column but keeps it
            ' in the gs_code and gs_dup key.
            If FieldTypeExist(DbName, tbName, "gs_code", "VARCHAR(20)") = False Then
                msg = " ALTER TABLE " & tbName & " "
                msg += " MODIFY gs_code VARCHAR(20) NOT NULL "
                DB_EXECUTE(myCon, msg, DbName)
            End If

            ' gs_tat stands for gs_tat, gs_etc4 and gs_etc5, which are added together. All three
            ' are NOT NULL without a default.
            If FieldExist(DbName, tbName, "gs_tat") = False Then
                msg = " ALTER TABLE " & tbName & " "
                msg += " ADD gs_tat INTEGER NOT NULL, "
                msg += " ADD gs_etc4 VARCHAR(60) NOT NULL, "
                msg += " ADD gs_etc5 VARCHAR(60) NOT NULL "
                DB_EXECUTE(myCon, msg, DbName)
            End If

            Exit Sub
        End If

        msg = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        msg += " gs_code VARCHAR(20) NOT NULL, "
        msg += " gs_dup INTEGER NOT NULL, "
        msg += " gs_subcode VARCHAR(8) DEFAULT '', "
        msg += " gs_midcode VARCHAR(3) DEFAULT '', "
        msg += " gs_myung VARCHAR(80) DEFAULT '', "
        msg += " gs_submyung VARCHAR(80) DEFAULT '', "
        msg += " gs_link INTEGER DEFAULT 0, "
        msg += " gs_jungsang TEXT, "
        msg += " gs_malehigh VARCHAR(80) DEFAULT '', "
        msg += " gs_malelow VARCHAR(80) DEFAULT '', "
        msg += " gs_femalehigh VARCHAR(80) DEFAULT '', "
        msg += " gs_femalelow VARCHAR(80) DEFAULT '', "
        msg += " gs_childhigh VARCHAR(80) DEFAULT '', "
        msg += " gs_childlow VARCHAR(80) DEFAULT '', "
        msg += " gs_equipno INTEGER DEFAULT 0, "
        msg += " gs_danwi VARCHAR(20) DEFAULT '', "
        msg += " gs_sampletype VARCHAR(8) DEFAULT '', "
        msg += " gs_labs VARCHAR(20) DEFAULT '', "
        msg += " gs_bartype VARCHAR(20) DEFAULT '', "
        msg += " gs_statcode VARCHAR(20) DEFAULT '', "
        msg += " gs_chamgo VARCHAR(120) DEFAULT '', "
        msg += " gs_username VARCHAR(20) DEFAULT '', "
        msg += " gs_etc1 VARCHAR(255) DEFAULT '', "
        msg += " gs_etc2 VARCHAR(255) DEFAULT '', "
        msg += " gs_etc3 VARCHAR(255) DEFAULT '', "
        msg += " gs_tat INTEGER NOT NULL, "
        msg += " gs_etc4 VARCHAR(60) NOT NULL, "
        msg += " gs_etc5 VARCHAR(60) NOT NULL, "
        ' gs_dup is part of the key, so several rows may share one gs_code as long as their gs_dup
        ' values differ.
        msg += " PRIMARY KEY ( gs_code, gs_dup )) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(msg)
        End If

        DB_EXECUTE(myCon, msg, DbName)
    End Sub

#End Region

End Class
