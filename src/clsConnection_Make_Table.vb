Imports MySql.Data.MySqlClient

Partial Public Class clsConnection

    ''' <summary>
    ''' Creates the dj_ table for dbName only when _dataTable has no row listing that database and
    ''' table name. It first checks that listing, then picks the log or main layout from dbName,
    ''' fills the SQL template and hands the finished statement to _dbEngineService before running
    ''' it on myCon. Rows are keyed by the pair dj_eiauto and dj_gubun.
    ''' </summary>
    Private Sub ExamDaejangTableCreate(myCon As MySqlConnection, dbName As String, tbName As String)

        Dim sSQL As String = ""

        ' _dataTable is the listing of existing tables. If it has not been loaded, the method
        ' creates nothing, so callers must fill it before calling.
        If _dataTable Is Nothing = True Then
            Exit Sub
        End If

        ' Matches rows whose 데이터베이스 and 테이블명 columns equal the arguments exactly. Both values are
        ' placed inside single quotes in the filter expression.
        Dim rows = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", dbName, tbName))

        ' An empty match means the table is not listed yet, so creation goes ahead. Any match,
        ' even several duplicate rows, leaves the method without running SQL.
        If rows.Length = 0 Then

        Else
            Exit Sub
        End If

        ' The comparison ignores case, so "ExamLog" or "EXAMLOG" also selects the log layout. A
        ' null dbName gives Nothing here, which VB compares as an empty string, so the result is
        ' False and the main layout is used.
        Dim isLogs As Boolean = dbName?.ToLower = "examlog"

        ' Built with the "dj" prefix and the layout flag. Its GetField and GetPrimary text fill
        ' placeholders {1} and {2} below, so they decide any extra leading columns and the primary
        ' key.
        Dim jLog As New Logs("dj", isLogs)

        ' The XML literal keeps the SQL as raw text, and .Value returns it with {0} to {3} left
        ' for String.Format. {1} sits directly before dj_eiauto, so any non-empty text there must
        ' end with a comma. {2} comes after dj_update's trailing comma and before {3}, so it also
        ' needs a trailing comma when non-empty. Any literal brace added to this text would have
        ' to be doubled. Because of IF NOT EXISTS, a table that already exists keeps its old
        ' columns, and edits here are not applied to it.
        sSQL = <![CDATA[ 
CREATE TABLE IF NOT EXISTS {0} ( 
{1}
dj_eiauto BIGINT(20) NOT NULL COMMENT '건강검진 인적 오토',
dj_gubun VARCHAR(2) NOT NULL DEFAULT '' COMMENT '05: 대장암(잠혈), 17: 대장암(내시경)',
dj_ymd VARCHAR(8) NOT NULL DEFAULT '' COMMENT '검진일자',
dj_panymd VARCHAR(8) NOT NULL DEFAULT '' COMMENT '판정일자',
dj_place VARCHAR(1) NOT NULL DEFAULT '' COMMENT '검진장소',
dj_cheonggu VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '조직검사 별도청구',
dj_prior VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '기존 대장암 환자',
dj_fee VARCHAR(1) NOT NULL DEFAULT '' COMMENT '상담료',
dj_pwd VARCHAR(1) NOT NULL DEFAULT '' COMMENT '장애인편의관리 (0 또는 1)',
dj_doctor VARCHAR(12) NOT NULL DEFAULT '' COMMENT '검사의사 또는 판독의사 이름',
dj_meonheo VARCHAR(10) NOT NULL DEFAULT '' COMMENT '검사의사 또는 판독의사 면허번호',
dj_pandoctor VARCHAR(12) NOT NULL DEFAULT '' COMMENT '판정의사 이름',
dj_panmeonheo VARCHAR(10) NOT NULL DEFAULT '' COMMENT '판정의사 면허번호',
dj_panjumin VARCHAR(96) NOT NULL DEFAULT '' COMMENT '검사의사 또는 판독의사 주민번호',
dj_jindandoctor VARCHAR(12) NOT NULL DEFAULT '' COMMENT '대장내시경 병리의사',
dj_jindanmeonheo VARCHAR(10) NOT NULL DEFAULT '' COMMENT '대장내시경 병리의사면허번호',
dj_method VARCHAR(1) NOT NULL DEFAULT '' COMMENT '검사방법',
dj_result VARCHAR(1) NOT NULL DEFAULT '' COMMENT '검사결과',
dj_value VARCHAR(6) NOT NULL DEFAULT '' COMMENT '검사결과수치',
dj_chamgo VARCHAR(6) NOT NULL DEFAULT '' COMMENT '참고치',
dj_bowel VARCHAR(1) NOT NULL DEFAULT '' COMMENT '장정결도',
dj_caecum VARCHAR(1) NOT NULL DEFAULT '' COMMENT '맹장삽입여부',
dj_polyp VARCHAR(3) NOT NULL DEFAULT '' COMMENT '대장용종',
dj_jeolje VARCHAR(1) NOT NULL DEFAULT '' COMMENT '절제처치 실시 유무',
dj_materials VARCHAR(1) NOT NULL DEFAULT '' COMMENT '전처치재료',
dj_jojic VARCHAR(1) NOT NULL DEFAULT '' COMMENT '대장내시경: 조직검사',
dj_sogyeon1 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '관찰소견 병변위치1',
dj_sogyeon1_1 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '1. 회장말단부',
dj_sogyeon1_2 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '2. 맹장',
dj_sogyeon1_3 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '3. 상행 결장',
dj_sogyeon1_4 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '4. 간 만곡',
dj_sogyeon1_5 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '5. 황행 결장',
dj_sogyeon1_6 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '6. 비 만곡',
dj_sogyeon1_7 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '7. 하행 결장',
dj_sogyeon1_8 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '8. 에스 결장',
dj_sogyeon1_9 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '9. 직장',
dj_sogyeon1_10 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '10. 항문',
dj_sogyeon2 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '관찰소견 병변위치2',
dj_sogyeon2_1 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '1. 회장말단부',
dj_sogyeon2_2 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '2. 맹장',
dj_sogyeon2_3 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '3. 상행 결장',
dj_sogyeon2_4 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '4. 간 만곡',
dj_sogyeon2_5 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '5. 황행 결장',
dj_sogyeon2_6 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '6. 비 만곡',
dj_sogyeon2_7 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '7. 하행 결장',
dj_sogyeon2_8 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '8. 에스 결장',
dj_sogyeon2_9 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '9. 직장',
dj_sogyeon2_10 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '10. 항문',
dj_sogyeon3 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '관찰소견 병변위치3',
dj_sogyeon3_1 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '1. 회장말단부',
dj_sogyeon3_2 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '2. 맹장',
dj_sogyeon3_3 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '3. 상행 결장',
dj_sogyeon3_4 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '4. 간 만곡',
dj_sogyeon3_5 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '5. 황행 결장',
dj_sogyeon3_6 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '6. 비 만곡',
dj_sogyeon3_7 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '7. 하행 결장',
dj_sogyeon3_8 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '8. 에스 결장',
dj_sogyeon3_9 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '9. 직장',
dj_sogyeon3_10 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '10. 항문',
dj_etc5 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '기타5',
dj_etc5_1 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '1. 치핵',
dj_etc5_2 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '2. 비특이성 장염',
dj_etc5_3 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '3. 허혈성 장염',
dj_etc5_4 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '4. 궤양성 대장',
dj_etc5_5 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '5. 크론병',
dj_etc5_6 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '6. 장결핵',
dj_etc5_7 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '7. 대장 게실증',
dj_etc5_8 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '8. 대장 점막하종양',
dj_etc5_9 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '9. 림프구 증식',
dj_etc5_10 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '10. 직접기입',
dj_etc5_10text VARCHAR(20) NOT NULL DEFAULT '' COMMENT '10. 직접기입 TEXT',
dj_pangubun VARCHAR(1) NOT NULL DEFAULT '' COMMENT '판정구분',
dj_pantext VARCHAR(20) NOT NULL DEFAULT '' COMMENT '판정기타TEXT',
dj_memo TEXT NOT NULL DEFAULT '' COMMENT '권고사항',
dj_panjeung VARCHAR(1) NOT NULL DEFAULT '' COMMENT '판정',
dj_reusable VARCHAR(1) NOT NULL DEFAULT '' COMMENT '포셉(재사용 1회용)',
dj_cancer6_1_1 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '1-1 관상샘암종(고분화)',
dj_cancer6_1_2 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '1-2 (중분화)',
dj_cancer6_1_3 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '1-3 (저분화)',
dj_cancer6_2 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '2. 점액(샘)암종',
dj_cancer6_3 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '3. 반지세포암종',
dj_cancer6_4 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '4. 샘편평상피암종',
dj_cancer6_5 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '5. 편평상피암종',
dj_cancer6_6 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '6. 소세포암종',
dj_cancer6_7 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '7. 수질암종',
dj_cancer6_8 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '8. 미분화암종',
dj_cancer6_9 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '9. 악성림프종',
dj_cancer6_10 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '10. 신경내분비종양',
dj_cancer6_11 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '11. 직접기입',
dj_cancer6_11text VARCHAR(20) NOT NULL DEFAULT '' COMMENT '11. 직접기입 기타 TEXT',
dj_etc7_1 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '1. 신경내분비종양',
dj_etc7_2 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '2. 비상피성종양',
dj_etc7_3 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '3. 항문암',
dj_etc7_4 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '4. 말단회장부위암',
dj_etc7_5 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '5. 직접기입',
dj_etc7_5text VARCHAR(20) NOT NULL DEFAULT '' COMMENT '5. 직접기입 Text',
dj_inuser VARCHAR(20) NOT NULL COMMENT '등록자',
dj_indate DATETIME DEFAULT CURRENT_TIMESTAMP COMMENT '등록일',
dj_upuser VARCHAR(20) NOT NULL COMMENT '수정자',
dj_update DATETIME DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP COMMENT '수정일',
{2} 
{3}
) ]]>.Value

        ' Fills the table name, the Logs column and key text, and the last key. In examlog, a
        ' plain index lets the same dj_eiauto and dj_gubun pair repeat, so one exam can have many
        ' log rows. In other databases a unique key allows one row per pair. Example: dj_eiauto
        ' 100 with dj_gubun '05' and '17' can both exist, but a second 100/'05' insert fails on
        ' uk.
        sSQL = String.Format(sSQL, tbName, jLog.GetField, jLog.GetPrimary, If(isLogs, "INDEX eiIndex01(dj_eiauto, dj_gubun)", "UNIQUE KEY uk(dj_eiauto, dj_gubun)"))

        ' The statement is passed on before it runs, so _dbEngineService receives it even if
        ' DB_EXECUTE fails afterwards.
        _dbEngineService.AppendEngineQuery(sSQL)

        ' Runs the statement on the caller's open connection, with dbName passed as the target
        ' database.
        DB_EXECUTE(myCon, sSQL, dbName)


    End Sub


    ''' <summary>
    ''' Follows the same check, build and run sequence as the dj_ table, but uses the yb_ prefix.
    ''' There is no type column, so rows are keyed by yb_eiauto alone.
    ''' </summary>
    Private Sub ExamYubangTableCreate(myCon As MySqlConnection, dbName As String, tbName As String)

        Dim sSQL As String = ""

        ' As above, a missing _dataTable silently skips creation.
        If _dataTable Is Nothing = True Then
            Exit Sub
        End If

        ' Uses the same 데이터베이스/테이블명 lookup. A listed table is left alone even if its columns
        ' differ from this template.
        Dim rows = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", dbName, tbName))

        If rows.Length = 0 Then

        Else
            Exit Sub
        End If

        ' The same case-insensitive examlog test picks between the log index and the unique key.
        Dim isLogs As Boolean = dbName?.ToLower = "examlog"

        ' Uses the "yb" prefix so that the columns and key from Logs match this table's column
        ' names.
        Dim ybLog As New Logs("yb", isLogs)

        ' The placeholder layout matches the dj_ template: {1} comes before yb_eiauto, and {2} and
        ' {3} come after the comma that ends yb_update. Comma rules for inserted text are the
        ' same. The three pansogyeon groups each carry seven right-side and seven left-side flag
        ' columns that default to '0'.
        sSQL = <![CDATA[ 
CREATE TABLE IF NOT EXISTS {0} ( 
{1}
yb_eiauto BIGINT(20) NOT NULL COMMENT '건강검진 인적 오토',
yb_ymd VARCHAR(8) NOT NULL DEFAULT '' COMMENT '검진일자',
yb_panymd VARCHAR(8) NOT NULL DEFAULT '' COMMENT '판정일자',
yb_place VARCHAR(1) NOT NULL DEFAULT '' COMMENT '검진장소',
yb_bodypart VARCHAR(1) NOT NULL DEFAULT '' COMMENT '촬영부위',
yb_panorder VARCHAR(1) NOT NULL DEFAULT '' COMMENT '판독의뢰여부',
yb_bunpo VARCHAR(1) NOT NULL DEFAULT '' COMMENT '유방실질분포량',
yb_prior VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '기존 유방암 환자',
yb_fee VARCHAR(1) NOT NULL DEFAULT '' COMMENT '상담료',
yb_pwd VARCHAR(1) NOT NULL DEFAULT '' COMMENT '장애인편의관리 (0 또는 1)',
yb_doctor VARCHAR(12) NOT NULL DEFAULT '' COMMENT '판독의사',
yb_meonheo VARCHAR(10) NOT NULL DEFAULT '' COMMENT '판독의사 면허번호',
yb_pandoctor VARCHAR(12) NOT NULL DEFAULT '' COMMENT '판정의사 이름',
yb_panmeonheo VARCHAR(10) NOT NULL DEFAULT '' COMMENT '판정의사 면허번호',
yb_panjumin VARCHAR(96) NOT NULL DEFAULT '' COMMENT '검사의사 또는 판독의사 주민번호',
yb_method VARCHAR(1) NOT NULL DEFAULT '' COMMENT '검사방법',
yb_pansogyeon1 VARCHAR(2) NOT NULL DEFAULT '' COMMENT '판독 소견 1',
yb_right1_1 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '1. 상외측',
yb_right1_2 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '2. 상내측',
yb_right1_3 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '3. 하외측',
yb_right1_4 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '4. 하내측',
yb_right1_5 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '5. 유두하부',
yb_right1_6 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '6. 액와부',
yb_right1_7 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '7. 직접기입',
yb_right1_7text VARCHAR(20) NOT NULL DEFAULT '' COMMENT '7. 직접기입 TEXT',
yb_left1_1 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '1. 상외측',
yb_left1_2 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '2. 상내측',
yb_left1_3 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '3. 하외측',
yb_left1_4 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '4. 하내측',
yb_left1_5 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '5. 유두하부',
yb_left1_6 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '6. 액와부',
yb_left1_7 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '7. 직접기입',
yb_left1_7text VARCHAR(20) NOT NULL DEFAULT '' COMMENT '7. 직접기입 TEXT',
yb_pansogyeon2 VARCHAR(2) NOT NULL DEFAULT '' COMMENT '판독 소견 2',
yb_right2_1 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '1. 상외측',
yb_right2_2 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '2. 상내측',
yb_right2_3 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '3. 하외측',
yb_right2_4 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '4. 하내측',
yb_right2_5 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '5. 유두하부',
yb_right2_6 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '6. 액와부',
yb_right2_7 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '7. 직접기입',
yb_right2_7text VARCHAR(20) NOT NULL DEFAULT '' COMMENT '7. 직접기입 TEXT',
yb_left2_1 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '1. 상외측',
yb_left2_2 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '2. 상내측',
yb_left2_3 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '3. 하외측',
yb_left2_4 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '4. 하내측',
yb_left2_5 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '5. 유두하부',
yb_left2_6 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '6. 액와부',
yb_left2_7 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '7. 직접기입',
yb_left2_7text VARCHAR(20) NOT NULL DEFAULT '' COMMENT '7. 직접기입 TEXT',
yb_pansogyeon3 VARCHAR(2) NOT NULL DEFAULT '' COMMENT '판독 소견 3',
yb_right3_1 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '1. 상외측',
yb_right3_2 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '2. 상내측',
yb_right3_3 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '3. 하외측',
yb_right3_4 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '4. 하내측',
yb_right3_5 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '5. 유두하부',
yb_right3_6 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '6. 액와부',
yb_right3_7 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '7. 직접기입',
yb_right3_7text VARCHAR(20) NOT NULL DEFAULT '' COMMENT '7. 직접기입 TEXT',
yb_left3_1 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '1. 상외측',
yb_left3_2 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '2. 상내측',
yb_left3_3 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '3. 하외측',
yb_left3_4 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '4. 하내측',
yb_left3_5 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '5. 유두하부',
yb_left3_6 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '6. 액와부',
yb_left3_7 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '7. 직접기입',
yb_left3_7text VARCHAR(20) NOT NULL DEFAULT '' COMMENT '7. 직접기입 TEXT',
yb_kita VARCHAR(20) NOT NULL DEFAULT '' COMMENT '판독소견(직접기입)',
yb_pangubun VARCHAR(1) NOT NULL DEFAULT '' COMMENT '판정구분',
yb_pantext VARCHAR(20) NOT NULL DEFAULT '' COMMENT '판정기타TEXT',
yb_memo TEXT NOT NULL DEFAULT '' COMMENT '권고사항',
yb_inuser VARCHAR(20) NOT NULL COMMENT '등록자',
yb_indate DATETIME DEFAULT CURRENT_TIMESTAMP COMMENT '등록일',
yb_upuser VARCHAR(20) NOT NULL COMMENT '수정자',
yb_update DATETIME DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP COMMENT '수정일',
{2} 
{3}
) ]]>.Value

        ' Only yb_eiauto is indexed. Outside examlog this means a single row per yb_eiauto value,
        ' so a second insert for the same value is rejected. In examlog, repeats are allowed.
        sSQL = String.Format(sSQL, tbName, ybLog.GetField, ybLog.GetPrimary, If(isLogs, "INDEX eiIndex01(yb_eiauto)", "UNIQUE KEY uk(yb_eiauto)"))

        ' The text is handed over in its final form, after String.Format, before execution.
        _dbEngineService.AppendEngineQuery(sSQL)

        ' Executes on myCon. If the table already exists despite not being listed, IF NOT EXISTS
        ' makes this run change nothing.
        DB_EXECUTE(myCon, sSQL, dbName)

    End Sub

    ''' <summary>
    ''' Creates the wb_ table using the same guard and template steps as the other two methods. Rows
    ''' are keyed by wb_eiauto alone, and there are two parallel sets of findings columns, where the
    ''' j-prefixed set marks the duplicate case.
    ''' </summary>
    Private Sub ExamWombTableCreate(myCon As MySqlConnection, dbName As String, tbName As String)

        Dim sSQL As String = ""

        ' With no _dataTable loaded, the method returns before building any SQL.
        If _dataTable Is Nothing = True Then
            Exit Sub
        End If

        ' The lookup is an exact match on both names, so a table listed under a different database
        ' name is still created here.
        Dim rows = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", dbName, tbName))

        ' Creation only proceeds when the lookup returns zero rows.
        If rows.Length = 0 Then

        Else
            Exit Sub
        End If

        ' The examlog test is the only place the layout is chosen. Every other dbName gets the
        ' unique-key form.
        Dim isLogs As Boolean = dbName?.ToLower = "examlog"

        ' The "wb" prefix ties the Logs columns and primary key to this table's naming.
        Dim wbLog As New Logs("wb", isLogs)

        ' Columns without a DEFAULT, such as wb_eiauto, wb_inuser and wb_upuser, must be supplied
        ' on every insert. wb_indate and wb_update fill themselves, and wb_update also refreshes
        ' on each update.
        sSQL = <![CDATA[ 
CREATE TABLE IF NOT EXISTS {0} ( 
{1}
wb_eiauto BIGINT(20) NOT NULL COMMENT '건강검진 인적 오토',
wb_ymd VARCHAR(8) NOT NULL DEFAULT '' COMMENT '검진일자',
wb_panymd VARCHAR(8) NOT NULL DEFAULT '' COMMENT '판정일자',
wb_place VARCHAR(1) NOT NULL DEFAULT '' COMMENT '검진장소',
wb_prior VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '기존 자궁경부암 환자',
wb_fee VARCHAR(1) NOT NULL DEFAULT '' COMMENT '상담료',
wb_pwd VARCHAR(1) NOT NULL DEFAULT '' COMMENT '장애인편의관리 (0 또는 1)',
wb_gdoctor VARCHAR(12) NOT NULL DEFAULT '' COMMENT '검체채취 의사 이름',
wb_gmeonheo VARCHAR(10) NOT NULL DEFAULT '' COMMENT '검체채취 의사 면허번호',
wb_jdoctor VARCHAR(12) NOT NULL DEFAULT '' COMMENT '병리진단 의사 이름',
wb_jmeonheo VARCHAR(10) NOT NULL DEFAULT '' COMMENT '병리진단 의사 면허번호',
wb_pandoctor VARCHAR(12) NOT NULL DEFAULT '' COMMENT '판정의사 이름',
wb_panmeonheo VARCHAR(10) NOT NULL DEFAULT '' COMMENT '판정의사 면허번호',
wb_panjumin VARCHAR(96) NOT NULL DEFAULT '' COMMENT '판독의사 주민번호',
wb_duplicate VARCHAR(1) NOT NULL DEFAULT '' COMMENT '중복자궁 선택 유무',
wb_samplestatus VARCHAR(1) NOT NULL DEFAULT '' COMMENT '검체상태',
wb_presencecell VARCHAR(1) NOT NULL DEFAULT '' COMMENT '자궁경부 선상피세포',
wb_yujindan VARCHAR(1) NOT NULL DEFAULT '' COMMENT '유형별 진단',
wb_yujindantext VARCHAR(20) NOT NULL DEFAULT '' COMMENT '유형별 진단 TEXT',
wb_psangpi VARCHAR(1) NOT NULL DEFAULT '' COMMENT '편평상피',
wb_psangpicell VARCHAR(1) NOT NULL DEFAULT '' COMMENT '편평상피 세포이상',
wb_ssangpi VARCHAR(1) NOT NULL DEFAULT '' COMMENT '선상피',
wb_ssangpicell VARCHAR(1) NOT NULL DEFAULT '' COMMENT '선상피 세포이상',
wb_sogyeon VARCHAR(1) NOT NULL DEFAULT '' COMMENT '추가소견',
wb_sogyeontext VARCHAR(20) NOT NULL DEFAULT '' COMMENT '추가소견 TEXT',
wb_jsamplestatus VARCHAR(1) NOT NULL DEFAULT '' COMMENT '검체상태(중복)',
wb_jpresencecell VARCHAR(1) NOT NULL DEFAULT '' COMMENT '자궁경부 선상피세포(중복)',
wb_jyujindan VARCHAR(1) NOT NULL DEFAULT '' COMMENT '유형별 진단(중복)',
wb_jyujindantext VARCHAR(20) NOT NULL DEFAULT '' COMMENT '유형별 진단 TEXT(중복)',
wb_jpsangpi VARCHAR(1) NOT NULL DEFAULT '' COMMENT '편평상피(중복)',
wb_jpsangpicell VARCHAR(1) NOT NULL DEFAULT '' COMMENT '편평상피 세포이상(중복)',
wb_jssangpi VARCHAR(1) NOT NULL DEFAULT '' COMMENT '선상피(중복)',
wb_jssangpicell VARCHAR(1) NOT NULL DEFAULT '' COMMENT '선상피 세포이상(중복)',
wb_jsogyeon VARCHAR(1) NOT NULL DEFAULT '' COMMENT '추가소견(중복)',
wb_jsogyeontext VARCHAR(20) NOT NULL DEFAULT '' COMMENT '추가소견 TEXT(중복)',
wb_pangubun VARCHAR(1) NOT NULL DEFAULT '' COMMENT '판정구분',
wb_pantext VARCHAR(20) NOT NULL DEFAULT '' COMMENT '판정기타TEXT',
wb_memo TEXT NOT NULL DEFAULT '' COMMENT '권고사항',
wb_inuser VARCHAR(20) NOT NULL COMMENT '등록자',
wb_indate DATETIME DEFAULT CURRENT_TIMESTAMP COMMENT '등록일',
wb_upuser VARCHAR(20) NOT NULL COMMENT '수정자',
wb_update DATETIME DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP COMMENT '수정일',
{2} 
{3}
) ]]>.Value

        ' As with the yb_ table, only wb_eiauto is keyed. In examlog each save can add a row,
        ' while elsewhere a repeated wb_eiauto is refused.
        sSQL = String.Format(sSQL, tbName, wbLog.GetField, wbLog.GetPrimary, If(isLogs, "INDEX eiIndex01(wb_eiauto)", "UNIQUE KEY uk(wb_eiauto)"))

        ' The final statement is recorded before it runs, matching the order used by the other two
        ' creators.
        _dbEngineService.AppendEngineQuery(sSQL)

        ' Runs the CREATE on the caller's connection. Nothing is returned, so the caller learns of
        ' the outcome only through whatever DB_EXECUTE reports.
        DB_EXECUTE(myCon, sSQL, dbName)

    End Sub

End Class
