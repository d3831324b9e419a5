Option Strict On
Option Explicit On
Imports System
Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient

Partial Public Class clsConnection

    '엔진명에 따른 쿼리 변환기

    Private Sub ExamWiTableCreate(myCon As MySqlConnection, dbName As String, tbName As String)
        ' The finished statement is used twice: it is handed to the engine-query service and then
        ' executed on the connection, so both get identical text.
        Dim sqlCmd As String = ""
        Dim logQuery As Logs

        ' Without the table list, nothing is created or recorded. The method returns before it
        ' builds any SQL.
        If _dataTable Is Nothing Then Exit Sub
        ' Rows of _dataTable list existing tables by database (데이터베이스) and table name (테이블명). A
        ' match means the table is already known, so the method returns without recording or
        ' executing anything. For example, dbName "exam" with tbName "exam_wi" already listed
        ' skips the create.
        If _dataTable.Select($"데이터베이스 = '{dbName}' AND 테이블명 = '{tbName}'").Length > 0 Then Exit Sub

        ' The comparison is case-insensitive, so "ExamLog" and "EXAMLOG" both count as the log
        ' database. A Nothing dbName gives Nothing from the ?. call, which VB string equality
        ' treats as empty, so the result is False.
        Dim isLogYn As Boolean = dbName?.ToLower() = "examlog"

        ' Logs gets the column prefix "wi" and the log flag. Its GetField text goes before the
        ' first wi_ column and its GetPrimary text goes after wi_update, just ahead of the index
        ' clause. Those fragments must therefore join the surrounding column list with valid
        ' commas.
        logQuery = New Logs("wi", isLogYn)

        ' The last clause decides how rows per exam are limited. In the log database, (wi_eiauto,
        ' wi_gubun) gets a plain index, so the same exam and type may appear many times. Elsewhere
        ' a UNIQUE KEY allows one row per pair. For example, a second row with eiauto 1001 and
        ' gubun "15" is rejected in the main database but kept in examlog. wi_update is refreshed
        ' by the server on every row update.
        sqlCmd = $" 
CREATE TABLE IF NOT EXISTS {tbName} ( 
{logQuery.GetField}
wi_eiauto BIGINT(20) NOT NULL COMMENT '건강검진 인적정보 Auto',
wi_gubun VARCHAR(2) NOT NULL DEFAULT '' COMMENT '15: 위내시경, 04: 위장조영',
wi_ymd VARCHAR(8) NOT NULL DEFAULT '' COMMENT '검진일자',
wi_place VARCHAR(1) NOT NULL DEFAULT '' COMMENT '검진장소',
wi_pangubun VARCHAR(1) NOT NULL DEFAULT '' COMMENT '판정구분',
wi_pantext VARCHAR(20) NOT NULL DEFAULT '' COMMENT '판정기타TEXT',
wi_jojic VARCHAR(1) NOT NULL DEFAULT '' COMMENT '위내시경: 조직검사',
wi_jindandoctor VARCHAR(12) NOT NULL DEFAULT '' COMMENT '위내시경 병리의사',
wi_jindanmeonheo VARCHAR(10) NOT NULL DEFAULT '' COMMENT '위내시경 병리의사면허번호',
wi_doctor VARCHAR(12) NOT NULL DEFAULT '' COMMENT '검사의사 또는 판독의사 이름',
wi_meonheo VARCHAR(10) NOT NULL DEFAULT '' COMMENT '검사의사 또는 판독의사 면허번호',
wi_joyung VARCHAR(1) NOT NULL DEFAULT '' COMMENT '위장조영: 조영제',
wi_method VARCHAR(1) NOT NULL DEFAULT '' COMMENT '1: 직촬, 2: CR/DR (위장조영만 적용)',
wi_pacs_request VARCHAR(1) NOT NULL DEFAULT '' COMMENT '1: 유, 2: 무 (위장조영만 적용)',
wi_panymd VARCHAR(8) NOT NULL DEFAULT '' COMMENT '판정일자',
wi_pandoctor VARCHAR(12) NOT NULL DEFAULT '' COMMENT '판정의사 이름',
wi_panmeonheo VARCHAR(10) NOT NULL DEFAULT '' COMMENT '판정의사 면허번호',
wi_panjumin VARCHAR(96) NOT NULL DEFAULT '' COMMENT '검사의사 또는 판독의사 주민번호',
wi_pandock VARCHAR(1) NOT NULL DEFAULT '' COMMENT '판독의뢰여부(위장조영검사)',
wi_pwd VARCHAR(1) NOT NULL DEFAULT '' COMMENT '장애인편의관리 (0 또는 1)',
wi_sogyeon1 VARCHAR(2) NOT NULL DEFAULT '' COMMENT '관찰소견',
wi_sogyeon1_1 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '관찰소견 1-1',
wi_sogyeon1_2 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '관찰소견 1-2',
wi_sogyeon1_3 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '관찰소견 1-3',
wi_sogyeon1_4 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '관찰소견 1-4',
wi_sogyeon1_5 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '관찰소견 1-5',
wi_sogyeon1_6 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '관찰소견 1-6',
wi_sogyeon1_7 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '관찰소견 1-7',
wi_sogyeon1_8 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '관찰소견 1-8',
wi_sogyeon2 VARCHAR(2) NOT NULL DEFAULT '' COMMENT '관찰소견',
wi_sogyeon2_1 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '관찰소견 2-1',
wi_sogyeon2_2 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '관찰소견 2-2',
wi_sogyeon2_3 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '관찰소견 2-3',
wi_sogyeon2_4 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '관찰소견 2-4',
wi_sogyeon2_5 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '관찰소견 2-5',
wi_sogyeon2_6 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '관찰소견 2-6',
wi_sogyeon2_7 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '관찰소견 2-7',
wi_sogyeon2_8 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '관찰소견 2-8',
wi_sogyeon3 VARCHAR(2) NOT NULL DEFAULT '' COMMENT '관찰소견',
wi_sogyeon3_1 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '관찰소견 3-1',
wi_sogyeon3_2 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '관찰소견 3-2',
wi_sogyeon3_3 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '관찰소견 3-3',
wi_sogyeon3_4 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '관찰소견 3-4',
wi_sogyeon3_5 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '관찰소견 3-5',
wi_sogyeon3_6 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '관찰소견 3-6',
wi_sogyeon3_7 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '관찰소견 3-7',
wi_sogyeon3_8 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '관찰소견 3-8',
wi_etc1 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '기타 1',
wi_etc2 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '기타 2',
wi_etc3 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '기타 3',
wi_etc4 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '기타 4',
wi_etc5 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '기타 5',
wi_etc6 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '기타 6',
wi_etc7 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '기타 7',
wi_etc8 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '기타 8',
wi_etc8_text VARCHAR(20) NOT NULL DEFAULT '' COMMENT '기타 8 TEXT',
wi_memo TEXT NOT NULL DEFAULT '' COMMENT '권고사항',
wi_prior VARCHAR(1) NOT NULL DEFAULT '' COMMENT '기존 위암 환자',
wi_fee VARCHAR(1) NOT NULL DEFAULT '' COMMENT '상담료',
wi_panjeung VARCHAR(1) NOT NULL DEFAULT '' COMMENT '판정',
wi_reusable VARCHAR(1) NOT NULL DEFAULT '' COMMENT '포셉(재사용 1회용)',
wi_cancer7_1_1 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '1-1 관상샘암종(고분화)',
wi_cancer7_1_2 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '1-2 (중분화)',
wi_cancer7_1_3 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '1-3 (저분화)',
wi_cancer7_2 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '2. 유두상샘암종',
wi_cancer7_3 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '3. 반지세포암종',
wi_cancer7_4 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '4. 점액(샘)암종',
wi_cancer7_5 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '5. 샘편평상피암종',
wi_cancer7_6 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '6. 편평상피암종',
wi_cancer7_7 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '7. 소세포암종',
wi_cancer7_8 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '8. 미분화암종',
wi_cancer7_9 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '9. 신경내분비종양',
wi_cancer7_10_1 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '10-1. 위림프종(저도)',
wi_cancer7_10_2 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '10-2. 위림프종(고도)',
wi_cancer7_11 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '11. 직접기입',
wi_cancer7_11text VARCHAR(20) NOT NULL DEFAULT '' COMMENT '11. 직접기입 기타 TEXT',
wi_etc8_1 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '1. 위의비상피성종양',
wi_etc8_2 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '2. 위의비상피성종양',
wi_etc8_3 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '3. 식도암종',
wi_etc8_4 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '4. 식도점막하종양',
wi_etc8_5 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '5. 십이지장궤양',
wi_etc8_6 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '6. 십이지장암종',
wi_etc8_7 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '7. 십이지장점막하종양',
wi_etc8_8 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '8. 직접기입',
wi_etc8_8text VARCHAR(20) NOT NULL DEFAULT '' COMMENT '8. 직접기입 Text',
wi_inuser VARCHAR(20) NOT NULL DEFAULT '' COMMENT '등록자',
wi_indate DATETIME DEFAULT CURRENT_TIMESTAMP COMMENT '등록일',
wi_upuser VARCHAR(20) NOT NULL DEFAULT '' COMMENT '수정자',
wi_update DATETIME DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP COMMENT '수정일',
{logQuery.GetPrimary} 
{If(isLogYn, "INDEX eiIndex01(wi_eiauto, wi_gubun)", "UNIQUE KEY uk(wi_eiauto, wi_gubun)")}
) "

        ' The query is appended before DB_EXECUTE runs. It is therefore recorded even when
        ' execution raises an error.
        _dbEngineService.AppendEngineQuery(sqlCmd)

        ' dbName is passed along with the connection, so the statement runs against the same
        ' database that the existence check and the log flag were based on.
        Call DB_EXECUTE(myCon, sqlCmd, dbName)

    End Sub

    ''' <summary>
    ''' This follows the same sequence as ExamWiTableCreate with the "gan" prefix: check the table
    ''' list, pick the log flag, build the SQL, record it, then execute. A change to one method's
    ''' guards or index rule usually belongs in both.
    ''' </summary>
    Private Sub ExamGanTableCreate(myCon As MySqlConnection, dbName As String, tbName As String)
        ' This is built once and reused for both the engine service and execution.
        Dim sqlCmd As String = ""
        Dim logQuery As Logs
        ' With no table list, the method returns at once, so no gan table is created or recorded.
        If _dataTable Is Nothing Then Exit Sub
        ' The filter matches one database and table pair in the list. Any hit skips creation, the
        ' same as for the wi table.
        If _dataTable.Select($"데이터베이스 = '{dbName}' AND 테이블명 = '{tbName}'").Length > 0 Then Exit Sub

        ' Only a database named examlog, in any letter case, switches to log mode. A Nothing name
        ' counts as not log.
        Dim isLogYn As Boolean = dbName?.ToLower() = "examlog"

        ' The "gan" prefix is passed to Logs. The fragments it returns are placed at the start of
        ' the column list and just before the index clause.
        logQuery = New Logs("gan", isLogYn)

        ' gan_memo is NOT NULL with no DEFAULT, so inserts must supply it, unlike wi_memo. The
        ' gan_lesionsize columns are DECIMAL(3,1), which holds one decimal place between -99.9 and
        ' 99.9, so a size of 12.34 is stored as 12.3. As with wi, log mode keeps many rows per
        ' (gan_eiauto, gan_gubun), while other databases allow one.
        sqlCmd = $" 
CREATE TABLE IF NOT EXISTS {tbName} ( 
{logQuery.GetField}
gan_eiauto BIGINT(20) NOT NULL COMMENT 'Exam ID',
gan_gubun VARCHAR(2) NOT NULL DEFAULT '' COMMENT '08: 상반기, 11: 하반기',
gan_ymd VARCHAR(8) NOT NULL DEFAULT '' COMMENT '검진일자',
gan_panymd VARCHAR(8) NOT NULL DEFAULT '' COMMENT '판정일자',
gan_place VARCHAR(1) NOT NULL DEFAULT '' COMMENT '검진장소',
gan_prior VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '기존 위암 환자',
gan_fee VARCHAR(1) NOT NULL DEFAULT '' COMMENT '상담료',
gan_pwd VARCHAR(1) NOT NULL DEFAULT '' COMMENT '장애인편의관리 (0 또는 1)',
gan_doctor VARCHAR(12) NOT NULL DEFAULT '' COMMENT '검사의사 또는 판독의사 이름',
gan_meonheo VARCHAR(10) NOT NULL DEFAULT '' COMMENT '검사의사 또는 판독의사 면허번호',
gan_pandoctor VARCHAR(12) NOT NULL DEFAULT '' COMMENT '판정의사 이름',
gan_panmeonheo VARCHAR(10) NOT NULL DEFAULT '' COMMENT '판정의사 면허번호',
gan_panjumin VARCHAR(96) NOT NULL DEFAULT '' COMMENT '검사의사 또는 판독의사 주민번호',
gan_afp VARCHAR(1) NOT NULL DEFAULT '' COMMENT '혈청알파태아단백검사',
gan_general VARCHAR(1) NOT NULL DEFAULT '' COMMENT '혈청알파태아단백검사 일반',
gan_precision_value VARCHAR(6) NOT NULL DEFAULT '' COMMENT '혈청알파태아단백검사 정밀 값',
gan_precision_unit VARCHAR(1) NOT NULL DEFAULT '' COMMENT '혈청알파태아단백검사 정밀 단위',
gan_standards VARCHAR(6) NOT NULL DEFAULT '' COMMENT '혈청알파태아단백검사 기준치',
gan_sogyeon1 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '소견 1',
gan_sogyeon2 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '소견 2',
gan_sogyeon3 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '소견 3',
gan_sogyeon4 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '소견 4',
gan_sogyeon5 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '소견 5',
gan_sogyeon6 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '소견 6',
gan_sogyeon7 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '소견 7',
gan_liver1_1 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '간 소견 1-1',
gan_liver1_2 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '간 소견 1-2',
gan_liver1_3 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '간 소견 1-3',
gan_liver1_4 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '간 소견 1-4',
gan_liver1_5 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '간 소견 1-5',
gan_liver1_6 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '간 소견 1-6',
gan_liver1_7 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '간 소견 1-7',
gan_liver1_8 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '간 소견 1-8',
gan_liver2_1 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '간 소견 2-1',
gan_liver2_2 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '간 소견 2-2',
gan_liver2_3 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '간 소견 2-3',
gan_liver2_4 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '간 소견 2-4',
gan_liver2_5 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '간 소견 2-5',
gan_liver2_6 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '간 소견 2-6',
gan_liver2_7 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '간 소견 2-7',
gan_liver2_8 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '간 소견 2-8',
gan_lesionsize1 DECIMAL(3, 1) NOT NULL DEFAULT 0.0 COMMENT '병변 크기 1',
gan_lesionsize2 DECIMAL(3, 1) NOT NULL DEFAULT 0.0 COMMENT '병변 크기 2',
gan_lesionsize3 DECIMAL(3, 1) NOT NULL DEFAULT 0.0 COMMENT '병변 크기 3',
gan_etc1 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '기타 1',
gan_etc2 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '기타 2',
gan_etc3 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '기타 3',
gan_etc4 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '기타 4',
gan_etc5 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '기타 5',
gan_etc6 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '기타 6',
gan_etc6text VARCHAR(20) NOT NULL DEFAULT '' COMMENT '기타 6 TEXT',
gan_etc7 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '기타 7',
gan_etc7text VARCHAR(20) NOT NULL DEFAULT '' COMMENT '기타 7 TEXT',
gan_pangubun VARCHAR(1) NOT NULL DEFAULT '' COMMENT '판정구분',
gan_pantext VARCHAR(20) NOT NULL DEFAULT '' COMMENT '판정기타TEXT',
gan_memo TEXT NOT NULL COMMENT '권고사항',
gan_inuser VARCHAR(20) NOT NULL DEFAULT '' COMMENT '입력 사용자',
gan_indate DATETIME DEFAULT CURRENT_TIMESTAMP COMMENT '등록일',
gan_upuser VARCHAR(20) NOT NULL DEFAULT '' COMMENT '수정자',
gan_update DATETIME DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP COMMENT '수정일',
{logQuery.GetPrimary} 
{If(isLogYn, "INDEX eiIndex01(gan_eiauto, gan_gubun)", "UNIQUE KEY uk(gan_eiauto, gan_gubun)")}
) "

        ' The statement is recorded before it runs, matching the order used for the wi table.
        _dbEngineService.AppendEngineQuery(sqlCmd)

        ' This runs on the caller's open MySqlConnection. The method does not open or close it.
        Call DB_EXECUTE(myCon, sqlCmd, dbName)

    End Sub

End Class
