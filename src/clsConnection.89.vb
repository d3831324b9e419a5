' Creates the MySQL tables for seven health-exam questionnaire sections, one private method per
' section, each taking an open connection, a database name and a table name. Every method follows
' the same order: stop unless the class's _dataTable is loaded and has no row for that database
' and table, decide the index mode from whether the database is examlog, and build CREATE TABLE IF
' NOT EXISTS text that puts the Logs helper's field and primary fragments around the fixed
' columns. It then lets _dbEngineService append its engine clause and runs the statement with
' DB_EXECUTE. Within a table every column shares one prefix, and that same prefix is handed to
' Logs.
Imports MySql.Data.MySqlClient
Imports dorlaLix.cspVariable
Imports ConvenientLib
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Data.SqlClient
Imports MySql.Data
Imports dorlaLix

Partial Public Class clsConnection

#Region "테이블 신규 생성 승인 작업"

#End Region

#Region "건강검진 관리 > 건강검진 관리"
    ''' <summary>
    ''' Builds the table whose cl_ columns hold fifteen one-character items, a score and an
    ''' evaluation, tied to a person through cl_eiauto.
    ''' </summary>
    Private Sub ExamCoglmpTableCreate(myCon As MySqlConnection, dbName As String, tbName As String)
        Dim sQuery As String = ""
        ' With no catalogue of known tables loaded, the method creates nothing, so _dataTable must
        ' be filled before any of these builders can act.
        If _dataTable Is Nothing Then Exit Sub

        ' The empty Then branch means creation continues only when no row matches; e.g. dbName
        ' "exam" and tbName "t1" give the filter 데이터베이스 = 'exam' AND 테이블명 = 't1', and any match
        ' ends the method.
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", dbName, tbName)).Length = 0 Then

        Else
            Exit Sub
        End If

        ' The comparison is case-insensitive, so "ExamLog" counts. A Nothing dbName makes the
        ' conditional access yield Nothing, which VB compares as an empty string, so isDev is then
        ' False.
        Dim isDev As Boolean = dbName?.ToLower = "examlog"
        ' The prefix passed here equals the cl_ column prefix, so the fragments from GetField and
        ' GetPrimary match this table's naming.
        Dim lgc = New Logs("cl", isDev)

        ' GetField lands before the first fixed column and GetPrimary after the last. The literal
        ' list ends with a comma, so {2} and {3} together must finish the column list. For
        ' examlog, {3} is a plain index, so one cl_eiauto may repeat across rows; elsewhere the
        ' unique key allows one row per cl_eiauto and rejects a second insert for the same person.
        sQuery = String.Format(" 
CREATE TABLE IF NOT EXISTS {0} ( 
{1}
cl_eiauto BIGINT(20) NOT NULL COMMENT '인적 오토',
cl_1 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '항목1',
cl_2 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '항목2',
cl_3 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '항목3',
cl_4 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '항목4',
cl_5 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '항목5',
cl_6 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '항목6',
cl_7 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '항목7',
cl_8 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '항목8',
cl_9 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '항목9',
cl_10 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '항목10',
cl_11 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '항목11',
cl_12 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '항목12',
cl_13 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '항목13',
cl_14 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '항목14',
cl_15 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '항목15',
cl_score VARCHAR(3) NOT NULL DEFAULT '' COMMENT '점수',
cl_evaluation VARCHAR(1) NOT NULL DEFAULT '' COMMENT '평가',
cl_inuser VARCHAR(20) DEFAULT '' COMMENT '등록자',
cl_indate DATETIME COMMENT '등록일',
cl_upuser VARCHAR(20) DEFAULT '' COMMENT '수정자',
cl_update DATETIME COMMENT '수정일',
{2} 
{3}
) ", tbName, lgc.GetField, lgc.GetPrimary, If(isDev, "INDEX eiIndex01(cl_eiauto)", "UNIQUE KEY (cl_eiauto)"))

        ' 테이블 ENGINE 때문에 추가
        _dbEngineService.AppendEngineQuery(sQuery)
        ' Because of IF NOT EXISTS, a table missing from _dataTable but already present in the
        ' database is left unchanged instead of raising an error.
        DB_EXECUTE(myCon, sQuery, dbName)
    End Sub

    ''' <summary>
    ''' Same flow with the li prefix. This table holds exam, judgement and result-notice dates as
    ''' eight-character text, a place code, a notice method, and the examining doctor's licence,
    ''' name and resident number.
    ''' </summary>
    Private Sub ExamLifestyleInfoTableCreate(myCon As MySqlConnection, dbName As String, tbName As String)
        Dim sQuery As String = ""
        If _dataTable Is Nothing Then Exit Sub
        ' Duplicate catalogue rows behave like one: any count above zero skips creation.
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", dbName, tbName)).Length = 0 Then

        Else
            Exit Sub
        End If

        ' isDev is worked out again on every call, so one run can create a log-style table in
        ' examlog and a unique-keyed one in another database.
        Dim isDev As Boolean = dbName?.ToLower = "examlog"
        Dim lgc = New Logs("li", isDev)

        ' The date columns are VARCHAR(8) with an empty default rather than DATETIME, so an unset
        ' date is stored as empty text. Only li_indate and li_update are DATETIME, and they may be
        ' NULL.
        sQuery = String.Format(" 
CREATE TABLE IF NOT EXISTS {0} ( 
{1}
li_eiauto BIGINT(20) NOT NULL COMMENT '인적 오토',
li_gumjinymd VARCHAR(8) NOT NULL DEFAULT '' COMMENT '검진일자',
li_panjeongymd VARCHAR(8) NOT NULL DEFAULT '' COMMENT '판정일자',
li_placegubun VARCHAR(1) NOT NULL DEFAULT '' COMMENT '검진장소구분',
li_resultmethod VARCHAR(1) NOT NULL DEFAULT '' COMMENT '결과통보일',
li_resultmethodymd VARCHAR(8) NOT NULL DEFAULT '' COMMENT '결과통보일자',
li_doctormeonheo VARCHAR(10) NOT NULL DEFAULT '' COMMENT '검진의사 면허번호',
li_doctorname VARCHAR(12) NOT NULL DEFAULT '' COMMENT '검진의사 이름',
li_doctorjumin VARCHAR(96) NOT NULL DEFAULT '' COMMENT '검진의사 주민등록번호',
li_inuser VARCHAR(20) DEFAULT '' COMMENT '입력 사용자',
li_indate DATETIME COMMENT '입력 일자',
li_upuser VARCHAR(20) DEFAULT '' COMMENT '수정자',
li_update DATETIME COMMENT '업데이트 일자',
{2} 
{3}
) ", tbName, lgc.GetField, lgc.GetPrimary, If(isDev, "INDEX eiIndex01(li_eiauto)", "UNIQUE KEY (li_eiauto)"))

        ' 테이블 ENGINE 때문에 추가
        _dbEngineService.AppendEngineQuery(sQuery)
        ' Runs the finished statement against dbName on the caller's connection.
        DB_EXECUTE(myCon, sQuery, dbName)
    End Sub

    ''' <summary>
    ''' Smoking section with the sk prefix: eight items, score, evaluation, a nicotine dependence
    ''' flag and a prescription flag.
    ''' </summary>
    Private Sub ExamSmokingTableCreate(myCon As MySqlConnection, dbName As String, tbName As String)
        Dim sQuery As String = ""
        If _dataTable Is Nothing Then Exit Sub
        ' This lookup and the exit below mirror the other builders, so a table listed in
        ' _dataTable is never recreated here.
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", dbName, tbName)).Length = 0 Then

        Else
            Exit Sub
        End If

        Dim isDev As Boolean = dbName?.ToLower = "examlog"
        Dim lgc = New Logs("sk", isDev)

        ' sk_eiauto has no COMMENT clause, and neither do the ac, ex, nu and ow key columns,
        ' unlike cl_eiauto and li_eiauto; the key clause in {3} still names it.
        sQuery = String.Format(" 
CREATE TABLE IF NOT EXISTS {0} ( 
{1}
sk_eiauto BIGINT(20) NOT NULL,
sk_1 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '항목1',
sk_2 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '항목2',
sk_3 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '항목3',
sk_4 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '항목4',
sk_5 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '항목5',
sk_6 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '항목6',
sk_7 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '항목7',
sk_8 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '항목8',
sk_score VARCHAR(3) NOT NULL DEFAULT '' COMMENT '점수',
sk_evaluation VARCHAR(1) NOT NULL DEFAULT '' COMMENT '평가',
sk_nicdep VARCHAR(1) NOT NULL DEFAULT '' COMMENT '니코틴의존도',
sk_presc  VARCHAR(1) NOT NULL DEFAULT '' COMMENT '처방',
sk_inuser VARCHAR(20) DEFAULT '' COMMENT '등록자',
sk_indate DATETIME COMMENT '등록일',
sk_upuser VARCHAR(20) DEFAULT '' COMMENT '수정자',
sk_update DATETIME COMMENT '수정일',
{2} 
{3}
) ", tbName, lgc.GetField, lgc.GetPrimary, If(isDev, "INDEX eiIndex01(sk_eiauto)", "UNIQUE KEY (sk_eiauto)"))

        ' 테이블 ENGINE 때문에 추가
        _dbEngineService.AppendEngineQuery(sQuery)
        ' The statement is sent only after the engine clause has been appended, so the appended
        ' text becomes part of what runs.
        DB_EXECUTE(myCon, sQuery, dbName)
    End Sub

    ''' <summary>
    ''' Alcohol section with the ac prefix. Item 2 is split into ac_2_1 and ac_2_2, which gives
    ''' eleven item columns before the score.
    ''' </summary>
    Private Sub ExamAlcoholTableCreate(myCon As MySqlConnection, dbName As String, tbName As String)
        Dim sQuery As String = ""
        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", dbName, tbName)).Length = 0 Then

        Else
            Exit Sub
        End If

        Dim isDev As Boolean = dbName?.ToLower = "examlog"
        Dim lgc = New Logs("ac", isDev)

        ' The score is VARCHAR(3), so a value of up to three characters such as "100" fits;
        ' anything longer exceeds the column.
        sQuery = String.Format(" 
CREATE TABLE IF NOT EXISTS {0} ( 
{1}
ac_eiauto BIGINT(20) NOT NULL,
ac_1 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '항목1',
ac_2_1 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '항목2_1',
ac_2_2 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '항목2_2',
ac_3 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '항목3',
ac_4 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '항목4',
ac_5 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '항목5',
ac_6 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '항목6',
ac_7 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '항목7',
ac_8 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '항목8',
ac_9 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '항목9',
ac_10 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '항목10',
ac_score VARCHAR(3) NOT NULL DEFAULT '' COMMENT '점수',
ac_evaluation VARCHAR(1) NOT NULL DEFAULT '' COMMENT '평가',
ac_presc  VARCHAR(1) NOT NULL DEFAULT '' COMMENT '처방',
ac_inuser VARCHAR(20) DEFAULT '' COMMENT '등록자',
ac_indate DATETIME COMMENT '등록일',
ac_upuser VARCHAR(20) DEFAULT '' COMMENT '수정자',
ac_update DATETIME COMMENT '수정일',
{2} 
{3}
) ", tbName, lgc.GetField, lgc.GetPrimary, If(isDev, "INDEX eiIndex01(ac_eiauto)", "UNIQUE KEY (ac_eiauto)"))

        ' 테이블 ENGINE 때문에 추가
        _dbEngineService.AppendEngineQuery(sQuery)
        ' Same execution step as the other builders; the table name comes straight from tbName.
        DB_EXECUTE(myCon, sQuery, dbName)
    End Sub

    ''' <summary>
    ''' Exercise section with the ex prefix. Durations are split into hour and minute columns of two
    ''' characters each, so 90 minutes is held as separate parts such as 1 and 30.
    ''' </summary>
    Private Sub ExamExerciseTableCreate(myCon As MySqlConnection, dbName As String, tbName As String)
        Dim sQuery As String = ""
        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", dbName, tbName)).Length = 0 Then

        Else
            Exit Sub
        End If

        Dim isDev As Boolean = dbName?.ToLower = "examlog"
        Dim lgc = New Logs("ex", isDev)
        ' ex_evaluation is two characters wide, unlike the one-character evaluation of the other
        ' scored sections. The prescription columns hold kind, count and time as one character
        ' each.
        sQuery = String.Format(" 
CREATE TABLE IF NOT EXISTS {0} ( 
{1}
ex_eiauto BIGINT(20) NOT NULL,
ex_1_1 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '항목1_1',
ex_1_2day VARCHAR(1) NOT NULL DEFAULT '' COMMENT '항목1_2일수',
ex_1_3time VARCHAR(2) NOT NULL DEFAULT '' COMMENT '항목1_3시간',
ex_1_3min VARCHAR(2) NOT NULL DEFAULT '' COMMENT '항목1_3분',
ex_1_4 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '항목1_4',
ex_1_5day VARCHAR(1) NOT NULL DEFAULT '' COMMENT '항목1_5일수',
ex_1_6time VARCHAR(2) NOT NULL DEFAULT '' COMMENT '항목1_6시간',
ex_1_6min VARCHAR(2) NOT NULL DEFAULT '' COMMENT '항목1_6분',
ex_2_1 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '항목2_1',
ex_2_2day VARCHAR(1) NOT NULL DEFAULT '' COMMENT '항목2_2일수',
ex_2_3time VARCHAR(2) NOT NULL DEFAULT '' COMMENT '항목2_3시간',
ex_2_3min VARCHAR(2) NOT NULL DEFAULT '' COMMENT '항목2_3분',
ex_3_1 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '항목3_1',
ex_3_2day VARCHAR(1) NOT NULL DEFAULT '' COMMENT '항목3_2일수',
ex_3_3time VARCHAR(2) NOT NULL DEFAULT '' COMMENT '항목3_3시간',
ex_3_3min VARCHAR(2) NOT NULL DEFAULT '' COMMENT '항목3_3분',
ex_3_4 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '항목3_4',
ex_3_5day VARCHAR(1) NOT NULL DEFAULT '' COMMENT '항목3_5일수',
ex_3_6time VARCHAR(2) NOT NULL DEFAULT '' COMMENT '항목3_6시간',
ex_3_6min VARCHAR(2) NOT NULL DEFAULT '' COMMENT '항목3_6분',
ex_4_1time VARCHAR(2) NOT NULL DEFAULT '' COMMENT '항목4_1시간',
ex_4_1min VARCHAR(2) NOT NULL DEFAULT '' COMMENT '항목4_1분',
ex_5 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '항목5',
ex_6 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '항목6',
ex_7 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '항목7',
ex_8 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '항목8',
ex_9 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '항목9',
ex_10 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '항목10',
ex_11 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '항목11',
ex_12 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '항목12',
ex_score VARCHAR(3) NOT NULL DEFAULT '' COMMENT '점수',
ex_evaluation VARCHAR(2) NOT NULL DEFAULT '' COMMENT '평가',
ex_presc_kind  VARCHAR(1) NOT NULL DEFAULT '' COMMENT '처방종류',
ex_presc_count  VARCHAR(1) NOT NULL DEFAULT '' COMMENT '처방횟수',
ex_presc_time VARCHAR(1) NOT NULL DEFAULT '' COMMENT '처방시간',
ex_inuser VARCHAR(20) DEFAULT '' COMMENT '등록자',
ex_indate DATETIME COMMENT '등록일',
ex_upuser VARCHAR(20) DEFAULT '' COMMENT '수정자',
ex_update DATETIME COMMENT '수정일',
{2} 
{3}
) ", tbName, lgc.GetField, lgc.GetPrimary, If(isDev, "INDEX eiIndex01(ex_eiauto)", "UNIQUE KEY (ex_eiauto)"))

        ' 테이블 ENGINE 때문에 추가
        _dbEngineService.AppendEngineQuery(sQuery)
        ' Runs the exercise table statement against dbName.
        DB_EXECUTE(myCon, sQuery, dbName)
    End Sub

    ''' <summary>
    ''' Nutrition section with the nu prefix: eleven items, score, evaluation, then one-character
    ''' prescription flags grouped into advice, restraint, good habits and a linkage column.
    ''' </summary>
    Private Sub ExamNutritionTableCreate(myCon As MySqlConnection, dbName As String, tbName As String)
        Dim sQuery As String = ""
        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", dbName, tbName)).Length = 0 Then

        Else
            Exit Sub
        End If

        Dim isDev As Boolean = dbName?.ToLower = "examlog"
        Dim lgc = New Logs("nu", isDev)

        ' Every flag defaults to an empty string and is NOT NULL, so an unanswered item reads as
        ' '' rather than NULL.
        sQuery = String.Format(" 
CREATE TABLE IF NOT EXISTS {0} ( 
{1}
nu_eiauto BIGINT(20) NOT NULL,
nu_1 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '항목1',
nu_2 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '항목2',
nu_3 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '항목3',
nu_4 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '항목4',
nu_5 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '항목5',
nu_6 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '항목6',
nu_7 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '항목7',
nu_8 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '항목8',
nu_9 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '항목9',
nu_10 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '항목10',
nu_11 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '항목11',
nu_score VARCHAR(3) NOT NULL DEFAULT '' COMMENT '점수',
nu_evaluation VARCHAR(1) NOT NULL DEFAULT '' COMMENT '평가',
nu_presc_advice1 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '유제품',
nu_presc_advice2 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '단백질류',
nu_presc_advice3 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '야채',
nu_presc_restraint1 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '지방',
nu_presc_restraint2 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '단순당',
nu_presc_restraint3 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '염분,소금',
nu_presc_good_habits1 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '아침식사거르지않기',
nu_presc_good_habits2 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '골고루먹기',
nu_presc_linkage VARCHAR(1) NOT NULL DEFAULT '' COMMENT '(처방연계)영양교실',
nu_inuser VARCHAR(20) DEFAULT '' COMMENT '등록자',
nu_indate DATETIME COMMENT '등록일',
nu_upuser VARCHAR(20) DEFAULT '' COMMENT '수정자',
nu_update DATETIME COMMENT '수정일',
{2} 
{3}
) ", tbName, lgc.GetField, lgc.GetPrimary, If(isDev, "INDEX eiIndex01(nu_eiauto)", "UNIQUE KEY (nu_eiauto)"))

        ' 테이블 ENGINE 때문에 추가
        _dbEngineService.AppendEngineQuery(sQuery)
        ' Runs the nutrition table statement against dbName.
        DB_EXECUTE(myCon, sQuery, dbName)
    End Sub

    ''' <summary>
    ''' Overweight section with the ow prefix: three items and a three-character evaluation but no
    ''' score column, followed by seven prescription flags.
    ''' </summary>
    Private Sub ExamOverWeightTableCreate(myCon As MySqlConnection, dbName As String, tbName As String)
        Dim sQuery As String = ""
        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", dbName, tbName)).Length = 0 Then

        Else
            Exit Sub
        End If

        Dim isDev As Boolean = dbName?.ToLower = "examlog"
        Dim lgc = New Logs("ow", isDev)

        ' Only the audit columns, inuser/indate and upuser/update, allow NULL here, as in every
        ' other table in this region.
        sQuery = String.Format(" 
CREATE TABLE IF NOT EXISTS {0} ( 
{1}
ow_eiauto BIGINT(20) NOT NULL,
ow_1 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '항목1',
ow_2 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '항목2',
ow_3 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '항목3',
ow_evaluation VARCHAR(3) NOT NULL DEFAULT '' COMMENT '평가',
ow_presc1 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '식사량 줄이기',
ow_presc2 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '간식과 야식을 줄이기',
ow_presc3 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '음주량과 횟수를 줄이기',
ow_presc4 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '외식, 패스트푸드 줄이기',
ow_presc5 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '운동처방을 참고하기',
ow_presc6 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '연계(비만클리닉)',
ow_presc7 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '기타',
ow_inuser VARCHAR(20) DEFAULT '' COMMENT '등록자',
ow_indate DATETIME COMMENT '등록일',
ow_upuser VARCHAR(20) DEFAULT '' COMMENT '수정자',
ow_update DATETIME COMMENT '수정일',
{2} 
{3}
) ", tbName, lgc.GetField, lgc.GetPrimary, If(isDev, "INDEX eiIndex01(ow_eiauto)", "UNIQUE KEY (ow_eiauto)"))

        ' 테이블 ENGINE 때문에 추가
        _dbEngineService.AppendEngineQuery(sQuery)
        ' Runs the overweight table statement against dbName, the last builder in this region.
        DB_EXECUTE(myCon, sQuery, dbName)
    End Sub

#End Region

End Class
