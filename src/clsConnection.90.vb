' Creates the MySQL tables for the rx_, cr_, fi_, fl_ and fd_ column families, one private method
' per table. Each method exits early unless `_dataTable` is loaded and has no row for the
' requested database/table pair, so `_dataTable` must be filled before any of them is called.
' Otherwise the method builds a CREATE TABLE IF NOT EXISTS statement, passes it to
' `_dbEngineService.AppendEngineQuery` and then runs it through `DB_EXECUTE` on the given
' connection. Four methods place text from a `Logs` helper (built from the column prefix and an
' "examlog" flag) around their fixed columns, and the fd_ method does not. The fl_ method also
' rebuilds the indexes of an existing table.
Imports ConvenientLib
Imports pelnodexVarSetup.DefineType
Imports Microsoft.VisualBasic.FileIO
Imports MySql.Data.MySqlClient
Imports System.IO.Compression
Imports System.Security.Cryptography
Imports System.Web
Imports System.Data.SqlClient

Partial Public Class clsConnection


    ''' <summary>
    ''' Builds the rx_ table, one row of lifestyle prescription checkboxes per rx_eiauto value. Each
    ''' block (sk, ac, ex, nu, ow) has a _status column defaulting to '0', single-character flag
    ''' columns defaulting to '', and VARCHAR(200) "kita" columns for free text.
    ''' </summary>
    Private Sub ExamRxLifeStyleTableCreate(myCon As MySqlConnection, dbName As String, tbName As String)
        Dim Sql As String = ""
        ' With no metadata table loaded, nothing is created and no error is raised.
        If _dataTable Is Nothing Then Exit Sub
        With _dataTable
            ' The filter matches the 데이터베이스 and 테이블명 columns of `_dataTable`. Any matching row
            ' means the table is already registered, so the CREATE is skipped entirely.
            If .Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", dbName, tbName)).Length > 0 Then Exit Sub
        End With


        ' True only when dbName equals "examlog" ignoring case. For example, "ExamLog" gives True
        ' and "exam" gives False. A null dbName makes the `?.` chain yield Nothing, and VB
        ' compares Nothing as an empty string, so the result is False.
        Dim isExam As Boolean = If((dbName?.ToLower = "examlog"), True, False)
        Dim logInfo As New Logs("rx", isExam)

        ' The text from GetPrimary sits directly between the comma ending rx_update and the key
        ' clause. It must therefore be empty or end in a comma for the statement to parse. In
        ' examlog the key on rx_eiauto is a plain index, so several rows may share one rx_eiauto.
        ' Elsewhere it is a unique key, which allows one row per rx_eiauto.
        Sql = $" 
CREATE TABLE IF NOT EXISTS {tbName} ( 
{logInfo.GetField}
rx_eiauto BIGINT(20) NOT NULL, 
rx_sk_status VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '흡연 처방전 체크유무',
rx_sk_1 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '흡연',
rx_sk_2 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '니코틴의존도',
rx_sk_3 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '금연 계획 단계',
rx_sk_4_1 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '상담 및 교육',
rx_sk_4_2 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '약물처방',
rx_sk_4_2_1 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '니코틴대체요법',
rx_sk_4_2_2 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '부프로피온',
rx_sk_4_2_3 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '바레니클',
rx_sk_4_3 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '공단금연치료프로그램',
rx_sk_4_4 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '금연지원서종',
rx_sk_4_5 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '기타',
rx_sk_4_5kita VARCHAR(200) NOT NULL DEFAULT '' COMMENT '기타 TEXT',
rx_sk_5_1 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '충분한 물',
rx_sk_5_2 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '간식',
rx_sk_5_3 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '목욕, 샤워',
rx_sk_5_4 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '명상요법',
rx_sk_5_5 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '산책, 금연동기',
rx_sk_5_6 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '기타',
rx_sk_5_6kita VARCHAR(200) NOT NULL DEFAULT '' COMMENT '기타 TEXT',
rx_sk_6kita VARCHAR(200) NOT NULL DEFAULT '' COMMENT '기타 TEXT',
rx_ac_status VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '음주 처방전 체크유무',
rx_ac_score VARCHAR(3) NOT NULL DEFAULT '' COMMENT '음주생활습관 평가 점수',
rx_ac_0_1 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '우울증/불안증',
rx_ac_0_2 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '위장관',
rx_ac_0_3 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '고혈압',
rx_ac_0_4 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '심장질환',
rx_ac_0_5 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '당뇨병',
rx_ac_0_6 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '뇌졸증',
rx_ac_0_7 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '이상지질혈증',
rx_ac_0_8 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '기타',
rx_ac_0_8kita VARCHAR(200) DEFAULT '' COMMENT '기타 TEXT',
rx_ac_1 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '음주상태',
rx_ac_2_1 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '현재음주습관유지',
rx_ac_2_2_1 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '음주습관 바꾸기',
rx_ac_2_2_2 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '합병증 회복까지 금주',
rx_ac_2_2_3 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '완전히 금주',
rx_ac_2_3_1 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '진료와 금주보조제 처방필요',
rx_ac_2_3_2 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '합병증에 대한 진료 필요',
rx_ac_3kita VARCHAR(200) NOT NULL DEFAULT '' COMMENT '기타 TEXT',
rx_ex_status VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '운동 처방전 체크유무',
rx_ex_1 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '운동수준',
rx_ex_2_1_1 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '빠르게걷기',
rx_ex_2_1_2 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '걷기',
rx_ex_2_1_3 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '등반',
rx_ex_2_1_4 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '수영',
rx_ex_2_1_5 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '수중운동',
rx_ex_2_1_6 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '자전거타기',
rx_ex_2_1_7 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '에어로빅',
rx_ex_2_1_8 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '댄스',
rx_ex_2_1_9 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '요가',
rx_ex_2_1_10 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '근력운동',
rx_ex_2_1_11 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '기타',
rx_ex_2_11kita VARCHAR(200) NOT NULL DEFAULT '' COMMENT '기타 TEXT',
rx_ex_2_2 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '운동시간',
rx_ex_2_2kita VARCHAR(40) NOT NULL DEFAULT '' COMMENT '기타 TEXT',
rx_ex_2_3 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '운동횟수',
rx_ex_3_1 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '비만/과체중',
rx_ex_3_2 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '스트레스',
rx_ex_3_3 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '고혈압',
rx_ex_3_4 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '당뇨병',
rx_ex_3_5 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '심장질환',
rx_ex_3_6 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '뇌졸중',
rx_ex_3_7 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '이상지질혈증',
rx_ex_3_8 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '골다공증',
rx_ex_3_9 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '관절통/요통',
rx_ex_3_10 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '낙상',
rx_ex_3_11 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '우울증',
rx_ex_3_12 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '기타',
rx_ex_3_12Kita VARCHAR(200) NOT NULL DEFAULT '' COMMENT '기타',
rx_ex_4kita VARCHAR(200) NOT NULL DEFAULT '' COMMENT '기타 TEXT',
rx_nu_status VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '영양 처방전 체크유무',
rx_nu_1 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '식습관생활',
rx_nu_2_1 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '매일한컵',
rx_nu_2_2 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '매일3회',
rx_nu_2_3 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '매끼한접',
rx_nu_2_4 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '튀김이나..',
rx_nu_2_5 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '육유를드..',
rx_nu_2_6 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '아이스크림..',
rx_nu_2_7 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '국, 찌개',
rx_nu_2_8 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '아침을거..',
rx_nu_2_9 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '편식하지..',
rx_nu_2_10 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '가급적이..',
rx_nu_3_1 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '고혈압',
rx_nu_3_2 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '당뇨병',
rx_nu_3_3 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '심장질환',
rx_nu_3_4 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '이상지질혈증',
rx_nu_3_5 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '뇌졸중',
rx_nu_3_6 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '말초혈관',
rx_nu_3_7 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '골다공증',
rx_nu_3_8 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '비만/과체중',
rx_nu_3_9 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '통풍',
rx_nu_3_10 VARCHAR(200) NOT NULL DEFAULT '' COMMENT '기타',
rx_nu_3_10kita VARCHAR(200) NOT NULL DEFAULT '' COMMENT '기타 TEXT',
rx_nu_4kita VARCHAR(200) NOT NULL DEFAULT '' COMMENT '기타 TEXT',
rx_ow_status VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '비만 처방전 체크유무',
rx_ow_1 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '체중',
rx_ow_2 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '복부비만',
rx_ow_3 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '질병발생위험',
rx_ow_4_status VARCHAR(1) NOT NULL DEFAULT '' COMMENT '목표체중 해당없음',
rx_ow_4p_low VARCHAR(3) NOT NULL DEFAULT '' COMMENT '%까지 낮춤',
rx_ow_4kg_goal VARCHAR(3) NOT NULL DEFAULT '' COMMENT '목표체중',
rx_ow_4_month VARCHAR(2) NOT NULL DEFAULT '' COMMENT '체중달성기간',
rx_ow_4kg_loss VARCHAR(3) NOT NULL DEFAULT '' COMMENT '감량체중',
rx_ow_5_1 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '식사량',
rx_ow_5_2 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '간식등',
rx_ow_5_3 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '외식등',
rx_ow_5_4 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '흡연',
rx_ow_5_5 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '음주',
rx_ow_5_6 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '운동',
rx_ow_5_7 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '영양',
rx_ow_5_8 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '약물치료필요',
rx_ow_5_9 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '기타',
rx_ow_5_9kita VARCHAR(1) NOT NULL DEFAULT '' COMMENT '기타 TEXT',
rx_ow_6_1 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '협심증/심혈관질환',
rx_ow_6_2 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '공복혈당',
rx_ow_6_3 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '뇌졸중',
rx_ow_6_4 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '고혈압',
rx_ow_6_5 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '이상지질혈',
rx_ow_6_6 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '말초혈관질환',
rx_ow_6_7 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '수면무호흡증',
rx_ow_6_8 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '골관절염',
rx_ow_6_9 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '요실금',
rx_ow_6_10 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '담당질환',
rx_ow_6_11 VARCHAR(200) NOT NULL DEFAULT '' COMMENT '기타',
rx_ow_6_11kita VARCHAR(200) NOT NULL DEFAULT '' COMMENT '기타 TEXT',
rx_ow_7kita VARCHAR(1) NOT NULL DEFAULT '' COMMENT '기타 TEXT',
rx_inuser VARCHAR(20) DEFAULT '' COMMENT '등록자',
rx_indate DATETIME COMMENT '등록일',
rx_upuser VARCHAR(20) DEFAULT '' COMMENT '수정자',
rx_update DATETIME COMMENT '수정일',
{logInfo.GetPrimary} 
{If(isExam, "INDEX eiIndex01(rx_eiauto)", "UNIQUE KEY (rx_eiauto)")}
) "
        ' The query is recorded before execution, so it is appended even if DB_EXECUTE then fails.
        _dbEngineService.AppendEngineQuery(Sql)
        DB_EXECUTE(myCon, Sql, dbName)
    End Sub

    ''' <summary>
    ''' Builds the cr_ code-registration table. Its column layout and key clauses differ between the
    ''' examlog database and the others.
    ''' </summary>
    Private Sub ExamCrTableCreate(myCon As MySqlConnection, dbName As String, tbName As String)
        Dim sql As String = ""
        If _dataTable Is Nothing Then Exit Sub
        With _dataTable
            If .Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", dbName, tbName)).Length > 0 Then Exit Sub
        End With

        Dim isExam As Boolean = If((dbName?.ToLower = "examlog"), True, False)
        Dim logInfo As New Logs("cr", isExam)

        ' In examlog the columns open with GetField. In other databases they open with
        ' NonAutoHeaderText instead.
        Dim headerText As String = If(isExam, logInfo.GetField, logInfo.NonAutoHeaderText)

        ' Outside examlog the `If` yields Nothing, which interpolates as an empty string, so this
        ' statement adds no GetPrimary clause there. The two composite indexes both lead with
        ' cr_gumjingubun, which supports lookups by that column combined with either cr_code or
        ' cr_subgubun.
        sql = $" 
CREATE TABLE IF NOT EXISTS {tbName} ( 
{headerText}
cr_gumjingubun VARCHAR(2) NOT NULL DEFAULT '' COMMENT '코드등록 검진구분',
cr_subgubun VARCHAR(2) NOT NULL DEFAULT '' COMMENT '코드등록 검진구분',
cr_code VARCHAR(10) NOT NULL DEFAULT '' COMMENT '코드등록 코드(순번)',
cr_target VARCHAR(30) NOT NULL DEFAULT '' COMMENT '코드등록 목표질환',
cr_panjeong VARCHAR(30) NOT NULL DEFAULT '' COMMENT '코드등록 명칭',
cr_myung TEXT NOT NULL DEFAULT '' COMMENT '코드등록 명칭', {If(isExam, logInfo.GetPrimary, Nothing)} 
INDEX crindex1(cr_gumjingubun, cr_code),
INDEX crindex2(cr_gumjingubun, cr_subgubun)) "

        ' Same record-then-execute order as the other creators.
        _dbEngineService.AppendEngineQuery(sql)
        DB_EXECUTE(myCon, sql, dbName)
    End Sub

    ''' <summary>
    ''' Builds the fi_ table, one row per generated file. It records the creation date as 8
    ''' characters, the target and checkup classifications, the file name and a cancel flag fi_dc
    ''' defaulting to '0'.
    ''' </summary>
    Private Sub ExamFileTableCreate(myCon As MySqlConnection, dbName As String, tbName As String)
        Dim sql As String = ""
        If _dataTable Is Nothing Then Exit Sub
        With _dataTable
            If .Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", dbName, tbName)).Length > 0 Then Exit Sub
        End With

        ' Same examlog test as the other creators; the flag is passed to Logs with the "fi"
        ' prefix.
        Dim isExam As Boolean = If((dbName?.ToLower = "examlog"), True, False)
        Dim logInfo As New Logs("fi", isExam)
        ' fiindex1 on fi_creationymd serves lookups by file creation date. As with the rx_ table,
        ' GetPrimary must close with a comma when it is not empty, because the INDEX clause
        ' follows it.
        sql = $" 
CREATE TABLE IF NOT EXISTS {tbName} ( 
{logInfo.GetField}
fi_creationymd VARCHAR(8) NOT NULL DEFAULT '' COMMENT '파일 생성 일자',
fi_targetgubun VARCHAR(20) NOT NULL DEFAULT '' COMMENT '대상 구분',
fi_gumjingubun VARCHAR(2) NOT NULL DEFAULT '' COMMENT '검진 구분',
fi_gumjinyuhyung VARCHAR(2) NOT NULL DEFAULT '' COMMENT '검진 유형',
fi_yuhyung VARCHAR(2) NOT NULL DEFAULT '' COMMENT '검진 유형',
fi_filename VARCHAR(255) NOT NULL DEFAULT '' COMMENT '파일 이름',
fi_creategubun VARCHAR(1) NOT NULL DEFAULT '' COMMENT '파일 생성 구분',
fi_dc VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '취소 여부',
fi_inuser VARCHAR(20) DEFAULT '' COMMENT '등록자',
fi_indate DATETIME COMMENT '등록일',
fi_upuser VARCHAR(20) DEFAULT '' COMMENT '수정자',
fi_update DATETIME COMMENT '수정일',
{logInfo.GetPrimary} 
INDEX fiindex1(fi_creationymd)) "
        _dbEngineService.AppendEngineQuery(sql)
        DB_EXECUTE(myCon, sql, dbName)
    End Sub

    ''' <summary>
    ''' Builds the fl_ table, which lists the examinees included in each file. When the table is
    ''' already registered, this method instead rebuilds its indexes and creates nothing.
    ''' </summary>
    Private Sub ExamFileListTableCreate(myCon As MySqlConnection, dbName As String, tbName As String)
        Dim sql As String = ""
        If _dataTable Is Nothing Then Exit Sub

        With _dataTable
            ' The branch for an existing table differs from the other creators: it may run an
            ' ALTER before exiting.
            If .Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", dbName, tbName)).Length > 0 Then
                ' When an index named fl_eiauto exists, it is dropped and replaced by the same
                ' eiIndex01/eiIndex02 pair the CREATE below defines. This gives registered and
                ' newly created tables the same indexes. Once fl_eiauto is gone, later calls skip
                ' the ALTER.
                If IndexExist(dbName, tbName, "fl_eiauto") Then
                    sql = $" 
                ALTER TABLE {tbName} 
                DROP INDEX fl_eiauto,
                ADD INDEX eiIndex01(fl_eiauto),
                ADD INDEX eiIndex02(fl_fiauto, fl_eiauto) "
                    ' The ALTER goes straight to DB_EXECUTE and is not passed to
                    ' AppendEngineQuery, unlike the CREATE statements.
                    DB_EXECUTE(myCon, sql, dbName)
                End If
                ' Exits for any registered table, whether or not the ALTER ran.
                Exit Sub
            End If
        End With

        Dim isExam As Boolean = If((dbName?.ToLower = "examlog"), True, False)
        Dim logInfo As New Logs("fl", isExam)
        ' fl_fiauto, fl_eiauto and fl_ejauto are NOT NULL with no default, so every insert must
        ' supply them, and fl_lifestyle as well. eiIndex02 leads with fl_fiauto, so it also serves
        ' lookups by file alone. eiIndex01 covers lookups by fl_eiauto alone.
        sql = $" 
CREATE TABLE IF NOT EXISTS {tbName} ( 
{logInfo.GetField}
    fl_fiauto BIGINT(20) NOT NULL COMMENT '파일 자료연계 목록 Auto',
    fl_eiauto BIGINT(20) NOT NULL COMMENT '인적 오토',
    fl_ejauto BIGINT(20) NOT NULL COMMENT '접수 오토',
    fl_jupsuymd VARCHAR(8) NOT NULL DEFAULT '' COMMENT '접수 일자',
    fl_chart VARCHAR(8) NOT NULL DEFAULT '' COMMENT '차트번호',
    fl_name VARCHAR(40) NOT NULL DEFAULT '' COMMENT '수검자 이름',
    fl_birthdate VARCHAR(7) NOT NULL DEFAULT '' COMMENT '생년월일',
    fl_lifestyle TINYINT(1) NOT NULL COMMENT '일반검진 추가검진 정신건강검사',
    fl_dc VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '취소 여부',
    fl_inuser VARCHAR(20) DEFAULT '' COMMENT '등록자',
    fl_indate DATETIME COMMENT '등록일',
    fl_upuser VARCHAR(20) DEFAULT '' COMMENT '수정자',
    fl_update DATETIME COMMENT '수정일',
{logInfo.GetPrimary} 
INDEX eiIndex01(fl_eiauto),
INDEX eiIndex02(fl_fiauto, fl_eiauto)
) "
        ' Records the CREATE statement and then runs it on the target database.
        _dbEngineService.AppendEngineQuery(sql)
        DB_EXECUTE(myCon, sql, dbName)
    End Sub

    ''' <summary>
    ''' Builds the fd_ table, one row per checkup item code for an examinee in a file. Unlike the
    ''' other creators it does not consult Logs or test for examlog. Its layout is therefore the
    ''' same in every database, with its own auto-increment key fd_auto.
    ''' </summary>
    Private Sub ExamFileDetailsTableCreate(myCon As MySqlConnection, dbName As String, tbName As String)
        Dim sql As String = ""
        If _dataTable Is Nothing Then Exit Sub

        With _dataTable
            If .Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", dbName, tbName)).Length > 0 Then Exit Sub
        End With

        ' None of the columns has a default, so inserts must give every fd_ value except fd_auto.
        ' INDEX01 on fd_fiauto serves lookups by file, and INDEX02 on fd_eiauto serves lookups by
        ' person.
        sql = $"
CREATE TABLE IF NOT EXISTS {tbName} (
fd_auto BIGINT(20) PRIMARY KEY AUTO_INCREMENT NOT NULL COMMENT '오토 값',
fd_fiauto BIGINT(20) NOT NULL COMMENT '파일 Auto',
fd_flauto BIGINT(20) NOT NULL COMMENT '수검자리스트 Auto',
fd_eiauto BIGINT(20) NOT NULL COMMENT '건강검진 인적정보 Auto',
fd_ejauto BIGINT(20) NOT NULL COMMENT '건강검진 접수 Auto',
fd_yuhyung VARCHAR(2) NOT NULL COMMENT '건강검진 검진항목 유형',
fd_sebu VARCHAR(2) NOT NULL COMMENT '건강검진 검진항목 세부코드',
INDEX INDEX01(fd_fiauto),
INDEX INDEX02(fd_eiauto)
)
"
        ' Appended before execution, matching the other table creators.
        _dbEngineService.AppendEngineQuery(sql)
        DB_EXECUTE(myCon, sql, dbName)
    End Sub

End Class
