' Creates or upgrades a set of MySQL tables, one method per table layout, each taking an open
' connection, a database name and a table name. Every method first filters the shared _dataTable
' for a row whose database and table-name columns match the arguments, and exits at once if
' _dataTable is Nothing. With no match it builds a CREATE TABLE IF NOT EXISTS statement, passes it
' to _dbEngineService.AppendEngineQuery only when WSREC.DBEtc is "4", and then runs it through
' DB_EXECUTE. With a match it either stops, or (in the lv, ls, gd, sd and bc methods) probes
' columns with FieldExist or FieldTypeExist and issues an ALTER TABLE for each probe that returns
' False.
Imports MySql.Data.MySqlClient
Imports cspVarSetup

Partial Public Class clsConnection
    ''' <summary>
    ''' Creates the bw_ table keyed by (bw_ymd, bw_barno), so at most one row can exist per date
    ''' string and barcode; a table already listed in _dataTable is left untouched, with no column
    ''' upgrades.
    ''' </summary>
    Private Sub BlWaitCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim nSql As String, SQL_strQuery As String
        Dim Data_Array() As System.Data.DataRow
        nSql = ""
        ' With _dataTable unset nothing is checked or created, so a caller that runs this before
        ' _dataTable is filled gets no table and no error from this method.
        If _dataTable Is Nothing Then Exit Sub
        ' The filter is a DataTable expression, not SQL: it matches rows whose database column
        ' equals DbName and whose table-name column equals tbName, e.g. DbName "a" and tbName "b"
        ' select only rows holding 'a' and 'b' in those two columns.
        SQL_strQuery = String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)
        ' Select returns an empty array rather than Nothing when no row matches, so Length can be
        ' read directly.
        Data_Array = _dataTable.Select(SQL_strQuery)
        ' An empty result is taken as the table not existing yet and falls through to the CREATE
        ' below; any matching row means the table is treated as present.
        If Data_Array.Length = 0 Then
            '생성
        Else
            Exit Sub
        End If

        ' The statement is assembled fragment by fragment: every column fragment ends in a comma
        ' and only the last index fragment closes both parentheses, so a new column must go before
        ' the PRIMARY KEY line with its own trailing comma. IF NOT EXISTS keeps this from failing
        ' when the table exists on the server but had no row in _dataTable.
        nSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        nSql = nSql & " bw_ymd VARCHAR(8) NOT NULL, "
        nSql = nSql & " bw_barno VARCHAR(15) NOT NULL, "
        nSql = nSql & " bw_gdauto BIGINT DEFAULT 0, "
        nSql = nSql & " bw_chk VARCHAR(1) DEFAULT '0', "
        nSql = nSql & " bw_end VARCHAR(1) DEFAULT '0', "
        nSql = nSql & " bw_bartype VARCHAR(20) DEFAULT '', "
        nSql = nSql & " bw_sampletype VARCHAR(255) DEFAULT '', "
        nSql = nSql & " bw_midcode VARCHAR(255) DEFAULT '', "
        nSql = nSql & " bw_labs VARCHAR(255) DEFAULT '', "
        nSql = nSql & " bw_suname VARCHAR(50) DEFAULT '', "
        nSql = nSql & " bw_sex VARCHAR(1) DEFAULT '', "
        nSql = nSql & " bw_nai VARCHAR(3) DEFAULT '', "
        nSql = nSql & " bw_jumin VARCHAR(48) DEFAULT '', "
        nSql = nSql & " bw_key VARCHAR(40) DEFAULT '', "
        nSql = nSql & " bw_beginymd VARCHAR(8) DEFAULT '', "
        nSql = nSql & " bw_begintime VARCHAR(6) DEFAULT '', "
        nSql = nSql & " bw_finishymd VARCHAR(8) DEFAULT '', "
        nSql = nSql & " bw_finishtime VARCHAR(6) DEFAULT '', "
        nSql = nSql & " bw_username VARCHAR(20) DEFAULT '', "
        nSql = nSql & " bw_etc1 VARCHAR(80) DEFAULT '', "
        nSql = nSql & " bw_etc2 VARCHAR(80) DEFAULT '', "
        nSql = nSql & " bw_etc3 VARCHAR(80) DEFAULT '', "
        ' A second insert with the same bw_ymd and bw_barno violates this key and is rejected by
        ' the server.
        nSql = nSql & " PRIMARY KEY ( bw_ymd, bw_barno ), "
        nSql = nSql & " INDEX emrbwindex ( bw_gdauto ), "
        nSql = nSql & " INDEX emrbwindex1 ( bw_key, bw_chk, bw_end, bw_beginymd, bw_suname, bw_jumin )) "
        ' Only when WSREC.DBEtc equals the string "4" is the same statement also given to
        ' AppendEngineQuery; that call comes before execution, so it happens even if DB_EXECUTE
        ' then fails.
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(nSql)
        End If
        ' DB_EXECUTE also receives DbName, though the statement already names the table as
        ' DbName.tbName.
        DB_EXECUTE(myCon, nSql, DbName)

    End Sub
    ''' <summary>
    ''' Same flow as BlWaitCreate for the ew_ table, whose key adds ew_equipno, so one barcode on
    ''' one date can hold a separate row per equipment number; a listed table is never altered.
    ''' </summary>
    Private Sub EqWaitCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim nSql As String, SQL_strQuery As String
        Dim Data_Array() As System.Data.DataRow
        nSql = ""
        If _dataTable Is Nothing Then Exit Sub
        SQL_strQuery = String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)
        Data_Array = _dataTable.Select(SQL_strQuery)
        If Data_Array.Length = 0 Then
            '생성
        Else
            Exit Sub
        End If

        nSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        nSql = nSql & " ew_ymd VARCHAR(8) NOT NULL, "
        nSql = nSql & " ew_equipno INTEGER NOT NULL, "
        nSql = nSql & " ew_barno VARCHAR(15) NOT NULL, "
        nSql = nSql & " ew_gdauto BIGINT DEFAULT 0, "
        nSql = nSql & " ew_sampletype VARCHAR(8) DEFAULT '', "
        nSql = nSql & " ew_midcode VARCHAR(3) DEFAULT '', "
        nSql = nSql & " ew_key VARCHAR(40) DEFAULT '', "
        nSql = nSql & " ew_linkno VARCHAR(15) DEFAULT 0, "
        nSql = nSql & " ew_sendymd VARCHAR(8) DEFAULT '', "
        nSql = nSql & " ew_sendtime VARCHAR(6) DEFAULT '', "
        nSql = nSql & " ew_beginymd VARCHAR(8) DEFAULT '', "
        nSql = nSql & " ew_begintime VARCHAR(6) DEFAULT '', "
        nSql = nSql & " ew_finishymd VARCHAR(8) DEFAULT '', "
        nSql = nSql & " ew_finishtime VARCHAR(6) DEFAULT '', "
        nSql = nSql & " ew_chk VARCHAR(1) DEFAULT '0', "
        nSql = nSql & " ew_end VARCHAR(1) DEFAULT '0', "
        nSql = nSql & " ew_suname VARCHAR(50) DEFAULT '', "
        nSql = nSql & " ew_sex VARCHAR(1) DEFAULT '', "
        nSql = nSql & " ew_nai VARCHAR(3) DEFAULT '', "
        nSql = nSql & " ew_rack VARCHAR(5) DEFAULT '', "
        nSql = nSql & " ew_pos VARCHAR(5) DEFAULT '', "
        ' ew_return is the only TEXT column here and has no DEFAULT, so rows inserted without it
        ' hold NULL.
        nSql = nSql & " ew_return TEXT, "
        nSql = nSql & " ew_etc1 VARCHAR(80) DEFAULT '', "
        nSql = nSql & " ew_etc2 VARCHAR(80) DEFAULT '', "
        nSql = nSql & " ew_etc3 VARCHAR(80) DEFAULT '', "
        ' Example: rows (ymd X, equip 1, barcode B) and (ymd X, equip 2, barcode B) can coexist,
        ' while repeating either triple is rejected.
        nSql = nSql & " PRIMARY KEY ( ew_ymd, ew_equipno, ew_barno ), "
        nSql = nSql & " INDEX emrewindex ( ew_gdauto ), "
        ' emrewindex1 is a composite index, so MySQL can use it only for lookups that constrain a
        ' leftmost prefix of its columns, starting with ew_key.
        nSql = nSql & " INDEX emrewindex1 ( ew_key, ew_chk, ew_end, ew_linkno, ew_sendymd, ew_suname )) "
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(nSql)
        End If
        DB_EXECUTE(myCon, nSql, DbName)

    End Sub
    ''' <summary>
    ''' Creates the lv_ table or, when it is already listed, only checks the declared type of
    ''' lv_yscode; its key adds lv_dup to date, equipment and barcode so repeated results for one
    ''' barcode stay as distinct rows.
    ''' </summary>
    Private Sub lvCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim nSql As String, SQL_strQuery As String
        Dim Data_Array() As System.Data.DataRow
        nSql = ""
        If _dataTable Is Nothing Then Exit Sub
        SQL_strQuery = String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)
        Data_Array = _dataTable.Select(SQL_strQuery)
        If Data_Array.Length = 0 Then
            '생성
        Else
            '컬럼 변경
            If FieldTypeExist(DbName, tbName, "lv_yscode", "VARCHAR(20)") = False Then
                ' Reached only when FieldTypeExist reports lv_yscode not declared as VARCHAR(20);
                ' the MODIFY re-declares it as VARCHAR(20) NOT NULL, replacing the whole column
                ' definition.
                nSql = " ALTER TABLE " & tbName & " "
                nSql = nSql & " MODIFY lv_yscode VARCHAR(20) NOT NULL "
                DB_EXECUTE(myCon, nSql, DbName)
            End If
            ' The upgrade path ends here; a listed table never reaches the CREATE below.
            Exit Sub
        End If

        ' lv_yscode is created as VARCHAR(20), the same type FieldTypeExist checks for on listed
        ' tables.
        nSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        nSql = nSql & " lv_ymd VARCHAR(8) NOT NULL, "
        nSql = nSql & " lv_equipno INTEGER NOT NULL, "
        nSql = nSql & " lv_barno VARCHAR(15) NOT NULL, "
        nSql = nSql & " lv_dup INTEGER NOT NULL, "
        nSql = nSql & " lv_sampletype VARCHAR(8) DEFAULT '', "
        nSql = nSql & " lv_midcode VARCHAR(3) DEFAULT '', "
        nSql = nSql & " lv_linkno VARCHAR(15) DEFAULT '', "
        nSql = nSql & " lv_link INTEGER DEFAULT 0, "
        nSql = nSql & " lv_time VARCHAR(6) DEFAULT '', "
        nSql = nSql & " lv_yscode VARCHAR(20) DEFAULT '', "
        nSql = nSql & " lv_gsdup INTEGER DEFAULT 0, "
        nSql = nSql & " lv_submyung VARCHAR(80) DEFAULT '', "
        nSql = nSql & " lv_value VARCHAR(80) DEFAULT '', "
        nSql = nSql & " lv_etc1 VARCHAR(80) DEFAULT '', "
        nSql = nSql & " lv_etc2 VARCHAR(80) DEFAULT '', "
        ' Example: barcode B on equipment 1 on date X can hold lv_dup 1, 2 and 3 as separate rows;
        ' reusing an lv_dup for the same date, equipment and barcode is rejected.
        nSql = nSql & " PRIMARY KEY ( lv_ymd, lv_equipno, lv_barno, lv_dup ))  "
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(nSql)
        End If
        DB_EXECUTE(myCon, nSql, DbName)

    End Sub
    ''' <summary>
    ''' Creates the ls_ table with a surrogate AUTO_INCREMENT key ls_auto or, for a listed table,
    ''' re-declares ls_yscode and ls_subcode whenever FieldTypeExist reports either one as not
    ''' VARCHAR(20).
    ''' </summary>
    Private Sub LsCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim nSql As String, SQL_strQuery As String
        Dim Data_Array() As System.Data.DataRow
        nSql = ""
        If _dataTable Is Nothing Then Exit Sub
        SQL_strQuery = String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)
        Data_Array = _dataTable.Select(SQL_strQuery)
        If Data_Array.Length = 0 Then
            '생성
        Else
            '컬럼 변경
            If FieldTypeExist(DbName, tbName, "ls_yscode", "VARCHAR(20)") = False Then
                ' Each column is probed and altered separately, so one can be changed while the
                ' other is already correct; ls_yscode becomes NOT NULL here.
                nSql = " ALTER TABLE " & tbName & " "
                nSql = nSql & " MODIFY ls_yscode VARCHAR(20) NOT NULL "
                DB_EXECUTE(myCon, nSql, DbName)
            End If
            If FieldTypeExist(DbName, tbName, "ls_subcode", "VARCHAR(20)") = False Then
                ' ls_subcode keeps DEFAULT '' in its re-declaration, matching its definition in
                ' the CREATE below.
                nSql = " ALTER TABLE " & tbName & " "
                nSql = nSql & " MODIFY ls_subcode VARCHAR(20) DEFAULT '' "
                DB_EXECUTE(myCon, nSql, DbName)
            End If
            Exit Sub
        End If


        ' New tables get both ls_yscode and ls_subcode as VARCHAR(20), the types the upgrade path
        ' enforces.
        nSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        ' ls_auto is assigned by the server, so inserts can leave it out; no other column or index
        ' is unique, so several rows may share the same ls_key and ls_dup.
        nSql = nSql & " ls_auto BIGINT NOT NULL AUTO_INCREMENT, "
        nSql = nSql & " ls_laauto BIGINT DEFAULT 0, "
        nSql = nSql & " ls_key VARCHAR(40) DEFAULT '', "
        nSql = nSql & " ls_dup INTEGER DEFAULT 0, "
        nSql = nSql & " ls_gubun VARCHAR(1) DEFAULT '', "
        nSql = nSql & " ls_time VARCHAR(14) DEFAULT '', "
        nSql = nSql & " ls_barno VARCHAR(15) DEFAULT '0', "
        nSql = nSql & " ls_yscode VARCHAR(20) DEFAULT '', "
        nSql = nSql & " ls_subcode VARCHAR(20) DEFAULT '',  "
        nSql = nSql & " ls_submyung  VARCHAR(80) DEFAULT '', "
        nSql = nSql & " ls_chk VARCHAR(1) DEFAULT '0', "
        nSql = nSql & " ls_beginymd VARCHAR(8) DEFAULT '', "
        nSql = nSql & " ls_finishymd VARCHAR(8) DEFAULT '', "
        nSql = nSql & " ls_values TEXT, "
        nSql = nSql & " ls_jungsang TEXT, "
        nSql = nSql & " ls_chamgo VARCHAR(255) DEFAULT '', "
        nSql = nSql & " ls_abnormal VARCHAR(1) DEFAULT '0', "
        nSql = nSql & " ls_danwi VARCHAR(20) DEFAULT '', "
        nSql = nSql & " ls_equipno INTEGER DEFAULT 0, "
        nSql = nSql & " ls_equipcomputer VARCHAR(30) DEFAULT '', "
        nSql = nSql & " ls_equiplink INTEGER DEFAULT 0, "
        nSql = nSql & " ls_midcode VARCHAR(3) DEFAULT '', "
        nSql = nSql & " ls_sampletype VARCHAR(8) DEFAULT '', "
        nSql = nSql & " ls_labs VARCHAR(20) DEFAULT '', "
        nSql = nSql & " ls_linkno VARCHAR(15) DEFAULT 0, "
        nSql = nSql & " ls_bartype VARCHAR(20) DEFAULT '', "
        nSql = nSql & " ls_username VARCHAR(20) DEFAULT '', "
        nSql = nSql & " ls_etc1 VARCHAR(80) DEFAULT '', "
        nSql = nSql & " ls_etc2 VARCHAR(80) DEFAULT '', "
        nSql = nSql & " ls_etc3 VARCHAR(80) DEFAULT '', "
        nSql = nSql & " ls_etc4 VARCHAR(80) DEFAULT '', "
        nSql = nSql & " ls_etc5 VARCHAR(80) DEFAULT '', "
        nSql = nSql & " ls_deletetime VARCHAR(14) DEFAULT '', "
        nSql = nSql & " ls_deleteuser VARCHAR(10) DEFAULT '',  "
        nSql = nSql & " PRIMARY KEY ( ls_auto), "
        ' lsIndex leads with ls_subcode and emrlsindex with ls_laauto, so each serves lookups that
        ' constrain its first column.
        nSql = nSql & " INDEX lsIndex ( ls_subcode, ls_dup, ls_beginymd, ls_finishymd, ls_abnormal ), "
        nSql = nSql & " INDEX emrlsindex ( ls_laauto, ls_key, ls_dup ))  "
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(nSql)
        End If
        DB_EXECUTE(myCon, nSql, DbName)


    End Sub
    ''' <summary>
    ''' Creates the gd_ table or, when it is listed, brings an older layout up to the current column
    ''' set in four ALTER steps, each guarded by FieldExist on a single marker column: gd_dc,
    ''' gd_dursend, gd_joje and gd_ibymd.
    ''' </summary>
    Private Sub GdCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim nSql As String, SQL_strQuery As String
        Dim Data_Array() As System.Data.DataRow
        nSql = ""
        If _dataTable Is Nothing Then Exit Sub
        SQL_strQuery = String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)
        Data_Array = _dataTable.Select(SQL_strQuery)
        If Data_Array.Length = 0 Then
            '생성
        Else
            '정규자료에 암호화용 컬럼 생성
            If FieldExist(DbName, tbName, "gd_dc") = False Then
                ' gd_dc alone stands for this whole group: if it exists, none of the other columns
                ' in this statement are checked or added. The DROP INDEX requires emrgdindex1 to
                ' be present, since MySQL rejects the entire ALTER, adding no columns, when an
                ' index to drop is missing.
                nSql = " ALTER TABLE " & DbName & "." & tbName & " "
                nSql = nSql & " DROP INDEX emrgdindex1, "
                nSql = nSql & " ADD gd_dc VARCHAR(1) NOT NULL DEFAULT '0', "
                nSql = nSql & " ADD gd_progress TEXT, "
                nSql = nSql & " ADD gd_progressrtf TEXT, "
                nSql = nSql & " ADD gd_indate VARCHAR(20) DEFAULT '', "
                nSql = nSql & " ADD gd_acdate VARCHAR(20) DEFAULT '', "
                nSql = nSql & " ADD gd_opdate VARCHAR(20) DEFAULT '', "
                nSql = nSql & " ADD gd_acuser VARCHAR(20) DEFAULT '', "
                nSql = nSql & " ADD gd_opuser VARCHAR(20) DEFAULT '', "
                nSql = nSql & " ADD gd_acsign MEDIUMBLOB, "
                nSql = nSql & " ADD gd_opsign MEDIUMBLOB, "
                nSql = nSql & " ADD gd_accert TEXT, "
                nSql = nSql & " ADD gd_opcert TEXT, "
                nSql = nSql & " ADD gd_etc6 VARCHAR(255) DEFAULT '', "
                nSql = nSql & " ADD gd_etc7 VARCHAR(255) DEFAULT '', "
                nSql = nSql & " ADD gd_etc8 VARCHAR(255) DEFAULT '', "
                nSql = nSql & " ADD gd_etc9 VARCHAR(255) DEFAULT '', "
                nSql = nSql & " ADD gd_etc10 VARCHAR(255) DEFAULT '' "
                DB_EXECUTE(myCon, nSql, DbName)
            End If
            '정규자료에 일괄전송확인 생성
            If FieldExist(DbName, tbName, "gd_dursend") = False Then
                ' Keyed only on gd_dursend for the six columns it adds; the steps are independent,
                ' so a table that already has gd_dc still receives this one.
                nSql = " ALTER TABLE " & tbName & " "
                nSql = nSql & " ADD gd_dursend VARCHAR(1) DEFAULT '0', "
                nSql = nSql & " ADD gd_etc11 VARCHAR(255) DEFAULT '', "
                nSql = nSql & " ADD gd_etc12 VARCHAR(255) DEFAULT '', "
                nSql = nSql & " ADD gd_etc13 VARCHAR(255) DEFAULT '', "
                nSql = nSql & " ADD gd_etc14 VARCHAR(255) DEFAULT '', "
                nSql = nSql & " ADD gd_etc15 VARCHAR(255) DEFAULT '' "
                DB_EXECUTE(myCon, nSql, DbName)
            End If
            '정규자료  조제플래그 생성
            If FieldExist(DbName, tbName, "gd_joje") = False Then
                ' All three columns are NOT NULL with defaults, so existing rows receive '0',
                ' '0000' and '000' when they are added.
                nSql = " ALTER TABLE " & DbName & "." & tbName & " "
                nSql = nSql & " ADD gd_joje CHAR(1) NOT NULL DEFAULT '0', "
                nSql = nSql & " ADD gd_yakgubun VARCHAR(4) NOT NULL DEFAULT '0000', "
                nSql = nSql & " ADD gd_ordergubun VARCHAR(3) NOT NULL DEFAULT '000' "
                DB_EXECUTE(myCon, nSql, DbName)
            End If
            '전산청구일자 생성
            If FieldExist(DbName, tbName, "gd_ibymd") = False Then
                ' gd_ibymd is added NOT NULL with no DEFAULT, so MySQL fills existing rows with an
                ' empty string; AFTER gd_ymd gives it the same position it has in the CREATE
                ' below.
                nSql = " ALTER TABLE " & tbName & " "
                nSql = nSql & " ADD gd_ibymd VARCHAR(8) NOT NULL AFTER gd_ymd "
                DB_EXECUTE(myCon, nSql, DbName)
            End If
            ' A listed table never reaches the CREATE, so indexes gdindex001 to gdindex012 are
            ' built only for new tables, not by these upgrade steps.
            Exit Sub
        End If


        ' The column list includes every column the four upgrade steps add, so a new table has the
        ' same columns as a fully upgraded one.
        nSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        nSql = nSql & " gd_auto BIGINT NOT NULL AUTO_INCREMENT, "
        nSql = nSql & " gd_jrauto BIGINT DEFAULT 0, "
        nSql = nSql & " gd_saup VARCHAR(2) NOT NULL, "
        nSql = nSql & " gd_weibgu VARCHAR(1) NOT NULL, "
        nSql = nSql & " gd_chart VARCHAR(8) NOT NULL, "
        nSql = nSql & " gd_yuhyung VARCHAR(2) NOT NULL, "
        nSql = nSql & " gd_jinchal VARCHAR(2) NOT NULL, "
        nSql = nSql & " gd_ymd VARCHAR(8) NOT NULL, "
        nSql = nSql & " gd_ibymd VARCHAR(8) NOT NULL, "
        nSql = nSql & " gd_time VARCHAR(8) NOT NULL, "
        nSql = nSql & " gd_gubun VARCHAR(2) NOT NULL, "
        nSql = nSql & " gd_sebugubun VARCHAR(2) NOT NULL, "
        nSql = nSql & " gd_chk VARCHAR(1) DEFAULT '', "
        nSql = nSql & " gd_jupymd VARCHAR(8) DEFAULT '', "
        nSql = nSql & " gd_juptime VARCHAR(6) DEFAULT '', "
        nSql = nSql & " gd_jupchk VARCHAR(1) DEFAULT '', "
        nSql = nSql & " gd_cymd VARCHAR(8) DEFAULT '', "
        nSql = nSql & " gd_ctime VARCHAR(6) DEFAULT '', "
        nSql = nSql & " gd_suname VARCHAR(50) DEFAULT '', "
        nSql = nSql & " gd_jumin VARCHAR(48) DEFAULT '', "
        nSql = nSql & " gd_birthday VARCHAR(8) DEFAULT '', "
        nSql = nSql & " gd_sex VARCHAR(2) DEFAULT '', "
        nSql = nSql & " gd_nai VARCHAR(10) DEFAULT '', "
        nSql = nSql & " gd_bscode VARCHAR(9) DEFAULT '', "
        nSql = nSql & " gd_erchk VARCHAR(1) DEFAULT '', "
        nSql = nSql & " gd_spchk VARCHAR(1) DEFAULT '', "
        nSql = nSql & " gd_snchk VARCHAR(1) DEFAULT '', "
        nSql = nSql & " gd_techk VARCHAR(1) DEFAULT '', "
        nSql = nSql & " gd_okchk VARCHAR(1) DEFAULT '', "
        nSql = nSql & " gd_chamgo VARCHAR(255) DEFAULT '', "
        nSql = nSql & " gd_jinryochk VARCHAR(1) DEFAULT '', "
        nSql = nSql & " gd_username VARCHAR(20) DEFAULT '', "
        nSql = nSql & " gd_jusername VARCHAR(20) DEFAULT '', "
        nSql = nSql & " gd_cusername VARCHAR(20) DEFAULT '', "
        nSql = nSql & " gd_etc1 VARCHAR(255) DEFAULT '', "
        nSql = nSql & " gd_etc2 VARCHAR(255) DEFAULT '', "
        nSql = nSql & " gd_etc3 VARCHAR(255) DEFAULT '', "
        nSql = nSql & " gd_etc4 VARCHAR(255) DEFAULT '', "
        nSql = nSql & " gd_etc5 VARCHAR(255) DEFAULT '', "
        nSql = nSql & " gd_dc VARCHAR(1) NOT NULL DEFAULT '0', "
        nSql = nSql & " gd_progress TEXT, "
        nSql = nSql & " gd_progressrtf TEXT, "
        nSql = nSql & " gd_indate VARCHAR(20) DEFAULT '', "
        nSql = nSql & " gd_acdate VARCHAR(20) DEFAULT '', "
        nSql = nSql & " gd_opdate VARCHAR(20) DEFAULT '', "
        nSql = nSql & " gd_acuser VARCHAR(20) DEFAULT '', "
        nSql = nSql & " gd_opuser VARCHAR(20) DEFAULT '', "
        nSql = nSql & " gd_acsign MEDIUMBLOB, "
        nSql = nSql & " gd_opsign MEDIUMBLOB, "
        nSql = nSql & " gd_accert TEXT, "
        nSql = nSql & " gd_opcert TEXT, "
        nSql = nSql & " gd_etc6 VARCHAR(255) DEFAULT '', "
        nSql = nSql & " gd_etc7 VARCHAR(255) DEFAULT '', "
        nSql = nSql & " gd_etc8 VARCHAR(255) DEFAULT '', "
        nSql = nSql & " gd_etc9 VARCHAR(255) DEFAULT '', "
        nSql = nSql & " gd_etc10 VARCHAR(255) DEFAULT '', "
        nSql = nSql & " gd_dursend VARCHAR(1) DEFAULT '0', "
        nSql = nSql & " gd_etc11 VARCHAR(255) DEFAULT '', "
        nSql = nSql & " gd_etc12 VARCHAR(255) DEFAULT '', "
        nSql = nSql & " gd_etc13 VARCHAR(255) DEFAULT '', "
        nSql = nSql & " gd_etc14 VARCHAR(255) DEFAULT '', "
        nSql = nSql & " gd_etc15 VARCHAR(255) DEFAULT '', "
        nSql = nSql & " gd_joje CHAR(1) NOT NULL DEFAULT '0', "
        nSql = nSql & " gd_yakgubun VARCHAR(4) NOT NULL DEFAULT '0000', "
        nSql = nSql & " gd_ordergubun VARCHAR(3) NOT NULL DEFAULT '000', "
        ' gd_auto is the only key; each of the twelve secondary indexes covers a single column and
        ' none is unique.
        nSql = nSql & " PRIMARY KEY ( gd_auto ), "
        nSql = nSql & " index gdindex001 ( gd_saup ),"
        nSql = nSql & " index gdindex002 ( gd_weibgu ),"
        nSql = nSql & " index gdindex003 ( gd_chart ),"
        nSql = nSql & " index gdindex004 ( gd_yuhyung ),"
        nSql = nSql & " index gdindex005 ( gd_jinchal ),"
        nSql = nSql & " index gdindex006 ( gd_ymd ),"
        nSql = nSql & " index gdindex007 ( gd_ibymd ),"
        nSql = nSql & " index gdindex008 ( gd_gubun ),"
        nSql = nSql & " index gdindex009 ( gd_sebugubun ),"
        nSql = nSql & " index gdindex010 ( gd_dc ),"
        nSql = nSql & " index gdindex011 ( gd_jrauto ), "
        nSql = nSql & " index gdindex012 ( gd_jupymd )) "
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(nSql)
        End If
        DB_EXECUTE(myCon, nSql, DbName)

    End Sub
    ''' <summary>
    ''' Creates the xr_ table with no upgrade path, keyed by six columns so that each combination of
    ''' those values, down to the date string, holds exactly one xr_num.
    ''' </summary>
    Private Sub XRCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim nSql As String, SQL_strQuery As String
        Dim Data_Array() As System.Data.DataRow
        nSql = ""
        If _dataTable Is Nothing Then Exit Sub
        SQL_strQuery = String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)
        Data_Array = _dataTable.Select(SQL_strQuery)
        If Data_Array.Length = 0 Then
            '생성
        Else
            Exit Sub
        End If
        nSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        nSql = nSql & " xr_saup VARCHAR(2) NOT NULL, "
        nSql = nSql & " xr_weibgu VARCHAR(1) NOT NULL, "
        nSql = nSql & " xr_chart VARCHAR(8) NOT NULL, "
        nSql = nSql & " xr_yuhyung VARCHAR(2) NOT NULL, "
        nSql = nSql & " xr_jinchal VARCHAR(2) NOT NULL, "
        nSql = nSql & " xr_ymd VARCHAR(8) NOT NULL, "
        nSql = nSql & " xr_num DOUBLE DEFAULT 0, "
        nSql = nSql & " PRIMARY KEY ( xr_saup, xr_weibgu, xr_chart, xr_yuhyung, xr_jinchal, xr_ymd ), "
        ' XRIndex lists the primary key columns in the same order and appends xr_num.
        nSql = nSql & " INDEX XRIndex (xr_saup, xr_weibgu, xr_chart, xr_yuhyung, xr_jinchal, xr_ymd, xr_num )) "
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(nSql)
        End If
        DB_EXECUTE(myCon, nSql, DbName)

    End Sub
    ''' <summary>
    ''' Public like BCCreate; creates the sd_ table or, for a listed table, adds the sd_duty group
    ''' of columns when sd_duty is absent.
    ''' </summary>
    Public Sub sdCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim nSql As String, SQL_strQuery As String
        Dim Data_Array() As System.Data.DataRow
        nSql = ""
        If _dataTable Is Nothing Then Exit Sub
        SQL_strQuery = String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)
        Data_Array = _dataTable.Select(SQL_strQuery)
        If Data_Array.Length = 0 Then
            '생성
        Else
            If FieldExist(DbName, tbName, "sd_duty") = False Then
                ' Every added column is NOT NULL with a default, so existing rows receive '0', 0
                ' or '' and the statement can succeed on a populated table; the presence of
                ' sd_duty alone marks the whole group as done.
                nSql = " ALTER TABLE " & DbName & "." & tbName & " "
                nSql = nSql & " ADD sd_duty VARCHAR(1) NOT NULL DEFAULT '0', "
                nSql = nSql & " ADD sd_kumak1 DOUBLE NOT NULL DEFAULT 0, "
                nSql = nSql & " ADD sd_kumak2 DOUBLE NOT NULL DEFAULT 0, "
                nSql = nSql & " ADD sd_kumak3 DOUBLE NOT NULL DEFAULT 0, "
                nSql = nSql & " ADD sd_etc4 VARCHAR(255) NOT NULL DEFAULT '', "
                nSql = nSql & " ADD sd_etc5 VARCHAR(255) NOT NULL DEFAULT '', "
                nSql = nSql & " ADD sd_etc6 VARCHAR(255) NOT NULL DEFAULT '', "
                nSql = nSql & " ADD sd_etc7 VARCHAR(255) NOT NULL DEFAULT '', "
                nSql = nSql & " ADD sd_etc8 VARCHAR(255) NOT NULL DEFAULT '', "
                nSql = nSql & " ADD sd_etc9 VARCHAR(255) NOT NULL DEFAULT '', "
                nSql = nSql & " ADD sd_etc10 VARCHAR(255) NOT NULL DEFAULT '' "
                DB_EXECUTE(myCon, nSql, DbName)
            End If
            Exit Sub
        End If
        ' The column list already includes the sd_duty group, so new and upgraded tables end up
        ' with the same columns.
        nSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        nSql = nSql & " sd_saup VARCHAR(2) NOT NULL , "
        nSql = nSql & " sd_weibgu VARCHAR(1) NOT NULL, "
        nSql = nSql & " sd_chart VARCHAR(8) NOT NULL, "
        nSql = nSql & " sd_yuhyung VARCHAR(2) NOT NULL, "
        nSql = nSql & " sd_jinchal VARCHAR(2) NOT NULL, "
        nSql = nSql & " sd_ymd VARCHAR(8) NOT NULL, "
        nSql = nSql & " sd_time VARCHAR(8) NOT NULL DEFAULT '', "
        nSql = nSql & " sd_sunapchk VARCHAR(1) NOT NULL DEFAULT '', "
        nSql = nSql & " sd_sunapkumak DOUBLE NOT NULL DEFAULT 0, "
        nSql = nSql & " sd_boninkumak DOUBLE NOT NULL DEFAULT 0, "
        nSql = nSql & " sd_username VARCHAR(20) NOT NULL DEFAULT '', "
        nSql = nSql & " sd_chongkumak DOUBLE NOT NULL DEFAULT 0, "
        nSql = nSql & " sd_chungkumak DOUBLE NOT NULL DEFAULT 0, "
        nSql = nSql & " sd_bigupkumak DOUBLE NOT NULL DEFAULT 0, "
        nSql = nSql & " sd_suname VARCHAR(50) NOT NULL DEFAULT '', "
        nSql = nSql & " sd_jumin VARCHAR(48) NOT NULL DEFAULT '', "
        nSql = nSql & " sd_kwamok VARCHAR(2) NOT NULL DEFAULT '', "
        nSql = nSql & " sd_etc1 VARCHAR(255) NOT NULL DEFAULT '', "
        nSql = nSql & " sd_etc2 VARCHAR(255) NOT NULL DEFAULT '', "
        nSql = nSql & " sd_etc3 VARCHAR(255) NOT NULL DEFAULT '', "
        nSql = nSql & " sd_duty VARCHAR(1) NOT NULL DEFAULT '0', "
        nSql = nSql & " sd_kumak1 DOUBLE NOT NULL DEFAULT 0, "
        nSql = nSql & " sd_kumak2 DOUBLE NOT NULL DEFAULT 0, "
        nSql = nSql & " sd_kumak3 DOUBLE NOT NULL DEFAULT 0, "
        nSql = nSql & " sd_etc4 VARCHAR(255) NOT NULL DEFAULT '', "
        nSql = nSql & " sd_etc5 VARCHAR(255) NOT NULL DEFAULT '', "
        nSql = nSql & " sd_etc6 VARCHAR(255) NOT NULL DEFAULT '', "
        nSql = nSql & " sd_etc7 VARCHAR(255) NOT NULL DEFAULT '', "
        nSql = nSql & " sd_etc8 VARCHAR(255) NOT NULL DEFAULT '', "
        nSql = nSql & " sd_etc9 VARCHAR(255) NOT NULL DEFAULT '', "
        nSql = nSql & " sd_etc10 VARCHAR(255) NOT NULL DEFAULT '', "
        ' One row per six-column combination; amounts are DOUBLE NOT NULL DEFAULT 0, so unset
        ' amounts read as 0 rather than NULL.
        nSql = nSql & " PRIMARY KEY ( sd_saup, sd_weibgu, sd_chart, sd_yuhyung, sd_jinchal, sd_ymd )) "
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(nSql)
        End If
        DB_EXECUTE(myCon, nSql, DbName)

    End Sub
    ''' <summary>
    ''' Creates the bc_ table or upgrades a listed one in three independent FieldExist-guarded
    ''' steps, the last of which replaces the primary key with an AUTO_INCREMENT bc_auto.
    ''' </summary>
    Public Sub BCCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim nSql As String, SQL_strQuery As String
        Dim Data_Array() As System.Data.DataRow
        nSql = ""
        If _dataTable Is Nothing Then Exit Sub
        SQL_strQuery = String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)
        Data_Array = _dataTable.Select(SQL_strQuery)
        If Data_Array.Length = 0 Then
            '생성
        Else
            If FieldExist(DbName, tbName, "bc_indate") = False Then
                ' bc_indate is added with default '', so existing rows read '' in it.
                nSql = " ALTER TABLE " & DbName & "." & tbName & " "
                nSql = nSql & " ADD bc_indate VARCHAR(25) DEFAULT '' "
                DB_EXECUTE(myCon, nSql, DbName)
            End If
            '20230912 건강검진 하루에 여러건 입력하는 사항지원
            If FieldExist(DbName, tbName, "bc_notmove") = False Then
                ' This check is separate from the bc_indate one, so a table that has one column
                ' but not the other gets only the missing one.
                nSql = " ALTER TABLE " & DbName & "." & tbName & " "
                nSql = nSql & " ADD bc_notmove VARCHAR(3) DEFAULT '' "
                DB_EXECUTE(myCon, nSql, DbName)
            End If
            If FieldExist(DbName, tbName, "bc_auto") = False Then
                ' The primary key is dropped and the new one added in one statement, which
                ' requires the table to have a primary key now and satisfies MySQL's rule that an
                ' AUTO_INCREMENT column be keyed. FIRST places bc_auto as in the CREATE, the
                ' server numbers existing rows, and afterwards only bc_auto must be unique. The
                ' eight index names must not already exist, or the whole statement fails.
                nSql = " ALTER TABLE " & DbName & "." & tbName & " "
                nSql = nSql & " DROP PRIMARY KEY, "
                nSql = nSql & " ADD bc_auto DOUBLE NOT NULL AUTO_INCREMENT FIRST, "
                nSql = nSql & " ADD PRIMARY KEY ( bc_auto ), "
                nSql = nSql & " ADD INDEX bcindex01 ( bc_ymd ), "
                nSql = nSql & " ADD INDEX bcindex02 ( bc_saup ), "
                nSql = nSql & " ADD INDEX bcindex03 ( bc_weibgu ), "
                nSql = nSql & " ADD INDEX bcindex04 ( bc_yuhyung ), "
                nSql = nSql & " ADD INDEX bcindex05 ( bc_startymd ), "
                nSql = nSql & " ADD INDEX bcindex06 ( bc_endymd ), "
                nSql = nSql & " ADD INDEX bcindex07 ( bc_startchart ), "
                nSql = nSql & " ADD INDEX bcindex08 ( bc_endchart ) "
                DB_EXECUTE(myCon, nSql, DbName)
            End If
            Exit Sub
        End If
        ' Same column set and same eight indexes as the upgrade path produces, so a new table
        ' matches an upgraded one.
        nSql = " CREATE TABLE IF NOT EXISTS  " & DbName & "." & tbName & " ( "
        nSql = nSql & " bc_auto DOUBLE NOT NULL AUTO_INCREMENT, "
        nSql = nSql & " bc_ymd VARCHAR(8) NOT NULL, "
        nSql = nSql & " bc_saup VARCHAR(2) NOT NULL, "
        nSql = nSql & " bc_weibgu VARCHAR(4) NOT NULL, "
        nSql = nSql & " bc_yuhyung VARCHAR(8) NOT NULL, "
        nSql = nSql & " bc_startymd VARCHAR(8) NOT NULL, "
        nSql = nSql & " bc_endymd VARCHAR(8) NOT NULL, "
        nSql = nSql & " bc_startchart VARCHAR(8) NOT NULL, "
        nSql = nSql & " bc_endchart VARCHAR(8) NOT NULL, "
        nSql = nSql & " bc_jikjang INTEGER DEFAULT 0, "
        nSql = nSql & " bc_gukmin INTEGER DEFAULT 0, "
        nSql = nSql & " bc_boho INTEGER DEFAULT 0, "
        nSql = nSql & " bc_ilban INTEGER DEFAULT 0, "
        nSql = nSql & " bc_jabo INTEGER DEFAULT 0, "
        nSql = nSql & " bc_sanjae INTEGER DEFAULT 0, "
        nSql = nSql & " bc_100 INTEGER DEFAULT 0, "
        nSql = nSql & " bc_chongsu INTEGER DEFAULT 0, "
        nSql = nSql & " bc_chamgo VARCHAR(255) DEFAULT '', "
        nSql = nSql & " bc_username VARCHAR(20) DEFAULT '', "
        nSql = nSql & " bc_indate VARCHAR(25) DEFAULT '', "
        nSql = nSql & " bc_notmove VARCHAR(3) DEFAULT '', "
        nSql = nSql & " PRIMARY KEY( bc_auto ), "
        nSql = nSql & " INDEX bcindex01 ( bc_ymd ), "
        nSql = nSql & " INDEX bcindex02 ( bc_saup ), "
        nSql = nSql & " INDEX bcindex03 ( bc_weibgu ), "
        nSql = nSql & " INDEX bcindex04 ( bc_yuhyung ), "
        nSql = nSql & " INDEX bcindex05 ( bc_startymd ), "
        nSql = nSql & " INDEX bcindex06 ( bc_endymd ), "
        nSql = nSql & " INDEX bcindex07 ( bc_startchart ), "
        nSql = nSql & " INDEX bcindex08 ( bc_endchart )) "
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(nSql)
        End If
        DB_EXECUTE(myCon, nSql, DbName)

    End Sub
End Class
