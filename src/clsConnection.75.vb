' Builds and updates MySQL tables: an activity log, form records, their signatures, form
' permissions, two form-layout tables, a dated code table and two staff tables. Each routine first
' searches _dataTable, a list of existing tables keyed by the Korean columns for database and
' table name, and does nothing when _dataTable is Nothing. A missing table gets a CREATE TABLE
' string, which is passed to _dbEngineService.AppendEngineQuery and then run by DB_EXECUTE on the
' caller's connection. An existing table is left alone, except in fixedformCreate and
' MakeFixedFormCreate, which use FieldExist and FieldTypeExist to add or retype columns with ALTER
' TABLE.
Imports pelnodexDBEngineService
Imports MySql.Data.MySqlClient
Imports pelnodexVarSetup.VarSetup

Partial Public Class clsConnection

    ''' <summary>
    ''' Creates the lal_ log table only when _dataTable has no row for this database and table pair;
    ''' an existing table is never altered here.
    ''' </summary>
    Private Sub loginAccLogCreate(myCon As MySqlConnection, dbName As String, tbName As String)
        Dim strSql As String

        ' Without the table list the routine cannot tell whether the table exists, so it skips
        ' creation rather than risk a duplicate CREATE.
        If _dataTable Is Nothing = True Then
            Exit Sub
        Else
            ' dbName and tbName are placed inside quoted literals of a DataTable filter, so a name
            ' containing a single quote would break the expression; a match of zero rows means the
            ' table is absent.
            If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", dbName, tbName)).Length = 0 Then
            Else
                Exit Sub
            End If
        End If
        ' tbName is not qualified with dbName here; DB_EXECUTE receives dbName separately.
        strSql = " CREATE TABLE " & tbName & " ( "
        ' lal_auto is DOUBLE yet AUTO_INCREMENT and the primary key, so each inserted row gets the
        ' next number from MySQL.
        strSql = strSql & vbLf & " lal_auto DOUBLE NOT NULL AUTO_INCREMENT, " ' 자동번호(primary)
        strSql = strSql & vbLf & " lal_llauto DOUBLE NOT NULL, " ' 관련자동번호
        strSql = strSql & vbLf & " lal_date VARCHAR(20) NOT NULL, " ' 일자
        strSql = strSql & vbLf & " lal_user VARCHAR(20) NOT NULL, " ' 작업자
        strSql = strSql & vbLf & " lal_name VARCHAR(50) NOT NULL, " ' 이름
        strSql = strSql & vbLf & " lal_computer VARCHAR(100) NOT NULL, " ' 작업PC
        strSql = strSql & vbLf & " lal_computerip VARCHAR(30) NOT NULL, " ' PCIP
        strSql = strSql & vbLf & " lal_program VARCHAR(255) NOT NULL, " ' 프그램명(폼이름)
        strSql = strSql & vbLf & " lal_kind VARCHAR(20) NOT NULL, " ' 작업구분
        strSql = strSql & vbLf & " lal_kindname VARCHAR(255) NOT NULL,"
        strSql = strSql & vbLf & " lal_chart VARCHAR(8) NOT NULL, " ' 관련차트번호
        strSql = strSql & vbLf & " lal_suname VARCHAR(50) NOT NULL, " ' 관련성명
        strSql = strSql & vbLf & " lal_sex VARCHAR(1) NOT NULL, " ' 관련성별
        strSql = strSql & vbLf & " lal_birthday VARCHAR(8) NOT NULL, " ' 관련생년월일
        strSql = strSql & vbLf & " lal_etc1 VARCHAR(255) NOT NULL, " ' 기타1
        strSql = strSql & vbLf & " lal_etc2 VARCHAR(255) NOT NULL, " ' 기타2
        strSql = strSql & vbLf & " lal_etc3 VARCHAR(255) NOT NULL, " ' 기타3
        strSql = strSql & vbLf & " lal_etc4 VARCHAR(255) NOT NULL, " ' 기타4
        strSql = strSql & vbLf & " lal_etc5 VARCHAR(255) NOT NULL, " ' 기타5
        ' The last index line closes both the index and the column list, so a new column must be
        ' added before the PRIMARY KEY line.
        strSql = strSql & vbLf & " PRIMARY KEY ( lal_auto ), "
        strSql = strSql & vbLf & " INDEX edslIndex1 ( lal_llauto ), "
        strSql = strSql & vbLf & " INDEX edslIndex2 ( lal_date ), "
        strSql = strSql & vbLf & " INDEX edslIndex3 ( lal_user ), "
        strSql = strSql & vbLf & " INDEX edslIndex4 ( lal_computer ), "
        strSql = strSql & vbLf & " INDEX edslIndex5 ( lal_program ), "
        strSql = strSql & vbLf & " INDEX edslIndex6 ( lal_kind ), "
        strSql = strSql & vbLf & " INDEX edslIndex7 ( lal_chart )) "

        ' The statement is recorded with the engine service before it runs, and only on the create
        ' path.
        _dbEngineService.AppendEngineQuery(strSql)
        DB_EXECUTE(myCon, strSql, dbName)

    End Sub
    '양식 종류별로 입력 생성
    Private Sub fixedformCreate(myCon As MySqlConnection, dbName As String, tbName As String)
        Dim strSql As String
        Dim myField As Logs
        Dim blLog As Boolean

        ' A table name ending in "log" selects the log variant of Logs, e.g. a name such as
        ' xxx_log gives True and xxx gives False.
        blLog = Right(tbName, 3) = "log"

        ' Unlike the other routines, a found table is not skipped here: it goes through the column
        ' checks below and then exits.
        If _dataTable Is Nothing = True Then
            Exit Sub
        Else
            If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", dbName, tbName)).Length = 0 Then
            Else
                '필드 추가 
                If Me.FieldExist(dbName, tbName, "ff_time") = False Then
                    ' ff_time is placed AFTER ff_ymd, and the ff_balymd step below places its
                    ' column AFTER ff_time, so this step must run first on an old table.
                    strSql = " ALTER TABLE " & dbName & "." & tbName & " "
                    strSql = strSql & " ADD COLUMN ff_time VARCHAR(6) NOT NULL AFTER ff_ymd "
                    DB_EXECUTE(myCon, strSql, dbName)
                End If
                If Me.FieldExist(dbName, tbName, "ff_end") = False Then
                    ' ff_end must exist before the ff_painfps step, which places ff_etc1 AFTER
                    ' ff_end.
                    strSql = " ALTER TABLE " & dbName & "." & tbName & " "
                    strSql = strSql & " ADD COLUMN ff_end VARCHAR(1) NOT NULL DEFAULT '0' AFTER ff_dc "

                    DB_EXECUTE(myCon, strSql, dbName)
                End If
                If Me.FieldExist(dbName, tbName, "ff_ibtime") = False Then
                    ' Unlike the first two ALTERs, this statement has no leading space; the
                    ' concatenation still yields valid SQL.
                    strSql = "ALTER TABLE " & dbName & "." & tbName & " "
                    strSql = strSql & " ADD COLUMN ff_ibtime VARCHAR(4) NOT NULL AFTER ff_ibymd "


                    DB_EXECUTE(myCon, strSql, dbName)
                End If

                If Me.FieldExist(dbName, tbName, "ff_balymd") = False Then
                    ' Presence of ff_balymd stands for both date and time columns and the
                    ' ffindex10 index, which matches the index name used on the create path.
                    strSql = "ALTER TABLE " & dbName & "." & tbName & " "
                    strSql = strSql & " ADD COLUMN ff_balymd VARCHAR(8) NOT NULL AFTER ff_time, "
                    strSql = strSql & " ADD COLUMN ff_baltime VARCHAR(6) NOT NULL AFTER ff_balymd, "
                    strSql = strSql & " ADD INDEX ffindex10(ff_balymd) "
                    DB_EXECUTE(myCon, strSql, dbName)
                End If

                If Me.FieldExist(dbName, tbName, "ff_painfps") = False Then
                    ' Only ff_painfps is checked, but six columns are added in one statement;
                    ' ff_sebugubun and ff_end must already exist as anchors.
                    strSql = " ALTER TABLE " & dbName & "." & tbName & " "
                    strSql = strSql & " ADD COLUMN ff_painfps VARCHAR(2) NOT NULL AFTER ff_sebugubun, "
                    strSql = strSql & " ADD COLUMN ff_etc1 VARCHAR(255) NOT NULL AFTER ff_end, "
                    strSql = strSql & " ADD COLUMN ff_etc2 VARCHAR(255) NOT NULL AFTER ff_etc1, "
                    strSql = strSql & " ADD COLUMN ff_etc3 VARCHAR(255) NOT NULL AFTER ff_etc2, "
                    strSql = strSql & " ADD COLUMN ff_etc4 VARCHAR(255) NOT NULL AFTER ff_etc3, "
                    strSql = strSql & " ADD COLUMN ff_etc5 VARCHAR(255) NOT NULL AFTER ff_etc4 "
                    DB_EXECUTE(myCon, strSql, dbName)
                End If

                ' Only ff_field47's type is tested, yet both ff_field47 and ff_field48 are turned
                ' into TEXT, matching the create loop where fields 47 and 48 are text.
                If Me.FieldTypeExist(dbName, tbName, "ff_field47", "text") = False Then
                    strSql = $" ALTER TABLE {tbName}
                                     MODIFY COLUMN ff_field47 TEXT NOT NULL,
                                     MODIFY COLUMN ff_field48 TEXT NOT NULL "
                    DB_EXECUTE(myCon, strSql, dbName)
                End If


                ' Keeps ff_field15 at VARCHAR(60), the width the create loop gives field 15, while
                ' the other numbered fields stay VARCHAR(10).
                If Me.FieldTypeExist(dbName, tbName, "ff_field15", "VARCHAR(60)") = False Then
                    strSql = $" ALTER TABLE {tbName} MODIFY COLUMN ff_field15 VARCHAR(60) NOT NULL "
                    DB_EXECUTE(myCon, strSql, dbName)
                End If

                ' An existing table never reaches the CREATE below; the ALTER steps are the only
                ' change made to it.
                Exit Sub
            End If

        End If
        ' The Logs object supplies the leading columns (GetField) and the key clause (GetPrimary)
        ' for the ff prefix, so those columns are not written out here.
        myField = New Logs("ff", blLog)
        ' GetField's text is spliced right after the opening parenthesis, ahead of ff_chart.
        strSql = $" CREATE TABLE  {tbName}( "
        strSql = strSql & myField.GetField

        ' The column order here matches the AFTER anchors used by the ALTER steps above, so new
        ' and updated tables end with the same layout.
        strSql = strSql & "  ff_chart VARCHAR(8) NOT NULL, 
              ff_weibgu VARCHAR(1) NOT NULL, 
              ff_yuhyung VARCHAR(2) NOT NULL, 
              ff_jinchal VARCHAR(2) NOT NULL, 
              ff_ibymd VARCHAR(8) NOT NULL, 
              ff_ibtime VARCHAR(4) NOT NULL, 
              ff_ymd VARCHAR(8) NOT NULL, 
              ff_time VARCHAR(6) NOT NULL, 
              ff_balymd VARCHAR(8) NOT NULL, 
              ff_baltime VARCHAR(6) NOT NULL, 
              ff_gubun VARCHAR(5) NOT NULL, 
              ff_sebugubun VARCHAR(5) NOT NULL, 
              ff_painfps VARCHAR(2) NOT NULL, 
              ff_score VARCHAR(10) NOT NULL, "

        ' Emits ff_field1 through ff_field100; each entry ends in a comma because more columns
        ' follow.
        For i = 1 To 100
            ' Field 15 is wider, e.g. i = 15 yields " ff_field15 VARCHAR(60) NOT NULL, ", i = 47
            ' or 48 yields a text column, and i = 16 yields VARCHAR(10).
            If i = 15 Then
                strSql = strSql & $" ff_field{i} VARCHAR(60) NOT NULL, "
            ElseIf i = 47 Or i = 48 Then
                strSql = strSql & " ff_field" & i & " text NOT NULL, "
            Else
                strSql = strSql & " ff_field" & i & " VARCHAR(10) NOT NULL, "
            End If
        Next

        '사인, 사인내용
        For i = 1 To 5
            ' Writes the pairs interleaved: ff_sign1, ff_text1, ff_sign2, ff_text2 and so on up to
            ' 5.
            strSql = strSql & " ff_sign" & i & " MEDIUMBLOB NOT NULL, "
            strSql = strSql & " ff_text" & i & " TEXT NOT NULL, "
        Next


        ' ff_dc and ff_end default to '0', the same default the ff_end ALTER uses.
        strSql = strSql & " ff_inuser VARCHAR(20) NOT NULL, 
                     ff_indate VARCHAR(14) NOT NULL, 
                     ff_insign MEDIUMBLOB NOT NULL, 
                     ff_upuser VARCHAR(20) NOT NULL, 
                     ff_update VARCHAR(14) NOT NULL, 
                     ff_upsign MEDIUMBLOB NOT NULL, 
                     ff_dcuser VARCHAR(20) NOT NULL, 
                     ff_dcdate VARCHAR(14) NOT NULL, 
                     ff_dcsign MEDIUMBLOB NOT NULL, 
                     ff_dc VARCHAR(1) NOT NULL DEFAULT '0', 
                     ff_end VARCHAR(1) NOT NULL DEFAULT '0', 
                     ff_etc1 VARCHAR(255) NOT NULL, 
                     ff_etc2 VARCHAR(255) NOT NULL, 
                     ff_etc3 VARCHAR(255) NOT NULL, 
                     ff_etc4 VARCHAR(255) NOT NULL, 
                     ff_etc5 VARCHAR(255) NOT NULL, "
        ' GetPrimary's text sits between the last ff_etc column and the index list, so it has to
        ' leave the list open for the indexes that follow.
        strSql = strSql & myField.GetPrimary
        ' The final index also closes the column list; ffindex10 on ff_balymd is the same index
        ' the ff_balymd ALTER adds.
        strSql = strSql & " INDEX ffindex1(ff_chart), 
                     INDEX ffindex2(ff_weibgu), 
                     INDEX ffindex3(ff_yuhyung), 
                     INDEX ffindex4(ff_jinchal), 
                     INDEX ffindex5(ff_ibymd), 
                     INDEX ffindex6(ff_ymd), 
                     INDEX ffindex7(ff_gubun), 
                     INDEX ffindex8(ff_sebugubun), 
                     INDEX ffindex9(ff_score), 
                     INDEX ffindex10(ff_balymd) 
                     )"

        ' Only the CREATE statement is passed to the engine service; the ALTER statements above
        ' are executed without it.
        _dbEngineService.AppendEngineQuery(strSql)
        DB_EXECUTE(myCon, strSql, dbName)

    End Sub

    ' 앙식 종류별로 서명 생성
    Private Sub FixedFormSignCreate(MyCon As MySqlConnection, dbName As String, tbName As String)
        Dim strSql As String
        Dim myField As Logs
        Dim blLog As Boolean

        ' Same rule as fixedformCreate: a name ending in "log" picks the log variant of Logs for
        ' the ffs prefix.
        blLog = Right(tbName, 3) = "log"

        If _dataTable Is Nothing = True Then
            Exit Sub
        Else
            ' An existing table is skipped entirely; this routine has no column-upgrade path.
            If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", dbName, tbName)).Length = 0 Then
            Else
                Exit Sub
            End If
        End If
        myField = New Logs("ffs", blLog)
        strSql = String.Format(" CREATE TABLE {0} ( ", tbName)
        strSql = strSql & myField.GetField
        ' ffs_ffauto is the bigint link to a form record and is indexed below; the signature blobs
        ' have no NOT NULL, so they may hold NULL, while the ffs_etc columns may not.
        strSql = strSql & vbCrLf & "             ffs_ffauto bigint NOT NULL,
             ffs_sign1 MEDIUMBLOB,
             ffs_sign2 MEDIUMBLOB,
             ffs_sign3 MEDIUMBLOB,
             ffs_sign4 MEDIUMBLOB,
             ffs_sign5 MEDIUMBLOB,
             ffs_sign6 MEDIUMBLOB,
             ffs_sign7 MEDIUMBLOB,
             ffs_sign8 MEDIUMBLOB,
             ffs_sign9 MEDIUMBLOB,
             ffs_sign10 MEDIUMBLOB,
             ffs_insign MEDIUMBLOB,
             ffs_upsign MEDIUMBLOB,
             ffs_dcsign MEDIUMBLOB,
             ffs_etc1 VARCHAR(255) NOT NULL,
             ffs_etc2 VARCHAR(255) NOT NULL,
             ffs_etc3 VARCHAR(255) NOT NULL,"
        ' The last literal ends with a comma, so GetPrimary continues the list and the final line
        ' adds the index and closes it.
        strSql = strSql & myField.GetPrimary()
        strSql = strSql & " INDEX ffsindex(ffs_ffauto))"

        _dbEngineService.AppendEngineQuery(strSql)
        DB_EXECUTE(MyCon, strSql, dbName)

    End Sub

    ' 양식 권한 생성
    Private Sub FixedFormAuthCreate(myCon As MySqlConnection, dbName As String, tbName As String)
        Dim strSql As String

        If _dataTable Is Nothing = True Then
            Exit Sub
        Else
            ' Existing permission tables are left as they are.
            If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", dbName, tbName)).Length = 0 Then
            Else
                Exit Sub
            End If
        End If
        ' The composite key (ffa_id, ffa_formcode) allows one permission row per id and form code;
        ' inserting the same pair twice fails in MySQL.
        strSql = " CREATE TABLE " & tbName & " ( 
             ffa_id VARCHAR(20) NOT NULL,
             ffa_formcode VARCHAR(3) NOT NULL,
             ffa_formname VARCHAR(100) NOT NULL,
             ffa_auth CHAR(1) NOT NULL,
             ffa_read CHAR(1) NOT NULL,
             ffa_insert CHAR(1) NOT NULL,
             ffa_delete CHAR(1) NOT NULL,
             ffa_print CHAR(1) NOT NULL,
             ffa_dc CHAR(1) NOT NULL,
             ffa_inuser VARCHAR(20) NOT NULL,
             ffa_upuser VARCHAR(20) NOT NULL,
             ffa_dcuser VARCHAR(20) NOT NULL,
             ffa_indate VARCHAR(20) NOT NULL,
             ffa_update VARCHAR(20) NOT NULL,
             ffa_dcdate VARCHAR(20) NOT NULL,
             ffa_etc1 VARCHAR(255) NOT NULL,
             ffa_etc2 VARCHAR(255) NOT NULL,
             ffa_etc3 VARCHAR(255) NOT NULL,
             ffa_etc4 VARCHAR(255) NOT NULL,
             ffa_etc5 VARCHAR(255) NOT NULL,
             PRIMARY KEY (ffa_id, ffa_formcode))"

        _dbEngineService.AppendEngineQuery(strSql)
        DB_EXECUTE(myCon, strSql, dbName)
    End Sub

    ' 고정양식 종류(1:신체계측, 2:초기간호사정기록지..)
    Private Sub MakeFixedFormCreate(myCon As MySqlConnection, dbName As String, tbName As String)
        Dim strSql As String

        If _dataTable Is Nothing = True Then
            Exit Sub
        Else
            ' A found table is not recreated; it only receives the three newer columns when
            ' mff_period is missing.
            If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", dbName, tbName)).Length = 0 Then
            Else
                ' 새로운 필드 추가
                If FieldExist(dbName, tbName, "mff_period") = False Then
                    ' The check is on mff_period alone, and all three columns are added in one
                    ' statement, so mff_combolist and mff_backcolor are assumed absent whenever
                    ' mff_period is; mff_celltype must exist as the anchor.
                    strSql = " ALTER TABLE " & dbName & "." & tbName & " "
                    strSql = strSql & " ADD COLUMN mff_period VARCHAR(5) NOT NULL AFTER mff_celltype, 
                             ADD COLUMN mff_combolist TEXT NOT NULL AFTER mff_period,
                             ADD COLUMN mff_backcolor VARCHAR(11) NOT NULL AFTER mff_combolist "

                    DB_EXECUTE(myCon, strSql, dbName)
                End If
                Exit Sub
            End If
        End If
        ' The key (mff_code, mff_num) numbers the rows within each form code, and mffCodeindex
        ' also indexes mff_code alone.
        strSql = " CREATE TABLE " & tbName & " ( 
                         mff_code VARCHAR(10) NOT NULL,
                         mff_num INTEGER NOT NULL,
                         mff_name VARCHAR(255) NOT NULL,
                         mff_bigcode VARCHAR(5) NOT NULL,
                         mff_bigname VARCHAR(255) NOT NULL,
                         mff_midcode VARCHAR(10) NOT NULL,
                         mff_midname VARCHAR(255) NOT NULL,
                         mff_smlcode VARCHAR(12) NOT NULL,
                         mff_smlname VARCHAR(255) NOT NULL,
                         mff_gubun VARCHAR(2) NOT NULL,
                         mff_user VARCHAR(100) NOT NULL,
                         mff_madedate VARCHAR(12) NOT NULL,
                         mff_cell VARCHAR(10) NOT NULL,
                         mff_celltype VARCHAR(3) NOT NULL,
                         mff_period VARCHAR(5) NOT NULL,
                         mff_combolist TEXT NOT NULL,
                         mff_backcolor VARCHAR(11) NOT NULL,
                         mff_etc1 VARCHAR(255) NOT NULL,
                         mff_etc2 VARCHAR(255) NOT NULL,
                         mff_etc3 VARCHAR(255) NOT NULL,                  
                         PRIMARY KEY (mff_code, mff_num),
                         INDEX mffCodeindex(mff_code))"

        _dbEngineService.AppendEngineQuery(strSql)
        DB_EXECUTE(myCon, strSql, dbName)
    End Sub

    ''' <summary>
    ''' Creates the variant layout table with type and sub-type codes; unlike MakeFixedFormCreate it
    ''' has no upgrade path, so an existing table is never changed.
    ''' </summary>
    Private Sub MakeFixFormCreate(myCon As MySqlConnection, dbName As String, tbName As String)
        Dim strSql As String

        If _dataTable Is Nothing = True Then
            Exit Sub
        Else
            ' A match means the table exists and nothing is done.
            If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", dbName, tbName)).Length = 0 Then
            Else
                Exit Sub
            End If
        End If
        ' The key is still (mff_code, mff_num), while mffCodeindex covers code, type code and
        ' sub-type code together for lookups on all three.
        strSql = " CREATE TABLE " & tbName & " ( 
                         mff_code VARCHAR(5) NOT NULL,
                         mff_typecode VARCHAR(2) NOT NULL,
                         mff_typesebucode VARCHAR(2) NOT NULL,
                         mff_num INTEGER NOT NULL,
                         mff_name VARCHAR(255) NOT NULL,
                         mff_bigcode VARCHAR(5) NOT NULL,
                         mff_bigname VARCHAR(255) NOT NULL,
                         mff_midcode VARCHAR(5) NOT NULL,
                         mff_midname VARCHAR(255) NOT NULL,
                         mff_smlcode VARCHAR(5) NOT NULL,
                         mff_smlname VARCHAR(255) NOT NULL,
                         mff_sayonggubun VARCHAR(2) NOT NULL,
                         mff_user VARCHAR(100) NOT NULL,
                         mff_madedate VARCHAR(12) NOT NULL,
                         mff_cell VARCHAR(10) NOT NULL,
                         mff_celltype VARCHAR(3) NOT NULL,
                         mff_period VARCHAR(5) NOT NULL,
                         mff_combolist TEXT NOT NULL,
                         mff_backcolor VARCHAR(11) NOT NULL,
                         mff_fontcolor VARCHAR(11) NOT NULL,
                         mff_chkexcept VARCHAR(1) NOT NULL,
                         mff_etc1 VARCHAR(255) NOT NULL,
                         mff_etc2 VARCHAR(255) NOT NULL,
                         mff_etc3 VARCHAR(255) NOT NULL, 
                         mff_etc4 VARCHAR(255) NOT NULL,
                         mff_etc5 VARCHAR(255) NOT NULL,
                         PRIMARY KEY (mff_code, mff_num),
                         INDEX mffCodeindex(mff_code, mff_typecode, mff_typesebucode))"

        _dbEngineService.AppendEngineQuery(strSql)
        DB_EXECUTE(myCon, strSql, dbName)
    End Sub

    ''' <summary>
    ''' Creates the nsy_ table when missing and leaves an existing one alone.
    ''' </summary>
    Private Sub nsyCreate(myCon As MySqlConnection, dbName As String, tbName As String)
        Dim strSql As String

        If _dataTable Is Nothing = True Then
            Exit Sub
        Else
            If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", dbName, tbName)).Length = 0 Then
            Else
                Exit Sub
            End If
        End If
        ' The key (nsy_code, nsy_ymd) allows one content row per code per date string; nsy_ymd is
        ' VARCHAR(8), not a date type.
        strSql = " CREATE TABLE " & tbName & " ( 
             nsy_code VARCHAR(20) NOT NULL,
             nsy_content VARCHAR(255) NOT NULL,
             nsy_ymd VARCHAR(8) NOT NULL,
             nsy_user VARCHAR(20) NOT NULL,
             nsy_etc1 VARCHAR(255) NOT NULL,
             nsy_etc2 VARCHAR(255) NOT NULL,
             nsy_etc3 VARCHAR(255) NOT NULL,
             PRIMARY KEY (nsy_code, nsy_ymd))"

        _dbEngineService.AppendEngineQuery(strSql)
        DB_EXECUTE(myCon, strSql, dbName)
    End Sub


    ''' <summary>
    ''' Creates the staff table keyed by sabun only when the table list has no entry for it.
    ''' </summary>
    Private Sub HRPersonTable2Create(myCon As MySqlConnection, dbName As String, tbName As String)
        Dim strSql As String

        If _dataTable Is Nothing = True Then
            Exit Sub
        Else
            If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", dbName, tbName)).Length = 0 Then
            Else
                Exit Sub
            End If
        End If
        ' Lines are joined with vbLf so the statement keeps one column per line; MySQL treats the
        ' line breaks as whitespace.
        strSql = " CREATE TABLE " & tbName & " ( "
        strSql = strSql & vbLf & " sabun VARCHAR(10) NOT NULL, " ' 사번
        strSql = strSql & vbLf & " name VARCHAR(50) NOT NULL, " ' 이름
        strSql = strSql & vbLf & " usercardno VARCHAR(36) NOT NULL, " ' 카드아이디
        strSql = strSql & vbLf & " tel VARCHAR(68) DEFAULT '', " ' 전화번호
        strSql = strSql & vbLf & " mobile VARCHAR(68) DEFAULT '', " ' 핸드폰
        strSql = strSql & vbLf & " orgname VARCHAR(50) DEFAULT '', " ' 부서명
        strSql = strSql & vbLf & " gradename VARCHAR(50) DEFAULT '', " ' 직급명
        strSql = strSql & vbLf & " persontype INTEGER, " ' 인원구분
        strSql = strSql & vbLf & " personstatus INTEGER, " ' 인원상태
        strSql = strSql & vbLf & " cardstatus INTEGER, " ' 카드상태
        strSql = strSql & vbLf & " issucnt INTEGER, " ' 충전횟수
        strSql = strSql & vbLf & " picture MEDIUMBLOB, " ' 사진
        strSql = strSql & vbLf & " email VARCHAR(50) DEFAULT '', " ' 메일주소
        strSql = strSql & vbLf & " validdate VARCHAR(8) DEFAULT '', "
        ' The personuser and carduser fields default to a single space, while text fields such as
        ' tel and email get the empty default; the integer fields and picture have no NOT NULL.
        strSql = strSql & vbLf & " personuser1 VARCHAR(30) DEFAULT ' ', " ' 인원사용자필드1
        strSql = strSql & vbLf & " personuser2 VARCHAR(30) DEFAULT ' ', " ' 인원사용자필드2
        strSql = strSql & vbLf & " personuser3 VARCHAR(30) DEFAULT ' ', " ' 인원사용자필드3
        strSql = strSql & vbLf & " personuser4 VARCHAR(30) DEFAULT ' ', " ' 인원사용자필드4
        strSql = strSql & vbLf & " personuser5 VARCHAR(30) DEFAULT ' ', " ' 인원사용자필드5
        strSql = strSql & vbLf & " carduser1 VARCHAR(30) DEFAULT ' ', " ' 카드사용자필드1
        strSql = strSql & vbLf & " carduser2 VARCHAR(30) DEFAULT ' ', " ' 카드사용자필드2
        strSql = strSql & vbLf & " carduser3 VARCHAR(30) DEFAULT ' ', " ' 카드사용자필드3
        strSql = strSql & vbLf & " carduser4 VARCHAR(30) DEFAULT ' ', " ' 카드사용자필드4
        strSql = strSql & vbLf & " carduser5 VARCHAR(30) DEFAULT ' ', " ' 카드사용자필드5
        strSql = strSql & vbLf & " updatedate VARCHAR(20) NOT NULL, " ' 저장일자
        ' sabun alone is the primary key, so infectindex1 on (sabun, usercardno) serves lookups
        ' that also filter by card number.
        strSql = strSql & vbLf & " PRIMARY KEY ( sabun ), "
        strSql = strSql & vbLf & " INDEX infectindex1 ( sabun, usercardno)) "

        _dbEngineService.AppendEngineQuery(strSql)
        DB_EXECUTE(myCon, strSql, dbName)

    End Sub


    ''' <summary>
    ''' Creates the second staff table only when it is missing; an existing table is left unchanged.
    ''' </summary>
    Private Sub zhrt0010Create(myCon As MySqlConnection, dbName As String, tbName As String)
        Dim strSql As String

        If _dataTable Is Nothing = True Then
            Exit Sub
        Else
            If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", dbName, tbName)).Length = 0 Then
            Else
                Exit Sub
            End If
        End If
        ' Unlike HRPersonTable2Create, the pieces are joined without vbLf, so each fragment must
        ' keep its own leading and trailing spaces.
        strSql = " CREATE TABLE " & tbName & " ( "

        strSql = strSql & " emp_key VARCHAR(100) NOT NULL, " ' 내부코드(조직부서+사번)
        strSql = strSql & " emp_code VARCHAR(100) NOT NULL, " ' 사번
        strSql = strSql & " emp_name VARCHAR(100), " ' 성명
        strSql = strSql & " emp_name_eng VARCHAR(100), " ' 영문성명
        strSql = strSql & " dept_code VARCHAR(100) NOT NULL, " ' 조직부서
        strSql = strSql & " dept_code_name VARCHAR(100) NOT NULL, " ' 조직부서명
        strSql = strSql & " position_code VARCHAR(100), " ' 직위
        strSql = strSql & " position_name VARCHAR(100), " ' 직위명
        strSql = strSql & " duty_code VARCHAR(100), " ' 직책
        strSql = strSql & " duty_name VARCHAR(100), " ' 직책명
        strSql = strSql & " placeofwork_code VARCHAR(100), " '근무지
        strSql = strSql & " placeofwork_name VARCHAR(100), " '근무지
        strSql = strSql & " state VARCHAR(100) NOT NULL, " ' 상태
        strSql = strSql & " email VARCHAR(100), " ' E_Mail
        strSql = strSql & " sex VARCHAR(100), " ' 성별
        strSql = strSql & " tel_no VARCHAR(100), " ' 전화번호
        strSql = strSql & " card_no VARCHAR(100), " ' 카드번호
        strSql = strSql & " remark VARCHAR(200), " ' 리마크

        strSql = strSql & " item1 VARCHAR(100), " ' 사용자속성정보1
        strSql = strSql & " item2 VARCHAR(100), " ' 사용자속성정보2
        strSql = strSql & " item3 VARCHAR(100), " ' 사용자속성정보3
        strSql = strSql & " item4 VARCHAR(100), " ' 사용자속성정보4
        strSql = strSql & " item5 VARCHAR(100), " ' 사용자속성정보5
        strSql = strSql & " item6 VARCHAR(100), " ' 사용자속성정보6
        strSql = strSql & " item7 VARCHAR(100), " ' 사용자속성정보7
        strSql = strSql & " item8 VARCHAR(100), " ' 사용자속성정보8
        strSql = strSql & " item9 VARCHAR(100), " ' 사용자속성정보9
        strSql = strSql & " item10 VARCHAR(100), " ' 사용자속성정보10
        strSql = strSql & " item11 VARCHAR(100), " ' 사용자속성정보11
        strSql = strSql & " item12 VARCHAR(100), " ' 사용자속성정보12
        strSql = strSql & " item13 VARCHAR(100), " ' 사용자속성정보13
        strSql = strSql & " item14 VARCHAR(100), " ' 사용자속성정보14
        strSql = strSql & " item15 VARCHAR(100), " ' 사용자속성정보15

        ' These two columns use DATETIME, unlike the VARCHAR date strings used by the other tables
        ' in this class.
        strSql = strSql & " erp_last_edit_date DATETIME, " ' ERP 최종수정일시
        strSql = strSql & " create_date DATETIME, " ' 배치 등록일시

        ' Only emp_code is the key, so each employee code can appear once even though emp_key is
        ' also NOT NULL.
        strSql = strSql & " PRIMARY KEY ( emp_code )) "


        _dbEngineService.AppendEngineQuery(strSql)
        DB_EXECUTE(myCon, strSql, dbName)

    End Sub

End Class
