' Makes sure a set of MySQL tables exists, with one Sub per table that each take an open
' connection, a database name and a table name. Every Sub first reads the class's shared
' _dataTable, filtered on its database and table-name columns. When _dataTable is Nothing, the Sub
' does nothing. When a row matches, the table counts as existing. Only when no row matches is a
' CREATE TABLE statement built by concatenation and run through DB_EXECUTE, sometimes after
' passing it to _dbEngineService.AppendEngineQuery. MrfBaseCreate and MrFormCreate instead add
' columns to an already listed table when FieldExist reports them missing, and EMRFieldCreate
' seeds its new table.
Imports MySql.Data.MySqlClient

Partial Public Class clsConnection

    ''' <summary>
    ''' The table is keyed on (euf_user, euf_seq), so one user can own several rows told apart by
    ''' euf_seq, and a repeated pair is rejected by the primary key.
    ''' </summary>
    Private Sub EMRUsersFormCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim query As String = ""
        Dim filterstr As String = ""

        ' With no catalogue loaded the existing tables are unknown, so the Sub creates nothing
        ' rather than guessing; every Sub below opens with the same guard.
        If _dataTable Is Nothing Then
            Exit Sub
        End If
        ' DbName and tbName are placed inside single-quoted filter literals here and later into
        ' raw SQL, so they are expected to be plain identifiers with no quote characters. For
        ' example, DbName "emr" and tbName "emrusersform" match rows whose database column is emr
        ' and whose table-name column is emrusersform.
        filterstr = String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)
        ' The empty Then branch means execution continues only when zero catalogue rows match; one
        ' match or several both count as an existing table and end the Sub.
        If _dataTable.Select(filterstr).Length = 0 Then
        Else
            Exit Sub
        End If

        ' The name is qualified as DbName.tbName, so "emr" and "emrusersform" give CREATE TABLE IF
        ' NOT EXISTS emr.emrusersform. IF NOT EXISTS turns a table missing only from the catalogue
        ' into a no-op instead of a MySQL error.
        query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        query &= " euf_user VARCHAR(20) NOT NULL, "
        query &= " euf_seq INTEGER NOT NULL, "
        query &= " euf_mrfcode VARCHAR(10) NOT NULL, "
        query &= " euf_mrfname VARCHAR(100) NOT NULL, "
        query &= " euf_etc1 VARCHAR(255) DEFAULT '', "
        query &= " euf_etc2 VARCHAR(255) DEFAULT '', "
        query &= " euf_etc3 VARCHAR(255) DEFAULT '', "
        query &= " euf_etc4 VARCHAR(255) DEFAULT '', "
        query &= " euf_etc5 VARCHAR(255) DEFAULT '', "
        query &= " PRIMARY KEY ( euf_user, euf_seq )) "
        ' The statement goes to _dbEngineService.AppendEngineQuery only when WSREC.DBEtc is the
        ' string "4", and always before DB_EXECUTE runs it. For any other value it is only
        ' executed.
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(query)
        End If
        DB_EXECUTE(myCon, query, DbName)
    End Sub
    ''' <summary>
    ''' The key is the triple (mrs_mrfcode, mrs_element, mrs_code), so one mrs_code may repeat under
    ''' different mrs_mrfcode and mrs_element pairs. mrs_so is TEXT with no default and no NOT NULL,
    ''' so rows inserted without it hold NULL.
    ''' </summary>
    Private Sub MrSoCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim query As String = ""
        Dim filterstr As String = ""

        If _dataTable Is Nothing Then
            Exit Sub
        End If
        filterstr = String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)
        If _dataTable.Select(filterstr).Length = 0 Then
        Else
            Exit Sub
        End If

        query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        query &= " mrs_mrfcode VARCHAR(10) NOT NULL, "
        query &= " mrs_element VARCHAR(100) NOT NULL, "
        query &= " mrs_code VARCHAR(10) NOT NULL, "
        query &= " mrs_name VARCHAR(100) DEFAULT '', "
        query &= " mrs_so TEXT, "
        query &= " mrs_etc1 VARCHAR(255) DEFAULT '', "
        query &= " mrs_etc2 VARCHAR(255) DEFAULT '', "
        query &= " mrs_etc3 VARCHAR(255) DEFAULT '', "
        query &= " mrs_etc4 VARCHAR(255) DEFAULT '', "
        query &= " mrs_etc5 VARCHAR(255) DEFAULT '', "
        query &= " PRIMARY KEY ( mrs_mrfcode, mrs_element, mrs_code )) "
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(query)
        DB_EXECUTE(myCon, query, DbName)
    End Sub
    ''' <summary>
    ''' mrb_baseindex and mrb_classindex are two-character VARCHARs that lead the key. An mrb_code
    ''' is therefore unique only within its (baseindex, classindex) pair.
    ''' </summary>
    Private Sub MrBaseCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim query As String = ""
        Dim filterstr As String = ""

        If _dataTable Is Nothing Then
            Exit Sub
        End If
        filterstr = String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)
        If _dataTable.Select(filterstr).Length = 0 Then
        Else
            Exit Sub
        End If

        query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        query &= " mrb_baseindex VARCHAR(2) NOT NULL, "
        query &= " mrb_classindex VARCHAR(2) NOT NULL, "
        query &= " mrb_code VARCHAR(10) NOT NULL, "
        query &= " mrb_name VARCHAR(100) DEFAULT '', "
        query &= " mrb_lclass VARCHAR(100) DEFAULT '', "
        query &= " mrb_mclass VARCHAR(100) DEFAULT '', "
        query &= " mrb_username VARCHAR(20) DEFAULT '', "
        query &= " mrb_etc1 VARCHAR(255) DEFAULT '', "
        query &= " mrb_etc2 VARCHAR(255) DEFAULT '', "
        query &= " mrb_etc3 VARCHAR(255) DEFAULT '', "
        query &= " mrb_etc4 VARCHAR(255) DEFAULT '', "
        query &= " mrb_etc5 VARCHAR(255) DEFAULT '', "
        query &= " PRIMARY KEY ( mrb_baseindex, mrb_classindex, mrb_code ))  "
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(query)
        DB_EXECUTE(myCon, query, DbName)
    End Sub

    ''' <summary>
    ''' Unlike most Subs here, an already listed table is not left alone: it may be widened with
    ''' three integer columns, while a newly created table starts without them.
    ''' </summary>
    Private Sub MrfBaseCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim query As String = ""
        Dim filterstr As String = ""

        If _dataTable Is Nothing Then
            Exit Sub
        End If
        filterstr = String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)
        If _dataTable.Select(filterstr).Length = 0 Then
        Else
            ' Only mrf_ldup is checked. Because all three columns are added by one ALTER
            ' statement, its presence is taken to mean that mrf_mdup and mrf_sdup exist as well.
            If FieldExist(DbName, tbName, "mrf_ldup") = False Then
                query = vbCrLf
                ' The ALTER names mrfbase directly, with no database prefix, rather than using
                ' tbName. The three columns are NOT NULL DEFAULT 0, so existing rows receive 0 in
                ' each.
                query &= "ALTER TABLE mrfbase "
                query &= vbCrLf & "ADD COLUMN mrf_ldup int NOT NULL DEFAULT 0,"
                query &= vbCrLf & "ADD COLUMN mrf_mdup int NOT NULL DEFAULT 0,"
                query &= vbCrLf & "ADD COLUMN mrf_sdup int NOT NULL DEFAULT 0"
                DB_EXECUTE(myCon, query, DbName)
            End If
            ' The Sub exits after the optional ALTER, so a listed table never reaches the CREATE
            ' below.
            Exit Sub
        End If
        ' This CREATE uses tbName without the DbName prefix used elsewhere and leaves out
        ' mrf_ldup, mrf_mdup and mrf_sdup. A later call that finds the table in _dataTable adds
        ' them through the ALTER above.
        query = " CREATE TABLE IF NOT EXISTS " & tbName & " ( "
        query &= " `mrf_gubun` varchar(30) NOT NULL,"
        query &= " `mrf_l` varchar(30) NOT NULL, "
        query &= " `mrf_m` varchar(30) NOT NULL, "
        query &= " `mrf_s` varchar(30) NOT NULL, "
        query &= " PRIMARY KEY (`mrf_gubun`,`mrf_l`,`mrf_m`,`mrf_s`)) "
        ' Here AppendEngineQuery is called regardless of WSREC.DBEtc.
        _dbEngineService.AppendEngineQuery(query)
        DB_EXECUTE(myCon, query, DbName)


    End Sub

    ''' <summary>
    ''' The single-column key is mrd_code, up to 10 characters; every other column defaults to an
    ''' empty string.
    ''' </summary>
    Private Sub MrDicCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim query As String = ""
        Dim filterstr As String = ""

        If _dataTable Is Nothing Then
            Exit Sub
        End If
        filterstr = String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)
        If _dataTable.Select(filterstr).Length = 0 Then
        Else
            Exit Sub
        End If

        query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        query &= " mrd_code VARCHAR(10) NOT NULL, "
        query &= " mrd_name VARCHAR(100) DEFAULT '', "
        query &= " mrd_etc1 VARCHAR(255) DEFAULT '', "
        query &= " mrd_etc2 VARCHAR(255) DEFAULT '', "
        query &= " mrd_etc3 VARCHAR(255) DEFAULT '', "
        query &= " mrd_etc4 VARCHAR(255) DEFAULT '', "
        query &= " mrd_etc5 VARCHAR(255) DEFAULT '', "
        query &= " PRIMARY KEY ( mrd_code ))  "
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(query)
        DB_EXECUTE(myCon, query, DbName)
    End Sub
    ''' <summary>
    ''' This and the Subs after it are Public, while the five above are Private. Most VARCHAR(1)
    ''' columns default to the character '0', but mra_multiline defaults to an empty string.
    ''' mra_length, mra_negdigit, mra_width and mra_height are integers defaulting to 0.
    ''' </summary>
    Public Sub MrAttrCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim query As String = ""
        Dim filterstr As String = ""

        If _dataTable Is Nothing Then
            Exit Sub
        End If
        filterstr = String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)
        If _dataTable.Select(filterstr).Length = 0 Then
        Else
            Exit Sub
        End If

        query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        query &= " mra_code VARCHAR(10) NOT NULL, "
        query &= " mra_name VARCHAR(100) DEFAULT '', "
        query &= " mra_mrdcode VARCHAR(10) DEFAULT '', "
        query &= " mra_mrdname VARCHAR(100) DEFAULT '', "
        query &= " mra_lclass VARCHAR(60) DEFAULT '', "
        query &= " mra_mclass VARCHAR(60) DEFAULT '', "
        query &= " mra_sclass VARCHAR(60) DEFAULT '', "
        query &= " mra_essentiality VARCHAR(1) DEFAULT '0', "
        query &= " mra_deficiency VARCHAR(1) DEFAULT '0', "
        query &= " mra_fidelity VARCHAR(1) DEFAULT '0', "
        query &= " mra_saving VARCHAR(1) DEFAULT '0', "
        query &= " mra_symd VARCHAR(8) DEFAULT '', "
        query &= " mra_eymd VARCHAR(8) DEFAULT '', "
        query &= " mra_inquire VARCHAR(1) DEFAULT '0', "
        query &= " mra_sqlscript VARCHAR(255) DEFAULT '', "
        query &= " mra_spname VARCHAR(30) DEFAULT '', "
        query &= " mra_sp VARCHAR(1) DEFAULT '0', "
        query &= " mra_type VARCHAR(20) DEFAULT '', "
        query &= " mra_length INTEGER DEFAULT 0, "
        query &= " mra_basetext VARCHAR(255) DEFAULT '', "
        query &= " mra_button VARCHAR(1) DEFAULT '0', "
        query &= " mra_multiline VARCHAR(1) DEFAULT '', "
        query &= " mra_negdigit INTEGER DEFAULT 0, "
        query &= " mra_textinput VARCHAR(1) DEFAULT '0', "
        query &= " mra_width INTEGER DEFAULT 0, "
        query &= " mra_height INTEGER DEFAULT 0, "
        query &= " mra_username VARCHAR(20) DEFAULT '', "
        query &= " mra_etc1 VARCHAR(255) DEFAULT '', "
        query &= " mra_etc2 VARCHAR(255) DEFAULT '', "
        query &= " mra_etc3 VARCHAR(255) DEFAULT '', "
        query &= " mra_etc4 VARCHAR(255) DEFAULT '', "
        query &= " mra_etc5 VARCHAR(255) DEFAULT '', "
        query &= " PRIMARY KEY ( mra_code ), "
        ' The secondary index is named by appending "inx" to tbName, so tbName "mrattr" gives
        ' mrattrinx. The index is non-unique, so many rows may share the same mra_name and
        ' mra_type.
        query &= " INDEX " & tbName & "inx ( mra_name, mra_type ))  "
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(query)
        DB_EXECUTE(myCon, query, DbName)
    End Sub

    ''' <summary>
    ''' Rows are keyed by (mrai_code, mrai_sequence), so one code holds a numbered list of mrai_item
    ''' values, for example code A with sequences 1, 2 and 3.
    ''' </summary>
    Public Sub MrAttrsItemCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim query As String = ""
        Dim filterstr As String = ""

        If _dataTable Is Nothing Then
            Exit Sub
        End If
        filterstr = String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)
        If _dataTable.Select(filterstr).Length = 0 Then
        Else
            Exit Sub
        End If

        query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        query &= " mrai_code VARCHAR(10) NOT NULL, "
        query &= " mrai_sequence INTEGER NOT NULL, "
        query &= " mrai_item VARCHAR(100) DEFAULT '', "
        query &= " mrai_etc1 VARCHAR(255) DEFAULT '', "
        query &= " mrai_etc2 VARCHAR(255) DEFAULT '', "
        query &= " mrai_etc3 VARCHAR(255) DEFAULT '', "
        query &= " mrai_etc4 VARCHAR(255) DEFAULT '', "
        query &= " mrai_etc5 VARCHAR(255) DEFAULT '', "
        query &= " PRIMARY KEY ( mrai_code, mrai_sequence ))  "
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(query)
        DB_EXECUTE(myCon, query, DbName)
    End Sub

    ''' <summary>
    ''' There is a single key, mri_code, plus a non-unique index on mri_name named tbName followed
    ''' by "inx".
    ''' </summary>
    Public Sub MrItemCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim query As String = ""
        Dim filterstr As String = ""

        If _dataTable Is Nothing Then
            Exit Sub
        End If
        filterstr = String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)
        If _dataTable.Select(filterstr).Length = 0 Then
        Else
            Exit Sub
        End If

        query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        query &= " mri_code VARCHAR(10) NOT NULL, "
        query &= " mri_name VARCHAR(100) DEFAULT '', "
        query &= " mri_lclass VARCHAR(60) DEFAULT '', "
        query &= " mri_mclass VARCHAR(60) DEFAULT '', "
        query &= " mri_sclass VARCHAR(60) DEFAULT '', "
        query &= " mri_reuse VARCHAR(1) DEFAULT '0', "
        query &= " mri_saving VARCHAR(1) DEFAULT '0', "
        query &= " mri_symd VARCHAR(8) DEFAULT '', "
        query &= " mri_eymd VARCHAR(8) DEFAULT '', "
        query &= " mri_group VARCHAR(1) DEFAULT '0', "
        query &= " mri_type VARCHAR(60) DEFAULT '', "
        query &= " mri_username VARCHAR(20) DEFAULT '', "
        query &= " mri_etc1 VARCHAR(255) DEFAULT '', "
        query &= " mri_etc2 VARCHAR(255) DEFAULT '', "
        query &= " mri_etc3 VARCHAR(255) DEFAULT '', "
        query &= " mri_etc4 VARCHAR(255) DEFAULT '', "
        query &= " mri_etc5 VARCHAR(255) DEFAULT '', "
        query &= " PRIMARY KEY ( mri_code ), "
        query &= " INDEX " & tbName & "inx ( mri_name ))  "
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(query)
        DB_EXECUTE(myCon, query, DbName)
    End Sub

    ''' <summary>
    ''' The index leads with mria_mracode, so MySQL can use it for lookups on mria_mracode alone or
    ''' with mria_name. It cannot serve lookups on mria_name alone.
    ''' </summary>
    Public Sub MrItemsAttrCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim query As String = ""
        Dim filterstr As String = ""

        If _dataTable Is Nothing Then
            Exit Sub
        End If
        filterstr = String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)
        If _dataTable.Select(filterstr).Length = 0 Then
        Else
            Exit Sub
        End If

        query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        query &= " mria_code VARCHAR(10) NOT NULL, "
        query &= " mria_sequence INTEGER NOT NULL, "
        query &= " mria_name VARCHAR(100) DEFAULT '', "
        query &= " mria_mracode VARCHAR(10) DEFAULT '', "
        query &= " mria_mraname VARCHAR(100) DEFAULT '', "
        query &= " mria_etc1 VARCHAR(255) DEFAULT '', "
        query &= " mria_etc2 VARCHAR(255) DEFAULT '', "
        query &= " mria_etc3 VARCHAR(255) DEFAULT '', "
        query &= " mria_etc4 VARCHAR(255) DEFAULT '', "
        query &= " mria_etc5 VARCHAR(255) DEFAULT '', "
        query &= " PRIMARY KEY ( mria_code, mria_sequence ), "
        query &= " INDEX " & tbName & "inx ( mria_mracode, mria_name, mria_mraname))  "
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(query)
        DB_EXECUTE(myCon, query, DbName)
    End Sub

    ''' <summary>
    ''' The catalogue check uses tbName, but the CREATE and the seeding REPLACE both name emrfield
    ''' directly with no database prefix. tbName therefore only decides whether they run.
    ''' </summary>
    Public Sub EMRFieldCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim query As String = ""
        Dim filterstr As String = ""

        If _dataTable Is Nothing Then
            Exit Sub
        End If
        filterstr = String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)
        If _dataTable.Select(filterstr).Length = 0 Then
        Else
            Exit Sub
        End If

        query = " CREATE TABLE IF NOT EXISTS emrfield "
        query &= " ( "
        ' ef_auto is the only key and is filled by AUTO_INCREMENT; the three efindex indexes are
        ' non-unique.
        query &= " ef_auto INT NOT NULL AUTO_INCREMENT, "
        query &= " ef_index INT(1) NOT NULL DEFAULT 0, "
        query &= " ef_gubun CHAR(1) NOT NULL DEFAULT '',"
        query &= " ef_dup INT NOT NULL DEFAULT 0, "
        query &= " ef_mrfcode VARCHAR(10) NOT NULL DEFAULT '',"
        query &= " ef_fieldname VARCHAR(255) NOT NULL DEFAULT '', "
        query &= " ef_row INT NOT NULL DEFAULT -1, "
        query &= " ef_col INT NOT NULL DEFAULT -1, "
        query &= " ef_range1 VARCHAR(255) NOT NULL DEFAULT '', "
        ' VARCHAR(11) fits three comma-separated values of up to three digits each, as in
        ' "255,255,255" (3+1+3+1+3 = 11). The default "0,0,0" takes 5 characters.
        query &= " ef_rgb1 VARCHAR(11) NOT NULL DEFAULT '0,0,0', "
        query &= " ef_range2 VARCHAR(255) NOT NULL DEFAULT '', "
        query &= " ef_rgb2 VARCHAR(11) NOT NULL DEFAULT '0,0,0', "
        query &= " ef_range3 VARCHAR(255) NOT NULL DEFAULT '', "
        query &= " ef_rgb3 VARCHAR(11) NOT NULL DEFAULT '0,0,0', "
        query &= " ef_range4 VARCHAR(255) NOT NULL DEFAULT '', "
        query &= " ef_rgb4 VARCHAR(11) NOT NULL DEFAULT '0,0,0', "
        query &= " ef_range5 VARCHAR(255) NOT NULL DEFAULT '', "
        query &= " ef_rgb5 VARCHAR(11) NOT NULL DEFAULT '0,0,0', "
        query &= " PRIMARY KEY (ef_auto), "
        query &= " INDEX efindex1(ef_index, ef_gubun, ef_mrfcode), "
        query &= " INDEX efindex2(ef_index, ef_gubun, ef_fieldname), "
        query &= " INDEX efindex3(ef_index, ef_mrfcode)) "
        ' Here AppendEngineQuery runs regardless of WSREC.DBEtc.
        _dbEngineService.AppendEngineQuery(query)
        DB_EXECUTE(myCon, query, DbName)
        ' Seeds four rows with ef_gubun 'A' to 'D' and ef_dup 0 to 3. Since ef_auto is omitted and
        ' no other unique key exists, REPLACE never matches an existing row and acts as a plain
        ' INSERT. It runs only on the call that passed the catalogue check, right after the
        ' CREATE.
        query = " REPLACE INTO emrfield ( ef_index, ef_gubun, ef_dup, ef_fieldname) VALUES (0, 'A', 0, '낙상'),(0, 'B', 1, '욕창'),(0, 'C', 2, '통증'),(0, 'D', 3, 'MMSE') "
        DB_EXECUTE(myCon, query, DbName)
    End Sub

    Public Sub EMRFieldListCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim query As String = ""
        Dim filterstr As String = ""
        Dim listQuery As String = ""

        If _dataTable Is Nothing Then
            Exit Sub
        End If
        filterstr = String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)
        If _dataTable.Select(filterstr).Length = 0 Then
        Else
            Exit Sub
        End If
        ' The table name is fixed as emr.emrfieldlist whatever DbName and tbName are, and there is
        ' no IF NOT EXISTS. A table present in MySQL but absent from _dataTable makes this CREATE
        ' raise an error, and the outcome then rests on how DB_EXECUTE handles it.
        listQuery = " CREATE TABLE emr.emrfieldlist "
        listQuery &= " ( "
        listQuery &= " efl_auto INT NOT NULL AUTO_INCREMENT , "
        listQuery &= " efl_ecfauto INT NOT NULL DEFAULT 0, "
        listQuery &= " efl_mrfcode VARCHAR(10) NOT NULL DEFAULT '', "
        listQuery &= " efl_efgubun CHAR(1) NOT NULL DEFAULT '', "
        listQuery &= " efl_fieldname VARCHAR(255) NOT NULL DEFAULT '', "
        listQuery &= " efl_fieldvalue VARCHAR(255) NOT NULL DEFAULT '', "
        listQuery &= " efl_ymd VARCHAR(8) NOT NULL DEFAULT '', "
        listQuery &= " efl_eymd VARCHAR(8) NOT NULL DEFAULT '', "
        listQuery &= " efl_saup CHAR(2) NOT NULL DEFAULT '', "
        listQuery &= " efl_chart VARCHAR(8) NOT NULL DEFAULT '', "
        listQuery &= " efl_yuhyung CHAR(2) NOT NULL DEFAULT '', "
        listQuery &= " efl_jinchal CHAR(2) NOT NULL DEFAULT '', "
        listQuery &= " efl_weibgu CHAR(1) NOT NULL DEFAULT '', "
        listQuery &= " efl_ibymd VARCHAR(8) NOT NULL DEFAULT '', "
        listQuery &= " efl_sex CHAR(1) NOT NULL DEFAULT '', "
        listQuery &= " efl_nai VARCHAR(3) NOT NULL DEFAULT '', "
        listQuery &= " efl_bscode VARCHAR(9) NOT NULL DEFAULT '', "
        listQuery &= " PRIMARY KEY (efl_auto), "
        ' The four non-unique indexes serve efl_efgubun with efl_ymd, efl_chart with efl_ymd,
        ' efl_ecfauto alone, and efl_efgubun with efl_fieldname.
        listQuery &= " INDEX eflindex1(efl_efgubun, efl_ymd), "
        listQuery &= " INDEX eflindex2(efl_chart, efl_ymd), "
        listQuery &= " INDEX eflindex3(efl_ecfauto), "
        listQuery &= " INDEX eflindex4(efl_efgubun, efl_fieldname) "
        listQuery &= " ) "
        ' AppendEngineQuery again runs unconditionally and before DB_EXECUTE.
        _dbEngineService.AppendEngineQuery(listQuery)
        DB_EXECUTE(myCon, listQuery, DbName)
    End Sub

    ''' <summary>
    ''' Either upgrades a listed table in two guarded column batches, or creates a new table that
    ''' already holds every column those batches add.
    ''' </summary>
    Public Sub MrFormCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim query As String = ""
        Dim filterstr As String = ""

        If _dataTable Is Nothing Then
            Exit Sub
        End If
        filterstr = String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)
        If _dataTable.Select(filterstr).Length = 0 Then
        Else
            '기존 테이블에 필드 추가
            If FieldExist(DbName, tbName, "mrf_efgubun") = False Then
                ' Each added column is placed AFTER the one added before it, starting after
                ' mrf_tofit, so mrf_tofit must already exist in the table being altered.
                query = " ALTER TABLE " & tbName & " "
                query &= " ADD mrf_efgubun VARCHAR(1) DEFAULT '' AFTER mrf_tofit, "
                query &= " ADD mrf_onedayoverlab VARCHAR(1) DEFAULT '' AFTER mrf_efgubun, "
                query &= " ADD mrf_yuhyogubun VARCHAR(1) DEFAULT '' AFTER mrf_onedayoverlab, "
                query &= " ADD mrf_yuhyovalue INT(5) DEFAULT 0  AFTER mrf_yuhyogubun "
                DB_EXECUTE(myCon, query, DbName)
            End If
            ' This batch places mrf_notsmartprint AFTER mrf_yuhyovalue, which the previous block
            ' adds, so the two checks must stay in this order. Each batch is guarded by one marker
            ' column only.
            If FieldExist(DbName, tbName, "mrf_notsmartprint") = False Then
                ' String.Format puts tbName in place of {0}; the vbCrLf breaks and leading spaces
                ' are only whitespace inside the SQL.
                query = String.Format(vbCrLf &
                                "                                ALTER TABLE {0}" & vbCrLf &
                                "                                ADD mrf_notsmartprint VARCHAR(1) NOT NULL DEFAULT '' AFTER mrf_yuhyovalue," & vbCrLf &
                                "                                ADD mrf_etc6 VARCHAR(50) NOT NULL DEFAULT ''," & vbCrLf &
                                "                                ADD mrf_etc7 VARCHAR(50) NOT NULL DEFAULT ''," & vbCrLf &
                                "                                ADD mrf_etc8 VARCHAR(50) NOT NULL DEFAULT ''," & vbCrLf &
                                "                                ADD mrf_etc9 VARCHAR(50) NOT NULL DEFAULT ''," & vbCrLf &
                                "                                ADD mrf_etc10 VARCHAR(50) NOT NULL DEFAULT ''",
                                tbName)
                DB_EXECUTE(myCon, query, DbName)
            End If
            ' A listed table leaves here whether or not columns were added; the CREATE below runs
            ' only for tables absent from the catalogue.
            Exit Sub
        End If
        '새로운 테이블 생성(초기화)
        query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        query &= " mrf_code VARCHAR(10) NOT NULL, "
        query &= " mrf_name VARCHAR(100) DEFAULT '', "
        query &= " mrf_formname VARCHAR(100) DEFAULT '', "
        query &= " mrf_lclass VARCHAR(60) DEFAULT '', "
        query &= " mrf_mclass VARCHAR(60) DEFAULT '', "
        query &= " mrf_sclass VARCHAR(60) DEFAULT '', "
        query &= " mrf_kind VARCHAR(60) DEFAULT '', "
        query &= " mrf_part VARCHAR(60) DEFAULT '', "
        query &= " mrf_esign VARCHAR(1) DEFAULT '0', "
        query &= " mrf_essentiality VARCHAR(1) DEFAULT '0', "
        query &= " mrf_deficiency VARCHAR(1) DEFAULT '0', "
        query &= " mrf_fidelity VARCHAR(1) DEFAULT '0', "
        query &= " mrf_alluse VARCHAR(1) DEFAULT '0', "
        query &= " mrf_notinquire VARCHAR(1) DEFAULT '0', "
        query &= " mrf_input VARCHAR(1) DEFAULT '0', "
        query &= " mrf_inscribeauth VARCHAR(30) DEFAULT '', "
        query &= " mrf_inquireauth VARCHAR(30) DEFAULT '', "
        query &= " mrf_symd VARCHAR(8) DEFAULT '', "
        query &= " mrf_eymd VARCHAR(8) DEFAULT '', "
        ' MEDIUMBLOB holds up to 2^24 − 1 bytes (about 16 MB) per value, while the TEXT columns
        ' below are limited to 65,535 bytes.
        query &= " mrf_image MEDIUMBLOB, "
        query &= " mrf_file MEDIUMBLOB, "
        query &= " mrf_html TEXT, "
        query &= " mrf_xml TEXT, "
        query &= " mrf_form TEXT, "
        query &= " mrf_username VARCHAR(20) DEFAULT '', "
        query &= " mrf_orientation VARCHAR(20) DEFAULT '', "
        query &= " mrf_header VARCHAR(255) DEFAULT '', "
        query &= " mrf_footer VARCHAR(255) DEFAULT '', "
        query &= " mrf_margin_bottom DOUBLE DEFAULT 0, "
        query &= " mrf_margin_left DOUBLE DEFAULT 0, "
        query &= " mrf_margin_right DOUBLE DEFAULT 0, "
        query &= " mrf_margin_top DOUBLE DEFAULT 0, "
        query &= " mrf_zoom INTEGER DEFAULT 0, "
        ' The columns from mrf_tofit through mrf_etc10 repeat those the two ALTER batches add, so
        ' fresh and upgraded tables share column names. A new column needs both an entry here and
        ' a new guarded ALTER for tables that already exist.
        query &= " mrf_tofit VARCHAR(100) DEFAULT '', "
        query &= " mrf_efgubun VARCHAR(1) DEFAULT '', "
        query &= " mrf_onedayoverlab VARCHAR(1) DEFAULT '', "
        query &= " mrf_yuhyogubun VARCHAR(1) DEFAULT '', "
        query &= " mrf_yuhyovalue INT(5) DEFAULT 0, "
        query &= " mrf_notsmartprint VARCHAR(1) NOT NULL DEFAULT '', "
        query &= " mrf_etc1 VARCHAR(255) DEFAULT '', "
        query &= " mrf_etc2 VARCHAR(255) DEFAULT '', "
        query &= " mrf_etc3 VARCHAR(255) DEFAULT '', "
        query &= " mrf_etc4 VARCHAR(255) DEFAULT '', "
        query &= " mrf_etc5 VARCHAR(255) DEFAULT '', "
        query &= " mrf_etc6 VARCHAR(50) DEFAULT '', "
        query &= " mrf_etc7 VARCHAR(50) DEFAULT '', "
        query &= " mrf_etc8 VARCHAR(50) DEFAULT '', "
        query &= " mrf_etc9 VARCHAR(50) DEFAULT '', "
        query &= " mrf_etc10 VARCHAR(50) DEFAULT '', "
        query &= " PRIMARY KEY ( mrf_code ))  "
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(query)
        DB_EXECUTE(myCon, query, DbName)
    End Sub

    ''' <summary>
    ''' Keyed by (mrfi_code, mrfi_sequence), one row per position in a code's list. mrfi_mricode and
    ''' mrfi_mriname carry no foreign-key constraint, so the schema does not tie them to another
    ''' table.
    ''' </summary>
    Public Sub MrFormsItemCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim query As String = ""
        Dim filterstr As String = ""

        If _dataTable Is Nothing Then
            Exit Sub
        End If
        filterstr = String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)
        If _dataTable.Select(filterstr).Length = 0 Then
        Else
            Exit Sub
        End If

        query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        query &= " mrfi_code VARCHAR(10) NOT NULL, "
        query &= " mrfi_sequence INTEGER NOT NULL, "
        query &= " mrfi_name VARCHAR(100) DEFAULT '', "
        query &= " mrfi_mricode VARCHAR(10) DEFAULT '', "
        query &= " mrfi_mriname VARCHAR(100) DEFAULT '', "
        query &= " mrfi_lclass VARCHAR(60) DEFAULT '', "
        query &= " mrfi_mclass VARCHAR(60) DEFAULT '', "
        query &= " mrfi_sclass VARCHAR(60) DEFAULT '', "
        query &= " mrfi_mritype VARCHAR(100) DEFAULT '', "
        query &= " mrfi_etc1 VARCHAR(255) DEFAULT '', "
        query &= " mrfi_etc2 VARCHAR(255) DEFAULT '', "
        query &= " mrfi_etc3 VARCHAR(255) DEFAULT '', "
        query &= " mrfi_etc4 VARCHAR(255) DEFAULT '', "
        query &= " mrfi_etc5 VARCHAR(255) DEFAULT '', "
        query &= " PRIMARY KEY ( mrfi_code, mrfi_sequence ))  "
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(query)
        DB_EXECUTE(myCon, query, DbName)
    End Sub


    ''' <summary>
    ''' The four-part key allows several rows under one (mrfia_code, mrfia_sequence) pair as long as
    ''' mrfia_mricode or mrfia_mriaseq differ. mrfia_left, mrfia_top, mrfia_height and mrfia_width
    ''' are FLOAT defaulting to 0.
    ''' </summary>
    Public Sub MrFormsItemsAttrCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim query As String = ""
        Dim filterstr As String = ""

        If _dataTable Is Nothing Then
            Exit Sub
        End If
        filterstr = String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)
        If _dataTable.Select(filterstr).Length = 0 Then
        Else
            Exit Sub
        End If

        query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        query &= " mrfia_code VARCHAR(10) NOT NULL, "
        query &= " mrfia_sequence INTEGER NOT NULL, "
        query &= " mrfia_mricode VARCHAR(10) NOT NULL, "
        query &= " mrfia_mriaseq INTEGER NOT NULL, "
        query &= " mrfia_name VARCHAR(100) DEFAULT '', "
        query &= " mrfia_mriname VARCHAR(100) DEFAULT '', "
        query &= " mrfia_mracode VARCHAR(10) DEFAULT '', "
        query &= " mrfia_mraname VARCHAR(100) DEFAULT '', "
        query &= " mrfia_left FLOAT DEFAULT 0, "
        query &= " mrfia_top FLOAT DEFAULT 0, "
        query &= " mrfia_height FLOAT DEFAULT 0, "
        query &= " mrfia_width FLOAT DEFAULT 0, "
        query &= " mrfia_fontname VARCHAR(30) DEFAULT '', "
        query &= " mrfia_fontsize INTEGER DEFAULT 0, "
        query &= " mrfia_fontbold VARCHAR(1) DEFAULT '0', "
        query &= " mrfia_controlname VARCHAR(60) DEFAULT '', "
        query &= " mrfia_controlindex INTEGER DEFAULT 0, "
        query &= " mrfia_etc1 VARCHAR(255) DEFAULT '', "
        query &= " mrfia_etc2 VARCHAR(255) DEFAULT '', "
        query &= " mrfia_etc3 VARCHAR(255) DEFAULT '', "
        query &= " mrfia_etc4 VARCHAR(255) DEFAULT '', "
        query &= " mrfia_etc5 VARCHAR(255) DEFAULT '', "
        query &= " PRIMARY KEY ( mrfia_code, mrfia_sequence, mrfia_mricode, mrfia_mriaseq))  "
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(query)
        DB_EXECUTE(myCon, query, DbName)
    End Sub

End Class
