' Creates or upgrades several MySQL tables for the clsConnection partial class, with one private
' method per table. Each method takes an open connection, a database name and a table name. It
' first looks the database/table pair up in _dataTable. If the pair is absent, it builds a CREATE
' TABLE IF NOT EXISTS statement. Otherwise it either returns or runs ALTER TABLE steps, each
' guarded by FieldExist or FieldTypeExist so that a step runs only while its column check fails.
' Statements are assembled in ORe and run through DB_EXECUTE, and nothing happens at all while
' _dataTable is Nothing.
Imports MySql.Data.MySqlClient

Partial Public Class clsConnection
    ''' <summary>
    ''' Builds the full sy_ table when the pair is not listed. Otherwise it walks a fixed sequence
    ''' of upgrade steps, each with its own column check, so an old table can be brought forward
    ''' several steps in one call.
    ''' </summary>
    Private Sub HSyCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        ' ORe holds one statement at a time, and every step starts it with "=", so text from an
        ' earlier step never carries into the next.
        Dim ORe As String = ""

        ' Without _dataTable there is no way to tell a new table from an existing one, so the
        ' method returns before building or running any SQL.
        If _dataTable Is Nothing Then Exit Sub


        ' DbName and tbName are placed inside single quotes in the DataTable filter, so they must
        ' not contain a quote themselves. Zero matching rows sends control to the CREATE path, and
        ' one or more matches send it to the upgrade branch.
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then

            ' 테이블 변경사항

            ' 210910 박스 생성문 변경
            '   필드 소문자로 변환 시작
            ORe = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            ' The columns from sy_jyauto through sy_dup are NOT NULL with no DEFAULT, so every
            ' insert must supply them. Most later columns fall back to '' or 0.
            ORe += " sy_jyauto BIGINT NOT NULL, "
            ORe += " sy_saup VARCHAR(2) NOT NULL, "
            ORe += " sy_weibgu VARCHAR(1) NOT NULL, "
            ORe += " sy_chart VARCHAR(8) NOT NULL, "
            ORe += " sy_yuhyung  VARCHAR(2) NOT NULL, "
            ORe += " sy_jinchal VARCHAR(2) NOT NULL, "
            ORe += " sy_dd VARCHAR(2) NOT NULL, "
            ORe += " sy_ymd VARCHAR(8) NOT NULL, "
            ORe += " sy_gubun VARCHAR(1) NOT NULL, "
            ORe += " sy_time VARCHAR(14) NOT NULL, "
            ORe += " sy_dup INTEGER NOT NULL, "
            ORe += " sy_yscode VARCHAR(20) DEFAULT '', "
            ORe += " sy_basis VARCHAR(1) DEFAULT '', "
            ORe += " sy_secode VARCHAR(20) DEFAULT '', "
            ORe += " sy_myung VARCHAR(255) DEFAULT '', "
            ORe += " sy_gu VARCHAR(1) DEFAULT '', "
            ORe += " sy_wecode VARCHAR(2) DEFAULT '', "
            ORe += " sy_hcode VARCHAR(2) DEFAULT '', "
            ORe += " sy_mcode VARCHAR(2) DEFAULT '', "
            ORe += " sy_danga DOUBLE DEFAULT 0, "
            ORe += " sy_jumsu DOUBLE DEFAULT 0, "
            ORe += " sy_ilto DOUBLE DEFAULT 0, "
            ORe += " sy_haesu INTEGER DEFAULT 0, "
            ORe += " sy_chongto INTEGER DEFAULT 0, "
            ORe += " sy_htoyak DOUBLE DEFAULT 0, "
            ORe += " sy_yongbup VARCHAR(100) DEFAULT '', "
            ORe += " sy_chim VARCHAR(1) DEFAULT '', "
            ORe += " sy_hyul1 VARCHAR(9) DEFAULT '', "
            ORe += " sy_hyul2 VARCHAR(9) DEFAULT '', "
            ORe += " sy_hyul3 VARCHAR(9) DEFAULT '', "
            ORe += " sy_simya VARCHAR(1) DEFAULT '', "
            ORe += " sy_extendcode VARCHAR(23) DEFAULT '', "
            ORe += " sy_gyobu INTEGER DEFAULT 0, "
            ORe += " sy_kumak DOUBLE DEFAULT 0, "
            ORe += " sy_gumymd VARCHAR(8) DEFAULT '', "
            ORe += " sy_changeymd VARCHAR(8) DEFAULT '', "
            ORe += " sy_gschk VARCHAR(1) DEFAULT '', "
            ORe += " sy_username VARCHAR(20) DEFAULT '', "
            ORe += " sy_deletetime VARCHAR(14) DEFAULT '', "
            ORe += " sy_deleteuser VARCHAR(10) DEFAULT '', "
            ORe += " sy_etc1 VARCHAR(255) DEFAULT '', "
            ORe += " sy_etc2 VARCHAR(255) DEFAULT '', "
            ORe += " sy_etc3 VARCHAR(255) DEFAULT '', "
            ORe += " sy_giwang VARCHAR(1) DEFAULT '0', "
            ORe += " sy_dpgubun VARCHAR(2) DEFAULT '', "
            ORe += " sy_sutakgu VARCHAR(2) DEFAULT '', "
            ORe += " sy_sutakkiho VARCHAR(8) DEFAULT '', "
            ORe += " sy_send VARCHAR(1) DEFAULT '', "
            ORe += " sy_bcode VARCHAR(2) DEFAULT '', "
            ORe += " sy_jcode VARCHAR(2) DEFAULT '', "
            ORe += " sy_bubcode VARCHAR(2) DEFAULT '', "
            ORe += " sy_chamgo VARCHAR(255) DEFAULT '', "
            ORe += " sy_bs VARCHAR(1) DEFAULT '0', "
            ORe += " sy_rilto DOUBLE DEFAULT 0, "
            ORe += " sy_milto DOUBLE DEFAULT 0, "
            ORe += " sy_lilto DOUBLE DEFAULT 0, "
            ORe += " sy_dilto DOUBLE DEFAULT 0, "
            ORe += " sy_bilto DOUBLE DEFAULT 0, "
            ORe += " sy_ybchasu VARCHAR(10) DEFAULT '', "
            ORe += " sy_etc4 VARCHAR(255) DEFAULT '', "
            ORe += " sy_etc5 VARCHAR(255) DEFAULT '', "
            ' sy_dc is NOT NULL DEFAULT '0' and is also the last column of index emrsyindex1,
            ' declared at the end of the statement.
            ORe += " sy_dc VARCHAR(1) NOT NULL DEFAULT '0', "
            ORe += " sy_obasis VARCHAR(1) DEFAULT '', "
            ORe += " sy_osecode VARCHAR(8) DEFAULT '', "
            ORe += " sy_ogu VARCHAR(1) DEFAULT '', "
            ORe += " sy_owecode VARCHAR(2) DEFAULT '', "
            ORe += " sy_oilto DOUBLE DEFAULT 0, "
            ORe += " sy_ohaesu INTEGER DEFAULT 0, "
            ORe += " sy_ochongto INTEGER DEFAULT 0, "
            ORe += " sy_oyongbup VARCHAR(100) DEFAULT '', "
            ORe += " sy_ochim VARCHAR(1) DEFAULT '', "
            ORe += " sy_ohyul1 VARCHAR(9) DEFAULT '', "
            ORe += " sy_ohyul2 VARCHAR(9) DEFAULT '', "
            ORe += " sy_ohyul3 VARCHAR(9) DEFAULT '', "
            ORe += " sy_osimya VARCHAR(1) DEFAULT '', "
            ORe += " sy_ogonghyu VARCHAR(1) DEFAULT '', "
            ORe += " sy_ostat VARCHAR(1) DEFAULT '', "
            ORe += " sy_ogschk VARCHAR(1) DEFAULT '', "
            ORe += " sy_oextendcode VARCHAR(150) DEFAULT '', "
            ORe += " sy_ochamgo VARCHAR(255) DEFAULT '', "
            ORe += " sy_ogiwang VARCHAR(1) DEFAULT '0', "
            ORe += " sy_odpgubun VARCHAR(2) DEFAULT '', "
            ORe += " sy_odpcode VARCHAR(5) DEFAULT '', "
            ORe += " sy_osend VARCHAR(1) DEFAULT '', "
            ORe += " sy_docdate VARCHAR(20) DEFAULT '', "
            ORe += " sy_dcdate VARCHAR(20) DEFAULT '', "
            ORe += " sy_docuser VARCHAR(20) DEFAULT '', "
            ORe += " sy_dcuser VARCHAR(20) DEFAULT '', "
            ' The four MEDIUMBLOB and four TEXT columns have no DEFAULT clause, so rows that omit
            ' them hold NULL.
            ORe += " sy_insign MEDIUMBLOB, "
            ORe += " sy_docsign MEDIUMBLOB, "
            ORe += " sy_upsign MEDIUMBLOB, "
            ORe += " sy_dcsign MEDIUMBLOB, "
            ORe += " sy_incert TEXT, "
            ORe += " sy_doccert TEXT, "
            ORe += " sy_upcert TEXT, "
            ORe += " sy_dccert TEXT, "
            ORe += " sy_etc6 VARCHAR(255) DEFAULT '', "
            ORe += " sy_etc7 VARCHAR(255) DEFAULT '', "
            ORe += " sy_etc8 VARCHAR(255) DEFAULT '', "
            ORe += " sy_etc9 VARCHAR(255) DEFAULT '', "
            ' This literal spans several source lines, and its embedded line breaks and padding
            ' reach MySQL only as whitespace. sy_etc11 to sy_etc30 and sy_jgubun are the same
            ' columns the upgrade branch adds, so new and upgraded tables end with these columns.
            ORe += " sy_etc10 VARCHAR(255) DEFAULT '',
                                 sy_etc11 VARCHAR(255) NOT NULL,
                                 sy_etc12 VARCHAR(255) NOT NULL,
                                 sy_etc13 VARCHAR(255) NOT NULL,
                                 sy_etc14 VARCHAR(255) NOT NULL,
                                 sy_etc15 VARCHAR(255) NOT NULL,
                                 sy_etc16 VARCHAR(255) NOT NULL,
                                 sy_etc17 VARCHAR(255) NOT NULL,
                                 sy_etc18 VARCHAR(255) NOT NULL,            
                                 sy_etc19 VARCHAR(255) NOT NULL,
                                 sy_etc20 VARCHAR(255) NOT NULL,
                                 sy_etc21 VARCHAR(255) NOT NULL,
                                 sy_etc22 VARCHAR(255) NOT NULL,
                                 sy_etc23 VARCHAR(255) NOT NULL,
                                 sy_etc24 VARCHAR(255) NOT NULL,
                                 sy_etc25 VARCHAR(255) NOT NULL,
                                 sy_etc26 VARCHAR(50) NOT NULL,
                                 sy_etc27 VARCHAR(50) NOT NULL,
                                 sy_etc28 VARCHAR(50) NOT NULL,
                                 sy_etc29 VARCHAR(50) NOT NULL,
                                 sy_etc30 VARCHAR(50) NOT NULL,
                                 sy_jgubun VARCHAR(10) NOT NULL, "

            ' With the key (sy_jyauto, sy_gubun, sy_time), two rows may share sy_jyauto as long as
            ' sy_gubun or sy_time differs.
            ORe += " PRIMARY KEY ( sy_jyauto, sy_gubun, sy_time ), "
            ' The first closing parenthesis ends the index column list and the second ends the
            ' CREATE TABLE definition.
            ORe += " INDEX emrsyindex1 ( sy_saup, sy_weibgu, sy_chart, sy_yuhyung, sy_jinchal, sy_ymd, sy_gubun, sy_time, sy_dup, sy_dc )) "

            ' This is a single-line If joined by a line continuation, so only AppendEngineQuery
            ' depends on DBEtc being "4". DB_EXECUTE on the following statement runs whatever
            ' DBEtc holds.
            If WSREC.DBEtc = "4" Then _
                _dbEngineService.AppendEngineQuery(ORe)
            DB_EXECUTE(myCon, ORe, DbName)
        Else

            ' hsy테이블을 바꿀 경우

            ' 210908 sy_docccert -> sy_doccert 변경,
            '   sy_doccert 필드 타입: VARCHAR(64) -> TEXT
            If FieldExist(DbName, tbName, "sy_docccert") Then
                ' Renames sy_docccert to sy_doccert and sets its type to TEXT in one CHANGE
                ' clause. It runs only while the old name still exists, so a later call skips it.
                ORe = " ALTER TABLE " & DbName & "." & tbName & " "
                ORe += " CHANGE sy_docccert sy_doccert TEXT "

                DB_EXECUTE(myCon, ORe, DbName)
            End If


            ' The presence of sy_insign stands for this entire batch of columns. A table holding
            ' only some of them would make MySQL reject the whole ALTER with a duplicate-column
            ' error.
            If Not FieldExist(DbName, tbName, "sy_insign") Then
                ORe = " ALTER TABLE " & DbName & "." & tbName & " "
                ' The primary key is dropped and re-added inside one ALTER, so the table is never
                ' left keyless between statements. sy_dc is added in the same statement as
                ' emrsyindex1, which lists it.
                ORe += " DROP PRIMARY KEY,"
                ' sy_dc INDEX 추가
                ORe += " ADD sy_dc VARCHAR(1) NOT NULL DEFAULT '0', "
                ORe += " ADD sy_obasis VARCHAR(1) DEFAULT '', "
                ORe += " ADD sy_osecode VARCHAR(8) DEFAULT '', "
                ORe += " ADD sy_ogu VARCHAR(1) DEFAULT '', "
                ORe += " ADD sy_owecode VARCHAR(2) DEFAULT '', "
                ORe += " ADD sy_oilto DOUBLE DEFAULT 0, "
                ORe += " ADD sy_ohaesu INTEGER DEFAULT 0, "
                ORe += " ADD sy_ochongto INTEGER DEFAULT 0, "
                ORe += " ADD sy_oyongbup VARCHAR(100) DEFAULT '', "
                ORe += " ADD sy_ochim VARCHAR(1) DEFAULT '', "
                ORe += " ADD sy_ohyul1 VARCHAR(9) DEFAULT '', "
                ORe += " ADD sy_ohyul2 VARCHAR(9) DEFAULT '', "
                ORe += " ADD sy_ohyul3 VARCHAR(9) DEFAULT '', "
                ORe += " ADD sy_osimya VARCHAR(1) DEFAULT '', "
                ORe += " ADD sy_ogonghyu VARCHAR(1) DEFAULT '', "
                ORe += " ADD sy_ostat VARCHAR(1) DEFAULT '', "
                ORe += " ADD sy_ogschk VARCHAR(1) DEFAULT '', "
                ORe += " ADD sy_oextendcode VARCHAR(150) DEFAULT '', "
                ORe += " ADD sy_ochamgo VARCHAR(255) DEFAULT '', "
                ORe += " ADD sy_ogiwang VARCHAR(1) DEFAULT '0', "
                ORe += " ADD sy_odpgubun VARCHAR(2) DEFAULT '', "
                ' sy_odpcode is added here as VARCHAR(2), not the VARCHAR(5) used on create. For
                ' example, a table lacking sy_insign gets VARCHAR(2) from this step, and the later
                ' sy_odpcode type check then changes it to VARCHAR(5).
                ORe += " ADD sy_odpcode VARCHAR(2) DEFAULT '', "
                ORe += " ADD sy_osend VARCHAR(1) DEFAULT '', "
                ORe += " ADD sy_docdate VARCHAR(20) DEFAULT '', "
                ORe += " ADD sy_dcdate VARCHAR(20) DEFAULT '', "
                ORe += " ADD sy_docuser VARCHAR(20) DEFAULT '', "
                ORe += " ADD sy_dcuser VARCHAR(20) DEFAULT '', "
                ' sy_insign, sy_docsign, sy_upsign, sy_dcsign 무조건 추가됨
                ORe += " ADD sy_insign MEDIUMBLOB, "
                ORe += " ADD sy_docsign MEDIUMBLOB, "
                ORe += " ADD sy_upsign MEDIUMBLOB, "
                ORe += " ADD sy_dcsign MEDIUMBLOB, "
                ORe += " ADD sy_incert TEXT, "
                ORe += " ADD sy_doccert TEXT, "
                ORe += " ADD sy_upcert TEXT, "
                ORe += " ADD sy_dccert TEXT, "
                ORe += " ADD sy_etc6 VARCHAR(255) DEFAULT '', "
                ORe += " ADD sy_etc7 VARCHAR(255) DEFAULT '', "
                ORe += " ADD sy_etc8 VARCHAR(255) DEFAULT '', "
                ORe += " ADD sy_etc9 VARCHAR(255) DEFAULT '', "
                ORe += " ADD sy_etc10 VARCHAR(255) DEFAULT '', "
                ORe += " ADD PRIMARY KEY ( sy_jyauto, sy_gubun, sy_time ), "
                ' This last clause has no trailing comma, while every earlier clause ends with
                ' one, as the ALTER syntax requires between clauses.
                ORe += " ADD INDEX emrsyindex1 ( sy_saup, sy_weibgu, sy_chart, sy_yuhyung, sy_jinchal, sy_ymd, sy_gubun, sy_time, sy_dup, sy_dc ) "
                DB_EXECUTE(myCon, ORe, DbName)
            End If

            ' 속성변경
            If Not FieldTypeExist(DbName, tbName, "sy_odpcode", "VARCHAR(5)") Then
                ' This ALTER and the later ones in this branch name tbName without the DbName
                ' prefix, so MySQL resolves the table against the connection's current default
                ' database.
                ORe = " ALTER TABLE " & tbName
                ' CHANGE restates the whole column definition, so DEFAULT '' has to be written
                ' again or it would be lost.
                ORe += " CHANGE sy_odpcode sy_odpcode VARCHAR(5) DEFAULT '' "
                DB_EXECUTE(myCon, ORe, DbName)
            End If

            ' The check looks only at sy_yscode's type, but the statement also widens sy_secode,
            ' and both become VARCHAR(20) NOT NULL.
            If Not FieldTypeExist(DbName, tbName, "sy_yscode", "VARCHAR(20)") Then
                ORe = " ALTER TABLE " & tbName & " "
                ' MODIFY replaces the entire column definition, and no DEFAULT is given here.
                ' After this step, the DEFAULT '' from the create script no longer applies to
                ' either column.
                ORe += " MODIFY sy_yscode VARCHAR(20) NOT NULL, "
                ORe += " MODIFY sy_secode VARCHAR(20) NOT NULL "
                DB_EXECUTE(myCon, ORe, DbName)
            End If


            ' 220107 주상병 변경시 상용구를 위해 bubcode 추가 -> 현재 bcode는 대계 'bdata'로 상용되고 적용되므로 bubcode를 영향받지 않도록 삽입한다.
            If Not FieldExist(DbName, tbName, "sy_bubcode") Then

                ' 220110 상용 변경

                ORe = $"
                            ALTER TABLE {tbName}
                            ADD COLUMN sy_bubcode VARCHAR(2) NOT NULL AFTER sy_jcode,
                            ADD COLUMN sy_etc11 VARCHAR(255) NOT NULL,
                            ADD COLUMN sy_etc12 VARCHAR(255) NOT NULL,
                            ADD COLUMN sy_etc13 VARCHAR(255) NOT NULL,
                            ADD COLUMN sy_etc14 VARCHAR(255) NOT NULL,
                            ADD COLUMN sy_etc15 VARCHAR(255) NOT NULL,
                            ADD COLUMN sy_etc16 VARCHAR(255) NOT NULL,
                            ADD COLUMN sy_etc17 VARCHAR(255) NOT NULL,
                            ADD COLUMN sy_etc18 VARCHAR(255) NOT NULL,            
                            ADD COLUMN sy_etc19 VARCHAR(255) NOT NULL,
                            ADD COLUMN sy_etc20 VARCHAR(255) NOT NULL,
                            ADD COLUMN sy_etc21 VARCHAR(255) NOT NULL,
                            ADD COLUMN sy_etc22 VARCHAR(255) NOT NULL,
                            ADD COLUMN sy_etc23 VARCHAR(255) NOT NULL,
                            ADD COLUMN sy_etc24 VARCHAR(255) NOT NULL,
                            ADD COLUMN sy_etc25 VARCHAR(255) NOT NULL,
                            ADD COLUMN sy_etc26 VARCHAR(50) NOT NULL,
                            ADD COLUMN sy_etc27 VARCHAR(50) NOT NULL,
                            ADD COLUMN sy_etc28 VARCHAR(50) NOT NULL,
                            ADD COLUMN sy_etc29 VARCHAR(50) NOT NULL,
                            ADD COLUMN sy_etc30 VARCHAR(50) NOT NULL"

                ' One check on sy_bubcode stands for twenty-one columns: sy_bubcode, placed after
                ' sy_jcode, plus sy_etc11 to sy_etc30. They are NOT NULL with no default, so
                ' existing rows receive MySQL's implicit empty string in each.
                DB_EXECUTE(myCon, ORe, DbName)
            End If

            ' 220602 EMR 로직 변경
            If Not FieldExist(DbName, tbName, "sy_jgubun") Then

                ' Existing rows receive an empty sy_jgubun, because the column is NOT NULL with no
                ' default.
                ORe = $"
                            ALTER TABLE {tbName}
                            ADD COLUMN sy_jgubun VARCHAR(10) NOT NULL"

                DB_EXECUTE(myCon, ORe, DbName)
            End If

        End If


    End Sub

    ''' <summary>
    ''' This method only creates the table; when the pair is already listed, it returns without
    ''' checking any columns.
    ''' </summary>
    Private Sub SetupCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)


        Dim ORe As String = ""

        If _dataTable Is Nothing Then Exit Sub

        ' The Then part is empty, so an unlisted table falls through to the CREATE below and a
        ' listed one leaves at the Else.
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            Exit Sub

        End If



        ORe = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        ORe += " su_kwamok VARCHAR(2) NOT NULL, "
        ORe += " su_no VARCHAR(3) NOT NULL, "
        ORe += " su_value VARCHAR(80) DEFAULT '', "
        ORe += " su_image MEDIUMBLOB, "
        ' The key (su_kwamok, su_no) allows one row per number within each su_kwamok value.
        ORe += " PRIMARY KEY ( su_kwamok, su_no )) "
        ' As in the other methods, only the AppendEngineQuery call is conditional; DB_EXECUTE
        ' always runs.
        If WSREC.DBEtc = "4" Then _
               _dbEngineService.AppendEngineQuery(ORe)
        DB_EXECUTE(myCon, ORe, DbName)

    End Sub

    ''' <summary>
    ''' This method only creates the table and never alters an existing one, using the same inverted
    ''' guard as SetupCreate.
    ''' </summary>
    Private Sub DurCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim ORe As String = ""

        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            Exit Sub

        End If


        ORe = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        ORe += " dur_sungbun VARCHAR(9) NOT NULL, "
        ORe += " dur_taboo VARCHAR(9) NOT NULL, "
        ORe += " dur_ymd VARCHAR(8) NOT NULL, "
        ORe += " dur_gubun VARCHAR(1) DEFAULT '', "
        ORe += " dur_sungname VARCHAR(60) DEFAULT '', "
        ORe += " dur_tabooname VARCHAR(60) DEFAULT '', "
        ORe += " dur_gu VARCHAR(1) DEFAULT '', "
        ORe += " dur_etc1 VARCHAR(60) DEFAULT '', "
        ORe += " dur_etc2 VARCHAR(60) DEFAULT '', "
        ORe += " dur_etc3 VARCHAR(60) DEFAULT '', "
        ' The three-part key lets the same dur_sungbun and dur_taboo pair repeat under different
        ' dur_ymd values.
        ORe += " PRIMARY KEY ( dur_sungbun, dur_taboo, dur_ymd )) "
        ' Appending blank spaces does not change what the statement does.
        ORe += "  "
        If WSREC.DBEtc = "4" Then _
               _dbEngineService.AppendEngineQuery(ORe)
        DB_EXECUTE(myCon, ORe, DbName)
    End Sub


    ''' <summary>
    ''' This method only creates the table; a listed pair returns at the Else without touching any
    ''' columns.
    ''' </summary>
    Private Sub MidcodeCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim ORe As String = ""

        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            Exit Sub

        End If


        ORe = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        ORe += " mid_hcode VARCHAR(2) NOT NULL, "
        ORe += " mid_code VARCHAR(3) NOT NULL, "
        ORe += " mid_ilyun VARCHAR(5) NOT NULL, "
        ORe += " mid_myung VARCHAR(60) DEFAULT '', "
        ORe += " mid_enable VARCHAR(1) DEFAULT '', "
        ORe += " mid_username VARCHAR(20) DEFAULT '', "
        ' The key (mid_hcode, mid_code, mid_ilyun) allows several mid_ilyun entries for each code
        ' within an mid_hcode.
        ORe += " PRIMARY KEY ( mid_hcode, mid_code, mid_ilyun )) "
        ORe += "  "
        If WSREC.DBEtc = "4" Then _
                       _dbEngineService.AppendEngineQuery(ORe)
        DB_EXECUTE(myCon, ORe, DbName)
    End Sub

    ''' <summary>
    ''' This method only creates the table, with the same guard pattern as the other create-only
    ''' methods.
    ''' </summary>
    Private Sub SkMidCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim ORe As String = ""

        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            Exit Sub

        End If

        ORe = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        ORe += " smd_hcode VARCHAR(2) NOT NULL, "
        ORe += " smd_mcode VARCHAR(3) NOT NULL, "
        ORe += " smd_kormyung VARCHAR(100) DEFAULT '', "
        ORe += " smd_engmyung VARCHAR(100) DEFAULT '', "
        ORe += " smd_sskcode VARCHAR(6) DEFAULT '', "
        ORe += " smd_eskcode VARCHAR(6) DEFAULT '', "
        ORe += " smd_enable VARCHAR(1) DEFAULT '', "
        ORe += " smd_username VARCHAR(20) DEFAULT '', "
        ' The key (smd_hcode, smd_mcode) allows one row per smd_mcode within each smd_hcode.
        ORe += " PRIMARY KEY ( smd_hcode, smd_mcode )) "
        ORe += "  "

        ' Only the AppendEngineQuery call depends on DBEtc; DB_EXECUTE runs in both cases.
        If WSREC.DBEtc = "4" Then _
                       _dbEngineService.AppendEngineQuery(ORe)
        DB_EXECUTE(myCon, ORe, DbName)

    End Sub
    ''' <summary>
    ''' The upgrade branch applies two independent column batches and then returns. The create path
    ''' builds the table with both batches already included.
    ''' </summary>
    Private Sub EquipmentCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim ORe As String = ""

        If _dataTable Is Nothing Then Exit Sub

        '   Version 2.0.2.4
        ' 적용: 가을 2019
        '   TABLE CHANGE
        '       equipmet
        '           eq_used
        '           eq_etc3
        '           eq_etc4
        '           eq_etc5

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            ' 210908 IMS 전송 관련 수정
            If Not FieldExist(DbName, tbName, "eq_used") Then

                ' This statement names the table equipment directly, with neither tbName nor
                ' DbName, so it alters equipment in the connection's current database whatever
                ' tbName holds. Columns added this way give eq_used DEFAULT '0', while the CREATE
                ' below gives it ''.
                ORe = " ALTER TABLE equipment "
                ORe += " ADD eq_used VARCHAR(1) DEFAULT '0', "
                ORe += " ADD eq_etc3 VARCHAR(255) DEFAULT '', "
                ORe += " ADD eq_etc4 VARCHAR(255) DEFAULT '', "
                ORe += " ADD eq_etc5 VARCHAR(255) DEFAULT '' "

                DB_EXECUTE(myCon, ORe, DbName)

            End If

            ' This second batch is keyed on eq_updir and adds seven columns. It runs whether or
            ' not the first batch ran, and it uses the DbName-qualified name.
            If Not FieldExist(DbName, tbName, "eq_updir") Then

                ORe = " ALTER TABLE " & DbName & "." & tbName & " "
                ORe += " ADD eq_updir VARCHAR(255) DEFAULT '', "
                ORe += " ADD eq_downdir VARCHAR(255) DEFAULT '', "
                ORe += " ADD eq_etc6 VARCHAR(255) DEFAULT '', "
                ORe += " ADD eq_etc7 VARCHAR(255) DEFAULT '', "
                ORe += " ADD eq_etc8 VARCHAR(255) DEFAULT '', "
                ORe += " ADD eq_etc9 VARCHAR(255) DEFAULT '', "
                ORe += " ADD eq_etc10 VARCHAR(255) DEFAULT '' "

                DB_EXECUTE(myCon, ORe, DbName)

            End If
            ' Without this Exit Sub, the upgrade branch would fall through into the CREATE
            ' statement below.
            Exit Sub

        End If

        ' 210804 테이블 변경 시작
        '   구성
        '       equipment
        '           hospinfo
        '           DBList
        '           HSY
        '           SETUP
        '           Equipment
        '           DURInfo
        '           Labcode
        '           Midcode
        '   EQUIPMENT 필드 소문자 변환
        ORe = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        ORe += " eq_no INTEGER NOT NULL, "
        ORe += " eq_name VARCHAR(60) DEFAULT '', "
        ORe += " eq_computer VARCHAR(30) DEFAULT '', "
        ORe += " eq_port VARCHAR(4) DEFAULT '', "
        ORe += " eq_speed INTEGER DEFAULT 0, "
        ORe += " eq_parity VARCHAR(1) DEFAULT '', "
        ORe += " eq_databit INTEGER DEFAULT 0, "
        ORe += " eq_stopbit INTEGER DEFAULT 0, "
        ORe += " eq_endcode VARCHAR(12) DEFAULT '', "
        ORe += " eq_testsize INTEGER DEFAULT 0, "
        ORe += " eq_rtsenable VARCHAR(1) DEFAULT '0', "
        ORe += " eq_returnmode VARCHAR(1) DEFAULT '0', "
        ORe += " eq_crlf VARCHAR(3) DEFAULT '', "
        ORe += " eq_chamgo VARCHAR(60) DEFAULT '', "
        ORe += " eq_hostsend VARCHAR(1) DEFAULT '0', "
        ORe += " eq_onebyone VARCHAR(1) DEFAULT '0', "
        ORe += " eq_column VARCHAR(3) DEFAULT '0', "
        ORe += " eq_sendchar VARCHAR(255) DEFAULT '', "
        ORe += " eq_ordersend VARCHAR(1) DEFAULT '0', "
        ORe += " eq_spchar VARCHAR(2) DEFAULT '', "
        ORe += " eq_barcode VARCHAR(1) DEFAULT '0', "
        ORe += " eq_format VARCHAR(1) DEFAULT '0', "
        ORe += " eq_barjust VARCHAR(1) DEFAULT '', "
        ORe += " eq_barlen INTEGER DEFAULT 0, "
        ORe += " eq_checksum VARCHAR(1) DEFAULT '0', "
        ORe += " eq_checkfomula VARCHAR(40) DEFAULT '', "
        ORe += " eq_intffomula VARCHAR(40) DEFAULT '', "
        ORe += " eq_username VARCHAR(20) DEFAULT '', "
        ORe += " eq_etc1 VARCHAR(80) DEFAULT '', "
        ORe += " eq_etc2 VARCHAR(80) DEFAULT '', "
        ORe += " eq_used VARCHAR(1) DEFAULT '', "
        ORe += " eq_etc3 VARCHAR(255) DEFAULT '', "
        ORe += " eq_etc4 VARCHAR(255) DEFAULT '', "
        ORe += " eq_etc5 VARCHAR(255) DEFAULT '', "
        ORe += " eq_updir VARCHAR(255) DEFAULT '', "
        ORe += " eq_downdir VARCHAR(255) DEFAULT '', "
        ORe += " eq_etc6 VARCHAR(255) DEFAULT '', "
        ORe += " eq_etc7 VARCHAR(255) DEFAULT '', "
        ORe += " eq_etc8 VARCHAR(255) DEFAULT '', "
        ORe += " eq_etc9 VARCHAR(255) DEFAULT '', "
        ORe += " eq_etc10 VARCHAR(255) DEFAULT '', "
        ' eq_no alone is the key, so each device number can appear in only one row.
        ORe += " PRIMARY KEY ( eq_no )) "
        ORe += "  "
        If WSREC.DBEtc = "4" Then _
               _dbEngineService.AppendEngineQuery(ORe)
        DB_EXECUTE(myCon, ORe, DbName)

    End Sub

    ''' <summary>
    ''' The upgrade branch performs only the lb_gsdup to lb_subcode rename and then returns. The
    ''' create path already uses lb_subcode.
    ''' </summary>
    Private Sub LabbaseCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim ORe As String = ""

        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            If FieldExist(DbName, tbName, "lb_gsdup") Then


                ' The key is dropped, the column is renamed, and the five-column key is re-added
                ' naming lb_subcode, all inside one ALTER. The rename makes the column VARCHAR(8)
                ' NOT NULL.
                ORe = " ALTER TABLE " & DbName & "." & tbName & " "
                ORe += " DROP PRIMARY KEY, "
                ORe += " CHANGE lb_gsdup lb_subcode VARCHAR(8) NOT NULL, "
                ORe += " ADD PRIMARY KEY ( lb_index, lb_gubun, lb_code, lb_subcode, lb_dup ) "

                DB_EXECUTE(myCon, ORe, DbName)

            End If
            ' This Exit Sub keeps a listed table from reaching the CREATE statement, whether or
            ' not the rename ran.
            Exit Sub

        End If


        ORe = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        ORe += " lb_index VARCHAR(1) NOT NULL, "
        ORe += " lb_gubun VARCHAR(1) NOT NULL, "
        ORe += " lb_code VARCHAR(20) NOT NULL, "
        ORe += " lb_subcode VARCHAR(8) NOT NULL, "
        ORe += " lb_dup INTEGER NOT NULL, "
        ORe += " lb_myung VARCHAR(80) DEFAULT '', "
        ORe += " lb_chamgo VARCHAR(80) DEFAULT '', "
        ORe += " lb_enable VARCHAR(1) DEFAULT '0', "
        ORe += " lb_etc1 VARCHAR(80) DEFAULT '', "
        ORe += " lb_etc2 VARCHAR(80) DEFAULT '', "
        ORe += " lb_etc3 VARCHAR(80) DEFAULT '', "
        ' The five-column key allows several lb_dup rows for the same index, gubun, code and
        ' subcode combination.
        ORe += " PRIMARY KEY ( lb_index, lb_gubun, lb_code, lb_subcode, lb_dup ))  "
        If WSREC.DBEtc = "4" Then _
            _dbEngineService.AppendEngineQuery(ORe)
        DB_EXECUTE(myCon, ORe, DbName)
    End Sub
End Class
