' Partial clsConnection methods that each send one CREATE TABLE IF NOT EXISTS statement for a
' health-screening table. They do so only after the shared _dataTable listing shows no row for
' that database and table name. The five Exam... methods build a Logs object from a two-letter
' column prefix and a flag that is true when the target database is examlog, and splice its
' GetField and GetPrimary text into the column list. The pe, ct and ci methods also pick unique
' keys for the main database and plain indexes for the log database. Every method passes its
' statement to _dbEngineService.AppendEngineQuery (MainOutAdCreate only when WSREC.DBEtc is "4")
' and then runs it through DB_EXECUTE on the caller's connection. _dataTable must be loaded first,
' or nothing is created.
Option Strict Off
Option Explicit On

Imports MySql.Data.MySqlClient
Imports ConvenientLib
Imports pelnodexVarSetup.clsVarSetup

Partial Public Class clsConnection

    ''' <summary>
    ''' Creates the pe table: six numbered groups of nodule findings (suffixes 1 to 6), airway
    ''' nodule fields, checkbox flags defaulting to '0', consultation and smoking-cessation fields,
    ''' and audit columns.
    ''' </summary>
    Private Sub ExamPyeTableCreate(myCon As MySqlConnection, dbName As String, tbName As String)

        Dim strQuery As String = ""

        ' With no listing loaded the method returns without creating anything, even though IF NOT
        ' EXISTS alone would make a create harmless.
        If _dataTable Is Nothing Then
            Return
        End If

        ' DataTable.Select filters the listing on its database and table-name columns, with both
        ' values in single quotes. The empty Then branch means creation goes on only when zero
        ' rows match, so a table already listed is skipped.
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", dbName, tbName)).Length = 0 Then
        Else
            Return
        End If

        ' Case-insensitive test of the target database: "ExamLog" lowercases to "examlog" and
        ' gives True. A Nothing dbName makes ?. yield Nothing, which VB compares as an empty
        ' string, so isLog is False.
        Dim isLog = (dbName?.ToLower() = "examlog")
        ' The "pe" prefix and isLog go to Logs. Its GetField text lands right after the opening
        ' parenthesis and its GetPrimary text right after the last column, so both become part of
        ' this table's definition.
        Dim myLogs As New Logs("pe", isLog)

        ' {0} is the table name, {1} and {2} come from myLogs, and {3} is the key clause chosen by
        ' isLog. The last column ends with a comma and {3} has none before it, so the text at {2}
        ' is what separates them. In the main database the UNIQUE KEY allows one row per
        ' (pe_eiauto, pe_pangubun) pair, while the log index lets pairs repeat. DECIMAL(4, 1)
        ' holds up to 999.9 and DECIMAL(4, 2) up to 99.99. pe_inuser and pe_upuser have no
        ' default, so inserts must supply them. pe_update refreshes on each row change.
        strQuery = String.Format(" " + vbCrLf _
                        + "CREATE TABLE IF NOT EXISTS {0} ( " + vbCrLf _
                        + "{1}" + vbCrLf _
                        + "pe_eiauto BIGINT(20) NOT NULL COMMENT '건강검진 인적 오토'," + vbCrLf _
                        + "pe_ymd VARCHAR(8) NOT NULL DEFAULT '' COMMENT '검진일자'," + vbCrLf _
                        + "pe_panymd VARCHAR(8) NOT NULL DEFAULT '' COMMENT '판정일자'," + vbCrLf _
                        + "pe_place VARCHAR(1) NOT NULL DEFAULT '' COMMENT '검진장소'," + vbCrLf _
                        + "pe_method VARCHAR(1) NOT NULL DEFAULT '' COMMENT '검사방법'," + vbCrLf _
                        + "pe_prior VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '기존 폐암 환자'," + vbCrLf _
                        + "pe_fee VARCHAR(1) NOT NULL DEFAULT '' COMMENT '상담료'," + vbCrLf _
                        + "pe_pwd VARCHAR(1) NOT NULL DEFAULT '' COMMENT '장애인편의관리 (0 또는 1)'," + vbCrLf _
                        + "pe_doctor VARCHAR(12) NOT NULL DEFAULT '' COMMENT '판독의사 이름'," + vbCrLf _
                        + "pe_meonheo VARCHAR(10) NOT NULL DEFAULT '' COMMENT '판독의사 면허번호'," + vbCrLf _
                        + "pe_jumin VARCHAR(96) NOT NULL DEFAULT '' COMMENT '판독의사 주민번호'," + vbCrLf _
                        + "pe_pandoctor VARCHAR(12) NOT NULL DEFAULT '' COMMENT '판정의사 이름'," + vbCrLf _
                        + "pe_panmeonheo VARCHAR(10) NOT NULL DEFAULT '' COMMENT '판정의사 면허번호'," + vbCrLf _
                        + "pe_panjumin VARCHAR(96) NOT NULL DEFAULT '' COMMENT '판정의사 주민번호'," + vbCrLf _
                        + "pe_ct DECIMAL(4, 2) COMMENT '선량'," + vbCrLf _
                        + "pe_prevct VARCHAR(1) NOT NULL DEFAULT '' COMMENT '이전 CT 유무'," + vbCrLf _
                        + "pe_prevyear VARCHAR(4) NOT NULL DEFAULT '' COMMENT '이전 CT 년도'," + vbCrLf _
                        + "pe_prevmonth VARCHAR(2) NOT NULL DEFAULT '' COMMENT '이전 CT 월'," + vbCrLf _
                        + "pe_yumu1 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '폐결절소견유무1'," + vbCrLf _
                        + "pe_position1 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '폐결절위치1'," + vbCrLf _
                        + "pe_point1 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '폐결절특징1'," + vbCrLf _
                        + "pe_seongsang1 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '폐결절소견성상1'," + vbCrLf _
                        + "pe_size1 DECIMAL(4, 1) COMMENT '폐결절크기1'," + vbCrLf _
                        + "pe_sizemm1 DECIMAL(4, 1) COMMENT '폐결절크기mm1'," + vbCrLf _
                        + "pe_gumsa1 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '추적검사소견1'," + vbCrLf _
                        + "pe_gumsastatus1 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '추적검사소견1 상태'," + vbCrLf _
                        + "pe_yumu2 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '폐결절소견유무2'," + vbCrLf _
                        + "pe_position2 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '폐결절위치2'," + vbCrLf _
                        + "pe_point2 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '폐결절특징2'," + vbCrLf _
                        + "pe_seongsang2 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '폐결절소견성상2'," + vbCrLf _
                        + "pe_size2 DECIMAL(4, 1) COMMENT '폐결절크기2'," + vbCrLf _
                        + "pe_sizemm2 DECIMAL(4, 1) COMMENT '폐결절크기mm2'," + vbCrLf _
                        + "pe_gumsa2 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '추적검사소견2'," + vbCrLf _
                        + "pe_gumsastatus2 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '추적검사소견2 상태'," + vbCrLf _
                        + "pe_yumu3 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '폐결절소견유무3'," + vbCrLf _
                        + "pe_position3 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '폐결절위치3'," + vbCrLf _
                        + "pe_point3 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '폐결절특징3'," + vbCrLf _
                        + "pe_seongsang3 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '폐결절소견성상3'," + vbCrLf _
                        + "pe_size3 DECIMAL(4, 1) COMMENT '폐결절크기3'," + vbCrLf _
                        + "pe_sizemm3 DECIMAL(4, 1) COMMENT '폐결절크기mm3'," + vbCrLf _
                        + "pe_gumsa3 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '추적검사소견3'," + vbCrLf _
                        + "pe_gumsastatus3 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '추적검사소견3 상태'," + vbCrLf _
                        + "pe_yumu4 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '폐결절소견유무4'," + vbCrLf _
                        + "pe_position4 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '폐결절위치4'," + vbCrLf _
                        + "pe_point4 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '폐결절특징4'," + vbCrLf _
                        + "pe_seongsang4 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '폐결절소견성상4'," + vbCrLf _
                        + "pe_size4 DECIMAL(4, 1) COMMENT '폐결절크기4'," + vbCrLf _
                        + "pe_sizemm4 DECIMAL(4, 1) COMMENT '폐결절크기mm4'," + vbCrLf _
                        + "pe_gumsa4 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '추적검사소견4'," + vbCrLf _
                        + "pe_gumsastatus4 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '추적검사소견4 상태'," + vbCrLf _
                        + "pe_yumu5 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '폐결절소견유무5'," + vbCrLf _
                        + "pe_position5 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '폐결절위치5'," + vbCrLf _
                        + "pe_point5 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '폐결절특징5'," + vbCrLf _
                        + "pe_seongsang5 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '폐결절소견성상5'," + vbCrLf _
                        + "pe_size5 DECIMAL(4, 1) COMMENT '폐결절크기5'," + vbCrLf _
                        + "pe_sizemm5 DECIMAL(4, 1) COMMENT '폐결절크기mm5'," + vbCrLf _
                        + "pe_gumsa5 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '추적검사소견5'," + vbCrLf _
                        + "pe_gumsastatus5 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '추적검사소견5 상태'," + vbCrLf _
                        + "pe_yumu6 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '폐결절소견유무6'," + vbCrLf _
                        + "pe_position6 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '폐결절위치6'," + vbCrLf _
                        + "pe_point6 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '폐결절특징6'," + vbCrLf _
                        + "pe_seongsang6 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '폐결절소견성상6'," + vbCrLf _
                        + "pe_size6 DECIMAL(4, 1) COMMENT '폐결절크기6'," + vbCrLf _
                        + "pe_sizemm6 DECIMAL(4, 1) COMMENT '폐결절크기mm6'," + vbCrLf _
                        + "pe_gumsa6 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '추적검사소견6'," + vbCrLf _
                        + "pe_gumsastatus6 VARCHAR(1) NOT NULL DEFAULT '' COMMENT '추적검사소견6 상태'," + vbCrLf _
                        + "pe_gidoyumu VARCHAR(1) NOT NULL DEFAULT '' COMMENT '기도결절 유무'," + vbCrLf _
                        + "pe_gidobunlyu VARCHAR(1) NOT NULL DEFAULT '' COMMENT '기도결절 분류'," + vbCrLf _
                        + "pe_gidoposition VARCHAR(1) NOT NULL DEFAULT '' COMMENT '기도결절 위치'," + vbCrLf _
                        + "pe_gidogumsa VARCHAR(1) NOT NULL DEFAULT '' COMMENT '기도결절 추적검사소견'," + vbCrLf _
                        + "pe_gidosisa VARCHAR(1) NOT NULL DEFAULT '' COMMENT '폐결제외 폐암시사소견'," + vbCrLf _
                        + "pe_gidosisatext VARCHAR(20) NOT NULL DEFAULT '' COMMENT '폐결제외 폐암시사소견 TEXT'," + vbCrLf _
                        + "pe_gidochk1 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '기타 폐결절 외 의미있는소견(S) 1. 없음'," + vbCrLf _
                        + "pe_gidochk2 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '기타 폐결절 외 의미있는소견(S) 2. 관상동맥석회화(중등도이상)'," + vbCrLf _
                        + "pe_gidochk3 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '기타 폐결절 외 의미있는소견(S) 3. 폐기종(중등도이상)'," + vbCrLf _
                        + "pe_gidochk4 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '기타 폐결절 외 의미있는소견(S) 4. 간질성 폐이상'," + vbCrLf _
                        + "pe_gidochk5 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '기타 폐결절 외 의미있는소견(S) 5. 폐렴 및 활동성 폐결핵'," + vbCrLf _
                        + "pe_gidochk6 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '기타 폐결절 외 의미있는소견(S) 6. 폐외악성물'," + vbCrLf _
                        + "pe_gidochk7 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '기타 폐결절 외 의미있는소견(S) 7. 대동맥류(≥4.5cm)'," + vbCrLf _
                        + "pe_gidochk8 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '기타 폐결절 외 의미있는소견(S) 8. 다량의 흉수 또는 심낭 삼출'," + vbCrLf _
                        + "pe_gidochk9 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '기타 폐결절 외 의미있는소견(S) 9. 기타'," + vbCrLf _
                        + "pe_gidochk9text VARCHAR(20) NOT NULL DEFAULT '' COMMENT '기타 폐결절 외 의미있는소견(S) 9. 기타 TEXT'," + vbCrLf _
                        + "pe_gidobihack VARCHAR(1) NOT NULL DEFAULT '' COMMENT '기도결절 비활동성 폐결핵'," + vbCrLf _
                        + "pe_pangubun VARCHAR(1) NOT NULL DEFAULT '' COMMENT '판정구분'," + vbCrLf _
                        + "pe_pankind VARCHAR(1) NOT NULL DEFAULT '' COMMENT '판정종류'," + vbCrLf _
                        + "pe_kitachk6 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '기타 폐결절외 의미있는소견(S)'," + vbCrLf _
                        + "pe_kitachk6text VARCHAR(20) NOT NULL DEFAULT '' COMMENT '기타 세부사항'," + vbCrLf _
                        + "pe_panmemo TEXT NOT NULL DEFAULT '' COMMENT '판정구분에 의한 권고사항'," + vbCrLf _
                        + "pe_kitamemo TEXT NOT NULL DEFAULT '' COMMENT '폐결절 외 기타 권고사항'," + vbCrLf _
                        + "pe_sangdamymd VARCHAR(8) NOT NULL DEFAULT '' COMMENT '상담일자'," + vbCrLf _
                        + "pe_sangdamplace VARCHAR(1) NOT NULL DEFAULT '' COMMENT '상담장소'," + vbCrLf _
                        + "pe_sangdamdoctor VARCHAR(12) NOT NULL DEFAULT '' COMMENT '상담의사 이름'," + vbCrLf _
                        + "pe_sangdammeonheo VARCHAR(10) NOT NULL DEFAULT '' COMMENT '상담의사 면허번호'," + vbCrLf _
                        + "pe_sangdamjumin VARCHAR(96) NOT NULL DEFAULT '' COMMENT '상담의사 주민번호'," + vbCrLf _
                        + "pe_sangdam TEXT NOT NULL DEFAULT '' COMMENT '폐암검진결과 관련'," + vbCrLf _
                        + "pe_geumsang TEXT NOT NULL DEFAULT '' COMMENT '금연상담'," + vbCrLf _
                        + "pe_smokingyumu VARCHAR(1) NOT NULL DEFAULT '' COMMENT '흡연여부'," + vbCrLf _
                        + "pe_smokingyear VARCHAR(4) NOT NULL DEFAULT '' COMMENT '금연기간 년도'," + vbCrLf _
                        + "pe_smokingmonth VARCHAR(2) NOT NULL DEFAULT '' COMMENT '금연기간 개월'," + vbCrLf _
                        + "pe_sangdamyumu VARCHAR(1) NOT NULL DEFAULT '' COMMENT '상담여부'," + vbCrLf _
                        + "pe_sangdamtime VARCHAR(1) NOT NULL DEFAULT '' COMMENT '상담시간'," + vbCrLf _
                        + "pe_rxyumu VARCHAR(1) NOT NULL DEFAULT '' COMMENT '처방여부'," + vbCrLf _
                        + "pe_rxchk1 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '바레니클린'," + vbCrLf _
                        + "pe_rxchk2 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '부프로피온'," + vbCrLf _
                        + "pe_rxchk3 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '니코틴패치'," + vbCrLf _
                        + "pe_rxchk4 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '니코틴껌/로젠지'," + vbCrLf _
                        + "pe_rxchk5 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '기타'," + vbCrLf _
                        + "pe_rxchk5text VARCHAR(20) NOT NULL DEFAULT '' COMMENT '기타 TEXT'," + vbCrLf _
                        + "pe_jegongyumu VARCHAR(1) NOT NULL DEFAULT '' COMMENT '제공여부'," + vbCrLf _
                        + "pe_yeongyeyumu VARCHAR(1) NOT NULL DEFAULT '' COMMENT '연계여부'," + vbCrLf _
                        + "pe_gigwanchk1 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '병원내 금연클리닉'," + vbCrLf _
                        + "pe_gigwanchk2 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '타의료기관 금연클리닉'," + vbCrLf _
                        + "pe_gigwanchk3 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '보건소 금연클리닉'," + vbCrLf _
                        + "pe_gigwanchk4 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '금연콜센터'," + vbCrLf _
                        + "pe_gigwanchk5 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '금연캠프'," + vbCrLf _
                        + "pe_gigwanchk6 VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '기타'," + vbCrLf _
                        + "pe_gigwanchk6text VARCHAR(20) NOT NULL DEFAULT '' COMMENT '기타 TEXT'," + vbCrLf _
                        + "pe_inuser VARCHAR(20) NOT NULL COMMENT '등록자'," + vbCrLf _
                        + "pe_indate DATETIME DEFAULT CURRENT_TIMESTAMP COMMENT '등록일'," + vbCrLf _
                        + "pe_upuser VARCHAR(20) NOT NULL COMMENT '수정자'," + vbCrLf _
                        + "pe_update DATETIME DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP COMMENT '수정일'," + vbCrLf _
                        + "{2} " + vbCrLf _
                        + "{3}" + vbCrLf _
                        + ") ", tbName, myLogs.GetField, myLogs.GetPrimary, If(isLog, "INDEX eiIndex01(pe_eiauto, pe_pangubun)", "UNIQUE KEY uk(pe_eiauto, pe_pangubun)"))

        ' AppendEngineQuery receives the statement before execution, so this call happens even
        ' when DB_EXECUTE later fails.
        _dbEngineService.AppendEngineQuery(strQuery)

        ' Runs on the caller's connection against dbName. Because of IF NOT EXISTS, a table that
        ' exists but was missing from _dataTable is left unchanged instead of raising an error.
        DB_EXECUTE(myCon, strQuery, dbName)

    End Sub

    ''' <summary>
    ''' Creates the ct cost table: integer amounts per exam type and subtype for a person record.
    ''' Its guard and log-mode handling match the pe method.
    ''' </summary>
    Private Sub ExamCostTableCreate(myCon As MySqlConnection, dbName As String, tbName As String)

        Dim strQuery As String = ""

        If _dataTable Is Nothing Then
            Return
        End If

        ' A matching row means the table is treated as already present, and no statement is built
        ' or sent.
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", dbName, tbName)).Length = 0 Then
        Else
            Return
        End If

        Dim isLog = (dbName?.ToLower() = "examlog")
        Dim myLogs As New Logs("ct", isLog)

        ' In the main database INDEX01 covers (ct_eiauto, ct_yuhyung), and a unique key covers all
        ' three columns, so one person record can hold several subtypes of a type but not the same
        ' subtype twice. In the log database both are plain indexes, so identical combinations
        ' repeat. Amounts are INT NOT NULL DEFAULT 0, so an omitted amount reads 0, not NULL.
        strQuery = String.Format(" " + vbCrLf _
                           + "CREATE TABLE IF NOT EXISTS {0} ( " + vbCrLf _
                           + "{1}" + vbCrLf _
                           + "ct_eiauto BIGINT(20) NOT NULL COMMENT '건강검진 인적 정보 Auto', " + vbCrLf _
                           + "ct_yuhyung VARCHAR(20) NOT NULL DEFAULT '' COMMENT '건강검진 검진 유형'," + vbCrLf _
                           + "ct_sebuyuhyung VARCHAR(20) NOT NULL DEFAULT '' COMMENT '건강검진 검진 세부유형'," + vbCrLf _
                           + "ct_total INT NOT NULL DEFAULT 0 COMMENT '총액'," + vbCrLf _
                           + "ct_jinlyo INT NOT NULL DEFAULT 0 COMMENT '진료비&공휴일 가산비용'," + vbCrLf _
                           + "ct_cheonggu INT NOT NULL DEFAULT 0 COMMENT '청구액'," + vbCrLf _
                           + "ct_bogeon INT NOT NULL DEFAULT 0 COMMENT '보건소'," + vbCrLf _
                           + "ct_bonin INT NOT NULL DEFAULT 0 COMMENT '본인부담'," + vbCrLf _
                           + "{2} " + vbCrLf _
                           + "{3}" + vbCrLf _
                           + ") ", tbName, myLogs.GetField, myLogs.GetPrimary, If(isLog, "INDEX INDEX01(ct_eiauto, ct_yuhyung), INDEX INDEX02(ct_eiauto, ct_yuhyung, ct_sebuyuhyung)", "INDEX INDEX01(ct_eiauto, ct_yuhyung), UNIQUE KEY uk(ct_eiauto, ct_yuhyung, ct_sebuyuhyung)"))

        _dbEngineService.AppendEngineQuery(strQuery)

        DB_EXECUTE(myCon, strQuery, dbName)

    End Sub

    ''' <summary>
    ''' Creates the hc price table, keyed by an eight-character applicable-date string, an item
    ''' group and an item code. Unlike the cost and findings tables, it has no person-record column.
    ''' </summary>
    Private Sub ExamHealthClaimTableCreate(myCon As MySqlConnection, dbName As String, tbName As String)

        Dim strQuery As String = ""

        If _dataTable Is Nothing Then
            Return
        End If

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", dbName, tbName)).Length = 0 Then
        Else
            Return
        End If

        Dim isLog = (dbName?.ToLower() = "examlog")
        Dim myLogs As New Logs("hc", isLog)

        ' There is no {3} here: both indexes are written literally and are non-unique in either
        ' database, so the same date, group and code may appear more than once. isLog changes only
        ' what Logs returns. hc_kumak is the one nullable column, so a price can be left unset.
        strQuery = String.Format(" " + vbCrLf _
                               + "CREATE TABLE IF NOT EXISTS {0} ( " + vbCrLf _
                               + "{1}" + vbCrLf _
                               + "hc_ymd VARCHAR(8) NOT NULL COMMENT '적용일자'," + vbCrLf _
                               + "hc_gubun VARCHAR(20) NOT NULL COMMENT '검진항목 구분'," + vbCrLf _
                               + "hc_code VARCHAR(20) NOT NULL COMMENT '검진항목 코드'," + vbCrLf _
                               + "hc_kumak INT COMMENT '검진비용'," + vbCrLf _
                               + "{2} " + vbCrLf _
                               + "INDEX INDEX01(hc_ymd), INDEX INDEX02 (hc_gubun, hc_code)" + vbCrLf _
                               + ") ", tbName, myLogs.GetField, myLogs.GetPrimary)

        _dbEngineService.AppendEngineQuery(strQuery)

        DB_EXECUTE(myCon, strQuery, dbName)

    End Sub

    ''' <summary>
    ''' Creates the ci table: one-character fee and prior-patient flags per cancer type, all
    ''' defaulting to an empty string rather than NULL.
    ''' </summary>
    Private Sub ExamCancerInfoTableCreate(myCon As MySqlConnection, dbName As String, tbName As String)

        Dim strQuery As String = ""

        If _dataTable Is Nothing Then
            Return
        End If

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", dbName, tbName)).Length = 0 Then
        Else
            Return
        End If

        Dim isLog = (dbName?.ToLower() = "examlog")
        Dim myLogs As New Logs("ci", isLog)

        ' In the main database UNIQUE (ci_eiauto) limits the table to one row per person record,
        ' so a second insert with the same ci_eiauto fails. The log database uses a plain index
        ' and keeps every copy.
        strQuery = String.Format(" " + vbCrLf _
                           + "CREATE TABLE IF NOT EXISTS {0} ( " + vbCrLf _
                           + "{1}" + vbCrLf _
                           + "ci_eiauto BIGINT(20) NOT NULL COMMENT '건강검진 인적 정보 Auto', " + vbCrLf _
                           + "ci_wi_fee VARCHAR(1) NOT NULL DEFAULT '' COMMENT '위암 상담료'," + vbCrLf _
                           + "ci_wi_prior VARCHAR(1) NOT NULL DEFAULT '' COMMENT '기존 위암 환자'," + vbCrLf _
                           + "ci_ganup_fee VARCHAR(1) NOT NULL DEFAULT '' COMMENT '간암(상반기) 상담료'," + vbCrLf _
                           + "ci_ganup_prior VARCHAR(1) NOT NULL DEFAULT '' COMMENT '기존 간암(상반기) 환자'," + vbCrLf _
                           + "ci_gandown_fee VARCHAR(1) NOT NULL DEFAULT '' COMMENT '간암(하반기) 상담료'," + vbCrLf _
                           + "ci_gandown_prior VARCHAR(1) NOT NULL DEFAULT '' COMMENT '기존 간암(하반기) 환자'," + vbCrLf _
                           + "ci_daejang_fee VARCHAR(1) NOT NULL DEFAULT '' COMMENT '대장암 상담료'," + vbCrLf _
                           + "ci_daejang_prior VARCHAR(1) NOT NULL DEFAULT '' COMMENT '기존 대장암 환자'," + vbCrLf _
                           + "ci_daejang_cheonggu VARCHAR(1) NOT NULL DEFAULT '' COMMENT '조직검사 별도 청구'," + vbCrLf _
                           + "ci_yubang_fee VARCHAR(1) NOT NULL DEFAULT '' COMMENT '유방암 상담료'," + vbCrLf _
                           + "ci_yubang_prior VARCHAR(1) NOT NULL DEFAULT '' COMMENT '기존 유방암 환자'," + vbCrLf _
                           + "ci_womb_fee VARCHAR(1) NOT NULL DEFAULT '' COMMENT '유방암 상담료'," + vbCrLf _
                           + "ci_womb_prior VARCHAR(1) NOT NULL DEFAULT '' COMMENT '기존 유방암 환자'," + vbCrLf _
                           + "ci_pye_fee VARCHAR(1) NOT NULL DEFAULT '' COMMENT '폐암 상담료'," + vbCrLf _
                           + "ci_pye_prior VARCHAR(1) NOT NULL DEFAULT '' COMMENT '기존 폐암 환자'," + vbCrLf _
                           + "{2} " + vbCrLf _
                           + "{3}" + vbCrLf _
                           + ") ", tbName, myLogs.GetField, myLogs.GetPrimary, If(isLog, "INDEX INDEX01(ci_eiauto)", "UNIQUE (ci_eiauto)"))

        _dbEngineService.AppendEngineQuery(strQuery)

        DB_EXECUTE(myCon, strQuery, dbName)

    End Sub

    ''' <summary>
    ''' Creates the ey table, linking a reservation number to a date, an exam type and a subtype.
    ''' </summary>
    Private Sub ExamYkTableCreate(myCon As MySqlConnection, dbName As String, tbName As String)

        Dim strQuery As String = ""

        If _dataTable Is Nothing Then
            Return
        End If

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", dbName, tbName)).Length = 0 Then
        Else
            Return
        End If

        Dim isLog = (dbName?.ToLower() = "examlog")
        Dim myLogs As New Logs("ey", isLog)

        ' Both indexes are non-unique in either mode, so one reservation can have several rows,
        ' even on the same date. Unlike the pe audit columns, ey_indate and ey_update get no
        ' timestamp default and the user columns are nullable, so callers must fill them
        ' explicitly.
        strQuery = String.Format(" " + vbCrLf _
                           + "CREATE TABLE IF NOT EXISTS {0} ( " + vbCrLf _
                           + "{1}" + vbCrLf _
                           + "ey_ykauto BIGINT(20) NOT NULL COMMENT '예약 AUTO', " + vbCrLf _
                           + "ey_ymd VARCHAR(8) NOT NULL DEFAULT '' COMMENT '건강검진 예약일자'," + vbCrLf _
                           + "ey_yuhyung VARCHAR(20) NOT NULL DEFAULT '' COMMENT '건강검진 예약 검사종류'," + vbCrLf _
                           + "ey_sebu VARCHAR(20) NOT NULL DEFAULT '' COMMENT '건강검진 예약 검사세부'," + vbCrLf _
                           + "ey_inuser VARCHAR(20) DEFAULT '' COMMENT '등록자'," + vbCrLf _
                           + "ey_indate DATETIME COMMENT '등록일'," + vbCrLf _
                           + "ey_upuser VARCHAR(20) DEFAULT '' COMMENT '수정자'," + vbCrLf _
                           + "ey_update DATETIME COMMENT '수정일'," + vbCrLf _
                           + "{2} " + vbCrLf _
                           + "INDEX INDEX01(ey_ykauto)," + vbCrLf _
                           + "INDEX INDEX02(ey_ykauto, ey_ymd)" + vbCrLf _
                           + ") ", tbName, myLogs.GetField, myLogs.GetPrimary)

        _dbEngineService.AppendEngineQuery(strQuery)

        DB_EXECUTE(myCon, strQuery, dbName)

    End Sub

    ''' <summary>
    ''' Builds a table with its own auto-increment primary key and no Logs columns, so the main and
    ''' log databases get the same layout.
    ''' </summary>
    Private Sub MainOutAdCreate(ByVal myCon As MySqlConnection, ByVal dbName As String, ByVal tbName As String)

        Dim strQuery As String = ""

        If _dataTable Is Nothing Then
            Return
        End If

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", dbName, tbName)).Length = 0 Then
        Else
            Return
        End If


        ' Each row stores a three-character code with a user id, a computer name, an
        ' eight-character date and a six-character time. moa_auto numbers the rows. Every other
        ' column is NOT NULL with no default, so inserts must give all five values.
        strQuery = " CREATE TABLE IF NOT EXISTS {0} (" + vbCrLf _
            + "          moa_auto BIGINT NOT NULL AUTO_INCREMENT," + vbCrLf _
            + "          moa_ymd VARCHAR(8) NOT NULL," + vbCrLf _
            + "          moa_time VARCHAR(6) NOT NULL," + vbCrLf _
            + "          moa_code VARCHAR(3) NOT NULL," + vbCrLf _
            + "          moa_userid VARCHAR(20) NOT NULL," + vbCrLf _
            + "          moa_computer VARCHAR(60) NOT NULL," + vbCrLf _
            + "          PRIMARY KEY (moa_auto)) "

        ' The template holds only {0}, so formatting just substitutes the table name. Any brace
        ' added to the SQL text would have to be doubled, or String.Format throws.
        strQuery = String.Format(strQuery, tbName)

        ' Unlike the other methods, this one passes the statement to AppendEngineQuery only when
        ' WSREC.DBEtc equals the string "4". The table is still created below either way.
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(strQuery)
        End If

        ' Executes whatever the DBEtc result, and relies on IF NOT EXISTS when the table already
        ' exists.
        DB_EXECUTE(myCon, strQuery, dbName)

    End Sub

End Class
