' Creates or upgrades MySQL tables on an open connection, one method per table, each given the
' connection, a database name and a table name. Every method first checks the shared _dataTable
' catalog for a row whose database and table-name columns match the arguments, and does nothing at
' all if _dataTable is Nothing, so the catalog must be loaded before any of these run. When a row
' matches, some methods add or retype missing columns through FieldExist, FieldTypeExist and
' DB_EXECUTE and then return. When no row matches, the method builds a CREATE TABLE statement,
' passes it to _dbEngineService.AppendEngineQuery and then runs it through DB_EXECUTE.
Imports MySql.Data.MySqlClient
Imports pelnodexVarSetup.UniWorkTestVariable

Partial Public Class clsConnection
    ''' <summary>
    ''' Creates the rr_ table or upgrades an existing one. An existing table gets rr_field17, the
    ''' three rr_dc columns and rr_field18 if they are missing. A new table gets the full column
    ''' list in a single CREATE.
    ''' </summary>
    Private Sub RestRaintCreate(ByVal myCon As MySqlConnection, ByVal dbName As String, ByVal tbName As String)
        ' With no catalog there is no way to tell whether the table exists, so the method neither
        ' creates nor alters anything.
        If _dataTable Is Nothing Then Exit Sub
        Dim strSQL As String, strTemp As String
        ' DataTable.Select returns the catalog rows that match both names, and any match is taken
        ' to mean the table already exists.
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", dbName, tbName)).Length > 0 Then
            '기존 테이블이 존재하면
            If FieldExist(dbName, tbName, "rr_field17") = False Then
                ' This block must stay first: the next block places rr_dc AFTER rr_field17, and
                ' the ALTER would fail if rr_field17 had not been added yet.
                strTemp = " ALTER TABLE " & tbName & " "
                strTemp = strTemp & " ADD rr_field17 VARCHAR(1) NOT NULL DEFAULT '0' AFTER rr_field16 "
                DB_EXECUTE(myCon, strTemp, dbName)
            End If
            If FieldExist(dbName, tbName, "rr_dc") = False Then
                ' The three deletion columns are added in one statement and chained with AFTER, so
                ' each column names the one added just before it.
                strTemp = " ALTER TABLE " & tbName & " "
                strTemp = strTemp & " ADD rr_dc VARCHAR(1) NOT NULL DEFAULT '0' AFTER rr_field17, "
                strTemp = strTemp & " ADD rr_dcuser VARCHAR(20) NOT NULL AFTER rr_dc, "
                strTemp = strTemp & " ADD rr_dcdate VARCHAR(14) NOT NULL AFTER rr_dcuser "
                DB_EXECUTE(myCon, strTemp, dbName)
            End If
            If FieldExist(dbName, tbName, "rr_field18") = False Then
                ' Because this block runs after the rr_dc block, a table that lacked all of these
                ' columns ends up ordered rr_field17, rr_field18, rr_dc, rr_dcuser, rr_dcdate.
                strTemp = " ALTER TABLE " & tbName & " "
                strTemp = strTemp & " ADD rr_field18 VARCHAR(1) NOT NULL DEFAULT '0' AFTER rr_field17 "
                DB_EXECUTE(myCon, strTemp, dbName)
            End If
            ' The upgrade path returns here, so it never falls through to the CREATE in the Else
            ' branch.
            Exit Sub
        Else
            ' Unlike the ALTER statements above, this statement qualifies the table name with
            ' dbName. Each fragment below ends in ", " so that the next column or key can follow
            ' it.
            strSQL = " CREATE TABLE IF NOT EXISTS " & dbName & "." & tbName & " ( "
            ' rr_auto is the primary key, and the monitoring table's rrm_rrAuto column is declared
            ' with the same INTEGER type.
            strSQL = strSQL & " rr_auto INTEGER NOT NULL AUTO_INCREMENT, "          '  순차번호
            strSQL = strSQL & " rr_chart VARCHAR(8) NOT NULL, "                     '  차트번호
            strSQL = strSQL & " rr_suname VARCHAR(20) NOT NULL, "                   '  수진자명 
            strSQL = strSQL & " rr_sex VARCHAR(1) NOT NULL, "                       '  성별
            strSQL = strSQL & " rr_age VARCHAR(3) NOT NULL, "                       '  나이
            strSQL = strSQL & " rr_weibgu VARCHAR(1) NOT NULL, "                    '  외입원구분
            strSQL = strSQL & " rr_yuhyung VARCHAR(2) NOT NULL, "                   '  환자유형
            strSQL = strSQL & " rr_jinchal VARCHAR(2) NOT NULL, "                   '  진료과
            strSQL = strSQL & " rr_ibymd VARCHAR(8) NOT NULL, "                    '  입원일자
            strSQL = strSQL & " rr_ymd VARCHAR(8) NOT NULL, "                       ' 기록일자
            strSQL = strSQL & " rr_time VARCHAR(6) NOT NULL, "                      ' 기록시간
            strSQL = strSQL & " rr_efymd VARCHAR(8) NOT NULL, "                     ' 시행일자
            strSQL = strSQL & " rr_eftime VARCHAR(4) NOT NULL, "                    ' 시행시간
            strSQL = strSQL & " rr_efindicator VARCHAR(20) NOT NULL, "              ' 시행지시자
            ' Each person column (VARCHAR(20)) is followed by its signature blob. Both are NOT
            ' NULL with no DEFAULT, so rows need a value for every slot, including the unused
            ' participant slots.
            strSQL = strSQL & " rr_efisign MEDIUMBLOB NOT NULL, "                   ' 시행지시자사인
            strSQL = strSQL & " rr_efperformer VARCHAR(20) NOT NULL, "              ' 시행자
            strSQL = strSQL & " rr_efpsign MEDIUMBLOB NOT NULL, "                   ' 시행자사인
            strSQL = strSQL & " rr_efparticipant1 VARCHAR(20) NOT NULL, "           ' 시행참여자1
            strSQL = strSQL & " rr_efppsign1 MEDIUMBLOB NOT NULL, "                 ' 시행참여자1사인
            strSQL = strSQL & " rr_efparticipant2 VARCHAR(20) NOT NULL, "           ' 시행참여자2
            strSQL = strSQL & " rr_efppsign2 MEDIUMBLOB NOT NULL, "                 ' 시행참여자2사인
            strSQL = strSQL & " rr_releaseymd VARCHAR(8) NOT NULL, "                ' 해제예정일자
            strSQL = strSQL & " rr_releasetime VARCHAR(4) NOT NULL, "               ' 해제예정시간
            strSQL = strSQL & " rr_rlindicator VARCHAR(20) NOT NULL, "              ' 해제지시자
            strSQL = strSQL & " rr_rlisign MEDIUMBLOB NOT NULL, "                   ' 해제지시자사인
            strSQL = strSQL & " rr_rlperformer VARCHAR(20) NOT NULL, "              ' 해제시행
            strSQL = strSQL & " rr_rlpsign MEDIUMBLOB NOT NULL, "                   ' 해제시행사인
            strSQL = strSQL & " rr_rlparticipant1 VARCHAR(20) NOT NULL, "           ' 해제시행참여자
            strSQL = strSQL & " rr_rlppsign1 MEDIUMBLOB NOT NULL, "                 ' 해제시행참여자사인
            strSQL = strSQL & " rr_rlparticipant2 VARCHAR(20) NOT NULL, "           ' 해제시행참여자
            strSQL = strSQL & " rr_rlppsign2 MEDIUMBLOB NOT NULL, "                 ' 해제시행참여자사인
            ' rr_extension is one of the few restraint columns that defaults to '0'. Most other
            ' columns have no default.
            strSQL = strSQL & " rr_extension VARCHAR(1) NOT NULL DEFAULT '0', "     ' 연장/해제

            strSQL = strSQL & " rr_diagnosis VARCHAR(255) NOT NULL, "           '  진단명
            ' The loop emits rr_field1 through rr_field14. For example, ii = 3 appends " rr_field3
            ' VARCHAR(1) NOT NULL DEFAULT '0', ".
            For ii As Integer = 1 To 14
                ' ii = 5 is the single exception and gets VARCHAR(255) instead of VARCHAR(1),
                ' still with DEFAULT '0'.
                If ii = 5 Then
                    strSQL = strSQL & " rr_field" & ii & " VARCHAR(255) NOT NULL DEFAULT '0', "         '  사용하지 않음
                Else
                    strSQL = strSQL & " rr_field" & ii & " VARCHAR(1) NOT NULL DEFAULT '0', "         '  사용하지 않음
                End If
            Next ii
            ' rr_field15 and rr_field16 continue the numbering after the loop, so the loop bound
            ' of 14 and these names must change together.
            strSQL = strSQL & " rr_field15 TEXT NOT NULL, "                     '  Data 저장 필드
            strSQL = strSQL & " rr_field16 TEXT NOT NULL, "                     '  Data 저장 필드#2
            ' New tables get rr_field17 and rr_field18 with no DEFAULT, while the upgrade path
            ' above adds both with DEFAULT '0'.
            strSQL = strSQL & " rr_field17 VARCHAR(1) NOT NULL, "               '  CRE 대상 필드
            strSQL = strSQL & " rr_field18 VARCHAR(1) NOT NULL, "               '  신환처방참조여부
            ' The dc flag, user and 14-character timestamp mark a row as deleted rather than
            ' removing it. The three ALTER-added columns use the same types, so old and new tables
            ' match here.
            strSQL = strSQL & " rr_dc VARCHAR(1) NOT NULL DEFAULT '0', "        '  삭제구분 0:사용중 1:삭제자료
            strSQL = strSQL & " rr_dcuser VARCHAR(20) NOT NULL, "               '  삭제자
            strSQL = strSQL & " rr_dcdate VARCHAR(14) NOT NULL, "               '  삭제일시(YYYYMMDDHHMMSS)
            strSQL = strSQL & " rr_etc1 VARCHAR(255) NOT NULL, "                ' 예비문자열1
            strSQL = strSQL & " rr_etc2 VARCHAR(255) NOT NULL, "                ' 예비문자열2
            strSQL = strSQL & " rr_etc3 VARCHAR(255) NOT NULL, "                ' 예비문자열3
            strSQL = strSQL & " rr_etc4 VARCHAR(255) NOT NULL, "                ' 예비문자열4
            strSQL = strSQL & " rr_etc5 VARCHAR(255) NOT NULL, "                ' 예비문자열5
            ' The primary key and indexes come after all columns, and every clause except the last
            ' keeps its trailing comma.
            strSQL = strSQL & " PRIMARY KEY (rr_auto), "
            strSQL = strSQL & " INDEX rrindex1 (rr_chart), "
            strSQL = strSQL & " INDEX rrindex2 (rr_weibgu), "
            strSQL = strSQL & " INDEX rrindex3 (rr_yuhyung), "
            strSQL = strSQL & " INDEX rrindex4 (rr_jinchal), "
            strSQL = strSQL & " INDEX rrindex5 (rr_ibymd), "
            ' rrindex6, rrindex7 and rrindex8 are composite indexes that pair each date column
            ' with its time column.
            strSQL = strSQL & " INDEX rrindex6 (rr_ymd, rr_time), "
            strSQL = strSQL & " INDEX rrindex7 (rr_efymd, rr_eftime), "
            ' This is the last clause, so it has no comma. Any index added after it requires a
            ' comma to be appended here.
            strSQL = strSQL & " INDEX rrindex8 (rr_releaseymd, rr_releasetime) "

            strSQL = strSQL & " ) "
            ' Only the CREATE statement is handed to AppendEngineQuery; the ALTER statements in
            ' the upgrade path go straight to DB_EXECUTE.
            _dbEngineService.AppendEngineQuery(strSQL)
            DB_EXECUTE(myCon, strSQL, dbName)
        End If
    End Sub
    ''' <summary>
    ''' Creates the rrm_ monitoring table, or, if it exists, adds the three deletion columns when
    ''' rrm_dc is missing.
    ''' </summary>
    Private Sub RestRaintMonitoringCreate(ByVal myCon As MySqlConnection, ByVal dbName As String, ByVal tbName As String)
        If _dataTable Is Nothing Then Exit Sub
        Dim strSQL As String, strTemp As String
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", dbName, tbName)).Length > 0 Then
            '기존 테이블이 존재하면
            If FieldExist(dbName, tbName, "rrm_dc") = False Then
                ' The new columns are placed AFTER rrm_writersign, which matches their position in
                ' the CREATE below.
                strTemp = " ALTER TABLE " & tbName & " "
                strTemp = strTemp & " ADD rrm_dc VARCHAR(1) NOT NULL DEFAULT '0' AFTER rrm_writersign, "
                strTemp = strTemp & " ADD rrm_dcuser VARCHAR(20) NOT NULL AFTER rrm_dc, "
                strTemp = strTemp & " ADD rrm_dcdate VARCHAR(14) NOT NULL AFTER rrm_dcuser "
                DB_EXECUTE(myCon, strTemp, dbName)
            End If
            Exit Sub
        Else
            ' The name is qualified with dbName, as in RestRaintCreate.
            strSQL = " CREATE TABLE IF NOT EXISTS " & dbName & "." & tbName & " ( "
            strSQL = strSQL & " rrm_auto INTEGER NOT NULL AUTO_INCREMENT, "             '  순차번호
            ' rrm_rrAuto holds an INTEGER matching rr_auto and is indexed by rrmindex1, so
            ' monitoring rows can be looked up by their parent restraint row.
            strSQL = strSQL & " rrm_rrAuto INTEGER NOT NULL, "                          '  Restraint순차번호
            strSQL = strSQL & " rrm_chart VARCHAR(8) NOT NULL, "                        '  차트번호
            strSQL = strSQL & " rrm_sex VARCHAR(1) NOT NULL, "                          '  성별
            strSQL = strSQL & " rrm_age VARCHAR(3) NOT NULL, "                          '  나이
            strSQL = strSQL & " rrm_weibgu VARCHAR(1) NOT NULL, "                       '  외입원구분
            strSQL = strSQL & " rrm_yuhyung VARCHAR(2) NOT NULL, "                      '  환자유형
            strSQL = strSQL & " rrm_jinchal VARCHAR(2) NOT NULL, "                      '  진료과
            strSQL = strSQL & " rrm_ibymd VARCHAR(8) NOT NULL, "                       '  입원일자
            strSQL = strSQL & " rrm_ymd VARCHAR(8) NOT NULL, "                          ' 기록일자
            strSQL = strSQL & " rrm_time VARCHAR(6) NOT NULL, "                         ' 기록시간
            ' rrm_wrtime holds 4 characters, while rrm_time holds 6.
            strSQL = strSQL & " rrm_wrtime VARCHAR(4) NOT NULL, "                       ' 모니터링 작성시간
            strSQL = strSQL & " rrm_sayu TEXT NOT NULL, "                               ' 사유
            strSQL = strSQL & " rrm_writer VARCHAR(20) NOT NULL, "                      ' 지속여부평가writer
            strSQL = strSQL & " rrm_writersign MEDIUMBLOB NOT NULL, "                   ' 지속여부평가writer
            strSQL = strSQL & " rrm_dc VARCHAR(1) NOT NULL DEFAULT '0', "               '  삭제구분 0:사용중 1:삭제자료
            strSQL = strSQL & " rrm_dcuser VARCHAR(20) NOT NULL, "                      '  삭제자
            strSQL = strSQL & " rrm_dcdate VARCHAR(14) NOT NULL, "                      '  삭제일시(YYYYMMDDHHMMSS)
            strSQL = strSQL & " rrm_etc1 VARCHAR(255) NOT NULL, "                       ' 예비문자열1
            strSQL = strSQL & " rrm_etc2 VARCHAR(255) NOT NULL, "                       ' 예비문자열2
            strSQL = strSQL & " rrm_etc3 VARCHAR(255) NOT NULL, "                       ' 예비문자열3
            strSQL = strSQL & " rrm_etc4 VARCHAR(255) NOT NULL, "                       ' 예비문자열4
            strSQL = strSQL & " rrm_etc5 VARCHAR(255) NOT NULL, "                       ' 예비문자열5
            ' The list closes with rrmindex4, which has no trailing comma.
            strSQL = strSQL & " PRIMARY KEY (rrm_auto), "
            strSQL = strSQL & " INDEX rrmindex1 (rrm_rrAuto), "
            strSQL = strSQL & " INDEX rrmindex2 (rrm_chart), "
            strSQL = strSQL & " INDEX rrmindex3 (rrm_ymd), "
            strSQL = strSQL & " INDEX rrmindex4 (rrm_time) "
            strSQL = strSQL & " ) "
            ' The statement is recorded through AppendEngineQuery before it is executed.
            _dbEngineService.AppendEngineQuery(strSQL)
            DB_EXECUTE(myCon, strSQL, dbName)
        End If
    End Sub
    ''' <summary>
    ''' Creates the rrms_ table keyed by a 4-character code. It has no upgrade path, so an existing
    ''' table is never altered here.
    ''' </summary>
    Private Sub RestRaintMSayuCreate(ByVal myCon As MySqlConnection, ByVal dbName As String, ByVal tbName As String)
        If _dataTable Is Nothing Then Exit Sub
        Dim strSQL As String
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", dbName, tbName)).Length > 0 Then
            ' An existing table ends the method immediately.
            Exit Sub
            '기존 테이블이 존재하면
        End If
        ' This is a multi-line string literal, so its line breaks become part of the SQL text,
        ' which MySQL treats as whitespace. The three rrms_etc columns are nullable, unlike the
        ' NOT NULL etc columns in the other tables.
        strSQL = " CREATE TABLE IF NOT EXISTS " & dbName & "." & tbName & " ( 
            rrms_code VARCHAR(4) NOT NULL,
            rrms_sayu TEXT NOT NULL,
            rrms_etc1 VARCHAR(255),
            rrms_etc2 VARCHAR(255),
            rrms_etc3 VARCHAR(255), 
            PRIMARY KEY (rrms_code))"
        ' The statement is recorded and then executed, in the same order as the other CREATE
        ' paths.
        _dbEngineService.AppendEngineQuery(strSQL)
        DB_EXECUTE(myCon, strSQL, dbName)
    End Sub
    ''' <summary>
    ''' Creates a report table with upper-case column names and no upgrade path. It has no
    ''' auto-increment column and no primary key.
    ''' </summary>
    Private Sub Report_invizCreate(ByVal myCon As MySqlConnection, ByVal dbName As String, ByVal tbName As String)
        If _dataTable Is Nothing Then Exit Sub
        Dim strSQL As String
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", dbName, tbName)).Length > 0 Then
            Exit Sub
            '기존 테이블이 존재하면
        End If
        ' The table name is not qualified with dbName, so the schema that receives the table
        ' depends on the connection and on how DB_EXECUTE uses dbName.
        strSQL = " CREATE TABLE " & tbName & "("
        strSQL = strSQL & " REPORT_KEY BIGINT NOT NULL,"
        strSQL = strSQL & " OUTBOUND_DTTM VARCHAR(20) NOT NULL,"
        strSQL = strSQL & " OUTBOUND_COND VARCHAR(32) NOT NULL,"
        strSQL = strSQL & " ACN_NO VARCHAR(32) NOT NULL,"
        strSQL = strSQL & " PID VARCHAR(32) NOT NULL,"
        ' READING and CONCLUSION are wide VARCHAR columns, not TEXT, and like the other columns
        ' they are NOT NULL with no default.
        strSQL = strSQL & " READING VARCHAR(8000) NOT NULL,"
        strSQL = strSQL & " CONCLUSION VARCHAR(4000) NOT NULL,"
        strSQL = strSQL & " CREATOR VARCHAR(32) NOT NULL,"
        strSQL = strSQL & " APPROVER VARCHAR(32) NOT NULL,"
        strSQL = strSQL & " CREATE_DTTM VARCHAR(20) NOT NULL,"
        strSQL = strSQL & " APPROVE_DTTM VARCHAR(20) NOT NULL, "
        ' REPORT_KEY and ACN_NO get plain indexes, not unique ones, so the table itself allows
        ' repeated keys.
        strSQL = strSQL & " INDEX uniindex1(REPORT_KEY), "
        strSQL = strSQL & " INDEX uniindex2(ACN_NO) "
        strSQL = strSQL & " ) "
        _dbEngineService.AppendEngineQuery(strSQL)
        DB_EXECUTE(myCon, strSQL, dbName)
    End Sub
    ''' <summary>
    ''' [일반/공통]신뢰입원확인리스트(ixn_trustlist)
    ''' </summary>
    Private Sub trustListCreate(ByVal myCon As MySqlConnection, ByVal dbName As String, ByVal tbName As String)
        ' Creates the tl_ list table when it is absent, with no upgrade of an existing one. The
        ' tt_, td_ and tm_ tables each carry a BIGINT *_tlauto column matching tl_auto.
        If _dataTable Is Nothing Then Exit Sub
        Dim strSQL As String
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", dbName, tbName)).Length > 0 Then
            Exit Sub
            '기존 테이블이 존재하면
        End If

        ' As in the report table, the name is unqualified, and the key is a BIGINT auto-increment.
        strSQL = " CREATE TABLE " & tbName & "("
        strSQL = strSQL & " tl_auto BIGINT NOT NULL AUTO_INCREMENT,"      '  순차번호(PK)
        strSQL = strSQL & " tl_saup VARCHAR(22) NOT NULL,"                '  사업장번호
        strSQL = strSQL & " tl_chart VARCHAR(8) NOT NULL,"                '  차트번호
        strSQL = strSQL & " tl_yuhyung VARCHAR(2) NOT NULL,"              '  환자유형
        strSQL = strSQL & " tl_jinchal VARCHAR(2) NOT NULL,"              '  진료과
        strSQL = strSQL & " tl_ymd VARCHAR(8) NOT NULL,"                  '  처방시행일자
        strSQL = strSQL & " tl_ibymd VARCHAR(8) NOT NULL,"                 '  입원일자
        strSQL = strSQL & " tl_suname VARCHAR(50) NOT NULL,"              '  수진자명
        strSQL = strSQL & " tl_sex VARCHAR(1) NOT NULL,"                  '  성별(1:남자, 2:여자)
        ' tl_age is an INTEGER here, while the restraint tables store age as VARCHAR(3).
        strSQL = strSQL & " tl_age INTEGER NOT NULL,"                     '  나이
        strSQL = strSQL & " tl_bscode VARCHAR(10) NOT NULL,"              '  보험코드(?)
        strSQL = strSQL & " tl_dpgubun VARCHAR(2) NOT NULL,"              '  진료과구분(IF 진료과=소아청소년과(RC01) or 비뇨기과(RU01) THEN 2 ELSE 1)
        strSQL = strSQL & " tl_dpcode VARCHAR(5) NOT NULL,"               '  진료과코드
        strSQL = strSQL & " tl_dpyoyangkiho VARCHAR(8) NOT NULL,"         '  진료과요양기관번호
        strSQL = strSQL & " tl_dpindex VARCHAR(1) NOT NULL,"              '  진료과Index
        strSQL = strSQL & " tl_dockind VARCHAR(1) NOT NULL,"              '  의사구분(?)
        strSQL = strSQL & " tl_docmeonheo VARCHAR(10) NOT NULL,"          '  의사면허번호
        ' tl_dc defaults to '0' and is indexed by tlindex10, so rows can be filtered by deletion
        ' state.
        strSQL = strSQL & " tl_dc VARCHAR(1) NOT NULL DEFAULT '0', "      '  삭제구분(0:사용중 1:삭제자료)
        strSQL = strSQL & " tl_inuser VARCHAR(20) NOT NULL, "             '  입력자
        strSQL = strSQL & " tl_upuser VARCHAR(20) NOT NULL, "             '  수정자
        strSQL = strSQL & " tl_dcuser VARCHAR(20) NOT NULL, "             '  삭제자
        ' The input, update and delete timestamps are VARCHAR(20), wider than the 14-character
        ' VARCHAR used for the same kind of value in the restraint and chat tables.
        strSQL = strSQL & " tl_indate VARCHAR(20) NOT NULL, "             '  입력일시(YYYYMMDDHHMMSS)
        strSQL = strSQL & " tl_update VARCHAR(20) NOT NULL, "             '  수정일시(YYYYMMDDHHMMSS)
        strSQL = strSQL & " tl_dcdate VARCHAR(20) NOT NULL, "             '  삭제일시(YYYYMMDDHHMMSS)
        strSQL = strSQL & " tl_etc1 VARCHAR(255) NOT NULL, "              '  예비문자열1
        strSQL = strSQL & " tl_etc2 VARCHAR(255) NOT NULL, "              '  예비문자열2
        strSQL = strSQL & " tl_etc3 VARCHAR(255) NOT NULL, "              '  예비문자열3
        strSQL = strSQL & " tl_etc4 VARCHAR(255) NOT NULL, "              '  예비문자열4
        strSQL = strSQL & " tl_etc5 VARCHAR(255) NOT NULL, "              '  예비문자열5
        ' The closing clause, tlindex10, has no trailing comma.
        strSQL = strSQL & " PRIMARY KEY ( tl_auto ), "
        strSQL = strSQL & " INDEX tlindex01( tl_saup ), "
        strSQL = strSQL & " INDEX tlindex02( tl_chart ), "
        strSQL = strSQL & " INDEX tlindex03( tl_yuhyung ), "
        strSQL = strSQL & " INDEX tlindex04( tl_jinchal ), "
        strSQL = strSQL & " INDEX tlindex05( tl_ymd ), "
        strSQL = strSQL & " INDEX tlindex06( tl_ibymd ), "
        strSQL = strSQL & " INDEX tlindex07( tl_dpgubun ), "
        strSQL = strSQL & " INDEX tlindex08( tl_dpcode ), "
        strSQL = strSQL & " INDEX tlindex09( tl_dpindex ), "
        strSQL = strSQL & " INDEX tlindex10( tl_dc ) "
        strSQL = strSQL & " ) "
        ' The statement is recorded before it is executed.
        _dbEngineService.AppendEngineQuery(strSQL)
        DB_EXECUTE(myCon, strSQL, dbName)
    End Sub
    ''' <summary>
    ''' [일반/공통]신뢰입원확인리스트처방(ixn_trusttreatm)
    ''' </summary>
    Private Sub trustTreatmentCreate(ByVal myCon As MySqlConnection, ByVal dbName As String, ByVal tbName As String)
        ' Creates the tt_ table, or upgrades an existing one in two independent steps: it adds
        ' tt_seq if missing and widens or retypes tt_dpyoyangkiho if its type differs from
        ' VARCHAR(8).
        If _dataTable Is Nothing Then Exit Sub
        Dim strSQL As String
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", dbName, tbName)).Length > 0 Then
            ' tt_seq is added AFTER tt_dup with DEFAULT 0, so existing rows get 0.
            If FieldExist(dbName, tbName, "tt_seq") = False Then
                strSQL = " ALTER TABLE " & tbName & " "
                strSQL = strSQL & " ADD tt_seq INTEGER NOT NULL DEFAULT 0 AFTER tt_dup, "
                ' The index is created in the same ALTER and named tlindex07, the same name the
                ' CREATE below gives to its tt_seq index, so upgraded and new tables end up with
                ' matching indexes.
                strSQL = strSQL & " ADD INDEX tlindex07( tt_seq ) "
                DB_EXECUTE(myCon, strSQL, dbName)
            End If
            ' FieldTypeExist compares the column against the type text "VARCHAR(8)". Any mismatch
            ' triggers a MODIFY that restates the column as NOT NULL.
            If FieldTypeExist(dbName, tbName, "tt_dpyoyangkiho", "VARCHAR(8)") = False Then
                strSQL = " ALTER TABLE " & tbName & " "
                strSQL = strSQL & " MODIFY tt_dpyoyangkiho VARCHAR(8) NOT NULL "
                DB_EXECUTE(myCon, strSQL, dbName)
            End If
            ' Both upgrade checks run before this return, and neither depends on the other.
            Exit Sub
            '기존 테이블이 존재하면
        End If

        strSQL = " CREATE TABLE " & tbName & "("
        strSQL = strSQL & " tt_auto BIGINT NOT NULL AUTO_INCREMENT,"         '  순차번호(PK)
        ' tt_tlauto is a BIGINT so that it can hold a tl_auto value.
        strSQL = strSQL & " tt_tlauto BIGINT NOT NULL,"                      '  신뢰입원확인리스트순차번호(PK:ixn_trustlist)
        strSQL = strSQL & " tt_chart VARCHAR(8) NOT NULL,"                   '  차트번호
        strSQL = strSQL & " tt_ymd VARCHAR(8) NOT NULL,"                     '  처방시행일자
        strSQL = strSQL & " tt_dup INTEGER NOT NULL,"                        '  Duplicate Index
        ' In a new table tt_seq has no DEFAULT, unlike the DEFAULT 0 the upgrade path gives it.
        strSQL = strSQL & " tt_seq INTEGER NOT NULL,"
        strSQL = strSQL & " tt_yscode VARCHAR(20) NOT NULL,"                 '  약속코드
        strSQL = strSQL & " tt_ysmyung VARCHAR(255) NOT NULL,"            '  약속명
        ' tt_gu is a single character.
        strSQL = strSQL & " tt_gu VARCHAR(1) NOT NULL,"                   '  처방구분(A:검사 B:처치 D:행위), 이 값에 따라 코드Master를 사용한다.
        strSQL = strSQL & " tt_ilto DOUBLE NOT NULL,"                         ' 1회량
        strSQL = strSQL & " tt_haesu INTEGER NOT NULL,"                      '  횟수
        strSQL = strSQL & " tt_htoyak DOUBLE NOT NULL,"                      '  1회투약량(=tt_ilto/tt_haesu)
        strSQL = strSQL & " tt_chongto INTEGER NOT NULL,"                    '  총투약량
        strSQL = strSQL & " tt_danga DOUBLE NOT NULL,"                       '  단가 
        strSQL = strSQL & " tt_kumak DOUBLE NOT NULL,"                       '  금액
        strSQL = strSQL & " tt_dpgubun VARCHAR(2) NOT NULL,"             ' 진료과구분(?)
        strSQL = strSQL & " tt_dpcode VARCHAR(5) NOT NULL,"              ' 진료과
        strSQL = strSQL & " tt_dpyoyangkiho VARCHAR(8) NOT NULL,"        '  진료과요양기관번호
        strSQL = strSQL & " tt_dockind VARCHAR(1) NOT NULL,"             ' 의사구분(?)
        strSQL = strSQL & " tt_docmeonheo VARCHAR(10) NOT NULL,"         '  의사면허번호
        strSQL = strSQL & " tt_hcode VARCHAR(2) NOT NULL,"              ' 원내REF코드
        strSQL = strSQL & " tt_mcode VARCHAR(2) NOT NULL,"              ' 원내분류코드
        strSQL = strSQL & " tt_dc VARCHAR(1) NOT NULL DEFAULT '0', "  '  삭제구분(0:사용중 1:삭제자료)
        strSQL = strSQL & " tt_inuser VARCHAR(20) NOT NULL, "         '  입력자
        strSQL = strSQL & " tt_upuser VARCHAR(20) NOT NULL, "         '  수정자
        strSQL = strSQL & " tt_dcuser VARCHAR(20) NOT NULL, "         '  삭제자
        strSQL = strSQL & " tt_indate VARCHAR(20) NOT NULL, "         '  입력일시(YYYYMMDDHHMMSS)
        strSQL = strSQL & " tt_update VARCHAR(20) NOT NULL, "         '  수정일시(YYYYMMDDHHMMSS)
        strSQL = strSQL & " tt_dcdate VARCHAR(20) NOT NULL, "         '  삭제일시(YYYYMMDDHHMMSS)
        strSQL = strSQL & " tt_etc1 VARCHAR(255) NOT NULL, "      '  예비문자열1
        strSQL = strSQL & " tt_etc2 VARCHAR(255) NOT NULL, "      '  예비문자열2
        strSQL = strSQL & " tt_etc3 VARCHAR(255) NOT NULL, "      '  예비문자열3
        strSQL = strSQL & " tt_etc4 VARCHAR(255) NOT NULL, "      '  예비문자열4
        strSQL = strSQL & " tt_etc5 VARCHAR(255) NOT NULL, "      '  예비문자열5
        strSQL = strSQL & " PRIMARY KEY ( tt_auto ), "
        ' The tlindexNN names repeat across the tt_, td_ and tm_ tables. MySQL scopes index names
        ' to their table, so the repeats do not collide.
        strSQL = strSQL & " INDEX tlindex01( tt_tlauto ), "
        strSQL = strSQL & " INDEX tlindex02( tt_chart ), "
        strSQL = strSQL & " INDEX tlindex03( tt_ymd ), "
        strSQL = strSQL & " INDEX tlindex04( tt_dup ), "
        strSQL = strSQL & " INDEX tlindex05( tt_yscode ), "
        strSQL = strSQL & " INDEX tlindex06( tt_dc ), "
        ' The last clause, tlindex07, has no trailing comma.
        strSQL = strSQL & " INDEX tlindex07( tt_seq ) "
        strSQL = strSQL & " ) "
        _dbEngineService.AppendEngineQuery(strSQL)
        DB_EXECUTE(myCon, strSQL, dbName)

    End Sub
    ''' <summary>
    ''' [일반/공통]신뢰입원확인리스트상병(ixn_trustdisease)
    ''' </summary>
    Private Sub trustDiseaseCreate(ByVal myCon As MySqlConnection, ByVal dbName As String, ByVal tbName As String)
        ' Creates the td_ table when it is absent and never alters an existing one.
        If _dataTable Is Nothing Then Exit Sub
        Dim strSQL As String
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", dbName, tbName)).Length > 0 Then
            Exit Sub
            '기존 테이블이 존재하면
        End If

        strSQL = " CREATE TABLE " & tbName & "("
        strSQL = strSQL & " td_auto BIGINT NOT NULL AUTO_INCREMENT,"         '  순차번호(PK)
        ' td_tlauto is the BIGINT link to tl_auto and is indexed by tlindex01.
        strSQL = strSQL & " td_tlauto BIGINT NOT NULL,"                      '  신뢰입원확인리스트순차번호(PK:ixn_trustlist)
        strSQL = strSQL & " td_chart VARCHAR(8) NOT NULL,"                   '  차트번호
        strSQL = strSQL & " td_ymd VARCHAR(8) NOT NULL,"                     '  처방시행일자
        strSQL = strSQL & " td_dup INTEGER NOT NULL,"                        '  Duplicate Index
        strSQL = strSQL & " td_skcode VARCHAR(20) NOT NULL,"                ' 상병약속코드
        strSQL = strSQL & " td_skmyung VARCHAR(255) NOT NULL,"       ' 상병약속명
        strSQL = strSQL & " td_part VARCHAR(1) NOT NULL,"                    '  부위
        strSQL = strSQL & " td_kwamok VARCHAR(2) NOT NULL,"                  '  과목(DP코드)
        strSQL = strSQL & " td_symd VARCHAR(8) NOT NULL,"                    '  상병일자
        strSQL = strSQL & " td_result VARCHAR(1) NOT NULL,"                 '  결과(?)
        strSQL = strSQL & " td_sanghae VARCHAR(1) NOT NULL,"                 '  상해(?)
        strSQL = strSQL & " td_specialcode VARCHAR(4) NOT NULL,"            '  특수상병코드(?)
        strSQL = strSQL & " td_dockind VARCHAR(1) NOT NULL,"             ' 의사구분(?)
        strSQL = strSQL & " td_docmeonheo VARCHAR(10) NOT NULL,"         '  의사면허번호
        ' The deletion flag defaults to '0' and is indexed by tlindex06.
        strSQL = strSQL & " td_dc VARCHAR(1) NOT NULL DEFAULT '0', "     '  삭제구분(0:사용중 1:삭제자료)
        strSQL = strSQL & " td_inuser VARCHAR(20) NOT NULL, "            '  입력자
        strSQL = strSQL & " td_upuser VARCHAR(20) NOT NULL, "            '  수정자
        strSQL = strSQL & " td_dcuser VARCHAR(20) NOT NULL, "            '  삭제자
        strSQL = strSQL & " td_indate VARCHAR(20) NOT NULL, "            '  입력일시(YYYYMMDDHHMMSS)
        strSQL = strSQL & " td_update VARCHAR(20) NOT NULL, "            '  수정일시(YYYYMMDDHHMMSS)
        strSQL = strSQL & " td_dcdate VARCHAR(20) NOT NULL, "            '  삭제일시(YYYYMMDDHHMMSS)
        strSQL = strSQL & " td_etc1 VARCHAR(255) NOT NULL, "         '  예비문자열1
        strSQL = strSQL & " td_etc2 VARCHAR(255) NOT NULL, "             '  예비문자열2
        strSQL = strSQL & " td_etc3 VARCHAR(255) NOT NULL, "             '  예비문자열3
        strSQL = strSQL & " td_etc4 VARCHAR(255) NOT NULL, "             '  예비문자열4
        strSQL = strSQL & " td_etc5 VARCHAR(255) NOT NULL, "             '  예비문자열5
        strSQL = strSQL & " PRIMARY KEY ( td_auto ), "
        strSQL = strSQL & " INDEX tlindex01( td_tlauto ), "
        strSQL = strSQL & " INDEX tlindex02( td_chart ), "
        strSQL = strSQL & " INDEX tlindex03( td_ymd ), "
        strSQL = strSQL & " INDEX tlindex04( td_dup ), "
        strSQL = strSQL & " INDEX tlindex05( td_skcode ), "
        ' The last index clause has no trailing comma.
        strSQL = strSQL & " INDEX tlindex06( td_dc ) "
        strSQL = strSQL & " ) "
        _dbEngineService.AppendEngineQuery(strSQL)
        DB_EXECUTE(myCon, strSQL, dbName)

    End Sub
    ''' <summary>
    ''' [일반/공통]신뢰입원확인리스트메모(ixn_trustmemo)
    ''' </summary>
    Private Sub trustMemoCreate(ByVal myCon As MySqlConnection, ByVal dbName As String, ByVal tbName As String)
        ' Creates the tm_ table when it is absent and never alters an existing one.
        If _dataTable Is Nothing Then Exit Sub
        Dim strSQL As String
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", dbName, tbName)).Length > 0 Then
            Exit Sub
            '기존 테이블이 존재하면
        End If

        strSQL = " CREATE TABLE " & tbName & "("
        strSQL = strSQL & " tm_auto BIGINT NOT NULL AUTO_INCREMENT,"        '  순차번호(PK)
        ' tm_tlauto links each row to a tl_auto value and is indexed by tlindex01.
        strSQL = strSQL & " tm_tlauto BIGINT NOT NULL,"                     '  신뢰입원확인리스트순차번호(PK:ixn_trustlist)
        strSQL = strSQL & " tm_chart VARCHAR(8) NOT NULL,"                  '  차트번호
        strSQL = strSQL & " tm_ymd VARCHAR(8) NOT NULL,"                    '  처방시행일자
        strSQL = strSQL & " tm_dup INTEGER NOT NULL,"                       '  Duplicate Index
        strSQL = strSQL & " tm_spgubun VARCHAR(1) NOT NULL,"                '  Specialty구분
        strSQL = strSQL & " tm_spcode VARCHAR(8) NOT NULL,"                 '  Specialty코드
        strSQL = strSQL & " tm_yscode VARCHAR(20) NOT NULL,"               ' 약속코드(입원약속코드)
        strSQL = strSQL & " tm_ysmyung VARCHAR(255) NOT NULL,"             ' 약속코드명
        strSQL = strSQL & " tm_seq INTEGER NOT NULL,"                       '  순번
        ' tm_chamgo is declared without NOT NULL, which makes it the only nullable column in this
        ' table.
        strSQL = strSQL & " tm_chamgo TEXT,"                       '  참고사항
        strSQL = strSQL & " tm_dc VARCHAR(1) NOT NULL DEFAULT '0', "       '  삭제구분(0:사용중 1:삭제자료)
        strSQL = strSQL & " tm_inuser VARCHAR(20) NOT NULL, "             '  입력자
        strSQL = strSQL & " tm_upuser VARCHAR(20) NOT NULL, "             '  수정자
        strSQL = strSQL & " tm_dcuser VARCHAR(20) NOT NULL, "             '  삭제자
        strSQL = strSQL & " tm_indate VARCHAR(20) NOT NULL, "             '  입력일시(YYYYMMDDHHMMSS)
        strSQL = strSQL & " tm_update VARCHAR(20) NOT NULL, "             '  수정일시(YYYYMMDDHHMMSS)
        strSQL = strSQL & " tm_dcdate VARCHAR(20) NOT NULL, "             '  삭제일시(YYYYMMDDHHMMSS)
        strSQL = strSQL & " tm_etc1 VARCHAR(255) NOT NULL, "                '  예비문자열1
        strSQL = strSQL & " tm_etc2 VARCHAR(255) NOT NULL, "                '  예비문자열2
        strSQL = strSQL & " tm_etc3 VARCHAR(255) NOT NULL, "                '  예비문자열3
        strSQL = strSQL & " tm_etc4 VARCHAR(255) NOT NULL, "                '  예비문자열4
        strSQL = strSQL & " tm_etc5 VARCHAR(255) NOT NULL, "                '  예비문자열5
        strSQL = strSQL & " PRIMARY KEY ( tm_auto ), "
        strSQL = strSQL & " INDEX tlindex01( tm_tlauto ), "
        strSQL = strSQL & " INDEX tlindex02( tm_chart ), "
        strSQL = strSQL & " INDEX tlindex03( tm_ymd ), "
        strSQL = strSQL & " INDEX tlindex04( tm_dup ), "
        strSQL = strSQL & " INDEX tlindex05( tm_spgubun ), "
        strSQL = strSQL & " INDEX tlindex06( tm_spcode ), "
        ' tlindex07 closes the list without a comma.
        strSQL = strSQL & " INDEX tlindex07( tm_dc ) "
        strSQL = strSQL & " ) "
        _dbEngineService.AppendEngineQuery(strSQL)
        DB_EXECUTE(myCon, strSQL, dbName)

    End Sub
    ''' <summary>
    ''' 채팅_Message(chatmsg)  
    ''' </summary>
    Private Sub ChatMessageCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        ' Creates the ch_ table, or adds ch_groupgubun to an existing one. The database parameter
        ' is spelled DbName here and in ChatlistCreate.
        If _dataTable Is Nothing Then Exit Sub
        Dim strSQL As String
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length > 0 Then
            '기존 테이블이 존재하면
            If FieldExist(DbName, tbName, "ch_groupgubun") = False Then
                ' The column is placed AFTER ch_gubun, which matches its position in the CREATE
                ' below.
                strSQL = " ALTER TABLE " & tbName & " "
                ' This ALTER leaves out NOT NULL, so on upgraded tables ch_groupgubun accepts
                ' NULL, while the CREATE path declares it NOT NULL.
                strSQL = strSQL & " ADD ch_groupgubun VARCHAR(1) DEFAULT '0' AFTER ch_gubun "
                DB_EXECUTE(myCon, strSQL, DbName)
            End If
            Exit Sub
        Else
            ' IF NOT EXISTS makes the statement a no-op if the table exists but was missing from
            ' the catalog. The name is not qualified with dbName.
            strSQL = " CREATE TABLE IF NOT EXISTS " & tbName & " ( "
            strSQL = strSQL & " ch_auto BIGINT NOT NULL AUTO_INCREMENT, "       '  순차번호(PK)
            strSQL = strSQL & " ch_chlauto BIGINT NOT NULL, "                   '  채팅방순차번호
            ' ch_gubun is a single character that defaults to '0'.
            strSQL = strSQL & " ch_gubun VARCHAR(1) NOT NULL DEFAULT '0', "     '  구분(0:Stream, 1:Notice, 2:FileLink, 3:Image Link, 4:Loading Patient Info, 5:Plan text
            strSQL = strSQL & " ch_groupgubun VARCHAR(1) NOT NULL DEFAULT '0', "     '  그룹메세지구분 0:단일메세지, 1:그룹메세지
            strSQL = strSQL & " ch_id VARCHAR(20) NOT NULL, "                   ' 개설자ID
            strSQL = strSQL & " ch_username VARCHAR(100) NOT NULL, "            ' 개설자사용자명
            strSQL = strSQL & " ch_content TEXT, "                              ' 내용
            ' Timestamp and user columns default to '' so that inserts may omit them.
            strSQL = strSQL & " ch_updatedate VARCHAR(14) NOT NULL DEFAULT '', "   ' 갱신일자(YYYYMMDDHHMMDD) 
            strSQL = strSQL & " ch_dc VARCHAR(1) NOT NULL DEFAULT '0', "    '  삭제구분(0:사용중 1:삭제자료)
            strSQL = strSQL & " ch_indate VARCHAR(14) NOT NULL DEFAULT '', "    ' 생성일자(YYYYMMDDHHMMSS) 
            strSQL = strSQL & " ch_inuser VARCHAR(20) NOT NULL DEFAULT '', "    ' 등록자아이디 
            strSQL = strSQL & " ch_dcdate VARCHAR(14) NOT NULL DEFAULT '', "    ' 삭제일자(YYYYMMDDHHMMSS) 
            strSQL = strSQL & " ch_dcuser VARCHAR(20) NOT NULL DEFAULT '', "    ' 삭제자아이디 
            ' The etc columns are nullable but default to '', unlike the NOT NULL etc columns in
            ' the restraint and trust tables.
            strSQL = strSQL & " ch_etc1 VARCHAR(255) DEFAULT '', "    '  예비문자열1
            strSQL = strSQL & " ch_etc2 VARCHAR(255) DEFAULT '', "    '  예비문자열2
            strSQL = strSQL & " ch_etc3 VARCHAR(255) DEFAULT '', "    '  예비문자열3
            strSQL = strSQL & " ch_etc4 VARCHAR(255) DEFAULT '', "    '  예비문자열4
            strSQL = strSQL & " ch_etc5 VARCHAR(255) DEFAULT '', "    '  예비문자열5
            ' The only key is the primary key, and it closes the column list with no comma.
            strSQL = strSQL & " PRIMARY KEY (ch_auto) "
            strSQL = strSQL & " ) "
            ' The statement is recorded and then executed.
            _dbEngineService.AppendEngineQuery(strSQL)
            DB_EXECUTE(myCon, strSQL, DbName)
        End If
    End Sub
    ''' <summary>
    ''' 채팅 방(chatlist)
    ''' </summary>
    Private Sub ChatlistCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        ' Creates the chl_ table, or adds chl_groupgubun and chl_name to an existing one. This
        ' method has no Else: the If branch returns, and only a missing table reaches the CREATE.
        If _dataTable Is Nothing Then Exit Sub
        Dim strSQL As String
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length > 0 Then
            '기존 테이블이 존재하면
            If FieldExist(DbName, tbName, "chl_groupgubun") = False Then
                ' chl_groupgubun is added AFTER chl_gubun and, unlike in the CREATE below, without
                ' NOT NULL.
                strSQL = " ALTER TABLE " & tbName & " "
                strSQL = strSQL & " ADD chl_groupgubun VARCHAR(1) DEFAULT '0' AFTER chl_gubun "
                DB_EXECUTE(myCon, strSQL, DbName)
            End If
            If FieldExist(DbName, tbName, "chl_name") = False Then
                ' chl_name is placed AFTER chl_groupgubun, so it relies on the block above having
                ' run first when both columns are missing.
                strSQL = " ALTER TABLE " & tbName & " "
                strSQL = strSQL & " ADD chl_name MEDIUMTEXT NOT NULL AFTER chl_groupgubun "
                DB_EXECUTE(myCon, strSQL, DbName)
            End If
            Exit Sub
        End If

        ' As in ChatMessageCreate, IF NOT EXISTS is used and the name is not qualified with
        ' dbName.
        strSQL = " CREATE TABLE IF NOT EXISTS " & tbName & " ( "
        strSQL = strSQL & " chl_auto BIGINT NOT NULL AUTO_INCREMENT, "          '  순차번호(PK)
        strSQL = strSQL & " chl_gubun VARCHAR(1) NOT NULL DEFAULT '0', "        '  Gubun(0:개인별, 1:그룹CDSS, 2:완화적 치료팀)
        strSQL = strSQL & " chl_groupgubun VARCHAR(1) NOT NULL DEFAULT '0', "        '  Group구분(0:특정인, 1:전체)
        strSQL = strSQL & " chl_name MEDIUMTEXT NOT NULL, "        ' 모임(방)명
        ' The creator and other-party ids allow 40 characters, while chl_inuser and chl_dcuser
        ' allow 20.
        strSQL = strSQL & " chl_createid VARCHAR(40) NOT NULL, "                ' 방개설ID
        strSQL = strSQL & " chl_otherid VARCHAR(40) NOT NULL, "                 ' 상대방(일대일채팅)ID
        strSQL = strSQL & " chl_updatedate VARCHAR(16) NOT NULL DEFAULT '', "     ' 갱신일시(YYYYMMDDHHMMSSmmm) 
        strSQL = strSQL & " chl_dc VARCHAR(1) NOT NULL DEFAULT '0', "      '  삭제구분(0:사용중 1:삭제자료)
        strSQL = strSQL & " chl_indate VARCHAR(14) NOT NULL DEFAULT '', "   ' 생성일자(YYYYMMDDHHMMSS) 
        strSQL = strSQL & " chl_inuser VARCHAR(20) NOT NULL DEFAULT '', "   ' 등록자아이디 
        strSQL = strSQL & " chl_dcdate VARCHAR(14) NOT NULL DEFAULT '', "   ' 삭제일자(YYYYMMDDHHMMSS) 
        strSQL = strSQL & " chl_dcuser VARCHAR(20) NOT NULL DEFAULT '', "   ' 삭제자아이디
        strSQL = strSQL & " chl_etc1 VARCHAR(255) DEFAULT '', "    '  예비문자열1
        strSQL = strSQL & " chl_etc2 VARCHAR(255) DEFAULT '', "    '  예비문자열2
        strSQL = strSQL & " chl_etc3 VARCHAR(255) DEFAULT '', "    '  예비문자열3
        strSQL = strSQL & " chl_etc4 VARCHAR(255) DEFAULT '', "    '  예비문자열4
        strSQL = strSQL & " chl_etc5 VARCHAR(255) DEFAULT '', "    '  예비문자열5
        ' The primary key is the final clause, with no trailing comma.
        strSQL = strSQL & " PRIMARY KEY (chl_auto) "
        strSQL = strSQL & " ) "
        ' The statement is recorded through AppendEngineQuery before DB_EXECUTE runs it.
        _dbEngineService.AppendEngineQuery(strSQL)
        DB_EXECUTE(myCon, strSQL, DbName)
    End Sub
End Class
