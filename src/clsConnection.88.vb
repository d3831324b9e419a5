' Creates three MySQL tables, each through the same check-build-record-execute sequence: one of
' questionnaire-style answer codes, one of measurements, lab results and judgement flags, and one
' of nine scored items. Each method first looks up the database and table name in the cached
' _dataTable listing. It returns early when the table is already listed or when no listing has
' been loaded. Otherwise it builds a CREATE TABLE IF NOT EXISTS statement, taking its leading
' columns and primary-key clause from a Logs object built from a column prefix and an examlog
' flag. It records the statement with _dbEngineService and then runs it through DB_EXECUTE on the
' given connection.
Imports MySql.Data.MySqlClient
Imports ConvenientLib
Imports pelnodexVarSetup

Partial Public Class clsConnection

    ''' <summary>
    ''' Creates the table whose gq_ columns hold answer codes for disease and medication history,
    ''' smoking, drinking amounts per beverage and unit, exercise days and times, and elderly
    ''' function items. Unlike the other two creators, it wraps all its work in Try, so any failure
    ''' is shown in a message box instead of reaching the caller.
    ''' </summary>
    Private Sub ExamGenquestionnaireTableCreate(myCon As MySqlConnection, dbName As String, tbName As String)
        Try
            Dim sQuery As String = ""
            ' Nothing is created until _dataTable has been loaded, so the cached table listing
            ' must be filled before this method is called. A null listing ends the method
            ' silently.
            If _dataTable Is Nothing Then Return
            ' Single quotes are doubled because the DataTable filter expression uses quoted string
            ' literals. For example, a name o'x becomes 'o''x' in the filter instead of ending the
            ' literal early.
            Dim dRows = _dataTable.Select($"데이터베이스 = '{dbName?.Replace("'", "''")}' AND 테이블명 = '{tbName?.Replace("'", "''")}'")
            ' Any matching row means the table is already known, so neither the query record nor
            ' the server receives a statement.
            If dRows.Length > 0 Then Exit Sub

            ' The match on the database name ignores letter case, so ExamLog and EXAMLOG both
            ' select the log layout. A null dbName compares as False, so the non-log layout is
            ' used.
            Dim isLogs As Boolean = (dbName?.ToLower = "examlog")
            ' The Logs instance supplies the text spliced in before the first column (GetField)
            ' and the key clause after the last column (GetPrimary), using gq as the prefix. Its
            ' output therefore has to fit the comma placement in the statement below.
            Dim logGQ = New Logs("gq", isLogs)

            ' Backticks in the table name are doubled so the name stays one quoted MySQL
            ' identifier. Disease and medication flags default to '0', and answer and count
            ' columns default to empty, so an insert may omit them. The last clause depends on
            ' isLogs. A log database gets a plain index on gq_eiauto, which allows many rows per
            ' value. Any other database gets a unique key, so a second row with the same gq_eiauto
            ' is rejected.
            sQuery = $" 
CREATE TABLE IF NOT EXISTS `{tbName?.Replace("`", "``")}` ( 
{logGQ.GetField}
gq_eiauto BIGINT(20) NOT NULL COMMENT '인적 오토',
gq_dis1_1 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '뇌졸중(중풍) -질환진단',
gq_dis1_2 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '심근경색 협심증',
gq_dis1_3 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '고혈압',
gq_dis1_4 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '당뇨병',
gq_dis1_5 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '이상지질혈증',
gq_dis1_6 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '폐결핵',
gq_dis1_7 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '기타(암포함)',
gq_med1_1 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '뇌졸중(중풍) - 질환약물',
gq_med1_2 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '심근경색 협심증',
gq_med1_3 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '고혈압',
gq_med1_4 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '당뇨병',
gq_med1_5 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '이상지질혈증',
gq_med1_6 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '폐결핵',
gq_med1_7 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '기타(암포함)',
gq_dis2_1 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '질환 2번 문항 뇌졸중(중풍)',
gq_dis2_2 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '질환 2번 문항 심근경색/협심증',
gq_dis2_3 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '질환 2번 문항 고혈압',
gq_dis2_4 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '질환 2번 문항 당뇨병',
gq_dis2_5 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '질환 2번 문항 기타(암포함)',
gq_dis3 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '질환 3번 문항',
gq_smoking4 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '흡연 4번 문항',
gq_smoking4_1 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '흡연 4_1번 문항',
gq_smoking_total4_1 VARCHAR(2) NOT NULL DEFAULT '' COMMENT '흡연 4_1번 총 몇년',
gq_smoking_g4_1 VARCHAR(3) NOT NULL DEFAULT '' COMMENT '흡연 4_1번 하루 평균 개비',
gq_smoking_y4_1 VARCHAR(2) NOT NULL DEFAULT '' COMMENT '흡연 4_1번 끊은지 몇년',
gq_smoking5 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '흡연 5 번 문항',
gq_smoking5_1 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '흡연 5_1번 문항',
gq_smoking_total5_1 VARCHAR(2) NOT NULL DEFAULT '' COMMENT '흡연 5_1번 총 몇년',
gq_smoking_g5_1 VARCHAR(3) NOT NULL DEFAULT '' COMMENT '흡연 5_1번 하루 평균 개비',
gq_smoking_y5_1 VARCHAR(2) NOT NULL DEFAULT '' COMMENT '흡연 5_1번 끊은지 몇년',
gq_smoking6 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '흡연 6번 문항',
gq_smoking6_1 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '흡연 6_1번 문항',
gq_alcohol_jugi VARCHAR(1) NOT NULL DEFAULT '' COMMENT '음주 주기',
gq_alcohol7 VARCHAR(3) NOT NULL DEFAULT '' COMMENT '음주 횟수',
gq_beerj7_1 VARCHAR(6) NOT NULL DEFAULT '' COMMENT '음주 맥주 7_1 잔',
gq_beerb7_1 VARCHAR(6) NOT NULL DEFAULT '' COMMENT '음주 맥주 7_1 병',
gq_beerc7_1 VARCHAR(6) NOT NULL DEFAULT '' COMMENT '음주 맥주 7_1 캔',
gq_beercc7_1 VARCHAR(6) NOT NULL DEFAULT '' COMMENT '음주 맥주 7_1 CC',
gq_sojuj7_1 VARCHAR(6) NOT NULL DEFAULT '' COMMENT '음주 소주 7_1 잔',
gq_sojub7_1 VARCHAR(6) NOT NULL DEFAULT '' COMMENT '음주 소주 7_1 병',
gq_sojuc7_1 VARCHAR(6) NOT NULL DEFAULT '' COMMENT '음주 소주 7_1 캔',
gq_sojucc7_1 VARCHAR(6) NOT NULL DEFAULT '' COMMENT '음주 소주 7_1 CC',
gq_whiskeyj7_1 VARCHAR(6) NOT NULL DEFAULT '' COMMENT '음주 양주 7_1 잔',
gq_whiskeyb7_1 VARCHAR(6) NOT NULL DEFAULT '' COMMENT '음주 양주 7_1 병',
gq_whiskeyc7_1 VARCHAR(6) NOT NULL DEFAULT '' COMMENT '음주 양주 7_1 캔',
gq_whiskeycc7_1 VARCHAR(6) NOT NULL DEFAULT '' COMMENT '음주 양주 7_1 CC',
gq_makgeollij7_1 VARCHAR(6) NOT NULL DEFAULT '' COMMENT '음주 막걸리 7_1 잔',
gq_makgeollib7_1 VARCHAR(6) NOT NULL DEFAULT '' COMMENT '음주 막걸리 7_1 병',
gq_makgeollic7_1 VARCHAR(6) NOT NULL DEFAULT '' COMMENT '음주 막걸리 7_1 캔',
gq_makgeollicc7_1 VARCHAR(6) NOT NULL DEFAULT '' COMMENT '음주 막걸리 7_1 CC',
gq_winej7_1 VARCHAR(6) NOT NULL DEFAULT '' COMMENT '음주 와인 7번_1 잔',
gq_wineb7_1 VARCHAR(6) NOT NULL DEFAULT '' COMMENT '음주 와인 7번_1 병',
gq_winec7_1 VARCHAR(6) NOT NULL DEFAULT '' COMMENT '음주 와인 7번_1 캔',
gq_winecc7_1 VARCHAR(6) NOT NULL DEFAULT '' COMMENT '음주 와인 7번_1 CC',
gq_beerj7_2 VARCHAR(6) NOT NULL DEFAULT '' COMMENT '음주 맥주 7_2 잔',
gq_beerb7_2 VARCHAR(6) NOT NULL DEFAULT '' COMMENT '음주 맥주 7_2 병',
gq_beerc7_2 VARCHAR(6) NOT NULL DEFAULT '' COMMENT '음주 맥주 7_2 캔',
gq_beercc7_2 VARCHAR(6) NOT NULL DEFAULT '' COMMENT '음주 맥주 7_2 CC',
gq_sojuj7_2 VARCHAR(6) NOT NULL DEFAULT '' COMMENT '음주 소주 7_2 잔',
gq_sojub7_2 VARCHAR(6) NOT NULL DEFAULT '' COMMENT '음주 소주 7_2 병',
gq_sojuc7_2 VARCHAR(6) NOT NULL DEFAULT '' COMMENT '음주 소주 7_2 캔',
gq_sojucc7_2 VARCHAR(6) NOT NULL DEFAULT '' COMMENT '음주 소주 7_2 CC',
gq_whiskeyj7_2 VARCHAR(6) NOT NULL DEFAULT '' COMMENT '음주 양주 7_2 잔',
gq_whiskeyb7_2 VARCHAR(6) NOT NULL DEFAULT '' COMMENT '음주 양주 7_2 병',
gq_whiskeyc7_2 VARCHAR(6) NOT NULL DEFAULT '' COMMENT '음주 양주 7_2 캔',
gq_whiskeycc7_2 VARCHAR(6) NOT NULL DEFAULT '' COMMENT '음주 양주 7_2 CC',
gq_makgeollij7_2 VARCHAR(6) NOT NULL DEFAULT '' COMMENT '음주 막걸리 7_2 잔',
gq_makgeollib7_2 VARCHAR(6) NOT NULL DEFAULT '' COMMENT '음주 막걸리 7_2 병',
gq_makgeollic7_2 VARCHAR(6) NOT NULL DEFAULT '' COMMENT '음주 막걸리 7_2 캔',
gq_makgeollicc7_2 VARCHAR(6) NOT NULL DEFAULT '' COMMENT '음주 막걸리 7_2 CC',
gq_winej7_2 VARCHAR(6) NOT NULL DEFAULT '' COMMENT '음주 와인 7번_2 잔',
gq_wineb7_2 VARCHAR(6) NOT NULL DEFAULT '' COMMENT '음주 와인 7번_2 병',
gq_winec7_2 VARCHAR(6) NOT NULL DEFAULT '' COMMENT '음주 와인 7번_2 캔',
gq_winecc7_2 VARCHAR(6) NOT NULL DEFAULT '' COMMENT '음주 와인 7번_2 CC',
gq_exday8_1 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '운동 8_1 문항 일수',
gq_extime8_2 VARCHAR(2) NOT NULL DEFAULT '' COMMENT '운동 8_2 문항 시간',
gq_exmin8_2 VARCHAR(2) NOT NULL DEFAULT '' COMMENT '운동 8_2 문항 몇분',
gq_exday9_1 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '운동 9_1 문항 일',
gq_extime9_2 VARCHAR(2) NOT NULL DEFAULT '' COMMENT '운동 9_2 문항 시간',
gq_exmin9_2 VARCHAR(2) NOT NULL DEFAULT '' COMMENT '운동 9_2 문항 분',
gq_exday10 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '운동 10 문항 일수',
gq_noin1 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '노인기능평가 문항1',
gq_noin2 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '노인기능평가 문항2',
gq_noin3_1 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '노인기능평가 문항3_1',
gq_noin3_2 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '노인기능평가 문항3_2',
gq_noin3_3 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '노인기능평가 문항3_3',
gq_noin3_4 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '노인기능평가 문항3_4',
gq_noin3_5 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '노인기능평가 문항3_5',
gq_noin3_6 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '노인기능평가 문항3_6',
gq_noin4 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '노인기능평가 문항4',
gq_noin5 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '노인기능평가 문항5',
gq_inuser VARCHAR(20) DEFAULT '' COMMENT '등록자',
gq_indate DATETIME COMMENT '등록일',
gq_upuser VARCHAR(20) DEFAULT '' NOT NULL COMMENT '수정자',
gq_update DATETIME COMMENT '수정일',
{logGQ.GetPrimary} 
{If(isLogs, "INDEX eiIndex01(gq_eiauto)", "UNIQUE KEY (gq_eiauto)")}
) "

            ' The statement is appended to the engine query record before it runs, so it is
            ' recorded even when DB_EXECUTE then fails.
            _dbEngineService.AppendEngineQuery(sQuery)

            ' IF NOT EXISTS keeps this step from failing when the table exists on the server but
            ' was missing from _dataTable.
            DB_EXECUTE(myCon, sQuery, dbName)
        Catch ex As Exception
            ' The full exception text, including the stack trace, is shown and the error is
            ' swallowed. The caller gets no signal that creation failed.
            MsgBox($"{ex}")
        End Try
    End Sub

    ''' <summary>
    ''' Builds the table of eg_ columns for body measurements, lab values, test results, doctor and
    ''' notification details, and judgement flags. It follows the same order as the gq creator but
    ''' has no Try block. Exceptions from the filter, the Logs object or DB_EXECUTE therefore
    ''' propagate to the caller.
    ''' </summary>
    Private Sub ExamGeneralTableCreate(myCon As MySqlConnection, dbName As String, tbName As String)
        ' The query text starts empty and is filled only after both early-exit checks pass.
        Dim sQuery As String = ""
        ' Returns without creating anything when no table listing is loaded.
        If _dataTable Is Nothing Then Return

        ' This is the same filter as in the other creators: quotes are doubled, and a row must
        ' match both the database and the table name to count as existing.
        Dim dRows = _dataTable.Select($"데이터베이스 = '{dbName?.Replace("'", "''")}' AND 테이블명 = '{tbName?.Replace("'", "''")}'")
        ' A listed table ends the method before any query is built or recorded.
        If dRows.Length > 0 Then Exit Sub

        ' Only a database named examlog, in any letter case, selects the log layout. A null name
        ' selects the regular layout.
        Dim isLogs As Boolean = (dbName?.ToLower = "examlog")
        ' eg is the column prefix passed to the Logs object for its generated field and key text.
        Dim logEG = New Logs("eg", isLogs)

        ' Measurement columns are NOT NULL with no DEFAULT, so inserts must supply them.
        ' DECIMAL(4,1) holds at most 999.9, DECIMAL(3,1) at most 99.9 (hemoglobin), and
        ' DECIMAL(2,1) at most 9.9 (vision). For example, a hemoglobin of 100.0 does not fit.
        ' eg_p_anormal defaults to '1' while the other judgement flags default to '0'. Here
        ' GetPrimary follows the comma after eg_update on the same line.
        sQuery = $" 
CREATE TABLE IF NOT EXISTS `{tbName?.Replace("`", "``")}` ( 
{logEG.GetField}
eg_eiauto BIGINT NOT NULL COMMENT '인적 오토값',
eg_status VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '결과 상태',
eg_a_height DECIMAL(4,1) NOT NULL COMMENT '키 (cm)',
eg_a_weight DECIMAL(4,1) NOT NULL COMMENT '몸무게 (kg)',
eg_a_lvision DECIMAL(2,1) NOT NULL COMMENT '좌측 시력',
eg_a_rvision DECIMAL(2,1) NOT NULL COMMENT '우측 시력',
eg_a_vision_status VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '시력 교정 여부',
eg_a_lhearing VARCHAR(1) NOT NULL DEFAULT '' COMMENT '좌측 청력',
eg_a_rhearing VARCHAR(1) NOT NULL DEFAULT '' COMMENT '우측 청력',
eg_a_hearing_status VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '청력 교정 여부',
eg_a_waist DECIMAL(4,1) NOT NULL COMMENT '허리 둘레',
eg_a_bmi DECIMAL(4,1) NOT NULL COMMENT '체질량 지수',
eg_a_pressure_max INT NOT NULL COMMENT '최대 혈압',
eg_a_pressure_min INT NOT NULL COMMENT '최소 혈압',
eg_b_yodanbaeg VARCHAR(1) NOT NULL DEFAULT '' COMMENT '요단백',
eg_c_hemoglobin DECIMAL(3,1) NOT NULL COMMENT '혈색소',
eg_c_fasting_glucose INT NOT NULL COMMENT '공복 혈당',
eg_c_total_cholesterol INT NOT NULL COMMENT '총 콜레스테롤',
eg_c_neutral_fat INT NOT NULL COMMENT '중성지방',
eg_c_hdl INT NOT NULL COMMENT 'HDL 콜레스테롤',
eg_c_ldl INT NOT NULL COMMENT 'LDL 콜레스테롤',
eg_c_ldl_value INT NOT NULL COMMENT 'LDL 콜레스테롤 실측정값',
eg_c_serum_creatinine DECIMAL(4,1) NOT NULL COMMENT '혈청 크레아티닌',
eg_c_ast INT NOT NULL COMMENT 'AST(SGOT)',
eg_c_alt INT NOT NULL COMMENT 'ALT(SGPT)',
eg_c_gtp INT NOT NULL COMMENT '감마지피티(y-GFR)',
eg_c_gfr_method VARCHAR(1) NOT NULL DEFAULT '' COMMENT '신사구체 여과율 산출방법',
eg_c_gfr_value INT NOT NULL COMMENT '신사구체 여과율',
eg_d_heptest_type VARCHAR(1) NOT NULL DEFAULT '' COMMENT 'B형 간염표면항원 검사유형',
eg_d_npr VARCHAR(1) NOT NULL DEFAULT '' COMMENT 'B형 간염표면항원 검사결과',
eg_d_ptv VARCHAR(6) NOT NULL DEFAULT '' COMMENT 'B형 간염표면항원 검사수치(정밀값)',
eg_d_ptc VARCHAR(6) NOT NULL DEFAULT '' COMMENT 'B형 간염표면항원 기준치',
eg_d_hepant_test_type VARCHAR(1) NOT NULL DEFAULT '' COMMENT 'B형 간염표면항체 검사유형',
eg_d_apr VARCHAR(1) NOT NULL DEFAULT '' COMMENT 'B형 간염표면항체 검사결과',
eg_d_aptv VARCHAR(6) NOT NULL DEFAULT '' COMMENT 'B형 간염표면항체 검사수치(정밀값)',
eg_d_aptc VARCHAR(6) NOT NULL DEFAULT '' COMMENT 'B형 간염표면항체 기준치',
eg_d_heptest_result VARCHAR(1) NOT NULL DEFAULT '' COMMENT 'B형 간염검사결과',
eg_e_hajigineung INT NOT NULL COMMENT '하지 기능',
eg_e_bohaeng VARCHAR(1) NOT NULL DEFAULT '' COMMENT '보행 장애',
eg_e_equity VARCHAR(1) NOT NULL DEFAULT '' COMMENT '평형성 검사 방법',
eg_e_equity_result INT NOT NULL COMMENT '노검사 형평성 검사 결과',
eg_f_shotgubun VARCHAR(1) NOT NULL DEFAULT '' COMMENT '촬영 구분',
eg_f_pandogexist VARCHAR(1) NOT NULL DEFAULT '' COMMENT '판독 결과여부',
eg_f_pandogresult VARCHAR(2) NOT NULL DEFAULT '' COMMENT '판독 결과',
eg_g_request VARCHAR(1) NOT NULL DEFAULT '' COMMENT '검사 의뢰 여부',
eg_g_yoyangkiho VARCHAR(8) NOT NULL DEFAULT '' COMMENT '의뢰 기관 기호',
eg_g_bonemethod VARCHAR(1) NOT NULL DEFAULT '' COMMENT '검사 방법',
eg_g_boneresult VARCHAR(1) NOT NULL DEFAULT '' COMMENT '검사결과',
eg_g_measurementsite VARCHAR(1) NOT NULL DEFAULT '' COMMENT '측정 부위',
eg_g_scoret DECIMAL(4,1) NOT NULL COMMENT 'T 점수',
eg_j_pastjindan VARCHAR(1) NOT NULL DEFAULT '' COMMENT '과거병력 진단 유무',
eg_j_pastcure VARCHAR(1) NOT NULL DEFAULT '' COMMENT '과거병력 약물치료 유무',
eg_j_smoking VARCHAR(1) NOT NULL DEFAULT '' COMMENT '생활습관 금연유무',
eg_j_alcohol VARCHAR(1) NOT NULL DEFAULT '' COMMENT '생활습관 음주유무',
eg_j_physical VARCHAR(1) NOT NULL DEFAULT '' COMMENT '생활습관 신체활동유무',
eg_j_exercise VARCHAR(1) NOT NULL DEFAULT '' COMMENT '생활습관 근력운동유무',
eg_j_gumjinymd VARCHAR(8) NOT NULL DEFAULT '' COMMENT '검진일자',
eg_j_panjeongymd VARCHAR(8) NOT NULL DEFAULT '' COMMENT '판정일자',
eg_j_placegubun VARCHAR(1) NOT NULL DEFAULT '' COMMENT '검진장소구분',
eg_j_resultmethod VARCHAR(1) NOT NULL DEFAULT '' COMMENT '검진통보방법',
eg_j_resultmethodymd VARCHAR(8) NOT NULL DEFAULT '' COMMENT '결과통보일',
eg_j_pdoctormeonheo VARCHAR(10) NOT NULL DEFAULT '' COMMENT '판정의사 면허번호',
eg_j_pdoctorname VARCHAR(12) NOT NULL DEFAULT '' COMMENT '판정의사 이름',
eg_j_pdoctorjumin VARCHAR(96) NOT NULL DEFAULT '' COMMENT '판정의사 주민등록번호',
eg_j_jdoctormeonheo VARCHAR(10) NOT NULL DEFAULT '' COMMENT '문진의사 면허번호',
eg_j_jdoctorname VARCHAR(12) NOT NULL DEFAULT '' COMMENT '문진의사 이름',
eg_j_jdoctorjumin VARCHAR(96) NOT NULL DEFAULT '' COMMENT '문진의사 주민등록번호',
eg_j_useofresult VARCHAR(1) NOT NULL DEFAULT '' COMMENT '결과활용동의 여부',
eg_j_useofresultymd VARCHAR(8) NOT NULL DEFAULT '' COMMENT '결과활용동의 일자(결과활용 동의서 제출일자)',
eg_j_pwd VARCHAR(1) NOT NULL DEFAULT '' COMMENT '장애인 편의관리',
eg_p_anormal VARCHAR(1) NOT NULL DEFAULT '1' COMMENT 'A 정상',
eg_p_bnormal VARCHAR(1) NOT NULL DEFAULT '0' COMMENT 'B 정상',
eg_p_b_1 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT 'B 항목 1. 비만',
eg_p_b_2 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT 'B 항목 2. 혈압',
eg_p_b_3 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT 'B 항목 3. 이상지질혈증',
eg_p_b_4 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT 'B 항목 4. 간기능',
eg_p_b_5 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT 'B 항목 5. 당뇨',
eg_p_b_6 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT 'B 항목 6. 신장기능',
eg_p_b_7 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT 'B 항목 7. 빈혈',
eg_p_b_8 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT 'B 항목 8. 골다공증관리(54/66세 여)',
eg_p_b_9 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT 'B 항목 9. 비활동성 폐결핵',
eg_p_b_10 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT 'B 항목 10. 기타질환관리',
eg_p_b_10kita VARCHAR(1) NOT NULL DEFAULT '0' COMMENT 'B 항목 10. 기타질환관리 TEXT? COMBOBOX?',
eg_p_r1_concern VARCHAR(1) NOT NULL DEFAULT '0' COMMENT 'C 일반질환의심(R1)',
eg_p_r1_1 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT 'R1 항목 1. 폐결핵',
eg_p_r1_2 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT 'R1 항목 2 기타흉부질환',
eg_p_r1_3 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT 'R1 항목 3. 이상지질혈증',
eg_p_r1_4 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT 'R1 항목 4. 간질환',
eg_p_r1_5 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT 'R1 항목 5. 신장질환',
eg_p_r1_6 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT 'R1 항목 6. 빈혈증',
eg_p_r1_7 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT 'R1 항목 7. 골다공증(54/66 여)',
eg_p_r1_8 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT 'R1 항목 8. 난청',
eg_p_r1_9 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT 'R1 항목 9. 비만',
eg_p_r1_10 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT 'R1 항목 10. 기타질환',
eg_p_r1_kitatext VARCHAR(40) COMMENT 'R1 항목 10. 기타질환 TEXT',
eg_p_r2_concern VARCHAR(1) NOT NULL DEFAULT '0' COMMENT 'R2 항목 - 고혈압/당뇨 질환의심(R2)',
eg_p_r2_Hyper VARCHAR(1) NOT NULL DEFAULT '0' COMMENT 'R2 항목 - 1. 고혈압',
eg_p_r2_diabetes VARCHAR(1) NOT NULL DEFAULT '0' COMMENT 'R2 항목 - 2. 당뇨',
eg_p_d_youconcern VARCHAR(1) NOT NULL DEFAULT '0' COMMENT 'D 항목 - 유질환(D)',
eg_p_d_1 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT 'D 항목 1. 고혈압',
eg_p_d_2 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT 'D 항목 2. 당뇨',
eg_p_d_3 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT 'D 항목 3. 이상지질혈증',
eg_p_d_4 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT 'D 항목 4. 폐결핵',
eg_p_text_concern TEXT NOT NULL DEFAULT '' COMMENT '종합판정 - 의심질환 진단TEXT',
eg_p_text_youconcern TEXT NOT NULL DEFAULT '' COMMENT '종합판정 - 유질환 진단TEXT',
eg_p_text_Lifestyle TEXT NOT NULL DEFAULT '' COMMENT '종합판정 - 생활습관 진단TEXT',
eg_p_text_kita TEXT NOT NULL DEFAULT '' COMMENT '종합판정 - 기타 진단TEXT',
eg_inuser VARCHAR(20) DEFAULT '' COMMENT '입력 사용자',
eg_indate DATETIME COMMENT '입력 일자',
eg_upuser VARCHAR(20) DEFAULT '' COMMENT '수정자',
eg_update DATETIME COMMENT '업데이트 일자',{logEG.GetPrimary} 
{If(isLogs, "INDEX eiIndex01(eg_eiauto)", "UNIQUE KEY (eg_eiauto)")}
) "

        ' As in the other creators, the statement is recorded before it executes.
        _dbEngineService.AppendEngineQuery(sQuery)

        ' Runs against dbName on myCon. If this fails, the statement has already been recorded by
        ' the previous step.
        DB_EXECUTE(myCon, sQuery, dbName)
    End Sub

    ''' <summary>
    ''' Builds the table of nine one-character dp_ item columns, a free-text field for item 9, a
    ''' score of up to three characters, an evaluation and a guidance flag, plus user and date
    ''' stamps. Like the eg creator, it does not catch exceptions.
    ''' </summary>
    Private Sub ExamDepressionTableCreate(myCon As MySqlConnection, dbName As String, tbName As String)
        Dim sQuery As String = ""
        ' The method is skipped entirely when _dataTable is null.
        If _dataTable Is Nothing Then Return

        ' Doubling single quotes keeps a name that contains an apostrophe from breaking the filter
        ' expression.
        Dim dRows = _dataTable.Select($"데이터베이스 = '{dbName?.Replace("'", "''")}' AND 테이블명 = '{tbName?.Replace("'", "''")}'")
        ' Any matching row ends the method, so each listed table is never re-created from here.
        If dRows.Length > 0 Then Exit Sub

        ' isLogs decides both what Logs generates for dp and whether dp_eiauto gets a plain index
        ' or a unique key.
        Dim isLogs As Boolean = (dbName?.ToLower = "examlog")
        ' dp is the prefix for the generated field and key text, matching the dp_ column names
        ' below.
        Dim logDP = New Logs("dp", isLogs)

        ' In a non-log database, the unique key on dp_eiauto allows one row per eiauto value. In
        ' examlog, the plain index allows repeated rows for the same value. Item columns default
        ' to empty strings, so an insert may leave unanswered items out.
        sQuery = $" 
CREATE TABLE IF NOT EXISTS `{tbName?.Replace("`", "``")}` ( 
{logDP.GetField}
    dp_eiauto BIGINT(20) NOT NULL COMMENT '인적 오토',
    dp_1 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '항목1',
    dp_2 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '항목2',
    dp_3 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '항목3',
    dp_4 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '항목4',
    dp_5 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '항목5',
    dp_6 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '항목6',
    dp_7 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '항목7',
    dp_8 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '항목8',
    dp_9 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '항목9',
    dp_9_result TEXT NOT NULL DEFAULT '' COMMENT '항목9 기타 TEXT',
    dp_score VARCHAR(3) NOT NULL DEFAULT '' COMMENT '점수',
    dp_evaluation VARCHAR(1) NOT NULL DEFAULT '' COMMENT '평가',
    dp_guidestatus VARCHAR(1) NOT NULL DEFAULT '' COMMENT '안내여부',
    dp_inuser VARCHAR(20) DEFAULT '' COMMENT '등록자',
    dp_indate DATETIME COMMENT '등록일',
    dp_upuser VARCHAR(20) DEFAULT '' COMMENT '수정자',
    dp_update DATETIME COMMENT '수정일',
{logDP.GetPrimary} 
{If(isLogs, "INDEX eiIndex01(dp_eiauto)", "UNIQUE KEY (dp_eiauto)")}
) "

        ' The statement is appended to the engine query record before execution, so a failed run
        ' still leaves it recorded.
        _dbEngineService.AppendEngineQuery(sQuery)

        ' Because no Try surrounds this call, a failure raised by DB_EXECUTE reaches the caller.
        DB_EXECUTE(myCon, sQuery, dbName)
    End Sub

End Class
