' Creates MySQL tables on request, each from a private routine that builds one CREATE TABLE
' statement for a caller-named table in a given database; the column comments describe billing,
' drug and fee statistics, claims, outpatient visits and eye surgery records. Each routine first
' checks the shared _dataTable, matching its 데이터베이스 and 테이블명 columns, and stops when _dataTable is
' Nothing. The first five routines also stop when the pair is already listed. Otherwise they pass
' the statement to _dbEngineService.AppendEngineQuery, then add a table COMMENT and run it through
' DB_EXECUTE on the supplied connection. EyeOpCreate instead upgrades a listed table in place with
' ALTER TABLE batches, each guarded by one marker column checked through FieldExist.
Imports MySql.Data.MySqlClient
Imports cspVariable.clsVarsSetup
Imports ConvenientLib.ConvenientLib

Partial Public Class clsConnection


    ''' <summary>
    ''' Builds the inpatient batch-calculation table, keyed by an auto-increment id with snb_ymd
    ''' indexed. Its money columns are DECIMAL(18, 2), so amounts keep two fractional digits, unlike
    ''' the bare DECIMAL columns of the other tables.
    ''' </summary>
    Private Sub SnbCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim rQuery = ""
        ' With no _dataTable nothing is created at all. A non-null table with zero rows lets
        ' creation go ahead, because Select then returns an empty array.
        If _dataTable Is Nothing Then Exit Sub
        ' A row matching both the database and the table name means the table is already recorded,
        ' so the method returns without issuing any DDL. The names are placed inside single quotes
        ' of a DataTable filter expression.
        If Not _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then Exit Sub

        ' Every column is NOT NULL and none has a DEFAULT, so under MySQL strict mode an insert
        ' must supply each one. Hangul column names are valid unquoted MySQL identifiers.
        rQuery = $"
CREATE TABLE {tbName}(
  snb_auto BIGINT NOT NULL AUTO_INCREMENT,
    snb_ymd VARCHAR(8) NOT NULL COMMENT '수납예정일자',
    snb_chart VARCHAR(8) NOT NULL,
    snb_suname VARCHAR(20) NOT NULL,
    snb_sex VARCHAR(1) NOT NULL,
    snb_age INT NOT NULL,
    snb_yuhyung VARCHAR(2) NOT NULL,
    snb_jongbl VARCHAR(2) NOT NULL,
    snb_jinchal VARCHAR(2) NOT NULL,
    snb_bscode VARCHAR(9) NOT NULL,
    snb_ibymd VARCHAR(8) NOT NULL,
    snb_마감일자 VARCHAR(8) NOT NULL,
    snb_시작일자 VARCHAR(8) NOT NULL,
    snb_종료일자 VARCHAR(8) NOT NULL,
    snb_수납종류 VARCHAR(1) NOT NULL,
    snb_수납예정금액 DECIMAL(18, 2) NOT NULL,
    snb_미납금액 DECIMAL(18, 2) NOT NULL,
    snb_약정금액 DECIMAL(18, 2) NOT NULL,
    snb_추가금액 DECIMAL(18, 2) NOT NULL,
    snb_선할인금액 DECIMAL(18, 2) NOT NULL,
    snb_수진자총액 DECIMAL(18, 2) NOT NULL,
    snb_요양비용총액 DECIMAL(18, 2) NOT NULL,
    snb_청구액 DECIMAL(18, 2) NOT NULL,
    snb_본인부담금 DECIMAL(18, 2) NOT NULL,
    snb_비급여금액 DECIMAL(18, 2) NOT NULL,
    snb_장애인기금 DECIMAL(18, 2) NOT NULL,
    snb_지원금액 DECIMAL(18, 2) NOT NULL,
    snb_산전지원금 DECIMAL(18, 2) NOT NULL,
    snb_산전지원비급여 DECIMAL(18, 2) NOT NULL,
    snb_대불금 DECIMAL(18, 2) NOT NULL,
    snb_상한초과금 DECIMAL(18, 2) NOT NULL,
    snb_보험100_100총액 DECIMAL(18, 2) NOT NULL,
    snb_보훈진료비총액 DECIMAL(18, 2) NOT NULL,
    snb_과세여부 VARCHAR(10) NOT NULL,
    snb_참고사항 TEXT NOT NULL,
    snb_DRG코드 VARCHAR(20) NOT NULL,
    snb_해당년월 VARCHAR(10) NOT NULL,
    snb_주보호자이름 VARCHAR(20) NOT NULL,
    snb_주보호자연락처 VARCHAR(20) NOT NULL,
    snb_부보호자이름 VARCHAR(20) NOT NULL,
    snb_부보호자연락처 VARCHAR(20) NOT NULL,
    snb_월약정금액_기본 DECIMAL(18, 2) NOT NULL,
    snb_일약정금액_기본 DECIMAL(18, 2) NOT NULL,
    snb_전체비급여추가금액 DECIMAL(18, 2) NOT NULL,
    snb_급여할인율 DECIMAL(18, 2) NOT NULL,
    snb_비급여할인율 DECIMAL(18, 2) NOT NULL,
    snb_제외기간본인부담합계 DECIMAL(18, 2) NOT NULL,
    PRIMARY KEY (snb_auto),
    KEY ymd_index (snb_ymd)
)"
        ' The engine service receives the statement before the table COMMENT is concatenated, so
        ' its copy differs from the executed one by that suffix alone.
        _dbEngineService.AppendEngineQuery(rQuery)

        ' Appending after the closing parenthesis makes this a table-level comment, and the
        ' leading space separates it from the parenthesis.
        rQuery = rQuery & " COMMENT '입원환자일괄계산'"
        ' Runs the full statement, comment included, against DbName on the caller's connection.
        DB_EXECUTE(myCon, rQuery, DbName)
    End Sub

    ''' <summary>
    ''' Builds the drug and fee-schedule statistics table. Its rows pair codes with their display
    ''' names (type, category, department, disease, item) and carry unit price, quantity and amount.
    ''' </summary>
    Private Sub YsStatCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim rQuery = ""
        If _dataTable Is Nothing Then Exit Sub
        If Not _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then Exit Sub

        ' In MySQL a bare DECIMAL means DECIMAL(10, 0), so ys_danga, ys_sumtoyeo and ys_sumkumak
        ' hold whole numbers: a quantity of 0.5 is stored as 1 and 0.4 as 0. The two composite
        ' indexes serve lookups that start from either the date or the chart.
        rQuery = $"
CREATE TABLE {tbName}(
  ys_auto BIGINT NOT NULL AUTO_INCREMENT,
  ys_saup VARCHAR(2) NOT NULL COMMENT '사업자코드',
  ys_weibgu VARCHAR(1) NOT NULL COMMENT '외/입: 1 = 입원, 2 = 외래',
  ys_chart VARCHAR(8) NOT NULL,
  ys_suname VARCHAR(20) NOT NULL,
  ys_sex VARCHAR(1) NOT NULL,
  ys_age INT NOT NULL,
  ys_yuhyung VARCHAR(2) NOT NULL COMMENT '유형코드',
  ys_jongbl VARCHAR(2) NOT NULL COMMENT '종별코드',
  ys_jongblname VARCHAR(20) NOT NULL COMMENT '종별명칭',
  ys_jinchal VARCHAR(2) NOT NULL COMMENT '진료실코드',
  ys_doctorname VARCHAR(20) NOT NULL COMMENT '의사명',
  ys_kwamok VARCHAR(2) NOT NULL COMMENT '과목코드',
  ys_kwamokname VARCHAR(20) NOT NULL COMMENT '과목명칭',
  ys_dong VARCHAR(3) NOT NULL COMMENT '병동',
  ys_sil VARCHAR(4) NOT NULL COMMENT '병실',
  ys_fymd VARCHAR(8) NOT NULL COMMENT '최초입원일자',
  ys_ibymd VARCHAR(8) NOT NULL COMMENT '입원일자',
  ys_skcode VARCHAR(6) NOT NULL COMMENT '상병코드',
  ys_skmyung VARCHAR(100) NOT NULL COMMENT '상병명칭',
  ys_ymd VARCHAR(8) NOT NULL COMMENT '진료일자',
  ys_inout INT NOT NULL COMMENT '1: 원내, 2: 원외',
  ys_gu VARCHAR(1) NOT NULL COMMENT '약수가 구분 코드 : "" or 0 = 급여, 1 = 보험 100%, 2 = 비급여, 3 = 100/100, 5 = 삭제, 6 = 삭제(공상제외), 8 self(지원실미전송), 9 free, A 100/50, B 100/80, C 100/30, D 100/90',
  ys_hcode VARCHAR(2) NOT NULL COMMENT '항코드',
  ys_hcodename VARCHAR(20) NOT NULL COMMENT '항코드명칭',
  ys_mcode VARCHAR(2) NOT NULL COMMENT '목코드',
  ys_mcodename VARCHAR(20) NOT NULL COMMENT '목코드명칭',
  ys_yscode VARCHAR(20) NOT NULL COMMENT '약수가코드',
  ys_ycode VARCHAR(9) NOT NULL COMMENT '전산코드',
  ys_myung VARCHAR(50) NOT NULL COMMENT '약수가명칭',
  ys_danga DECIMAL NOT NULL COMMENT '단가',
  ys_sumtoyeo DECIMAL NOT NULL COMMENT '투여량',
  ys_sumkumak DECIMAL NOT NULL COMMENT '금액',
  PRIMARY KEY (ys_auto),
  KEY ymd_index(ys_ymd, ys_chart),
  KEY chart_index(ys_chart, ys_ymd)
)"

        ' As in SnbCreate, the engine service gets the statement without the table comment added
        ' next.
        _dbEngineService.AppendEngineQuery(rQuery)

        rQuery = rQuery & " COMMENT '약수가통계'"

        DB_EXECUTE(myCon, rQuery, DbName)
    End Sub

    ''' <summary>
    ''' Builds a yearly per-patient receipt summary. It holds one group of eight columns for each
    ''' month 1 to 12 (period start and end, charges, note, receipt date, received, discount and
    ''' unpaid amounts), plus the previous year's unpaid amount and the current outstanding figures.
    ''' </summary>
    Private Sub SnbStatCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim rQuery = ""
        If _dataTable Is Nothing Then Exit Sub
        If Not _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then Exit Sub

        ' A month's values sit in the columns carrying that month's number, e.g. month 3 is
        ' ss_cost3, ss_snkumak3 and ss_mikumak3. These bare DECIMAL columns also have scale 0, so
        ' every amount is a whole number. year_index and chart_index serve lookups by year then
        ' chart, or by chart then year.
        rQuery = $"
CREATE TABLE {tbName}(
  ss_auto BIGINT NOT NULL AUTO_INCREMENT,
  ss_chart VARCHAR(8) NOT NULL,
  ss_sex VARCHAR(1) NOT NULL,
  ss_yuhyung VARCHAR(2) NOT NULL COMMENT '유형코드',
  ss_yuhyungname VARCHAR(20) NOT NULL COMMENT '유형명칭',
  ss_jongbl VARCHAR(2) NOT NULL COMMENT '종별코드',
  ss_jongblname VARCHAR(20) NOT NULL COMMENT '종별명칭',
  ss_jinchal VARCHAR(2) NOT NULL COMMENT '진료실코드',
  ss_doctor VARCHAR(20) NOT NULL COMMENT '의사명칭',
  ss_dong VARCHAR(3) NOT NULL COMMENT '병동',
  ss_sil VARCHAR(4) NOT NULL COMMENT '병실',
  ss_ibymd VARCHAR(8) NOT NULL COMMENT '입원일자',
  ss_teymd VARCHAR(8) NOT NULL COMMENT '퇴원일자',
  ss_guardianname1 VARCHAR(20) NOT NULL COMMENT '주보호자명',
  ss_guardiantel1 VARCHAR(20) NOT NULL COMMENT '주보호자연락처',
  ss_guardianname2 VARCHAR(20) NOT NULL COMMENT '부보호자명',
  ss_guardiantel2 VARCHAR(20) NOT NULL COMMENT '부보호자연락처',
  ss_snkind VARCHAR(10) NOT NULL COMMENT '수납종류',
  ss_yjcost DECIMAL NOT NULL COMMENT '약정금액 진료비',
  ss_chamgo TEXT NOT NULL COMMENT '기본정보참고사항',
  ss_prevyearmicost DECIMAL NOT NULL COMMENT '전년도 미납금액 진료비',
  ss_year INTEGER NOT NULL COMMENT '년도',
  ss_symd1 VARCHAR(8) NOT NULL COMMENT '1월 시작일자',
  ss_eymd1 VARCHAR(8) NOT NULL COMMENT '1월 종료일자',
  ss_cost1 DECIMAL NOT NULL COMMENT '1월 시작일자',
  ss_chamgo1 TEXT NOT NULL COMMENT '1월 시작일자',
  ss_snymd1 VARCHAR(8) NOT NULL COMMENT '1월 시작일자',
  ss_snkumak1 DECIMAL NOT NULL COMMENT '1월 시작일자',
  ss_dckumak1 DECIMAL NOT NULL COMMENT '1월 시작일자',
  ss_mikumak1 DECIMAL NOT NULL COMMENT '1월 시작일자',
  ss_symd2 VARCHAR(8) NOT NULL COMMENT  '2월 시작일자',
  ss_eymd2 VARCHAR(8) NOT NULL COMMENT  '2월 종료일자',
  ss_cost2 DECIMAL NOT NULL COMMENT     '2월분 진료비',
  ss_chamgo2 TEXT NOT NULL COMMENT        '2월 참고사항',
  ss_snymd2 VARCHAR(8) NOT NULL COMMENT  '2월 수납일자',
  ss_snkumak2 DECIMAL NOT NULL COMMENT     '2월 수납금액',
  ss_dckumak2 DECIMAL NOT NULL COMMENT     '2월 할인금액',
  ss_mikumak2 DECIMAL NOT NULL COMMENT     '2월 미납금액', 
  ss_symd3 VARCHAR(8) NOT NULL COMMENT  '3월 시작일자',
  ss_eymd3 VARCHAR(8) NOT NULL COMMENT  '3월 종료일자',
  ss_cost3 DECIMAL NOT NULL COMMENT     '3월분 진료비',
  ss_chamgo3 TEXT NOT NULL COMMENT        '3월 참고사항',
  ss_snymd3 VARCHAR(8) NOT NULL COMMENT  '3월 수납일자',
  ss_snkumak3 DECIMAL NOT NULL COMMENT     '3월 수납금액',
  ss_dckumak3 DECIMAL NOT NULL COMMENT     '3월 할인금액',
  ss_mikumak3 DECIMAL NOT NULL COMMENT     '3월 미납금액', 
  ss_symd4 VARCHAR(8) NOT NULL COMMENT  '4월 시작일자',
  ss_eymd4 VARCHAR(8) NOT NULL COMMENT  '4월 종료일자',
  ss_cost4 DECIMAL NOT NULL COMMENT     '4월분 진료비',
  ss_chamgo4 TEXT NOT NULL COMMENT        '4월 참고사항',
  ss_snymd4 VARCHAR(8) NOT NULL COMMENT  '4월 수납일자',
  ss_snkumak4 DECIMAL NOT NULL COMMENT     '4월 수납금액',
  ss_dckumak4 DECIMAL NOT NULL COMMENT     '4월 할인금액',
  ss_mikumak4 DECIMAL NOT NULL COMMENT     '4월 미납금액', 
  ss_symd5 VARCHAR(8) NOT NULL COMMENT  '5월 시작일자',
  ss_eymd5 VARCHAR(8) NOT NULL COMMENT  '5월 종료일자',
  ss_cost5 DECIMAL NOT NULL COMMENT     '5월분 진료비',
  ss_chamgo5 TEXT NOT NULL COMMENT        '5월 참고사항',
  ss_snymd5 VARCHAR(8) NOT NULL COMMENT  '5월 수납일자',
  ss_snkumak5 DECIMAL NOT NULL COMMENT     '5월 수납금액',
  ss_dckumak5 DECIMAL NOT NULL COMMENT     '5월 할인금액',
  ss_mikumak5 DECIMAL NOT NULL COMMENT     '5월 미납금액', 
  ss_symd6 VARCHAR(8) NOT NULL COMMENT  '6월 시작일자',
  ss_eymd6 VARCHAR(8) NOT NULL COMMENT  '6월 종료일자',
  ss_cost6 DECIMAL NOT NULL COMMENT     '6월분 진료비',
  ss_chamgo6 TEXT NOT NULL COMMENT        '6월 참고사항',
  ss_snymd6 VARCHAR(8) NOT NULL COMMENT  '6월 수납일자',
  ss_snkumak6 DECIMAL NOT NULL COMMENT     '6월 수납금액',
  ss_dckumak6 DECIMAL NOT NULL COMMENT     '6월 할인금액',
  ss_mikumak6 DECIMAL NOT NULL COMMENT     '6월 미납금액', 
  ss_symd7 VARCHAR(8) NOT NULL COMMENT  '7월 시작일자',
  ss_eymd7 VARCHAR(8) NOT NULL COMMENT  '7월 종료일자',
  ss_cost7 DECIMAL NOT NULL COMMENT     '7월분 진료비',
  ss_chamgo7 TEXT NOT NULL COMMENT        '7월 참고사항',
  ss_snymd7 VARCHAR(8) NOT NULL COMMENT  '7월 수납일자',
  ss_snkumak7 DECIMAL NOT NULL COMMENT     '7월 수납금액',
  ss_dckumak7 DECIMAL NOT NULL COMMENT     '7월 할인금액',
  ss_mikumak7 DECIMAL NOT NULL COMMENT     '7월 미납금액', 
  ss_symd8 VARCHAR(8) NOT NULL COMMENT  '8월 시작일자',
  ss_eymd8 VARCHAR(8) NOT NULL COMMENT  '8월 종료일자',
  ss_cost8 DECIMAL NOT NULL COMMENT     '8월분 진료비',
  ss_chamgo8 TEXT NOT NULL COMMENT        '8월 참고사항',
  ss_snymd8 VARCHAR(8) NOT NULL COMMENT  '8월 수납일자',
  ss_snkumak8 DECIMAL NOT NULL COMMENT     '8월 수납금액',
  ss_dckumak8 DECIMAL NOT NULL COMMENT     '8월 할인금액',
  ss_mikumak8 DECIMAL NOT NULL COMMENT     '8월 미납금액', 
  ss_symd9 VARCHAR(8) NOT NULL COMMENT  '9월 시작일자',
  ss_eymd9 VARCHAR(8) NOT NULL COMMENT  '9월 종료일자',
  ss_cost9 DECIMAL NOT NULL COMMENT     '9월분 진료비',
  ss_chamgo9 TEXT NOT NULL COMMENT        '9월 참고사항',
  ss_snymd9 VARCHAR(8) NOT NULL COMMENT  '9월 수납일자',
  ss_snkumak9 DECIMAL NOT NULL COMMENT     '9월 수납금액',
  ss_dckumak9 DECIMAL NOT NULL COMMENT     '9월 할인금액',
  ss_mikumak9 DECIMAL NOT NULL COMMENT     '9월 미납금액', 
  ss_symd10 VARCHAR(8) NOT NULL COMMENT  '10월 시작일자',
  ss_eymd10 VARCHAR(8) NOT NULL COMMENT  '10월 종료일자',
  ss_cost10 DECIMAL NOT NULL COMMENT     '10월분 진료비',
  ss_chamgo10 TEXT NOT NULL COMMENT        '10월 참고사항',
  ss_snymd10 VARCHAR(8) NOT NULL COMMENT  '10월 수납일자',
  ss_snkumak10 DECIMAL NOT NULL COMMENT     '10월 수납금액',
  ss_dckumak10 DECIMAL NOT NULL COMMENT     '10월 할인금액',
  ss_mikumak10 DECIMAL NOT NULL COMMENT     '10월 미납금액', 
  ss_symd11 VARCHAR(8) NOT NULL COMMENT  '11월 시작일자',
  ss_eymd11 VARCHAR(8) NOT NULL COMMENT  '11월 종료일자',
  ss_cost11 DECIMAL NOT NULL COMMENT     '11월분 진료비',
  ss_chamgo11 TEXT NOT NULL COMMENT        '11월 참고사항',
  ss_snymd11 VARCHAR(8) NOT NULL COMMENT  '11월 수납일자',
  ss_snkumak11 DECIMAL NOT NULL COMMENT     '11월 수납금액',
  ss_dckumak11 DECIMAL NOT NULL COMMENT     '11월 할인금액',
  ss_mikumak11 DECIMAL NOT NULL COMMENT     '11월 미납금액', 
  ss_symd12 VARCHAR(8) NOT NULL COMMENT  '12월 시작일자',
  ss_eymd12 VARCHAR(8) NOT NULL COMMENT  '12월 종료일자',
  ss_cost12 DECIMAL NOT NULL COMMENT     '12월분 진료비',
  ss_chamgo12 TEXT NOT NULL COMMENT        '12월 참고사항',
  ss_snymd12 VARCHAR(8) NOT NULL COMMENT  '12월 수납일자',
  ss_snkumak12 DECIMAL NOT NULL COMMENT     '12월 수납금액',
  ss_dckumak12 DECIMAL NOT NULL COMMENT     '12월 할인금액',
  ss_mikumak12 DECIMAL NOT NULL COMMENT     '12월 미납금액',
  ss_nowmiymd VARCHAR(8) NOT NULL COMMENT '현재미납최종정산일',
  ss_nowmisymd VARCHAR(8) NOT NULL COMMENT '현재미납미수시작일',
  ss_nowmicost DECIMAL NOT NULL COMMENT '현재미납진료비',
  PRIMARY KEY (ss_auto),
  KEY year_index(ss_year, ss_chart),
  KEY chart_index(ss_chart, ss_year)
)"

        _dbEngineService.AppendEngineQuery(rQuery)

        rQuery = rQuery & " COMMENT '입원환자약정수납(환자별수납현황)'"

        ' Executes the statement with its table comment, while the engine-service copy above lacks
        ' it.
        DB_EXECUTE(myCon, rQuery, DbName)
    End Sub

    ''' <summary>
    ''' Builds the per-item claims statistics table, where ca_chasu is the claim round. chasu_index
    ''' serves lookups by round and chart, and chart_index serves lookups by chart alone.
    ''' </summary>
    Private Sub ChungActCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim rQuery = ""
        If _dataTable Is Nothing Then Exit Sub
        If Not _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then Exit Sub

        rQuery = $"
CREATE TABLE {tbName}(
  ca_auto BIGINT NOT NULL AUTO_INCREMENT,
  ca_chasu VARCHAR(2) NOT NULL COMMENT '청구차수',
  ca_saup VARCHAR(2) NOT NULL COMMENT '사업자코드',
  ca_chart VARCHAR(8) NOT NULL COMMENT '차트번호',
  ca_suname VARCHAR(20) NOT NULL COMMENT '수진자명',
  ca_sex VARCHAR(1) NOT NULL COMMENT '성별',
  ca_age INT NOT NULL COMMENT '나이',
  ca_yuhyung VARCHAR(2) NOT NULL COMMENT '유형',
  ca_yuhyungname VARCHAR(20) NOT NULL COMMENT '유형명칭',
  ca_yscode VARCHAR(20) NOT NULL COMMENT '약수가코드',
  ca_ysmyung VARCHAR(50) NOT NULL COMMENT '약수가명칭',
  ca_ycode VARCHAR(9) NOT NULL COMMENT '전산코드',
  ca_toyeo DECIMAL NOT NULL COMMENT '투여량',
  ca_danga DECIMAL NOT NULL COMMENT '단가',
  ca_kumak DECIMAL NOT NULL COMMENT '금액',
  PRIMARY KEY (ca_auto),
  KEY chasu_index(ca_chasu, ca_chart),
  KEY chart_index(ca_chart)
) "
        _dbEngineService.AppendEngineQuery(rQuery)

        ' This suffix has no leading space; the separator comes from the trailing space after the
        ' closing parenthesis in the template.
        rQuery = rQuery & "COMMENT '청구행위별통계'"

        DB_EXECUTE(myCon, rQuery, DbName)
    End Sub

    ''' <summary>
    ''' Builds the outpatient visit table, which stores treatment, receipt and reception times as
    ''' separate four-character strings beside the visit date. Its indexes mirror the date and chart
    ''' pair used in YsStatCreate.
    ''' </summary>
    Private Sub WeJinCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim rQuery = ""
        If _dataTable Is Nothing Then Exit Sub
        If Not _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then Exit Sub

        rQuery = $"
CREATE TABLE {tbName}(
  wj_auto BIGINT NOT NULL AUTO_INCREMENT,
  wj_saup VARCHAR(2) NOT NULL COMMENT '사업자코드',
  wj_ymd VARCHAR(8) NOT NULL COMMENT '진료일자',
  wj_time VARCHAR(4) NOT NULL COMMENT '진료시간',
  wj_stime VARCHAR(4) NOT NULL COMMENT '수납시간',
  wj_jtime VARCHAR(4) NOT NULL COMMENT '접수시간',
  wj_chart VARCHAR(8) NOT NULL,
  wj_suname VARCHAR(20) NOT NULL,
  wj_sex VARCHAR(1) NOT NULL,
  wj_age INT NOT NULL,
  wj_yuhyung VARCHAR(2) NOT NULL COMMENT '유형코드',
  wj_yuhyungname VARCHAR(20) NOT NULL COMMENT '유형명',
  wj_jongbl VARCHAR(2) NOT NULL COMMENT '종별코드',
  wj_jongblname VARCHAR(20) NOT NULL COMMENT '종별명',
  wj_kwamok VARCHAR(2) NOT NULL COMMENT '과목코드',
  wj_kwamokname VARCHAR(20) NOT NULL COMMENT '과목명',
  wj_jinchal VARCHAR(2) NOT NULL COMMENT '진찰실 코드',
  wj_doctorname VARCHAR(20) NOT NULL COMMENT '의사명',
  PRIMARY KEY (wj_auto),
  KEY ymd_index(wj_ymd, wj_chart),
  KEY chart_index(wj_chart, wj_ymd)
) "
        _dbEngineService.AppendEngineQuery(rQuery)

        rQuery = rQuery & " COMMENT '외래진료현황'"

        DB_EXECUTE(myCon, rQuery, DbName)
    End Sub


    ''' <summary>
    ''' Either upgrades an already listed eye surgery table or creates it fresh. The ALTER batches
    ''' add or rename exactly the columns that the CREATE statement below already contains, so any
    ''' column change on one path needs the matching change on the other.
    ''' </summary>
    Private Sub EyeOpCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        ' Computed up front but used only on the create path, where it is passed to Logs.
        Dim logBln As Boolean = IsLog(DbName)
        Dim rQuery = ""

        If _dataTable Is Nothing Then Exit Sub
        ' A listed table is migrated rather than recreated. Each ALTER batch runs only when
        ' FieldExist returns False for its marker column, so running this again on an upgraded
        ' table issues no DDL.
        If Not _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
            ' eo_r_lt stands for the whole rename batch. CHANGE COLUMN renames four columns and
            ' keeps their data, and the four uk columns are dropped along with their contents.
            If Not FieldExist(DbName, tbName, "eo_r_lt") Then
                rQuery = $"
                ALTER TABLE {tbName}
                CHANGE COLUMN eo_r_ra eo_r_lt VARCHAR(20) NOT NULL,
                CHANGE COLUMN eo_l_ra eo_l_lt VARCHAR(20) NOT NULL,
                CHANGE COLUMN eo_r_cft eo_r_ct VARCHAR(20) NOT NULL,
                CHANGE COLUMN eo_l_cft eo_l_ct VARCHAR(20) NOT NULL,
                DROP COLUMN eo_r_uk1, 
                DROP COLUMN eo_r_uk2, 
                DROP COLUMN eo_l_uk1, 
                DROP COLUMN eo_l_uk2 "
                DB_EXECUTE(myCon, rQuery, DbName)
            End If

            ' eo_r_xtra is placed AFTER eo_l_mark, so eo_l_mark must exist, and eo_l_xtra follows
            ' it in the same statement. Existing rows get MySQL's implicit empty string for the
            ' new NOT NULL columns.
            If Not FieldExist(DbName, tbName, "eo_r_xtra") Then
                rQuery = $"
                ALTER TABLE {tbName}
                ADD COLUMN eo_r_xtra VARCHAR(20) NOT NULL AFTER eo_l_mark,
                ADD COLUMN eo_l_xtra VARCHAR(20) NOT NULL AFTER eo_r_xtra "
                DB_EXECUTE(myCon, rQuery, DbName)
            End If

            ' eo_opetime marks the largest batch. Its AFTER clauses rely on eo_ymd, eo_optime and
            ' eo_opeye, while columns without AFTER land at the end, so column order differs from
            ' a freshly created table. Existing rows get 0 in the new INT columns.
            If Not FieldExist(DbName, tbName, "eo_opetime") Then
                rQuery = $"
ALTER TABLE {tbName}
ADD COLUMN eo_time VARCHAR(6) NOT NULL AFTER eo_ymd,
ADD COLUMN eo_opetime varchar(6) NOT NULL AFTER eo_optime,
ADD COLUMN eo_opname varchar(50) NOT NULL AFTER eo_opeye,
ADD COLUMN eo_supv VARCHAR(20) NOT NULL,
ADD COLUMN eo_supv2 VARCHAR(20) NOT NULL,
ADD COLUMN eo_asst VARCHAR(20) NOT NULL,
ADD COLUMN eo_asst2 VARCHAR(20) NOT NULL,
ADD COLUMN eo_prediag VARCHAR(100) NOT NULL,
ADD COLUMN eo_postdiag VARCHAR(100) NOT NULL,
ADD COLUMN eo_anes VARCHAR(100) NOT NULL,
ADD COLUMN eo_조직표본검체 INT NOT NULL,
ADD COLUMN eo_조직표본검체메모 VARCHAR(50) NOT NULL,
ADD COLUMN eo_조직표본검체개수 VARCHAR(10) NOT NULL,
ADD COLUMN eo_출혈정도 INT NOT NULL,
ADD COLUMN eo_출혈ml VARCHAR(10) NOT NULL,
ADD COLUMN eo_comment VARCHAR(100) NOT NULL"

                DB_EXECUTE(myCon, rQuery, DbName)
            End If
            ' Returns after migration so that an existing table never reaches the CREATE below.
            Exit Sub
        End If


        ' The "eo" prefix and logBln go to Logs, whose GetField and GetPrimary texts are spliced
        ' into the statement.
        Dim lf = New Logs("eo", logBln)

        ' The template has no comma after {lf.GetField} and none before the KEY line after
        ' {lf.GetPrimary}, so for valid SQL each text must end with its own comma. The primary key
        ' comes only from GetPrimary. Only this creator wraps the table name in backticks.
        rQuery = $"
CREATE TABLE `{tbName}` ( 
  {lf.GetField}
  eo_kind varchar(20) NOT NULL,
  eo_chart varchar(8) NOT NULL,
  eo_ymd varchar(8) NOT NULL, 
  eo_time VARCHAR(6) NOT NULL,
  eo_jinchal varchar(2) NOT NULL,
  eo_opymd varchar(8) NOT NULL,
  eo_optime varchar(6) NOT NULL,
  eo_opetime varchar(6) NOT NULL, 
  eo_opeye varchar(2) NOT NULL,
  eo_opname varchar(50) NOT NULL, 
  eo_r_ca_s varchar(20) NOT NULL,
  eo_l_ca_s varchar(20) NOT NULL,
  eo_r_ca_c varchar(20) NOT NULL,
  eo_l_ca_c varchar(20) NOT NULL,
  eo_r_ca_x varchar(20) NOT NULL,
  eo_l_ca_x varchar(20) NOT NULL,
  eo_r_oz varchar(20) NOT NULL,
  eo_l_oz varchar(20) NOT NULL,
  eo_r_lt varchar(20) NOT NULL,
  eo_l_lt varchar(20) NOT NULL,
  eo_r_rt varchar(20) NOT NULL,
  eo_l_rt varchar(20) NOT NULL,
  eo_r_ct varchar(20) NOT NULL,
  eo_l_ct varchar(20) NOT NULL,
  eo_r_incision varchar(20) NOT NULL,
  eo_l_incision varchar(20) NOT NULL,
  eo_r_suction varchar(20) NOT NULL,
  eo_l_suction varchar(20) NOT NULL,
  eo_r_mark varchar(20) NOT NULL,
  eo_l_mark varchar(20) NOT NULL,
  eo_r_comment text NOT NULL,
  eo_l_comment text NOT NULL,
  eo_r_xtra VARCHAR(20) NOT NULL,
  eo_l_xtra VARCHAR(20) NOT NULL,
  eo_doctorname varchar(20) NOT NULL,
  eo_doctorsign mediumblob DEFAULT NULL,
  eo_supv VARCHAR(20) NOT NULL, 
  eo_supv2 VARCHAR(20) NOT NULL,
  eo_asst VARCHAR(20) NOT NULL, 
  eo_asst2 VARCHAR(20) NOT NULL,
  eo_prediag VARCHAR(100) NOT NULL,    
  eo_postdiag VARCHAR(100) NOT NULL,   
  eo_anes VARCHAR(100) NOT NULL,
  eo_조직표본검체 INT NOT NULL,
  eo_조직표본검체메모 VARCHAR(50) NOT NULL,
  eo_조직표본검체개수 VARCHAR(10) NOT NULL,
  eo_출혈정도 INT NOT NULL,
  eo_출혈ml VARCHAR(10) NOT NULL,
  eo_comment VARCHAR(100) NOT NULL,
  {lf.GetPrimary}
  KEY eoindex01 (eo_chart,eo_ymd),
  KEY eoindex02 (eo_ymd,eo_chart)
) "

        ' No table COMMENT is appended here, so the engine service and DB_EXECUTE receive the same
        ' statement.
        _dbEngineService.AppendEngineQuery(rQuery)

        DB_EXECUTE(myCon, rQuery, DbName)
    End Sub

End Class
