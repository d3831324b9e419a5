' Builds and runs MySQL DDL for four exam-related tables: an exam status table, a mapping table, a
' consent form table and a cancer pre-questionnaire table. Each method first looks up the database
' and table name pair in the shared _dataTable. With no match it issues CREATE TABLE IF NOT
' EXISTS; with a match it either returns or, for the status table only, adds columns that may be
' missing. Each method passes its column prefix to a Logs helper, whose field and primary-key text
' is spliced into the statement. A database named examlog, in any letter case, turns the final key
' clause into a plain index, and each CREATE goes to _dbEngineService.AppendEngineQuery before
' DB_EXECUTE runs it on myCon.
Imports MySql.Data.MySqlClient

Partial Public Class clsConnection

    'EXAM STATUS
    Private Sub ExamStatusTableCreate(ByVal myCon As MySqlConnection, ByVal dbName As String, ByVal tbName As String)
        Dim SQL As String = ""

        ' Without _dataTable nothing is created or altered, so it must be filled before any of
        ' these methods can do work.
        If _dataTable Is Nothing Then Exit Sub
        ' A row whose 데이터베이스 and 테이블명 both match sends control to the ALTER steps. No match falls
        ' through to the CREATE statement further down.
        If _dataTable.Select($"데이터베이스 = '{dbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
            'Log를 제외하고 반영
        Else
            '병합필드 추가 후 코드 추가
            If Not FieldExist(dbName, tbName, "es_gen_gumsa") Then

                ' es_gen_gumsa goes right after es_gen_pr, the same place it has in the CREATE
                ' statement below, so altered and newly created tables share that column order.
                SQL = $" ALTER TABLE {tbName} "
                SQL &= $" ADD COLUMN es_gen_gumsa TINYINT(1) NOT NULL COMMENT '일반검진 결과입력 작성 유무' AFTER es_gen_pr"

                DB_EXECUTE(myCon, SQL, dbName)
            End If

            ' Only es_wi_joyeong is checked, yet one statement adds all ten cancer columns. Each
            ' AFTER names the column added just before it, so they form one block after
            ' es_cancer_pr. The CREATE below does not list these ten columns, so they come only
            ' from this path.
            If Not FieldExist(dbName, tbName, "es_wi_joyeong") Then
                SQL = $" ALTER TABLE {tbName} "
                SQL &= $" ADD COLUMN es_wi_joyeong VARCHAR(2) NOT NULL COMMENT '암검진 위암 조영검사' AFTER es_cancer_pr, "
                SQL &= $" ADD COLUMN es_wi_naesigyeong VARCHAR(2) NOT NULL COMMENT '암검진 위암 내시경' AFTER es_wi_joyeong, "
                SQL &= $" ADD COLUMN es_gan_up VARCHAR(2) NOT NULL COMMENT '암검진 위암 상반기' AFTER es_wi_naesigyeong, "
                SQL &= $" ADD COLUMN es_gan_down VARCHAR(2) NOT NULL COMMENT '암검진 간암 하반기' AFTER es_gan_up, "
                SQL &= $" ADD COLUMN es_daegang_Bunbyeon VARCHAR(2) NOT NULL COMMENT '암검진 대장암 분변잠혈검사' AFTER es_gan_down, "
                SQL &= $" ADD COLUMN es_daegang_naesigyeong VARCHAR(2) NOT NULL COMMENT '암검진 대장암 내시경' AFTER es_daegang_Bunbyeon, "
                SQL &= $" ADD COLUMN es_yubang VARCHAR(2) NOT NULL COMMENT '암검진 유방암' AFTER es_daegang_naesigyeong, "
                SQL &= $" ADD COLUMN es_womb VARCHAR(2) NOT NULL COMMENT '암검진 자궁경부암' AFTER es_yubang, "
                SQL &= $" ADD COLUMN es_pye_ct VARCHAR(2) NOT NULL COMMENT '암검진 폐암 저선량흉부CT검사' AFTER es_womb, "
                SQL &= $" ADD COLUMN es_pye_sangdam VARCHAR(2) NOT NULL COMMENT '암검진 폐암 사후결과상담' AFTER es_pye_ct "
                DB_EXECUTE(myCon, SQL, dbName)
            End If
            ' An existing table never reaches the CREATE, even when both ALTER steps were skipped
            ' because their columns were already there.
            Exit Sub
        End If

        ' ba is True only for a database named examlog in any letter case. A Nothing dbName yields
        ' False. ba selects the log form of the header fields and the index form of the closing
        ' key clause.
        Dim ba As Boolean = If(dbName?.ToLower = "examlog", True, False)
        ' The es prefix given to Logs matches this table's column prefix. GetField is placed ahead
        ' of es_eiauto and GetPrimary between es_update and the key clause, with no separator
        ' added by this code, so their text must fit those slots as is.
        Dim logs As New Logs("es", ba)

        ' In examlog, es_eiauto gets a plain index, so several rows may share one value. Elsewhere
        ' it is a unique key, allowing one status row per es_eiauto. For example, dbName "ExamLog"
        ' gives INDEX eiIndex01(es_eiauto), and any other name gives UNIQUE KEY (es_eiauto).
        SQL = $" 
CREATE TABLE IF NOT EXISTS {tbName} ( 
{logs.GetField}
es_eiauto BIGINT(20) NOT NULL COMMENT '건강검진 인적 오토 값',
es_gen_qn TINYINT(1) NOT NULL COMMENT '일반검진 문진표 작성 유무',
es_gen_pr VARCHAR(2) NOT NULL DEFAULT '0' COMMENT '일반검진 검사결과 상태 값',
es_gen_gumsa TINYINT(1) NOT NULL COMMENT '일반검진 결과입력 작성 유무',
es_dep_qn TINYINT(1) NOT NULL COMMENT '일반검진 추가검진 정신건강검사',
es_dep_pr VARCHAR(2) NOT NULL DEFAULT '0' COMMENT '일반검진 추가검진 정신건강검사 상태 값',
es_cog_qn TINYINT(1) NOT NULL COMMENT '일반검진 추가검진 인지기능장애',
es_cog_pr VARCHAR(2) NOT NULL DEFAULT '0' COMMENT '일반검진 추가검진 인지기능장애 상태 값',
es_ls_qn TINYINT(1) NOT NULL COMMENT '일반검진 생활습관 웹 작성 상태 값',
es_ls_pr VARCHAR(2) NOT NULL DEFAULT '0' COMMENT '일반검진 생활습관 검사결과 상태 값',
es_ls_smoking VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '일반검진 생활습관 흡연 상태 값',
es_ls_rxsmoking VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '일반검진 생활습관 흡연 처방전 상태 값',
es_ls_alcohol VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '일반검진 생활습관 음주 상태 값',
es_ls_rxalcohol VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '일반검진 생활습관 음주 처방전 상태 값',
es_ls_exercise VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '일반검진 생활습관 운동 상태 값',
es_ls_rxexercise VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '일반검진 생활습관 운동 처방전 상태 값',
es_ls_nutrition VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '일반검진 생활습관 영양 상태 값',
es_ls_rxnutrition VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '일반검진 생활습관 영양 처방전 상태 값',
es_ls_overweight VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '일반검진 생활습관 비만 상태 값',
es_ls_rxoverweight VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '일반검진 생활습관 비만 처방전 상태 값',
es_ls_doctorname VARCHAR(12) NOT NULL DEFAULT '' COMMENT '일반검진 생활습관 의사 이름',
es_ls_doctormeonheo VARCHAR(10) NOT NULL DEFAULT '' COMMENT '일반검진 생활습관 의사 면허번호',
es_ls_doctorjumin VARCHAR(96) NOT NULL DEFAULT '' COMMENT '일반검진 생활습관 의사 주민번호 암호화 값',
es_oral_qn TINYINT(1) NOT NULL COMMENT '구강검진 문진표 상태 값',
es_oral_pr VARCHAR(2) NOT NULL DEFAULT '0' COMMENT '구강검진 검사 결과 상태 값',
es_cancer_qn TINYINT(1) NOT NULL COMMENT '암검진 문진표 상태 값',
es_cancer_pr VARCHAR(2) NOT NULL DEFAULT '0' COMMENT '암검진 검사 결과 상태 값',
es_infant_qn TINYINT(1) NOT NULL COMMENT '영유아 문진표 상태 값',
es_infant_pr VARCHAR(2) NOT NULL DEFAULT '0' COMMENT '영유아 검사 결과 상태 값',
es_inuser VARCHAR(20) DEFAULT '' COMMENT '등록자',
es_indate DATETIME COMMENT '등록일',
es_upuser VARCHAR(20) DEFAULT '' COMMENT '수정자',
es_update DATETIME COMMENT '수정일',
{logs.GetPrimary} 
{If(ba, "INDEX eiIndex01(es_eiauto)", "UNIQUE KEY (es_eiauto)")}
) "
        ' The finished CREATE is handed to the engine service first and then executed. The ALTER
        ' statements above are only executed, never appended.
        _dbEngineService.AppendEngineQuery(SQL)
        DB_EXECUTE(myCon, SQL, dbName)
    End Sub
    'MAPPING TABLE
    Private Sub ExamMappingTableCreate(ByVal myCon As MySqlConnection, ByVal dbName As String, ByVal tbName As String)
        Dim SQL As String = ""

        If _dataTable Is Nothing Then Exit Sub
        ' The lookup matches the status table's, but an existing mapping table is left untouched:
        ' no columns are checked or added.
        If _dataTable.Select($"데이터베이스 = '{dbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
            'Log를 제외하고 반영
        Else
            Exit Sub
        End If
        Dim ba As Boolean = If(dbName?.ToLower = "examlog", True, False)
        Dim logs As New Logs("mp", ba)
        ' The log form uses the Logs field text plus its primary-key text further down. The
        ' non-log form uses NonAutoHeaderText and leaves the GetPrimary slot empty.
        Dim cField As String = If(ba, logs.GetField, logs.NonAutoHeaderText)

        ' Outside examlog, the pair mp_gubun and mp_code is the primary key, so each gubun and
        ' code combination can appear once. In examlog the same pair is only indexed and may
        ' repeat.
        SQL = $" 
CREATE TABLE IF NOT EXISTS {tbName} ( {cField}
  mp_gubun VARCHAR(2) NOT NULL COMMENT '매핑 구분',
  mp_code VARCHAR(2) NOT NULL COMMENT '매핑 코드',
  mp_exam VARCHAR(50) COMMENT '매핑 검진',
  mp_ycode VARCHAR(20) COMMENT '매핑 코드',
  mp_subcode VARCHAR(8) COMMENT '매핑 서브코드',
  mp_myung VARCHAR(80) COMMENT '고정코드 명',
  mp_submyung VARCHAR(80) COMMENT '서브코드 명', {If(ba, logs.GetPrimary, Nothing)} 
{If(ba, "INDEX eiIndex01(mp_gubun, mp_code)", "PRIMARY KEY (mp_gubun, mp_code)")}
  )"
        ' As with the other tables, the statement goes to the engine service before it is run on
        ' myCon.
        _dbEngineService.AppendEngineQuery(SQL)
        DB_EXECUTE(myCon, SQL, dbName)
    End Sub
    'FORM TABLE
    Private Sub ExamFormTableCreate(ByVal myCon As MySqlConnection, ByVal dbName As String, ByVal tbName As String)
        Dim SQL As String = ""

        If _dataTable Is Nothing Then Exit Sub
        ' An existing form table is never altered here. Only a missing one is created.
        If _dataTable.Select($"데이터베이스 = '{dbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
            'Log를 제외하고 반영
        Else
            Exit Sub
        End If

        Dim ba As Boolean = If(dbName?.ToLower = "examlog", True, False)
        Dim logs As New Logs("ef", ba)

        ' Both branches of the closing If produce the same INDEX on ef_jumin, so ef_jumin is not
        ' unique in either database. The last four columns carry SQL line comments instead of
        ' COMMENT clauses, so no column comment is stored for them.
        SQL = $" 
CREATE TABLE IF NOT EXISTS {tbName} ( 
{logs.GetField}
ef_name VARCHAR(12) NOT NULL DEFAULT '' COMMENT '수검자 성명',
ef_infantname VARCHAR(12) NOT NULL DEFAULT '' COMMENT '영유아 대리인 이름',
ef_jumin VARCHAR(96)  NOT NULL DEFAULT '' COMMENT '수검자 주민등록번호',
ef_general TINYINT(1) DEFAULT '0' COMMENT '일반검진',
ef_cancer tinyint(1) DEFAULT '0' COMMENT '암검진',
ef_infant tinyint(1) DEFAULT '0' COMMENT '영유아',
ef_num1 tinyint(1) DEFAULT '0' COMMENT '동의 1번',
ef_num2 tinyint(1) DEFAULT '0' COMMENT '동의 2번',
ef_num3 tinyint(1) DEFAULT '0' COMMENT '동의 3번',
ef_symd VARCHAR(8) DEFAULT '' COMMENT '동의서 등록일자',
ef_eymd VARCHAR(8) DEFAULT '' COMMENT '동의서 등록일자로부터 2년',
ef_relationship VARCHAR(12) NOT NULL DEFAULT '' COMMENT '수검자와의 관계',
ef_yoyangkiho VARCHAR(8) NOT NULL DEFAULT '' COMMENT '검진기관기호',
ef_nameSign BLOB  COMMENT '수검자 사인', 
ef_proxySign BLOB  COMMENT '대리자 사인',
ef_inuser VARCHAR(20), -- 등록자
ef_indate DATETIME, -- 등록일
ef_upuser VARCHAR(20), -- 수정자
ef_update DATETIME,  -- 수정일
{logs.GetPrimary} 
{If(ba, "INDEX eiIndex01(ef_jumin)", "INDEX eiIndex01(ef_jumin)")}
) "
        ' The order matches the other methods: append to the engine service, then execute.
        _dbEngineService.AppendEngineQuery(SQL)
        DB_EXECUTE(myCon, SQL, dbName)
    End Sub
    '암사전문진 temp
    Private Sub ExamCancerQuestionnaireTableCreate(ByVal myCon As MySqlConnection, ByVal dbName As String, ByVal tbName As String)
        Dim SQL As String = ""

        If _dataTable Is Nothing Then Exit Sub
        ' Only a missing questionnaire table is created. An existing one is returned from
        ' unchanged, with no column checks.
        If _dataTable.Select($"데이터베이스 = '{dbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
            'Log를 제외하고 반영
        Else
            Exit Sub
        End If

        ' ba picks the log or non-log header, primary-key text and index form in the same way as
        ' the other methods.
        Dim ba As Boolean = If(dbName?.ToLower = "examlog", True, False)
        Dim logs As New Logs("cq", ba)

        ' Unlike the other tables here, the server fills cq_indate and cq_update with
        ' CURRENT_TIMESTAMP and refreshes cq_update on every row update. The _chk columns default
        ' to '1' while the _sel columns default to empty. Outside examlog, UNIQUE(cq_eiauto)
        ' allows one questionnaire row per cq_eiauto.
        SQL = $" 
CREATE TABLE IF NOT EXISTS {tbName} ( 
{logs.GetField}
cq_eiauto BIGINT(20) NOT NULL COMMENT '건강검진 인적정보 Auto',
cq_1_sel VARCHAR(1) NOT NULL DEFAULT '' COMMENT '1번문항 유무',
cq_1_text VARCHAR(40) NOT NULL DEFAULT '' COMMENT '1번문항 텍스트',
cq_2_sel VARCHAR(1) NOT NULL DEFAULT '' COMMENT '2번문항 유무',
cq_2_text VARCHAR(40) NOT NULL DEFAULT '' COMMENT '2번문항 텍스트',
cq_3_gc VARCHAR(1) NOT NULL DEFAULT '' COMMENT '3번문항 위암',
cq_3_gc_me VARCHAR(1) NOT NULL DEFAULT '' COMMENT '3번문항 위암 본인',
cq_3_gc_parents VARCHAR(1) NOT NULL DEFAULT '' COMMENT '3번문항 위암 부모',
cq_3_gc_bro VARCHAR(1) NOT NULL DEFAULT '' COMMENT '3번문항 위암 형제',
cq_3_gc_sis VARCHAR(1) NOT NULL DEFAULT '' COMMENT '3번문항 위암 자매',
cq_3_gc_kids VARCHAR(1) NOT NULL DEFAULT '' COMMENT '3번문항 위암 자녀',
cq_3_bc VARCHAR(1) NOT NULL DEFAULT '' COMMENT '3번문항 유방암',
cq_3_bc_me VARCHAR(1) NOT NULL DEFAULT '' COMMENT '3번문항 유방암 본인',
cq_3_bc_parents VARCHAR(1) NOT NULL DEFAULT '' COMMENT '3번문항 유방암 부모',
cq_3_bc_bro VARCHAR(1) NOT NULL DEFAULT '' COMMENT '3번문항 유방암 형제',
cq_3_bc_sis VARCHAR(1) NOT NULL DEFAULT '' COMMENT '3번문항 유방암 자매',
cq_3_bc_kids VARCHAR(1) NOT NULL DEFAULT '' COMMENT '3번문항 유방암 자녀',
cq_3_crc VARCHAR(1) NOT NULL DEFAULT '' COMMENT '3번문항 대장암',
cq_3_crc_me VARCHAR(1) NOT NULL DEFAULT '' COMMENT '3번문항 대장암 본인',
cq_3_crc_parents VARCHAR(1) NOT NULL DEFAULT '' COMMENT '3번문항 대장암 부모',
cq_3_crc_bro VARCHAR(1) NOT NULL DEFAULT '' COMMENT '3번문항 대장암 형제',
cq_3_crc_sis VARCHAR(1) NOT NULL DEFAULT '' COMMENT '3번문항 대장암 자매',
cq_3_crc_kids VARCHAR(1) NOT NULL DEFAULT '' COMMENT '3번문항 대장암 자녀',
cq_3_hcc VARCHAR(1) NOT NULL DEFAULT '' COMMENT '3번문항 간암',
cq_3_hcc_me VARCHAR(1) NOT NULL DEFAULT '' COMMENT '3번문항 간암 본인',
cq_3_hcc_parents VARCHAR(1) NOT NULL DEFAULT '' COMMENT '3번문항 간암 부모',
cq_3_hcc_bro VARCHAR(1) NOT NULL DEFAULT '' COMMENT '3번문항 간암 형제',
cq_3_hcc_sis VARCHAR(1) NOT NULL DEFAULT '' COMMENT '3번문항 간암 자매',
cq_3_hcc_kids VARCHAR(1) NOT NULL DEFAULT '' COMMENT '3번문항 간암 자녀',
cq_3_cc VARCHAR(1) NOT NULL DEFAULT '' COMMENT '3번문항 자궁경부암',
cq_3_cc_me VARCHAR(1) NOT NULL DEFAULT '' COMMENT '3번문항 자궁경부암 본인',
cq_3_cc_parents VARCHAR(1) NOT NULL DEFAULT '' COMMENT '3번문항 자궁경부암 부모',
cq_3_cc_bro VARCHAR(1) NOT NULL DEFAULT '' COMMENT '3번문항 자궁경부암 형제',
cq_3_cc_sis VARCHAR(1) NOT NULL DEFAULT '' COMMENT '3번문항 자궁경부암 자매',
cq_3_cc_kids VARCHAR(1) NOT NULL DEFAULT '' COMMENT '3번문항 자궁경부암 자녀',
cq_3_lc VARCHAR(1) NOT NULL DEFAULT '' COMMENT '3번문항 폐암',
cq_3_lc_me VARCHAR(1) NOT NULL DEFAULT '' COMMENT '3번문항 폐암 본인',
cq_3_lc_parents VARCHAR(1) NOT NULL DEFAULT '' COMMENT '3번문항 폐암 부모',
cq_3_lc_bro VARCHAR(1) NOT NULL DEFAULT '' COMMENT '3번문항 폐암 형제',
cq_3_lc_sis VARCHAR(1) NOT NULL DEFAULT '' COMMENT '3번문항 폐암 자매',
cq_3_lc_kids VARCHAR(1) NOT NULL DEFAULT '' COMMENT '3번문항 폐암 자녀',
cq_3_kita VARCHAR(1) NOT NULL DEFAULT '' COMMENT '3번문항 기타',
cq_3_kita_kind VARCHAR(20) NOT NULL DEFAULT '' COMMENT '기타 암 종류',
cq_3_kita_me VARCHAR(1) NOT NULL DEFAULT '' COMMENT '3번문항 기타 본인',
cq_3_kita_parents VARCHAR(1) NOT NULL DEFAULT '' COMMENT '3번문항 기타 부모',
cq_3_kita_bro VARCHAR(1) NOT NULL DEFAULT '' COMMENT '3번문항 기타 형제',
cq_3_kita_sis VARCHAR(1) NOT NULL DEFAULT '' COMMENT '3번문항 기타 자매',
cq_3_kita_kids VARCHAR(1) NOT NULL DEFAULT '' COMMENT '3번문항 기타 자녀',
cq_4_1_sel VARCHAR(1) NOT NULL DEFAULT '' COMMENT '4번문항 [위암] 위장조영검사',
cq_4_2_sel VARCHAR(1) NOT NULL DEFAULT '' COMMENT '4번문항 [위암] 위내시경',
cq_4_3_sel VARCHAR(1) NOT NULL DEFAULT '' COMMENT '4번문항 [유방암] 유방촬영',
cq_4_4_sel VARCHAR(1) NOT NULL DEFAULT '' COMMENT '4번문항 [대장암] 분변장혈반응검사',
cq_4_5_sel VARCHAR(1) NOT NULL DEFAULT '' COMMENT '4번문항 [대장암] 대장이중조영검사',
cq_4_6_sel VARCHAR(1) NOT NULL DEFAULT '' COMMENT '4번문항 [자궁경부암] 자궁경부세포검사',
cq_4_7_sel VARCHAR(1) NOT NULL DEFAULT '' COMMENT '4번문항 [폐암] 흉부CT',
cq_4_8_sel VARCHAR(1) NOT NULL DEFAULT '' COMMENT '4번문항 [간암] 간초음파',
cq_5_sel VARCHAR(1) NOT NULL DEFAULT '' COMMENT '5번문항 위장질환',
cq_5_1_chk VARCHAR(1) NOT NULL DEFAULT '1' COMMENT '5번문항 체크 위궤양',
cq_5_2_chk VARCHAR(1) NOT NULL DEFAULT '1' COMMENT '5번문항 체크 위축성 위염',
cq_5_3_chk VARCHAR(1) NOT NULL DEFAULT '1' COMMENT '5번문항 체크 장상피화생',
cq_5_4_chk VARCHAR(1) NOT NULL DEFAULT '1' COMMENT '5번문항 체크 위용종',
cq_5_5_chk VARCHAR(1) NOT NULL DEFAULT '1' COMMENT '5번문항 체크 기타',
cq_6_sel VARCHAR(1) NOT NULL DEFAULT '' COMMENT '6번문항 대장항문질환',
cq_6_1_chk VARCHAR(1) NOT NULL DEFAULT '1' COMMENT '6번문항 체크 대장용종',
cq_6_2_chk VARCHAR(1) NOT NULL DEFAULT '1' COMMENT '6번문항 체크 궤양성 대장염',
cq_6_3_chk VARCHAR(1) NOT NULL DEFAULT '1' COMMENT '6번문항 체크 크론병',
cq_6_4_chk VARCHAR(1) NOT NULL DEFAULT '1' COMMENT '6번문항 체크 치질(치핵, 치열)',
cq_6_5_chk VARCHAR(1) NOT NULL DEFAULT '1' COMMENT '6번문항 체크 기타',
cq_7_sel VARCHAR(1) NOT NULL DEFAULT '' COMMENT '7번문항 간질환',
cq_7_1_chk VARCHAR(1) NOT NULL DEFAULT '1' COMMENT '7번문항 체크 B형 간염바이러스보유자',
cq_7_2_chk VARCHAR(1) NOT NULL DEFAULT '1' COMMENT '7번문항 체크 만성 B형간염',
cq_7_3_chk VARCHAR(1) NOT NULL DEFAULT '1' COMMENT '7번문항 체크 만성 C형간염',
cq_7_4_chk VARCHAR(1) NOT NULL DEFAULT '1' COMMENT '7번문항 체크 간경변',
cq_7_5_chk VARCHAR(1) NOT NULL DEFAULT '1' COMMENT '7번문항 체크 기타',
cq_8_sel VARCHAR(1) NOT NULL DEFAULT '' COMMENT '8번문항 폐질환',
cq_8_1_chk VARCHAR(1) NOT NULL DEFAULT '1' COMMENT '8번문항 체크 만성폐쇄성폐질환',
cq_8_2_chk VARCHAR(1) NOT NULL DEFAULT '1' COMMENT '8번문항 체크 폐결핵',
cq_8_3_chk VARCHAR(1) NOT NULL DEFAULT '1' COMMENT '8번문항 체크 폐결절',
cq_8_4_chk VARCHAR(1) NOT NULL DEFAULT '1' COMMENT '8번문항 체크 간질성 폐질환',
cq_8_5_chk VARCHAR(1) NOT NULL DEFAULT '1' COMMENT '8번문항 체크 진폐증',
cq_8_6_chk VARCHAR(1) NOT NULL DEFAULT '1' COMMENT '8번문항 체크 기타',
cq_9_sel VARCHAR(1) NOT NULL DEFAULT '' COMMENT '9번문항',
cq_9_age VARCHAR(3) NOT NULL DEFAULT '' COMMENT '9번문항 연세',
cq_10_sel VARCHAR(1) NOT NULL DEFAULT '' COMMENT '10번문항',
cq_10_age VARCHAR(3) NOT NULL DEFAULT '' COMMENT '10번문항 폐경연령',
cq_11_sel VARCHAR(1) NOT NULL DEFAULT '' COMMENT '11번문항',
cq_12_sel VARCHAR(1) NOT NULL DEFAULT '' COMMENT '12번문항',
cq_13_sel VARCHAR(1) NOT NULL DEFAULT '' COMMENT '13번문항',
cq_14_sel VARCHAR(1) NOT NULL DEFAULT '' COMMENT '14번문항',
cq_15_sel VARCHAR(1) NOT NULL DEFAULT '' COMMENT '15번문항',
cq_inuser VARCHAR(20) NOT NULL DEFAULT '' COMMENT '등록자',
cq_indate DATETIME DEFAULT CURRENT_TIMESTAMP COMMENT '등록일',
cq_upuser VARCHAR(20) NOT NULL DEFAULT '' COMMENT '수정자',
cq_update DATETIME DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP COMMENT '수정일',
{logs.GetPrimary} 
{If(ba, "INDEX eiIndex01(cq_eiauto)", "UNIQUE(cq_eiauto)")}
) "
        ' The statement is queued with the engine service, then executed against myCon in dbName.
        _dbEngineService.AppendEngineQuery(SQL)
        DB_EXECUTE(myCon, SQL, dbName)
    End Sub

End Class
