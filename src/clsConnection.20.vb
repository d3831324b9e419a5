' Creates or upgrades the tables behind several certificate forms, with one private Sub per form;
' each Sub takes an open MySqlConnection, a database name and a table name. Each Sub first looks
' the name pair up in the shared _dataTable, the class's listing of existing tables, and does
' nothing at all if that listing has not been loaded. For a table already listed, most Subs run
' in-place ALTER upgrades, each guarded by FieldExist or FieldTypeExist; for an unlisted table,
' they build a CREATE TABLE statement by string concatenation. When WSREC.DBEtc is "4", the CREATE
' text is also passed to _dbEngineService.AppendEngineQuery, and every statement is finally run
' through DB_EXECUTE along with the database name.
Option Strict Off
Option Explicit On

Imports MySql.Data.MySqlClient
Imports System.Data
Imports cspVarSetup

Partial Public Class clsConnection

    ''' <summary>
    ''' Creates the eye examination table when the listing lacks it. Unlike the other Subs here, it
    ''' leaves an already listed table untouched and applies no column upgrades.
    ''' </summary>
    Private Sub EyeCreate(myCon As MySqlConnection,
        DbName As String, tbName As String)
        Dim Sql As String = ""

        '테이블 존재여부 확인
        If _dataTable Is Nothing Then Exit Sub
        ' DataTable.Select applies a filter expression over the listing's 데이터베이스 (database) and
        ' 테이블명 (table name) columns and returns the matching rows. Any match counts as the table
        ' already existing.
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length > 0 Then
            Exit Sub
        End If

        ' IF NOT EXISTS is a second guard: if the listing is out of date and the table does exist,
        ' MySQL skips the statement instead of raising an error. Qualifying the name with DbName
        ' puts the table in that database whatever the connection's current database is.
        Sql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        ' Column widths are fixed only at creation time. Because this Sub never alters an existing
        ' table, changing a width or adding a column here affects only tables created afterwards.
        Sql = Sql & " eye_num VARCHAR(10) NOT NULL, "                 '//일련번호
        Sql = Sql & " eye_chart VARCHAR(8) DEFAULT '', "              '//차트번호
        Sql = Sql & " eye_yuhyung VARCHAR(2) DEFAULT '', "            '//유형
        Sql = Sql & " eye_suname VARCHAR(50) DEFAULT '', "            '//성명
        Sql = Sql & " eye_jinchal VARCHAR(2) DEFAULT '', "            '//진찰조건
        Sql = Sql & " eye_gumymd VARCHAR(8) DEFAULT '', "             '//검진일자
        Sql = Sql & " eye_balymd VARCHAR(8) DEFAULT '', "             '//발행일자
        Sql = Sql & " eye_rvision VARCHAR(3) DEFAULT '', "            '//시력(우안)
        Sql = Sql & " eye_lvision VARCHAR(3) DEFAULT '', "            '//시력(좌안)
        Sql = Sql & " eye_rap VARCHAR(3) DEFAULT '', "                '//안압(우안)
        Sql = Sql & " eye_lap VARCHAR(3) DEFAULT '', "                '//안압(좌안)
        Sql = Sql & " eye_sisincolor VARCHAR(1) DEFAULT '', "         '//색신이상
        Sql = Sql & " eye_sisinleftcd VARCHAR(10) DEFAULT '', "       '//색신이상[좌]-ICD
        Sql = Sql & " eye_sisinrightcd VARCHAR(10) DEFAULT '', "      '//색신이상[우]-ICD
        Sql = Sql & " eye_sisinline VARCHAR(20) DEFAULT '', "         '//색신이상[좌],[우]
        Sql = Sql & " eye_sisinkita VARCHAR(1) DEFAULT '', "          '//색신이상-기타
        Sql = Sql & " eye_hwangloss VARCHAR(10) DEFAULT '', "
        Sql = Sql & " eye_hwangblood VARCHAR(10) DEFAULT '', "
        Sql = Sql & " eye_hwangkita VARCHAR(1) DEFAULT '', "          '//황반변성-기타
        Sql = Sql & " eye_hwangchim VARCHAR(255) DEFAULT '', "        '//황반변성-소견
        Sql = Sql & " eye_hwangcolor VARCHAR(255) DEFAULT '', "       '//황반변성-소견
        Sql = Sql & " eye_mangsize VARCHAR(20) DEFAULT '', "
        Sql = Sql & " eye_manghyulchak VARCHAR(1) DEFAULT '', "
        Sql = Sql & " eye_mangclose VARCHAR(1) DEFAULT '', "
        Sql = Sql & " eye_mangjiksun VARCHAR(30) DEFAULT '', "
        Sql = Sql & " eye_mangsahang VARCHAR(30) DEFAULT '', "
        Sql = Sql & " eye_mangbang VARCHAR(1) DEFAULT '', "
        Sql = Sql & " eye_mangblood VARCHAR(20) DEFAULT '', "
        Sql = Sql & " eye_mangsoblood VARCHAR(20) DEFAULT '', "
        Sql = Sql & " eye_mangcho VARCHAR(20) DEFAULT '', "
        Sql = Sql & " eye_mangsinblood VARCHAR(20) DEFAULT '', "
        Sql = Sql & " eye_junsam VARCHAR(255) DEFAULT '', "           '//전방(삼출물)
        Sql = Sql & " eye_junchim VARCHAR(255) DEFAULT '', "          '//전방(침윤)
        Sql = Sql & " eye_junbujong VARCHAR(255) DEFAULT '', "        '//전방(부종)
        Sql = Sql & " eye_junkita VARCHAR(60) DEFAULT '', "           '//전방(기타)
        Sql = Sql & " eye_jindan VARCHAR(255) DEFAULT '', "           '//진단소견
        Sql = Sql & " eye_chiryo VARCHAR(255) DEFAULT '', "           '//치료내역
        Sql = Sql & " eye_yongdo VARCHAR(2) DEFAULT '', "             '//용도
        Sql = Sql & " eye_username VARCHAR(20) DEFAULT '', "          '//발행자
        ' With eye_num as the primary key, two rows cannot share a serial number, and an insert
        ' that repeats one fails.
        Sql = Sql & " PRIMARY KEY ( eye_num ), "
        ' Index names are scoped to their table, so the other tables in this class can reuse the
        ' name "name" without a clash.
        Sql = Sql & " INDEX  name( eye_num, eye_chart )) "

        ' The engine service receives the statement only when DBEtc is "4". The CREATE still runs
        ' through DB_EXECUTE below in every case.
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(Sql)
        End If

        ' DB_EXECUTE receives the database name along with the connection, while the statement
        ' itself already carries DbName in its table name.
        Call DB_EXECUTE(myCon, Sql, DbName)
    End Sub
    ''' <summary>
    ''' Creates the request table, or, when the table is already listed, upgrades it once by adding
    ''' request_enctype.
    ''' </summary>
    Private Sub RequestCreate(myCon As MySqlConnection,
        DbName As String, tbName As String)
        Dim Sql As String = ""

        '테이블 존재여부 확인
        If _dataTable Is Nothing Then Exit Sub
        ' The only upgrade checked for an existing table is the request_enctype column, and its
        ' presence is taken to mean the upgrade has already run. As a result, a table that already
        ' has request_enctype but a narrower request_sujumin keeps that narrower width, because
        ' the MODIFY below is not repeated.
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length > 0 Then
            If FieldExist(DbName, tbName, "request_enctype") = False Then
                ' Both changes go into one ALTER statement, so the new column and the new
                ' request_sujumin definition are applied together or not at all.
                Sql = " ALTER TABLE " & tbName & " "
                ' Adding a column with DEFAULT 'Y' makes MySQL fill that value into every existing
                ' row, so rows written before the upgrade also read 'Y'.
                Sql = Sql & " ADD request_enctype VARCHAR(1) DEFAULT 'Y', "
                ' Besides setting the width to 48, this MODIFY marks request_sujumin NOT NULL,
                ' whereas the CREATE below gives that column only DEFAULT ''.
                Sql = Sql & " MODIFY request_sujumin VARCHAR(48) NOT NULL "

                Call DB_EXECUTE(myCon, Sql, DbName)
            End If
            Exit Sub
        End If

        ' A fresh table already includes request_enctype, so on the next call the FieldExist check
        ' finds it and no ALTER runs.
        Sql = "CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & "("
        Sql = Sql & " request_num VARCHAR(10) NOT NULL, "
        Sql = Sql & " request_chartnum VARCHAR(8) DEFAULT '', "
        Sql = Sql & " request_suname VARCHAR(50) DEFAULT '', "
        Sql = Sql & " request_sujumin VARCHAR(48) DEFAULT '', "
        Sql = Sql & " request_sutel VARCHAR(15) DEFAULT '', "
        Sql = Sql & " request_supost VARCHAR(6) DEFAULT '', "
        Sql = Sql & " request_subunji VARCHAR(100) DEFAULT '', "
        Sql = Sql & " request_fromymd VARCHAR(8) DEFAULT '', "
        Sql = Sql & " request_toymd VARCHAR(8) DEFAULT '', "
        Sql = Sql & " request_kwamok VARCHAR(2) DEFAULT '', "
        ' The TEXT columns carry no DEFAULT clause, so an insert that omits them stores NULL
        ' rather than an empty string.
        Sql = Sql & " request_byongname TEXT, "
        Sql = Sql & " request_views TEXT, "
        Sql = Sql & " request_balhang VARCHAR(8) DEFAULT '', "
        Sql = Sql & " request_meonheo VARCHAR(10) DEFAULT '', "
        Sql = Sql & " request_doctorname VARCHAR(10) DEFAULT '', "
        Sql = Sql & " request_jinchal VARCHAR(2) DEFAULT '', "
        Sql = Sql & " request_user VARCHAR(10) DEFAULT '', "
        Sql = Sql & " request_code1 VARCHAR(10) DEFAULT '', "
        Sql = Sql & " request_code2 VARCHAR(10) DEFAULT '', "
        Sql = Sql & " request_code3 VARCHAR(10) DEFAULT '', "
        Sql = Sql & " request_code4 VARCHAR(10) DEFAULT '', "
        Sql = Sql & " request_code5 VARCHAR(10) DEFAULT '', "
        Sql = Sql & " request_code6 VARCHAR(10) DEFAULT '', "
        Sql = Sql & " request_code7 VARCHAR(10) DEFAULT '', "
        Sql = Sql & " request_code8 VARCHAR(10) DEFAULT '', "
        Sql = Sql & " request_code9 VARCHAR(10) DEFAULT '', "
        Sql = Sql & " request_code10 VARCHAR(10) DEFAULT '', "
        Sql = Sql & " request_check VARCHAR(1) DEFAULT '', "
        ' This matches the definition the upgrade path adds, so created and upgraded tables agree
        ' on this column's type and default.
        Sql = Sql & " request_enctype VARCHAR(1) DEFAULT 'Y', "
        ' request_num alone is the key, so each request serial number can occur only once in the
        ' table.
        Sql = Sql & " PRIMARY KEY(request_num), "
        Sql = Sql & " INDEX name(request_num,request_chartnum)) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(Sql)
        End If

        Call DB_EXECUTE(myCon, Sql, DbName)
    End Sub
    ''' <summary>
    ''' Creates the birth certificate table, or upgrades an existing one by adding born_enctype and
    ''' redefining born_motherjumin, following the same pattern as RequestCreate.
    ''' </summary>
    Private Sub BornCreate(myCon As MySqlConnection,
        DbName As String, tbName As String)
        Dim Sql As String = ""

        '테이블 존재여부 확인
        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length > 0 Then
            ' The guard checks born_enctype alone. Once that column exists, born_motherjumin is
            ' never re-examined, even if its definition differs from VARCHAR(48) NOT NULL.
            If FieldExist(DbName, tbName, "born_enctype") = False Then
                Sql = " ALTER TABLE " & tbName & " "
                Sql = Sql & " ADD born_enctype VARCHAR(1) DEFAULT 'Y', "
                ' The upgraded born_motherjumin becomes NOT NULL, while a newly created table
                ' declares it with DEFAULT '' only.
                Sql = Sql & " MODIFY born_motherjumin VARCHAR(48) NOT NULL "

                Call DB_EXECUTE(myCon, Sql, DbName)
            End If
            Exit Sub
        End If

        Sql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        Sql = Sql & " born_num VARCHAR(10) NOT NULL, "            '일련번호 
        Sql = Sql & " born_chartnum VARCHAR(8) DEFAULT '', "            '차트번호 
        Sql = Sql & " born_saupkiho VARCHAR(2) DEFAULT '', "            '사업장-기호 
        Sql = Sql & " born_mothername VARCHAR(50) DEFAULT '', "            '모-성명 
        Sql = Sql & " born_motherjumin VARCHAR(48) DEFAULT '', "            '모-주민등록번호 
        Sql = Sql & " born_motherborn VARCHAR(8) DEFAULT '', "            '모-출산예정일 
        Sql = Sql & " born_motherpost VARCHAR(6) DEFAULT '', "            '모-우편번호 
        Sql = Sql & " born_motherjikup VARCHAR(20) DEFAULT '', "            '모-직업 
        Sql = Sql & " born_fathername VARCHAR(50) DEFAULT '', "            '부-성명 
        Sql = Sql & " born_fatherborn VARCHAR(8) DEFAULT '', "            '부-생년월일 
        Sql = Sql & " born_fatherjikup VARCHAR(20) DEFAULT '', "            '부-직업 
        Sql = Sql & " born_jangsopost VARCHAR(6) DEFAULT '', "            '출산시 장소-우편번호 
        Sql = Sql & " born_jangso VARCHAR(10) DEFAULT '', "            '출산시 장소-주소 
        Sql = Sql & " born_kitajangso VARCHAR(50) DEFAULT '', "            '출산시 장소-기타장소 
        Sql = Sql & " born_jangsomyung VARCHAR(20) DEFAULT '', "            '출산시 장소-병원명 
        ' Date and time of birth are kept in separate text columns of 8 and 4 characters. MySQL
        ' applies no date validation to them, so any format checking happens wherever the values
        ' are written.
        Sql = Sql & " born_ymd VARCHAR(8) DEFAULT '', "            '아기-출생일시-일자 
        Sql = Sql & " born_hm VARCHAR(4) DEFAULT '', "            '아기-출생일시-시간 
        Sql = Sql & " born_gender VARCHAR(2) DEFAULT '', "            '아기-성별 
        Sql = Sql & " born_babyname VARCHAR(10) DEFAULT '', "            '아기-이름 
        Sql = Sql & " born_gigan VARCHAR(2) DEFAULT '', "            '아기-재태기간 
        Sql = Sql & " born_health VARCHAR(40) DEFAULT '', "            '아기-건강문제 
        Sql = Sql & " born_weight VARCHAR(6) DEFAULT '', "            '아기-체중 
        Sql = Sql & " born_height VARCHAR(6) DEFAULT '', "            '아기-신장 
        Sql = Sql & " born_embryonumber VARCHAR(2) DEFAULT '', "            '동시출산 태아수 
        Sql = Sql & " born_sunwi VARCHAR(2) DEFAULT '', "            '선위-두정,둔위,쌍둥이,기타 
        ' Unlike its neighbours, born_bornnumber has no DEFAULT clause, so a row inserted without
        ' it stores NULL instead of ''.
        Sql = Sql & " born_bornnumber VARCHAR(2), "                         '아기수 
        Sql = Sql & " born_bornmale VARCHAR(2) DEFAULT '', "            '    아기수-출생아수-전체-남 
        Sql = Sql & " born_bornfemale VARCHAR(2) DEFAULT '', "            '    아기수-출생아수-전체-여 
        Sql = Sql & " born_stillbirth VARCHAR(2) DEFAULT '', "            '사산아수
        Sql = Sql & " born_deadmale VARCHAR(2) DEFAULT '', "            '    사산아수-전체-남 
        Sql = Sql & " born_deadfemale VARCHAR(2) DEFAULT '', "            '    사산아수-전체-여 
        Sql = Sql & " born_bulsang VARCHAR(2) DEFAULT '', "            '사망아수
        Sql = Sql & " born_totalbaby VARCHAR(2) DEFAULT '', "            '아기총수-당일 
        Sql = Sql & " born_survivor VARCHAR(2) DEFAULT '', "            '생존아 수-계 
        Sql = Sql & " born_death VARCHAR(2) DEFAULT '', "            '사망아 수-계
        Sql = Sql & " born_sasan VARCHAR(2) DEFAULT '', "            '사산아수
        Sql = Sql & " born_balhang VARCHAR(8) DEFAULT '', "            '발행일자 
        Sql = Sql & " born_meonheo VARCHAR(10) DEFAULT '', "            '의사면허번호 
        Sql = Sql & " born_doctorname VARCHAR(10) DEFAULT '', "            '의사명 
        Sql = Sql & " born_yuhyung VARCHAR(2) DEFAULT '', "            '증명서종류 
        Sql = Sql & " born_user VARCHAR(10) DEFAULT '', "            '발행자 
        ' Per its comment (암호화구분), this is the encryption-type flag. New rows get 'Y' unless the
        ' insert sets another value, which is the same value the upgrade path fills into old rows.
        Sql = Sql & " born_enctype VARCHAR(1) DEFAULT 'Y', "                '암호화구분
        Sql = Sql & " PRIMARY KEY(born_num), "
        ' The primary key is born_num alone, and the secondary index adds born_chartnum after it
        ' for lookups by number and chart together.
        Sql = Sql & " INDEX name(born_num,born_chartnum)) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(Sql)
        End If

        Call DB_EXECUTE(myCon, Sql, DbName)
    End Sub

    ''' <summary>
    ''' Creates the death certificate table. An existing table is changed only by the single
    ''' jnsamang_enctype and jnsamang_jumin ALTER, and only while jnsamang_enctype is missing.
    ''' </summary>
    Private Sub SamangCreate(myCon As MySqlConnection,
        DbName As String, tbName As String)
        Dim Sql As String = ""

        '테이블 존재여부 확인
        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length > 0 Then
            ' As in the other Subs, the presence of jnsamang_enctype is the sole marker that this
            ' upgrade is done.
            If FieldExist(DbName, tbName, "jnsamang_enctype") = False Then
                Sql = " ALTER TABLE " & tbName & " "
                Sql = Sql & " ADD jnsamang_enctype VARCHAR(1) DEFAULT 'Y', "
                Sql = Sql & " MODIFY jnsamang_jumin VARCHAR(48) NOT NULL "

                Call DB_EXECUTE(myCon, Sql, DbName)
            End If
            Exit Sub
        End If

        Sql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        Sql = Sql & " jnsamang_num VARCHAR(10) NOT NULL, "            '일련번호 
        Sql = Sql & " jnsamang_chartnum VARCHAR(8) DEFAULT '', "           '차트번호
        Sql = Sql & " jnsamang_saupkiho VARCHAR(2) DEFAULT '', "           '사업장-기호 
        Sql = Sql & " jnsamang_name VARCHAR(50) DEFAULT '', "           '성명 
        Sql = Sql & " jnsamang_jumin VARCHAR(48) DEFAULT '', "           '주민등록번호 
        Sql = Sql & " jnsamang_realborn VARCHAR(8) DEFAULT '', "           '실제출생일 
        Sql = Sql & " jnsamang_post VARCHAR(6) DEFAULT '', "           '우편번호 
        Sql = Sql & " jnsamang_subunji VARCHAR(80) DEFAULT '', "           '주소 
        Sql = Sql & " jnsamang_jikup VARCHAR(20) DEFAULT '', "           '직업 
        Sql = Sql & " jnsamang_tel VARCHAR(20) DEFAULT '', "           '전화번호 
        Sql = Sql & " jnsamang_bonjukpost VARCHAR(6) DEFAULT '', "           '본적지-우편번호 
        Sql = Sql & " jnsamang_bonjukjuso VARCHAR(80) DEFAULT '', "           '본적지-주소 
        Sql = Sql & " jnsamang_balymd VARCHAR(8) DEFAULT '', "           '사망진단서 작성
        Sql = Sql & " jnsamang_balhm VARCHAR(4) DEFAULT '', "           '사망진단서 작성
        ' Each event date and its time are split into VARCHAR(8) and VARCHAR(4) pairs, like
        ' balymd/balhm and sagoymd/sagohm. The text type means MySQL stores whatever string is
        ' given, including an empty string.
        Sql = Sql & " jnsamang_samangymd VARCHAR(8) DEFAULT '', "           '사망발생일시 
        Sql = Sql & " jnsamang_samanghm VARCHAR(4) DEFAULT '', "           '사망발생일시 
        Sql = Sql & " jnsamang_jangsopost VARCHAR(6) DEFAULT '', "           '사망장소-우편번호 
        Sql = Sql & " jnsamang_jangsobunji VARCHAR(80) DEFAULT '', "           '사망장소-주소 
        Sql = Sql & " jnsamang_jangsomyung VARCHAR(20) DEFAULT '', "           '사망장소-명칭 
        Sql = Sql & " jnsamang_kitajangso VARCHAR(20) DEFAULT '', "           '사망장소-기타
        Sql = Sql & " jnsamang_samanggubun VARCHAR(1) DEFAULT '', "           '사망의 종류 
        Sql = Sql & " jnsamang_weingubun VARCHAR(1) DEFAULT '', "           '사망원인-구분
        Sql = Sql & " jnsamang_jikupsain VARCHAR(50) DEFAULT '', "           '사망원인-직접사인
        Sql = Sql & " jnsamang_junggansain VARCHAR(50) DEFAULT '', "           '사망원인-중간선행
        Sql = Sql & " jnsamang_sunhangsain VARCHAR(50) DEFAULT '', "           '사망원인-선행사인
        Sql = Sql & " jnsamang_gigan VARCHAR(4) DEFAULT '', "           '사망원인-발병과기간
        Sql = Sql & " jnsamang_sinchesahang VARCHAR(50) DEFAULT '', "           '신체의주요소견
        Sql = Sql & " jnsamang_susulso VARCHAR(100) DEFAULT '', "           '수술에따른합병증
        Sql = Sql & " jnsamang_susulymd VARCHAR(8) DEFAULT '', "           '수술일
        Sql = Sql & " jnsamang_heabuso VARCHAR(100) DEFAULT '', "           '해부소견
        Sql = Sql & " jnsamang_sagoymd VARCHAR(8) DEFAULT '', "           '사고
        Sql = Sql & " jnsamang_sagohm VARCHAR(4) DEFAULT '', "           '사고
        Sql = Sql & " jnsamang_sagogubun VARCHAR(1) DEFAULT '', "           '사고
        Sql = Sql & " jnsamang_jasal VARCHAR(50) DEFAULT '', "           '사고
        Sql = Sql & " jnsamang_kitasago VARCHAR(50) DEFAULT '', "           '사고
        Sql = Sql & " jnsamang_sagojangsopost VARCHAR(6) DEFAULT '', "           '사고
        Sql = Sql & " jnsamang_sagojangsobunji VARCHAR(80) DEFAULT '', "           '사고
        ' jnsamang_sagojangsomyung holds one character here, while the neighbouring place columns
        ' allow 50 or 80. A value longer than the declared width is truncated or rejected,
        ' depending on the server's SQL mode.
        Sql = Sql & " jnsamang_sagojangsomyung VARCHAR(1) DEFAULT '', "           '사고
        Sql = Sql & " jnsamang_kitasagojangso VARCHAR(50) DEFAULT '', "           '사고
        Sql = Sql & " jnsamang_sagosanghang VARCHAR(1) DEFAULT '', "           '사고
        Sql = Sql & " jnsamang_balhang VARCHAR(8) DEFAULT '', "           '발행일자 
        Sql = Sql & " jnsamang_jinchal VARCHAR(2) DEFAULT '', "           '진찰조건 
        Sql = Sql & " jnsamang_meonheo VARCHAR(10) DEFAULT '', "           '의사면허번호 
        Sql = Sql & " jnsamang_doctorname VARCHAR(10) DEFAULT '', "           '의사명 
        Sql = Sql & " jnsamang_yuhyung VARCHAR(2) DEFAULT '', "           '증명서종류 
        Sql = Sql & " jnsamang_username VARCHAR(20) DEFAULT '', "           '발행자 
        Sql = Sql & " jnsamang_enctype VARCHAR(1) DEFAULT 'Y', "               '암호화구분
        Sql = Sql & " PRIMARY KEY ( jnsamang_num ), "
        ' This secondary index has three columns, adding jnsamang_saupkiho after number and chart.
        ' The primary key is still jnsamang_num alone, so duplicates are judged by the number
        ' only.
        Sql = Sql & " INDEX name ( jnsamang_num, jnsamang_chartnum, jnsamang_saupkiho )) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(Sql)
        End If

        Call DB_EXECUTE(myCon, Sql, DbName)
    End Sub
    ''' <summary>
    ''' Creates the jnbyongsa table, or upgrades an existing one with the same enctype-and-ID ALTER
    ''' pattern used by the other Subs.
    ''' </summary>
    Private Sub ByongsaCreate(myCon As MySqlConnection,
        DbName As String, tbName As String)
        Dim Sql As String = ""

        '테이블 존재여부 확인
        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length > 0 Then
            ' The check runs only when the listing already holds the table. After the ALTER, or
            ' when the column is already present, the Sub exits without reaching the CREATE.
            If FieldExist(DbName, tbName, "jnbyongsa_enctype") = False Then
                Sql = " ALTER TABLE " & tbName & " "
                Sql = Sql & " ADD jnbyongsa_enctype VARCHAR(1) DEFAULT 'Y', "
                Sql = Sql & " MODIFY jnbyongsa_sujumin VARCHAR(48) NOT NULL "

                Call DB_EXECUTE(myCon, Sql, DbName)
            End If
            Exit Sub
        End If

        Sql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        Sql = Sql & " jnbyongsa_num VARCHAR(10) NOT NULL, "            '일련번호 
        Sql = Sql & " jnbyongsa_chartnum VARCHAR(8) DEFAULT '', "            '차트번호 
        Sql = Sql & " jnbyongsa_ymd VARCHAR(8) DEFAULT '', "            '발행일자 
        Sql = Sql & " jnbyongsa_saupkiho VARCHAR(2) DEFAULT '', "            '사업장-기호 
        Sql = Sql & " jnbyongsa_suname VARCHAR(50) DEFAULT '', "            '환자-성명 
        Sql = Sql & " jnbyongsa_sujumin VARCHAR(48) DEFAULT '', "            '환자-주민등록번호 
        Sql = Sql & " jnbyongsa_sutel VARCHAR(15) DEFAULT '', "            '환자-전화번호 
        Sql = Sql & " jnbyongsa_supost VARCHAR(6) DEFAULT '', "            '환자-주소-우편번호 
        Sql = Sql & " jnbyongsa_subunji VARCHAR(100) DEFAULT '', "            '환자-주소-주소 
        Sql = Sql & " jnbyongsa_sujikup VARCHAR(20) DEFAULT '', "            '환자-직업 
        Sql = Sql & " jnbyongsa_byongname VARCHAR(50) DEFAULT '', "            '상병(질병)명 
        Sql = Sql & " jnbyongsa_balymd VARCHAR(8) DEFAULT '', "            '발병일 
        Sql = Sql & " jnbyongsa_jangso VARCHAR(50) DEFAULT '', "            '발생장소 
        Sql = Sql & " jnbyongsa_chojin VARCHAR(8) DEFAULT '', "            '최초내원일 
        Sql = Sql & " jnbyongsa_cause VARCHAR(240) DEFAULT '', "            '발병경위 
        ' Free-text narrative fields such as views, exercise, affterviews and affterchiryo are
        ' TEXT with no default, while the shorter fields have fixed VARCHAR limits, such as 240
        ' for cause and chiryo.
        Sql = Sql & " jnbyongsa_views TEXT, "                            '치료과정
        Sql = Sql & " jnbyongsa_chiryo VARCHAR(240) DEFAULT '', "            '치료경과 
        Sql = Sql & " jnbyongsa_exercise TEXT, "                            '의학적 소견
        Sql = Sql & " jnbyongsa_gigan VARCHAR(1) DEFAULT '', "            '추가치료기간
        Sql = Sql & " jnbyongsa_kita VARCHAR(50) DEFAULT '', "            '기타의견
        Sql = Sql & " jnbyongsa_affterviews TEXT, "                            '치료후 소견
        Sql = Sql & " jnbyongsa_affterchiryo TEXT, "                            '진단내용
        Sql = Sql & " jnbyongsa_checklist VARCHAR(50) DEFAULT '', "            '진단내용-중요의료행위-체크리스트
        Sql = Sql & " jnbyongsa_balhang VARCHAR(8) DEFAULT '', "            '발행일자 
        Sql = Sql & " jnbyongsa_meonheo VARCHAR(10) DEFAULT '', "            '의사면허번호 
        Sql = Sql & " jnbyongsa_doctorname VARCHAR(10) DEFAULT '', "            '의사명 
        Sql = Sql & " jnbyongsa_yuhyung VARCHAR(2) DEFAULT '', "            '증명서종류 
        Sql = Sql & " jnbyongsa_username VARCHAR(20) DEFAULT '', "            '발행자 
        Sql = Sql & " jnbyongsa_enctype VARCHAR(1) DEFAULT 'Y', "                '암호화구분
        Sql = Sql & " PRIMARY KEY ( jnbyongsa_num ), "
        Sql = Sql & " INDEX name ( jnbyongsa_num, jnbyongsa_chartnum )) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(Sql)
        End If

        Call DB_EXECUTE(myCon, Sql, DbName)
    End Sub
    ''' <summary>
    ''' This is the only Sub with a multi-step upgrade. An existing table can receive up to three
    ''' ALTER statements, run in this order, each guarded by its own check and each executed
    ''' separately.
    ''' </summary>
    Private Sub JnWhakinCreate(myCon As MySqlConnection,
       DbName As String, tbName As String)
        Dim Sql As String = ""

        '테이블 존재여부 확인
        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length > 0 Then
            ' Step one adds jnwhakin_gubun1 as VARCHAR(4) with default '0', which fills '0' into
            ' every existing row. Those rows therefore have a non-null value before step two makes
            ' the column part of the primary key.
            If FieldExist(DbName, tbName, "jnwhakin_gubun1") = False Then
                Sql = " ALTER TABLE " & DbName & "." & tbName & " "
                Sql = Sql & " ADD jnwhakin_gubun1 VARCHAR(4) DEFAULT '0' "

                Call DB_EXECUTE(myCon, Sql, DbName)
            End If
            ' Step two must follow step one because it assumes jnwhakin_gubun1 exists. Whenever
            ' FieldTypeExist does not report VARCHAR(2), the column is narrowed and the key
            ' rebuilt. For example, a table created below with VARCHAR(4) fails this check on a
            ' later call and is converted.
            If FieldTypeExist(DbName, tbName, "jnwhakin_gubun1", "VARCHAR(2)") = False Then
                Sql = " ALTER TABLE " & tbName & " "
                ' DROP PRIMARY KEY, MODIFY and ADD PRIMARY KEY sit in one statement, so the table
                ' is never left without a key between separate statements. NOT NULL is required
                ' because primary key columns cannot hold NULL.
                Sql = Sql & " DROP PRIMARY KEY, "
                Sql = Sql & " MODIFY jnwhakin_gubun1 VARCHAR(2) NOT NULL DEFAULT '0', "
                ' With the key on (jnwhakin_gubun1, jnwhakin_num), one serial number may appear
                ' once under each gubun1 value, for example '0' and '1'. If two existing rows
                ' share the same pair, or narrowing to two characters makes two pairs equal,
                ' adding the key fails.
                Sql = Sql & " ADD PRIMARY KEY ( jnwhakin_gubun1, jnwhakin_num ) "

                Call DB_EXECUTE(myCon, Sql, DbName)
            End If
            ' Step three is the same enctype upgrade as in the other Subs. It is tested
            ' independently, so it still runs when steps one and two are skipped.
            If FieldExist(DbName, tbName, "jnwhakin_enctype") = False Then
                Sql = " ALTER TABLE " & tbName & " "
                Sql = Sql & " ADD jnwhakin_enctype VARCHAR(1) DEFAULT 'Y', "
                Sql = Sql & " MODIFY jnwhakin_sujumin VARCHAR(48) NOT NULL "

                Call DB_EXECUTE(myCon, Sql, DbName)
            End If
            Exit Sub
        End If
        ' A new table is created only when the listing lacks it. In that case none of the three
        ' upgrade steps above run in this call.
        Sql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        Sql = Sql & " jnwhakin_num VARCHAR(10) NOT NULL, "           '일련번호
        Sql = Sql & " jnwhakin_chartnum VARCHAR(8) DEFAULT '', "           '차트번호 
        Sql = Sql & " jnwhakin_ymd VARCHAR(8) DEFAULT '', "           '발행일자 
        Sql = Sql & " jnwhakin_saupkiho VARCHAR(2) DEFAULT '', "           '사업장-기호
        Sql = Sql & " jnwhakin_suname VARCHAR(50) DEFAULT '', "           '환자-성명 
        Sql = Sql & " jnwhakin_sujumin VARCHAR(48) DEFAULT '', "           '환자-주민등록번호 
        Sql = Sql & " jnwhakin_sutel VARCHAR(15) DEFAULT '', "           '환자-전화번호 
        Sql = Sql & " jnwhakin_supost VARCHAR(6) DEFAULT '', "           '환자-주소-우편번호 
        Sql = Sql & " jnwhakin_subunji VARCHAR(100) DEFAULT '', "           '환자-주소-주소 
        Sql = Sql & " jnwhakin_check VARCHAR(1) DEFAULT '', "           '진단서-체크사항
        Sql = Sql & " jnwhakin_byongname TEXT, "           '진단서-진단명-질병분류번호/질병명 
        Sql = Sql & " jnwhakin_chiryo TEXT, "           '진단서-치료내용 및 의견 및 향후치료에 대한 소견
        Sql = Sql & " jnwhakin_fromib VARCHAR(8) DEFAULT '', "           '입원일-시작일자 
        Sql = Sql & " jnwhakin_toib VARCHAR(8) DEFAULT '', "           '입원일-종료일자 
        Sql = Sql & " jnwhakin_fromtong VARCHAR(8) DEFAULT '', "           '통원(외)일-시작일자 
        Sql = Sql & " jnwhakin_totong VARCHAR(8) DEFAULT '', "           '통원(외)일-종료일자 
        Sql = Sql & " jnwhakin_bigo VARCHAR(240) DEFAULT '', "           '기타내용-비고
        Sql = Sql & " jnwhakin_gubun VARCHAR(1) DEFAULT '', "
        Sql = Sql & " jnwhakin_balhang VARCHAR(8) DEFAULT '', "           '발행일자 
        Sql = Sql & " jnwhakin_meonheo VARCHAR(10) DEFAULT '', "           '의사면허번호 
        Sql = Sql & " jnwhakin_doctorname VARCHAR(10) DEFAULT '', "           '의사명 
        Sql = Sql & " jnwhakin_username VARCHAR(20) DEFAULT '', "           '발행자 
        Sql = Sql & " jnwhakin_yuhyung VARCHAR(2) DEFAULT '', "           '증명서종류 
        Sql = Sql & " jnwhakin_skcode1 VARCHAR(10) DEFAULT '', "           '찾는키워드세팅 
        Sql = Sql & " jnwhakin_skcode2 VARCHAR(10) DEFAULT '', "           '찾는키워드세팅 
        Sql = Sql & " jnwhakin_skcode3 VARCHAR(10) DEFAULT '', "           '찾는키워드세팅 
        Sql = Sql & " jnwhakin_skcode4 VARCHAR(10) DEFAULT '', "           '찾는키워드세팅 
        Sql = Sql & " jnwhakin_skcode5 VARCHAR(10) DEFAULT '', "           '찾는키워드세팅 
        Sql = Sql & " jnwhakin_skcode6 VARCHAR(10) DEFAULT '', "           '찾는키워드세팅 
        Sql = Sql & " jnwhakin_skcode7 VARCHAR(10) DEFAULT '', "           '찾는키워드세팅 
        Sql = Sql & " jnwhakin_skcode8 VARCHAR(10) DEFAULT '', "           '찾는키워드세팅 
        Sql = Sql & " jnwhakin_skcode9 VARCHAR(10) DEFAULT '', "           '찾는키워드세팅 
        Sql = Sql & " jnwhakin_skcode10 VARCHAR(10) DEFAULT '', "           '찾는키워드세팅 
        ' New tables get gubun1 as VARCHAR(4), which does not pass the VARCHAR(2) type check
        ' above. The first later call that finds the table listed therefore narrows the column and
        ' rebuilds the key.
        Sql = Sql & " jnwhakin_gubun1 VARCHAR(4) DEFAULT '0', "            '소견서구분
        Sql = Sql & " jnwhakin_enctype VARCHAR(1) DEFAULT 'Y', "           '암호화구분
        ' gubun1 leads the primary key here, matching the column order that step two uses when it
        ' rebuilds the key on an existing table.
        Sql = Sql & " PRIMARY KEY ( jnwhakin_gubun1, jnwhakin_num ), "
        Sql = Sql & " INDEX name ( jnwhakin_num, jnwhakin_chartnum )) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(Sql)
        End If

        Call DB_EXECUTE(myCon, Sql, DbName)
    End Sub

    ''' <summary>
    ''' Creates the jang table, whose columns hold the 장해 (impairment) fields described by their
    ''' comments. An existing table only receives the jang_enctype upgrade.
    ''' </summary>
    Private Sub JangCreate(myCon As MySqlConnection,
     DbName As String, tbName As String)
        Dim Sql As String = ""

        '테이블 존재여부 확인
        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length > 0 Then
            ' The same single-column guard applies: jang_jumin is redefined as VARCHAR(48) NOT
            ' NULL only while jang_enctype is missing.
            If FieldExist(DbName, tbName, "jang_enctype") = False Then
                Sql = " ALTER TABLE " & tbName & " "
                Sql = Sql & " ADD jang_enctype VARCHAR(1) DEFAULT 'Y', "
                Sql = Sql & " MODIFY jang_jumin VARCHAR(48) NOT NULL "

                Call DB_EXECUTE(myCon, Sql, DbName)
            End If
            Exit Sub
        End If

        Sql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        Sql = Sql & " jang_num VARCHAR(10) NOT NULL, "            '일련번호 
        Sql = Sql & " jang_chart VARCHAR(8) DEFAULT '', "            '차트번호 
        Sql = Sql & " jang_yuhyung VARCHAR(2) DEFAULT '', "            '증명서종류 
        Sql = Sql & " jang_suname VARCHAR(50) DEFAULT '', "            '환자-성명 
        Sql = Sql & " jang_jumin VARCHAR(48) DEFAULT '', "            '환자-주민등록번호 
        Sql = Sql & " jang_tel VARCHAR(15) DEFAULT '', "            '환자-전화번호 
        Sql = Sql & " jang_post VARCHAR(6) DEFAULT '', "            '환자-주소-우편번호 
        Sql = Sql & " jang_juso VARCHAR(100) DEFAULT '', "            '환자-주소-주소 
        Sql = Sql & " jang_suymd VARCHAR(8) DEFAULT '', "            '수진일 
        Sql = Sql & " jang_choymd VARCHAR(8) DEFAULT '', "            '초진일자-최초진료일
        Sql = Sql & " jang_jangymd VARCHAR(8) DEFAULT '', "            '장해발생일자
        Sql = Sql & " jang_neyong1 TEXT, "            '장해내용-장해발생일시 및 당시상황-원인사고 
        Sql = Sql & " jang_neyong2 TEXT, "            '장해내용-장해발생일시 및 당시상황-치료과정
        Sql = Sql & " jang_neyong3 TEXT, "            '장해내용-장해발생일시 및 당시상황-장해내용
        ' The left/right diagnosis, findings, state and total-rate columns each allow five
        ' characters. Longer values are truncated or rejected, depending on the server's SQL mode.
        Sql = Sql & " jang_jleft VARCHAR(5) DEFAULT '', "            '진단내용-장해부위및내용-좌측-진단명
        Sql = Sql & " jang_jright VARCHAR(5) DEFAULT '', "            '진단내용-장해부위및내용-우측-진단명
        Sql = Sql & " jang_gleft VARCHAR(5) DEFAULT '', "            '진단내용-장해부위및내용-좌측-검사소견
        Sql = Sql & " jang_gright VARCHAR(5) DEFAULT '', "            '진단내용-장해부위및내용-우측-검사소견
        Sql = Sql & " jang_left VARCHAR(5) DEFAULT '', "            '진단내용-장해부위및내용-좌측-상태
        Sql = Sql & " jang_right VARCHAR(5) DEFAULT '', "            '진단내용-장해부위및내용-우측-상태
        Sql = Sql & " jang_eleft VARCHAR(5) DEFAULT '', "            '진단내용-장해부위및내용-좌측-총장해율
        Sql = Sql & " jang_eright VARCHAR(5) DEFAULT '', "            '진단내용-장해부위및내용-우측-총장해율
        Sql = Sql & " jang_asa VARCHAR(10) DEFAULT '', "            '증상고정시기-영구장해진단일자
        Sql = Sql & " jang_iso VARCHAR(10) DEFAULT '', "            '장해율산출-기준표
        Sql = Sql & " jang_effect VARCHAR(255) DEFAULT '', "            '장해율산출-수정방법
        ' The free-text sections neyong1 to neyong5 are TEXT with no default, so they store NULL
        ' when an insert leaves them out.
        Sql = Sql & " jang_neyong4 TEXT, "            '장해율산출-수정산출
        Sql = Sql & " jang_sum VARCHAR(255) DEFAULT '', "            '장해율산출-종합
        Sql = Sql & " jang_neyong5 TEXT, "            '장해율산출-종합
        Sql = Sql & " jang_jinchal VARCHAR(2) DEFAULT '', "            '진찰조건 
        Sql = Sql & " jang_balhang VARCHAR(8) DEFAULT '', "            '발행일자 
        Sql = Sql & " jang_meonheo VARCHAR(10) DEFAULT '', "            '의사면허번호 
        Sql = Sql & " jang_doctorname VARCHAR(10) DEFAULT '', "            '의사명 
        Sql = Sql & " jang_username VARCHAR(20) DEFAULT '', "            '발행자 
        Sql = Sql & " jang_etc1 VARCHAR(255) DEFAULT '', "            '기타1 
        Sql = Sql & " jang_etc2 VARCHAR(255) DEFAULT '', "            '기타2 
        Sql = Sql & " jang_etc3 VARCHAR(255) DEFAULT '', "            '기타3 
        Sql = Sql & " jang_enctype VARCHAR(1) DEFAULT 'Y', "          '암호화구분
        Sql = Sql & " PRIMARY KEY ( jang_num ), "
        ' Writing NAME in capitals still gives an index named name, because MySQL index names are
        ' case-insensitive and are scoped to this table.
        Sql = Sql & " INDEX NAME ( jang_num, jang_chart )) "

        ' As in every CREATE path in this class, the statement goes to the engine service only
        ' when DBEtc is "4", before being executed.
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(Sql)
        End If

        Call DB_EXECUTE(myCon, Sql, DbName)
    End Sub
End Class
