' Creates or upgrades MySQL tables for a set of record layouts, with one private method per layout
' and the database and table names supplied by the caller. Every method follows the same path. It
' stops if _dataTable is Nothing, then looks for the DbName/tbName pair in the 데이터베이스 and 테이블명
' columns of _dataTable. If the pair is found, the method either returns or runs ALTER statements
' that add or reshape columns on the existing table. If the pair is not found, it builds a CREATE
' TABLE statement, hands it to _dbEngineService.AppendEngineQuery, and runs it through DB_EXECUTE
' on myCon, so an empty but non-null _dataTable makes every call attempt CREATE TABLE.
Imports MySql.Data.MySqlClient
Imports ConvenientLib
Imports pelnodexVarSetup


Partial Public Class clsConnection

#Region "Member Variables"

#End Region

#Region "Table Creation Methods"
    ''' <summary>
    ''' Keeps one row per ut_kind, because ut_kind is the whole primary key, and the server stamps
    ''' ut_datetime when no value is supplied; unlike most tables here, this one has no migration
    ''' branch and no table COMMENT.
    ''' </summary>
    Private Sub UpdateTrackingCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim sQ As String = ""

        ' Without _dataTable the existing tables are unknown, so the method does nothing instead
        ' of issuing a CREATE that could collide with a table already present.
        If _dataTable Is Nothing Then Return

        ' Existence is decided only from the rows held in _dataTable, not by asking the server,
        ' and a match ends the call without touching the table.
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length > 0 Then
            Exit Sub
        End If

        ' The table and column names are left unquoted here, so tbName must be a plain MySQL
        ' identifier; the methods that wrap the name in backticks also accept names that need
        ' quoting.
        sQ = $"
CREATE TABLE {tbName}(
  ut_kind VARCHAR(30) NOT NULL,
  ut_datetime DATETIME NOT NULL DEFAULT current_timestamp,
  PRIMARY KEY (ut_kind)
) "
        ' AppendEngineQuery receives exactly the statement executed below, because nothing is
        ' appended to sQ in this method.
        _dbEngineService.AppendEngineQuery(sQ)

        ' Nothing in this method catches exceptions, so a failed CREATE surfaces through whatever
        ' DB_EXECUTE does with it.
        DB_EXECUTE(myCon, sQ, DbName)

    End Sub
    ''' <summary>
    ''' Besides creating the table, this method upgrades an existing one that lacks the p_doctorname
    ''' and p_kwamokname columns.
    ''' </summary>
    Private Sub PatientCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim sQ As String = ""

        If _dataTable Is Nothing Then Return

        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length > 0 Then
            ' Only p_doctorname is probed, and the ALTER below adds p_kwamokname together with it,
            ' so the two columns are treated as present or absent as a pair.
            If Not FieldExist(DbName, tbName, "p_doctorname") Then
                ' The AFTER clauses put the new columns where the CREATE layout below has them, so
                ' upgraded and newly created tables share one column order; this ALTER is executed
                ' directly and is never passed to AppendEngineQuery.
                sQ = $"
                ALTER TABLE {tbName}
                ADD COLUMN p_doctorname VARCHAR(20) NOT NULL AFTER p_jinchal,
                ADD COLUMN p_kwamokname VARCHAR(20) NOT NULL AFTER p_kwamok"
                DB_EXECUTE(myCon, sQ, DbName)
            End If
            ' Returning here keeps the CREATE below from running against a table that _dataTable
            ' already lists, whether or not a column was just added.
            Exit Sub
        End If

        ' Two composite indexes cover p_ymd and p_chart in both orders, so a lookup led by either
        ' column can use an index; the server fills p_currentdate on insert and currentDateIndex
        ' covers it.
        sQ = $"
CREATE TABLE `{tbName}` (
`p_auto` bigint(20) NOT NULL AUTO_INCREMENT,
`p_ymd` varchar(8) NOT NULL,
`p_chart` varchar(8) NOT NULL,
`p_suname` varchar(20) NOT NULL,
`p_sex` varchar(1) NOT NULL,
`p_age` varchar(3) NOT NULL,
`p_juso` varchar(100) NOT NULL,
`p_tel` varchar(20) NOT NULL,
`p_hptel` varchar(20) NOT NULL,
`p_bohotel` varchar(20) NOT NULL,
`p_yuhyung` varchar(2) NOT NULL,
`p_jinchal` varchar(2) NOT NULL,
`p_doctorname` varchar(20) NOT NULL,
`p_kwamok` varchar(2) NOT NULL,
`p_kwamokname` varchar(20) NOT NULL,
`p_jongbl` varchar(2) NOT NULL,
`p_dong` varchar(20) NOT NULL,
`p_sil` varchar(5) NOT NULL,
`p_bed` varchar(2) NOT NULL,
`p_fymd` varchar(8) NOT NULL,
`p_ibymd` varchar(8) NOT NULL,
`p_teymd` varchar(8) NOT NULL,
`p_tki` text NOT NULL,
`p_itchamgo` text NOT NULL,
`p_skcode` varchar(6) NOT NULL,
`p_skname` varchar(200) NOT NULL,
`p_currentdate` datetime NOT NULL DEFAULT current_timestamp(),
PRIMARY KEY (`p_auto`),
KEY `ymdIndex` (`p_ymd`,`p_chart`),
KEY `chartIndex` (`p_chart`,`p_ymd`),
KEY `currentDateIndex` (`p_currentdate`)
) "
        _dbEngineService.AppendEngineQuery(sQ)

        DB_EXECUTE(myCon, sQ, DbName)

    End Sub
    ''' <summary>
    ''' On an existing table this runs up to two independent upgrades: first it reshapes
    ''' pr_sutakcode and pr_sutakname, then it adds pr_doctorname and pr_kwamokname.
    ''' </summary>
    Private Sub PrescriptionCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim sQ As String = ""

        If _dataTable Is Nothing Then Return

        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length > 0 Then
            ' FieldTypeExist compares pr_sutakcode against the text VARCHAR(9), and any other
            ' declared type triggers the MODIFY; pr_sutakname is reset to VARCHAR(30) in the same
            ' statement even though only the code column is checked.
            If Not FieldTypeExist(DbName, tbName, "pr_sutakcode", "VARCHAR(9)") Then
                ' Both MODIFY clauses match the definitions in the CREATE layout below; if
                ' existing values are longer than the new widths, MySQL rejects or truncates them
                ' depending on sql_mode.
                sQ = $"
                ALTER TABLE {tbName}
                MODIFY COLUMN pr_sutakcode VARCHAR(9) NOT NULL,
                MODIFY COLUMN pr_sutakname VARCHAR(30) NOT NULL"
                DB_EXECUTE(myCon, sQ, DbName)
            End If
            ' This check runs whether or not the type change above happened, so a table that lacks
            ' both changes receives both ALTERs in one call, with the type change first.
            If Not FieldExist(DbName, tbName, "pr_doctorname") Then
                sQ = $"
                ALTER TABLE {tbName}
                ADD COLUMN pr_doctorname VARCHAR(20) NOT NULL AFTER pr_jinchal,
                ADD COLUMN pr_kwamokname VARCHAR(20) NOT NULL AFTER pr_kwamok"
                DB_EXECUTE(myCon, sQ, DbName)
            End If
            Exit Sub
        End If

        ' The column COMMENTs are part of the CREATE text, so they reach both AppendEngineQuery
        ' and DB_EXECUTE; only the table-level COMMENT is added later.
        sQ = $"
CREATE TABLE `{tbName}` (
  `pr_auto` bigint(20) NOT NULL AUTO_INCREMENT,
  `pr_ymd` varchar(8) NOT NULL COMMENT '처방일자',
  `pr_chart` varchar(8) NOT NULL COMMENT '차트번호',
  `pr_suname` varchar(20) NOT NULL COMMENT '수진자명',
  `pr_sex` varchar(1) NOT NULL COMMENT '성별',
  `pr_age` varchar(3) NOT NULL COMMENT '나이',
  `pr_dong` varchar(20) NOT NULL COMMENT '병동',
  `pr_sil` varchar(5) NOT NULL COMMENT '병실',
  `pr_bed` varchar(2) NOT NULL COMMENT '침상번호',
  `pr_jinchal` varchar(2) NOT NULL COMMENT '진료실코드',
  `pr_doctorname` varchar(20) NOT NULL COMMENT '의사명',
  `pr_kwamok` varchar(2) NOT NULL COMMENT '과목코드',
  `pr_kwamokname` varchar(20) NOT NULL COMMENT '과목명칭',
  `pr_hcode` varchar(2) NOT NULL COMMENT '항코드',
  `pr_hcodename` varchar(20) NOT NULL COMMENT '항코드명칭',
  `pr_mcode` varchar(2) NOT NULL COMMENT '목코드',
  `pr_mcodename` varchar(20) NOT NULL COMMENT '목코드명칭',
  `pr_yscode` varchar(20) NOT NULL COMMENT '약수가코드',
  `pr_ycode` varchar(9) NOT NULL COMMENT '전산코드',
  `pr_ysname` varchar(50) NOT NULL COMMENT '약수가명칭',
  `pr_ilto` double NOT NULL COMMENT '일투',
  `pr_chongto` int(11) NOT NULL COMMENT '총투',
  `pr_danga` double NOT NULL COMMENT '단가',
  `pr_drugkind` varchar(20) NOT NULL COMMENT '향정/마약: 1 향정, 2 마약',
  `pr_self` varchar(1) NOT NULL COMMENT '지참약: 1 지참약',
  `pr_behavior` varchar(1) NOT NULL COMMENT '1: 행동심리증상약물',
  `pr_dementia` varchar(1) NOT NULL COMMENT '1: 치매관련약재',
  `pr_acting` varchar(1) NOT NULL COMMENT '액팅: 1 액팅, 2 Refuse',
  `pr_indate` varchar(14) NOT NULL COMMENT '입력일시',
  `pr_orderday` varchar(8) NOT NULL COMMENT 'ORDER DAY',
  `pr_dpcode` varchar(5) NOT NULL COMMENT '04: 위탁',
  `pr_sutakcode` varchar(9) NOT NULL COMMENT '위탁검사기관코드',
  `pr_sutakname` varchar(30) NOT NULL COMMENT '위탁검사기관명칭',
  `pr_hanbang` varchar(1) NOT NULL COMMENT '양한방구분: 0 양방, 1 한방',
  `pr_currentdate` datetime NOT NULL DEFAULT current_timestamp(),
  PRIMARY KEY (`pr_auto`),
  KEY `ymdIndex` (`pr_ymd`,`pr_chart`),
  KEY `chartIndex` (`pr_chart`,`pr_ymd`),
  KEY `currentDateIndex` (`pr_currentdate`)
) "
        ' sQ is handed over before the table COMMENT is appended, and because strings are
        ' immutable, the += on the next line builds a new string and leaves the value
        ' AppendEngineQuery received unchanged.
        _dbEngineService.AppendEngineQuery(sQ)
        ' Text placed after the closing parenthesis becomes a table option, so the executed
        ' statement carries this table comment while the statement given to AppendEngineQuery does
        ' not.
        sQ += " COMMENT '일자별환자기록-처방내역'"

        DB_EXECUTE(myCon, sQ, DbName)

    End Sub
    ''' <summary>
    ''' Creates a table with bs_auto as its only key and no migration branch, so an existing table
    ''' is left exactly as it is.
    ''' </summary>
    Private Sub ByungsilCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim sQ As String = ""

        If _dataTable Is Nothing Then Return

        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length > 0 Then
            Exit Sub
        End If

        ' bs_suname is declared VARCHAR(200), much wider than the name columns elsewhere in this
        ' class, while bs_dong and bs_sil use the narrower widths 3 and 4.
        sQ = $"
CREATE TABLE `{tbName}` (
  `bs_auto` bigint(20) NOT NULL AUTO_INCREMENT,
  `bs_chart` varchar(8) NOT NULL COMMENT '차트번호',
  `bs_suname` varchar(200) NOT NULL COMMENT '수진자명',
  `bs_sex` varchar(1) NOT NULL COMMENT '성별',
  `bs_age` int(11) NOT NULL COMMENT '나이',
  `bs_yuhyungname` varchar(20) NOT NULL COMMENT '유형명',
  `bs_jongblname` varchar(20) NOT NULL COMMENT '종별명',
  `bs_doctorname` varchar(20) NOT NULL COMMENT '의사명',
  `bs_kwamokname` varchar(20) NOT NULL COMMENT '과목명',
  `bs_dong` varchar(3) NOT NULL COMMENT '병동',
  `bs_sil` varchar(4) NOT NULL COMMENT '병실',
  `bs_bed` varchar(2) NOT NULL COMMENT '베드',
  `bs_fibymd` varchar(8) NOT NULL COMMENT '최초입원일자',
  `bs_ibymd` varchar(8) NOT NULL COMMENT '입원일자',
  `bs_teymd` varchar(8) NOT NULL COMMENT '퇴원일자',
  `bs_currentdate` datetime NOT NULL DEFAULT current_timestamp(),
  PRIMARY KEY (`bs_auto`)
)"
        _dbEngineService.AppendEngineQuery(sQ)
        sQ += " COMMENT '병실현황판(실시간재원현황)' "

        DB_EXECUTE(myCon, sQ, DbName)

    End Sub

    Private Sub SpecificPatientCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim sQ As String = ""

        If _dataTable Is Nothing Then Return

        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length > 0 Then
            Exit Sub
        End If

        ' ymd_range_key is ordered by sp_startymd and then sp_endymd, so a lookup filtered on the
        ' start date can use it, and sp_ymd has its own single-column key; BIGINT without a
        ' display width is the same type as the bigint(20) used in the backtick-quoted tables.
        sQ = $"
 CREATE TABLE {tbName}(
  sp_auto BIGINT NOT NULL AUTO_INCREMENT,
  sp_chart VARCHAR(8) NOT NULL COMMENT '차트번호',
  sp_suname VARCHAR(20) NOT NULL COMMENT '수진자명',
  sp_sex VARCHAR(1) NOT NULL COMMENT '성별',
  sp_age INT NOT NULL COMMENT '나이',
  sp_yuhyung VARCHAR(2) NOT NULL COMMENT '유형코드',
  sp_yuhyungname VARCHAR(20) NOT NULL COMMENT '유형명',
  sp_jongbl VARCHAR(2) NOT NULL COMMENT '종별코드',
  sp_jongblname VARCHAR(20) NOT NULL COMMENT '종별명',
  sp_kwamok VARCHAR(2) NOT NULL COMMENT '과목코드',
  sp_kwamokname VARCHAR(20) NOT NULL COMMENT '과목명',
  sp_jinchal VARCHAR(2) NOT NULL COMMENT '진찰실코드',
  sp_doctorname VARCHAR(20) NOT NULL COMMENT '의사명',
  sp_dong VARCHAR(3) NOT NULL COMMENT '병동',
  sp_sil VARCHAR(4) NOT NULL COMMENT '병실',
  sp_fymd VARCHAR(8) NOT NULL COMMENT '최초입원일자',
  sp_ibymd VARCHAR(8) NOT NULL COMMENT '입원일자',
  sp_skcode VARCHAR(6) NOT NULL COMMENT '주상병 코드',
  sp_skname VARCHAR(50) NOT NULL COMMENT '주상병 명칭',
  sp_gubun VARCHAR(10) NOT NULL COMMENT '특정구분 ex)폐렴, 패혈증 등',
  sp_startymd VARCHAR(8) NOT NULL COMMENT '특정시작일',
  sp_endymd VARCHAR(8) NOT NULL COMMENT '특정종료일',
  sp_ymd VARCHAR(8) NOT NULL COMMENT '작성일자',
  PRIMARY KEY (sp_auto),
  KEY ymd_key(sp_ymd),
  KEY ymd_range_key(sp_startymd, sp_endymd)
) "
        _dbEngineService.AppendEngineQuery(sQ)
        sQ += " COMMENT '특정환자리스트'"

        DB_EXECUTE(myCon, sQ, DbName)

    End Sub


    ''' <summary>
    ''' Creates the table for tbName; on an existing table the only upgrade is making sure il_suname
    ''' is VARCHAR(20).
    ''' </summary>
    Private Sub InpatientListCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim sQ As String = ""

        If _dataTable Is Nothing Then Return

        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length > 0 Then
            ' Any declared type other than VARCHAR(20) is rewritten, narrower or wider; the MODIFY
            ' repeats the column comment because MODIFY COLUMN replaces the whole column
            ' definition, and leaving the comment out would drop it.
            If Not FieldTypeExist(DbName, tbName, "il_suname", "VARCHAR(20)") Then
                sQ = $"
                ALTER TABLE {tbName}
                MODIFY COLUMN il_suname VARCHAR(20) NOT NULL COMMENT '수진자명'"
                DB_EXECUTE(myCon, sQ, DbName)
            End If
            Exit Sub
        End If

        ' The four day-count columns are plain INT fields, split by period and by whole stay for
        ' two categories each; the table computes none of them, so the writer must supply every
        ' count.
        sQ = $"
 CREATE TABLE {tbName}(
 il_auto BIGINT NOT NULL AUTO_INCREMENT,
 il_saup VARCHAR(2) NOT NULL COMMENT '사업자 코드',
 il_chart VARCHAR(8) NOT NULL COMMENT '차트번호',
 il_suname VARCHAR(20) NOT NULL COMMENT '수진자명',
 il_sex VARCHAR(1) NOT NULL COMMENT '성별',
 il_age int NOT NULL COMMENT '나이',
 il_yuhyung VARCHAR(2) NOT NULL COMMENT '유형코드',
 il_yuhyungname VARCHAR(20) NOT NULL COMMENT '유형명칭',
 il_jongbl VARCHAR(2) NOT NULL COMMENT '종별코드',
 il_jongblname VARCHAR(20) NOT NULL COMMENT '종별명칭',
 il_jinchal VARCHAR(2) NOT NULL COMMENT '진찰실코드',
 il_doctorname VARCHAR(20) NOT NULL COMMENT '의사명',
 il_dong VARCHAR(3) NOT NULL COMMENT '병동',
 il_sil VARCHAR(4) NOT NULL COMMENT '병실',
 il_fymd VARCHAR(8) NOT NULL COMMENT '최초입원일자',
 il_ibymd VARCHAR(8) NOT NULL COMMENT '입원일자',
 il_teymd VARCHAR(8) NOT NULL COMMENT '퇴원일자',
 il_ibdays INT NOT NULL COMMENT '기간별일수(입원)',
 il_psydays INT NOT NULL COMMENT '기간별일수(정신)',
 il_ibtotdays INT NOT NULL COMMENT '전체일수(입원)',
 il_psytotdays INT NOT NULL COMMENT '전체일수(정신)',
 PRIMARY KEY (il_auto)
)"
        _dbEngineService.AppendEngineQuery(sQ)
        sQ += " COMMENT '재원환자명부-명부출력' "

        DB_EXECUTE(myCon, sQ, DbName)

    End Sub
    '입원환자명부-요양병원건수
    Private Sub InpatientYCountCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim sQ As String = ""

        If _dataTable Is Nothing Then Return

        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length > 0 Then
            Exit Sub
        End If

        ' The three composite keys put iy_saup, iy_ymd and iy_yuhyung each in the leading
        ' position, so a filter on any one of these columns can use an index.
        sQ = $"
 CREATE TABLE {tbName}(
 iy_auto BIGINT NOT NULL AUTO_INCREMENT,
 iy_saup VARCHAR(2) NOT NULL COMMENT '사업자코드',
 iy_ymd VARCHAR(8) NOT NULL COMMENT '일자',
 iy_yuhyung VARCHAR(2) NOT NULL COMMENT '유형코드',
 iy_yuhyungname VARCHAR(20) NOT NULL COMMENT '유형명칭', 
 iy_jaewon INT NOT NULL COMMENT '재원환자 수',
 iy_dayward INT NOT NULL COMMENT '낮병동 수',
 iy_tewon INT NOT NULL COMMENT '퇴원 수',
 iy_ibwon INT NOT NULL COMMENT '입원 수',
 iy_except INT NOT NULL COMMENT '제외 수',
 iy_sum INT NOT NULL COMMENT '계',
 PRIMARY KEY (iy_auto),
 KEY saup_key(iy_saup, iy_ymd),
 KEY ymd_key(iy_ymd, iy_yuhyung),
 KEY yuhyung_key(iy_yuhyung, iy_ymd)
) "
        _dbEngineService.AppendEngineQuery(sQ)
        sQ += " COMMENT '재원환자명부-요양병원건수'"

        DB_EXECUTE(myCon, sQ, DbName)

    End Sub
    '장기요양점검표분석
    Private Sub LDrgAnalysisCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        ' Creates a monthly analysis table with no primary key and no AUTO_INCREMENT column, so
        ' nothing prevents identical rows, and rows are found through la_ym via ym_key.
        Dim sQ As String = ""

        If _dataTable Is Nothing Then Return

        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length > 0 Then
            Exit Sub
        End If

        ' Several columns use unquoted Hangul identifiers, which MySQL accepts only when the
        ' connection character set can carry them; MySQL stores BOOLEAN as TINYINT(1), so the flag
        ' columns read back as 0 or 1.
        sQ = $"
CREATE TABLE {tbName}(
  la_ym VARCHAR(6) NOT NULL COMMENT '작성년월',
  la_chart VARCHAR(8) NOT NULL,
  la_suname VARCHAR(20) NOT NULL,
  la_sex VARCHAR(1) NOT NULL,
  la_age INT NOT NULL,
  la_yuhyung VARCHAR(2) NOT NULL COMMENT '유형코드',
  la_yuhyungname VARCHAR(20) NOT NULL COMMENT '유형명칭',
  la_jongbl VARCHAR(2) NOT NULL COMMENT '종별코드',
  la_jongblname VARCHAR(20) NOT NULL COMMENT '종별명칭',
  la_kwamok VARCHAR(2) NOT NULL COMMENT '과목코드',
  la_kwamokname VARCHAR(20) NOT NULL COMMENT '과목명칭',
  la_jinchal VARCHAR(2) NOT NULL COMMENT '진찰실코드',  
  la_doctorname VARCHAR(20) NOT NULL COMMENT '의사명',
  la_dong VARCHAR(3) NOT NULL COMMENT '병동',
  la_sil VARCHAR(4) NOT NULL COMMENT '병실',
  la_ibymd VARCHAR(8) NOT NULL COMMENT '입원일자',
  la_gubun VARCHAR(10) NOT NULL COMMENT '구분 ex)의료최고도, 의료고도 등',
  la_startymd VARCHAR(8) NOT NULL COMMENT '시작일자',
  la_jumin VARCHAR(13) NOT NULL COMMENT '주민번호 앞자리 및 뒷자리 첫번째',
  la_saup VARCHAR(2) NOT NULL COMMENT '사업자코드',
  la_ykiho VARCHAR(8) NOT NULL COMMENT '요양기관기호',
  la_ymd VARCHAR(8) NOT NULL COMMENT '작성일자',
  la_sugacode VARCHAR(20) NOT NULL COMMENT '수가코드',
  la_suganame VARCHAR(30) NOT NULL COMMENT '수가명칭',
  la_adlscore INT NOT NULL COMMENT 'ADL점수',
  la_옷벗고입기 VARCHAR(20) NOT NULL,
  la_세수하기 VARCHAR(20) NOT NULL,
  la_양치질하기 VARCHAR(20) NOT NULL,
  la_목욕하기 VARCHAR(20) NOT NULL,
  la_식사하기 VARCHAR(20) NOT NULL,
  la_체위변경 VARCHAR(20) NOT NULL,
  la_일어나앉기 VARCHAR(20) NOT NULL,
  la_옮겨앉기 VARCHAR(20) NOT NULL,
  la_방밖으로나오기 VARCHAR(20) NOT NULL,
  la_화장실사용하기 VARCHAR(20) NOT NULL,
  la_탈수 BOOLEAN NOT NULL,
  la_구토 BOOLEAN NOT NULL,
  la_체중감소 BOOLEAN NOT NULL,
  la_정맥영양 BOOLEAN NOT NULL,
  la_경관영양 BOOLEAN NOT NULL,
  la_방광훈련 BOOLEAN NOT NULL,
  KEY ym_key(la_ym)  
) "
        _dbEngineService.AppendEngineQuery(sQ)
        sQ += " COMMENT '장기요양점검표분석'"

        DB_EXECUTE(myCon, sQ, DbName)

    End Sub
    '입원환자약정수납: 환자별기본정보리스트
    Private Sub BaseInfoCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        ' bi_auto is BIGINT NOT NULL with no AUTO_INCREMENT and no primary key, so every insert
        ' must supply it and nothing stops two rows from sharing a value.
        Dim sQ As String = ""

        If _dataTable Is Nothing Then Return

        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length > 0 Then
            Exit Sub
        End If

        ' The money and rate columns are DOUBLE, so amounts are stored as binary floating point
        ' rather than exact decimals, and the single-character code columns carry the meanings
        ' given in their column comments.
        sQ = $"
CREATE TABLE {tbName}(
  bi_auto BIGINT NOT NULL,
  bi_chart VARCHAR(8) NOT NULL ,
  bi_suname VARCHAR(20) NOT NULL,
  bi_sex VARCHAR(1) NOT NULL,
  bi_age INT NOT NULL,
  bi_yuhyung VARCHAR(2) NOT NULL COMMENT '유형코드',
  bi_yuhyungname VARCHAR(20) NOT NULL COMMENT '유형명',
  bi_jongbl VARCHAR(2) NOT NULL COMMENT '종별코드',
  bi_jongblname VARCHAR(20) NOT NULL COMMENT '종별명',
  bi_kwamok VARCHAR(2) NOT NULL COMMENT '과목코드',
  bi_kwamokname VARCHAR(20) NOT NULL COMMENT '과목명',
  bi_jinchal VARCHAR(2) NOT NULL COMMENT '진찰실 코드',
  bi_doctorname VARCHAR(20) NOT NULL COMMENT '의사명',
  bi_dong VARCHAR(3) NOT NULL COMMENT '병동',
  bi_sil VARCHAR(4) NOT NULL COMMENT '병실',
  bi_ibymd VARCHAR(8) NOT NULL COMMENT '입원일자',
  bi_ymd VARCHAR(8) NOT NULL COMMENT '적용일자',
  bi_lastymd VARCHAR(8) NOT NULL COMMENT '종료일자',
  bi_kind VARCHAR(1) NOT NULL COMMENT '수납종류: 0 실비, 1 약정',
  bi_calmethod VARCHAR(1) NOT NULL COMMENT '마감구분: 0 입원일자, 1 월말기준, 2 특정일자',
  bi_calday VARCHAR(2) NOT NULL COMMENT '마감일자',
  bi_snday VARCHAR(2) NOT NULL COMMENT '수납일자',
  bi_monthcost DOUBLE NOT NULL COMMENT '약정금액(월) 진료비',
  bi_daycost DOUBLE NOT NULL COMMENT '약정금액(일) 진료비',
  bi_dcper DOUBLE NOT NULL COMMENT '할인율 급여',
  bi_dcbigupper DOUBLE NOT NULL COMMENT '할인율 비급여',
  bi_guardianname VARCHAR(20) NOT NULL COMMENT '주보호자 이름',
  bi_guardiantel VARCHAR(20) NOT NULL COMMENT '주보호자 연락처',
  bi_subguardianname VARCHAR(20) NOT NULL COMMENT '부보호자 이름',
  bi_subguardiantel VARCHAR(20) NOT NULL COMMENT '부보호자 연락처',
  bi_chamgo TEXT NOT NULL
)"
        ' The table COMMENT repeats the text above the method and is added only to the executed
        ' statement, not to the one passed to AppendEngineQuery.
        _dbEngineService.AppendEngineQuery(sQ)
        sQ += " COMMENT '입원환자약정수납: 환자별기본정보리스트'"

        DB_EXECUTE(myCon, sQ, DbName)

    End Sub
    ' 일자별물리치료스케줄
    Private Sub ConsultDbPtScheduleCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        ' ps_stime and ps_etime are four-character VARCHARs, so times are stored and compared as
        ' text rather than as TIME values.
        Dim sQ As String = ""

        If _dataTable Is Nothing Then Return

        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length > 0 Then
            Exit Sub
        End If

        ' ymd_index and chart_index follow the patient and prescription tables by indexing ps_ymd
        ' and ps_chart in both orders.
        sQ = $"
CREATE TABLE {tbName}(
  ps_auto BIGINT NOT NULL AUTO_INCREMENT,
  ps_ymd VARCHAR(8) NOT NULL,
  ps_chart VARCHAR(8) NOT NULL,
  ps_suname VARCHAR(20) NOT NULL,
  ps_sex VARCHAR(1) NOT NULL,
  ps_age INT NOT NULL,
  ps_yuhyung VARCHAR(2) NOT NULL COMMENT '유형코드',
  ps_yuhyungname VARCHAR(20) NOT NULL COMMENT '유형명',
  ps_jongbl VARCHAR(2) NOT NULL COMMENT '종별코드',
  ps_jongblname VARCHAR(20) NOT NULL COMMENT '종별명',
  ps_kwamok VARCHAR(2) NOT NULL COMMENT '과목코드',
  ps_kwamokname VARCHAR(20) NOT NULL COMMENT '과목명',
  ps_jinchal VARCHAR(2) NOT NULL COMMENT '진찰실 코드',
  ps_doctorname VARCHAR(20) NOT NULL COMMENT '의사명',
  ps_dong VARCHAR(3) NOT NULL COMMENT '병동',
  ps_sil VARCHAR(4) NOT NULL COMMENT '병실',
  ps_ibymd VARCHAR(8) NOT NULL COMMENT '입원일자',
  ps_weibgu VARCHAR(1) NOT NULL COMMENT '외래/입원 구분: 1 입원, 2 외래',
  ps_bunryu VARCHAR(8) NOT NULL COMMENT '분류',
  ps_kind VARCHAR(8) NOT NULL COMMENT '종류',
  ps_stime VARCHAR(4) NOT NULL COMMENT '치료 시작시간',
  ps_etime VARCHAR(4) NOT NULL COMMENT '치료 종료시간',
  ps_opername VARCHAR(20) NOT NULL COMMENT '담당자',
  ps_gubun VARCHAR(1) NOT NULL COMMENT '구분: 1 치료, 2 미치료, 그 외 미처리',
  ps_sayu TEXT NOT NULL COMMENT '미치료 사유',
  ps_code VARCHAR(20) NOT NULL COMMENT '코드',
  ps_name VARCHAR(50) NOT NULL COMMENT '명칭',
  ps_danga DOUBLE NOT NULL COMMENT '단가',
  PRIMARY KEY (ps_auto),
  KEY ymd_index(ps_ymd, ps_chart),
  KEY chart_index(ps_chart, ps_ymd)
) "
        _dbEngineService.AppendEngineQuery(sQ)
        sQ += " COMMENT '일자별물리치료스케줄'"

        DB_EXECUTE(myCon, sQ, DbName)

    End Sub
    ''' <summary>
    ''' Creates a table keyed by io_auto, with io_chart indexed on its own so that all rows for one
    ''' chart number can be fetched through chart_index.
    ''' </summary>
    Private Sub InOutListCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim sQ As String = ""

        If _dataTable Is Nothing Then Return

        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length > 0 Then
            Exit Sub
        End If

        ' io_ibterm is an INT filled by whoever writes the row; nothing here derives it from
        ' io_ibymd and io_teymd.
        sQ = $"
CREATE TABLE {tbName}(
  io_auto BIGINT NOT NULL AUTO_INCREMENT,
  io_chart VARCHAR(8) NOT NULL COMMENT '차트번호',
  io_suname VARCHAR(20) NOT NULL COMMENT '수진자명',
  io_sex VARCHAR(1) NOT NULL COMMENT '성',
  io_age INT NOT NULL COMMENT '나이',
  io_yuhyung VARCHAR(2) NOT NULL COMMENT '유형코드',
  io_yuhyungname VARCHAR(20) NOT NULL COMMENT '유형명칭',
  io_jongbl VARCHAR(2) NOT NULL COMMENT '종별코드',
  io_jongblname VARCHAR(20) NOT NULL COMMENT '종별명칭',
  io_jinchal VARCHAR(2) NOT NULL COMMENT '진찰코드',
  io_doctorname VARCHAR(20) NOT NULL COMMENT '의사명',
  io_kwamok VARCHAR(2) NOT NULL COMMENT '과목코드',
  io_kwamokname VARCHAR(20) NOT NULL COMMENT '과목명',
  io_dong VARCHAR(3) NOT NULL COMMENT '병동',
  io_sil VARCHAR(4) NOT NULL COMMENT '병실',
  io_fymd VARCHAR(8) NOT NULL COMMENT '최초입원일자',
  io_ibymd VARCHAR(8) NOT NULL COMMENT '입원일자',
  io_teymd VARCHAR(8) NOT NULL COMMENT '퇴원일자',
  io_ibterm INT NOT NULL COMMENT '전체입원일수',
  PRIMARY KEY (io_auto),
  KEY chart_index(io_chart)
)"
        ' As in the other tables, AppendEngineQuery gets the statement without the table COMMENT
        ' that is added on the next line.
        _dbEngineService.AppendEngineQuery(sQ)
        sQ += " COMMENT '입.퇴원환자 명부'"

        ' This method neither checks that the CREATE succeeded nor touches _dataTable after
        ' executing it.
        DB_EXECUTE(myCon, sQ, DbName)

    End Sub

#End Region

End Class
