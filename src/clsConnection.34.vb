' Creates or upgrades a set of MySQL tables, one private routine per table, each taking an open
' connection, a database name and a table name. Every routine first looks the pair up in the
' shared _dataTable. When no row matches, it builds a CREATE TABLE IF NOT EXISTS statement and
' runs it through DB_EXECUTE. When a row matches, it either exits or runs ALTER statements guarded
' by FieldExist or FieldTypeExist. When WSREC.DBEtc is "4", only the CREATE statements are also
' passed to _dbEngineService.AppendEngineQuery. If _dataTable is Nothing, every routine returns
' without touching the database, so the table list must be loaded before any of them is called.
Imports MySql.Data.MySqlClient

Partial Public Class clsConnection


    ''' <summary>
    ''' Decides between creating the table and upgrading an existing one from the shared _dataTable.
    ''' It never queries the database itself for this; only the column checks inside the upgrade
    ''' branch go through FieldExist.
    ''' </summary>
    Private Sub H0603Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim cq As String = ""
        ' Without the table list there is no way to tell create from upgrade, so the routine does
        ' nothing at all rather than guess.
        If _dataTable Is Nothing Then Exit Sub
        ' For DbName "a" and tbName "b" the filter reads "데이터베이스 = 'a' AND 테이블명 = 'b'". A count of
        ' zero falls through the empty Then branch to the CREATE below; any match takes the Else
        ' branch.
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            ' Only the presence of h0603_enctype is tested. Once that column exists, the MODIFY of
            ' h0603_jumin in the same statement is never sent again.
            If Not FieldExist(DbName, tbName, "h0603_enctype") Then
                ' The ALTER names the table without the database prefix, unlike the CREATE below;
                ' DbName reaches only DB_EXECUTE here.
                cq = " ALTER TABLE " & tbName & " "
                ' Adding enctype and widening jumin to 48 characters in one ALTER applies both
                ' changes together, or neither if the statement fails.
                cq = cq & " ADD h0603_enctype VARCHAR(1) DEFAULT 'Y', "
                cq = cq & " MODIFY h0603_jumin VARCHAR(48) NOT NULL "
                Call DB_EXECUTE(myCon, cq, DbName)
            End If
            ' An existing table never reaches the CREATE code or AppendEngineQuery, even when no
            ' ALTER was needed.
            Exit Sub
        End If

        ' IF NOT EXISTS keeps the statement harmless when the table exists in the database but is
        ' missing from _dataTable. In that case the CREATE is a no-op, and the upgrade branch is
        ' also skipped on this run.
        cq = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        cq = cq & " h0603_sinnum VARCHAR(12) NOT NULL, "                     'SINNUM
        cq = cq & " h0603_singubun VARCHAR(1) NOT NULL, "                    'SINGUBUN
        cq = cq & " h0603_julnum VARCHAR(3) NOT NULL, "                      'JULNUM
        cq = cq & " h0603_chart VARCHAR(8) NOT NULL, "                       'CHART
        cq = cq & " h0603_jumin VARCHAR(48) DEFAULT '', "                       '주민번호
        cq = cq & " h0603_suname VARCHAR(50) DEFAULT '', "                            '한글명
        cq = cq & " h0603_useymd VARCHAR(8) DEFAULT '', "                            '사용일자
        cq = cq & " h0603_enctype VARCHAR(1) DEFAULT 'Y', "

        ' The four-column key allows one row per combination of sinnum, singubun, julnum and
        ' chart; a second row with the same four values is rejected by MySQL.
        cq = cq & " PRIMARY KEY ( h0603_sinnum, h0603_singubun, h0603_julnum, h0603_chart )) "

        ' Only when DBEtc is exactly the string "4" is the finished CREATE text also handed to
        ' AppendEngineQuery. This happens before execution, so it is passed along even if
        ' DB_EXECUTE then fails.
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(cq)
        Call DB_EXECUTE(myCon, cq, DbName)
    End Sub

    '------------------------------------------------------------------------------------------------------------------------------
    Private Sub H0701Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim cq As String = ""
        If _dataTable Is Nothing Then Exit Sub
        ' This table has no upgrade step. When _dataTable already lists it, the routine exits
        ' without checking or altering any column.
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            Exit Sub
        End If

        cq = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        cq = cq & " h0701_sinnum VARCHAR(12) NOT NULL, "                     'SINNUM
        cq = cq & " h0701_snum VARCHAR(4) NOT NULL, "                        '순번
        cq = cq & " h0701_yoyangnum VARCHAR(8) NOT NULL, "                  '요양기관번호
        cq = cq & " h0701_damdangname VARCHAR(20) DEFAULT '', "             '담당자 성명
        cq = cq & " h0701_chonggunsu DOUBLE, "                             '연간총근무수
        cq = cq & " h0701_chamgo TEXT, "                                         '참고사항
        ' With a key on sinnum, snum and yoyangnum, the same sequence number may repeat under one
        ' sinnum as long as yoyangnum differs.
        cq = cq & " PRIMARY KEY ( h0701_sinnum, h0701_snum, h0701_yoyangnum )) "

        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(cq)
        Call DB_EXECUTE(myCon, cq, DbName)
    End Sub

    '------------------------------------------------------------------------------------------------------------------------------
    Private Sub H0702Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim cq As String = ""
        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            ' For an existing table, the only change made is forcing h0702_code to VARCHAR(20) NOT
            ' NULL. It is sent only when FieldTypeExist does not report that column with that type
            ' string.
            If Not FieldTypeExist(DbName, tbName, "h0702_code", "VARCHAR(20)") Then
                cq = " ALTER TABLE " & tbName & " "
                cq = cq & " MODIFY h0702_code VARCHAR(20) NOT NULL "
                Call DB_EXECUTE(myCon, cq, DbName)
            End If
            Exit Sub
        End If

        cq = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        cq = cq & " h0702_sinnum VARCHAR(12) NOT NULL, "                     'SINNUM
        cq = cq & " h0702_julnum VARCHAR(3) NOT NULL, "                      'SEQ
        cq = cq & " h0702_jojegubun VARCHAR(1) DEFAULT '', "                 '조제구분
        cq = cq & " h0702_toyuhyung VARCHAR(1) DEFAULT '', "                 '투여형
        cq = cq & " h0702_juhyo VARCHAR(50) DEFAULT '', "                          '주효
        cq = cq & " h0702_code VARCHAR(20) DEFAULT '', "                            'code1
        cq = cq & " h0702_pumcode VARCHAR(8) DEFAULT '', "                            '품목코드
        cq = cq & " h0702_pummyung VARCHAR(140) DEFAULT '', "                    '품명
        cq = cq & " h0702_gijaeymd VARCHAR(8) DEFAULT '', "                         '기재일자
        cq = cq & " h0702_chungdanga DOUBLE, "                            '청단가
        cq = cq & " h0702_size VARCHAR(140) , "                        '구격
        cq = cq & " h0702_danwi VARCHAR(70) DEFAULT '', "                           '단위
        cq = cq & " h0702_chymd VARCHAR(8) DEFAULT '', "                        '처방연월일
        cq = cq & " h0702_hyokwa TEXT, "                                     '효과
        cq = cq & " h0702_yongbup TEXT, "                                      '용법

        ' The key is sinnum plus julnum only. h0702_code is not part of it, so each line number
        ' holds a single row per sinnum whatever its code.
        cq = cq & " PRIMARY KEY ( h0702_sinnum ,  h0702_julnum ))  "

        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(cq)
        Call DB_EXECUTE(myCon, cq, DbName)
    End Sub

    '------------------------------------------------------------------------------------------------------------------------------
    Private Sub H0703Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim cq As String = ""
        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            ' This is the same widening step as the H0702 table, here for h0703_code. The ALTER
            ' again uses the unqualified table name.
            If Not FieldTypeExist(DbName, tbName, "h0703_code", "VARCHAR(20)") Then
                cq = " ALTER TABLE " & tbName & " "
                cq = cq & " MODIFY h0703_code VARCHAR(20) NOT NULL "
                Call DB_EXECUTE(myCon, cq, DbName)
            End If
            Exit Sub
        End If

        cq = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ("
        cq = cq & " h0703_sinnum VARCHAR(12) NOT NULL, "                    'SINNUM
        cq = cq & " h0703_julnum VARCHAR(3) NOT NULL, "                     'SEQ
        ' Unlike the H0702 table, code is NOT NULL here because it is the third key column; MySQL
        ' does not allow NULL in a primary key column.
        cq = cq & " h0703_code VARCHAR(20)  NOT NULL, "                  'CODE1
        cq = cq & " h0703_saupnum VARCHAR(17) DEFAULT '', "                         '사업자등록번호
        cq = cq & " h0703_sangho VARCHAR(35) DEFAULT '', "                          '상호(또는업체명)
        cq = cq & " h0703_codegubun VARCHAR(3) DEFAULT '', "                        '코드구분
        cq = cq & " h0703_ycode VARCHAR(9) DEFAULT '', "                           '약가코드
        cq = cq & " h0703_myung VARCHAR(140) DEFAULT '', "                     '품명(의약품명)
        cq = cq & " h0703_size VARCHAR(140) DEFAULT '', "                         '구격
        cq = cq & " h0703_danwi VARCHAR(70) DEFAULT '', "                           '단위
        cq = cq & " h0703_ibymd VARCHAR(8) DEFAULT '', "                            '입고일자
        cq = cq & " h0703_dangDanga DOUBLE, "                   '실거래단가
        cq = cq & " h0703_bunyang DOUBLE , "                               '분량
        cq = cq & " h0703_bundanwi VARCHAR(3) DEFAULT '', "                         '분량단위
        cq = cq & " h0703_bundanga DOUBLE, "                  '분량단가

        ' Rows are unique per sinnum, julnum and code, so one line number may carry several codes.
        cq = cq & " PRIMARY KEY ( h0703_sinnum, h0703_julnum, h0703_code )) "

        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(cq)
        Call DB_EXECUTE(myCon, cq, DbName)
    End Sub

    '------------------------------------------------------------------------------------------------------------------------------
    Private Sub H0611Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim cq As String = ""
        If _dataTable Is Nothing Then Exit Sub
        ' This matches the H0701 layout with one extra DOUBLE column, h0611_hwasangsu. An existing
        ' table is left unchanged, so an older copy without that column is not upgraded here.
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            Exit Sub
        End If

        cq = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        cq = cq & " h0611_sinnum VARCHAR(12) NOT NULL, "                     'SINNUM
        cq = cq & " h0611_snum VARCHAR(4) NOT NULL, "                        '순번
        cq = cq & " h0611_yoyangnum VARCHAR(8) NOT NULL, "                  '요양기관번호
        cq = cq & " h0611_damdangname VARCHAR(20) DEFAULT '', "             '담당자 성명
        cq = cq & " h0611_chonggunsu DOUBLE, "                             '연간총근무수
        cq = cq & " h0611_hwasangsu DOUBLE, "                             '화상회수
        cq = cq & " h0611_chamgo TEXT, "                                         '참고사항
        ' The key has the same three-column shape as the H0701 table: sinnum, snum and yoyangnum.
        cq = cq & " PRIMARY KEY ( h0611_sinnum, h0611_snum, h0611_yoyangnum )) "

        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(cq)
        Call DB_EXECUTE(myCon, cq, DbName)
    End Sub

    '------------------------------------------------------------------------------------------------------------------------------
    Private Sub H0612Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim cq As String = ""
        If _dataTable Is Nothing Then Exit Sub
        ' When _dataTable lists this table, the routine leaves it untouched; only a missing table
        ' gets the CREATE.
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            Exit Sub
        End If

        cq = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        cq = cq & " h0612_sinnum VARCHAR(12) NOT NULL, "                     'SINNUM
        cq = cq & " h0612_tnum VARCHAR(12) NOT NULL, "                     'tnum
        cq = cq & " h0612_tgubun VARCHAR(1) NOT NULL, "                     'tgubun
        ' ssinnum is NOT NULL but is not in the key below.
        cq = cq & " h0612_ssinnum VARCHAR(12) NOT NULL, "                    '원신고번호
        cq = cq & " h0612_julnum VARCHAR(3) NOT NULL, "                   'julnum
        cq = cq & " h0612_pumcode VARCHAR(9) DEFAULT '', "                   '품목코드
        cq = cq & " h0612_pumname VARCHAR(140) DEFAULT '', "              '품명
        cq = cq & " h0612_hwasu VARCHAR(4) DEFAULT '', "                   '환수
        cq = cq & " h0612_boneyuk VARCHAR(35) DEFAULT '', "    '본인부담률

        ' The key omits h0612_ssinnum. Two rows that differ only in ssinnum collide on sinnum,
        ' tnum, tgubun and julnum.
        cq = cq & " PRIMARY KEY ( h0612_sinnum, h0612_tnum, h0612_tgubun, h0612_julnum )) "

        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(cq)
        Call DB_EXECUTE(myCon, cq, DbName)
    End Sub

    '------------------------------------------------------------------------------------------------------------------------------
    Private Sub H0613Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim cq As String = ""
        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            Exit Sub
        End If

        cq = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        cq = cq & " h0613_sinnum VARCHAR(12) NOT NULL, "                    'SINNUM
        cq = cq & " h0613_tnum VARCHAR(12) NOT NULL, "                    'tnum
        cq = cq & " h0613_tgubun VARCHAR(1) NOT NULL, "                    'tgubun
        cq = cq & " h0613_ssinnum VARCHAR(12) NOT NULL, "                   '원신고번호
        cq = cq & " h0613_julnum VARCHAR(3) NOT NULL, "                     'julnum
        cq = cq & " h0613_bogubun VARCHAR(3) DEFAULT '', "                      '보험구분
        cq = cq & " h0613_bomyung VARCHAR(70) DEFAULT '', "               '보험명칭

        ' In contrast to the H0612 table, ssinnum is part of this five-column key. Rows that
        ' differ only in it can coexist.
        cq = cq & " PRIMARY KEY ( h0613_sinnum, h0613_tnum, h0613_tgubun, h0613_ssinnum, h0613_julnum )) "

        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(cq)
        Call DB_EXECUTE(myCon, cq, DbName)
    End Sub

    '------------------------------------------------------------------------------------------------------------------------------
    Private Sub HFileCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim cq As String = ""
        If _dataTable Is Nothing Then Exit Sub
        ' This follows the same create-only pattern: nothing is altered for an existing table.
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            Exit Sub
        End If

        cq = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        ' The code is limited to 9 characters here, while the code columns widened elsewhere in
        ' this class reach 20.
        cq = cq & " hfile_code VARCHAR(9) NOT NULL, "                    'CODE1
        cq = cq & " hfile_julnum VARCHAR(5) NOT NULL, "                       'SEQ
        cq = cq & " hfile_sinnum VARCHAR(12) NOT NULL, "                     'SINNUM
        ' All three columns form the key, so the table can hold each code, julnum and sinnum
        ' combination only once.
        cq = cq & " PRIMARY KEY ( hfile_code, hfile_julnum, hfile_sinnum )) "

        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(cq)
        Call DB_EXECUTE(myCon, cq, DbName)
    End Sub

    '------------------------------------------------------------------------------------------------------------------------------
    Private Sub H0801Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim cq As String = ""
        If _dataTable Is Nothing Then Exit Sub
        ' Create-only again. An existing table keeps whatever key and index it was built with.
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            Exit Sub
        End If

        cq = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        cq = cq & " h0801_sinnum VARCHAR(12) NOT NULL, "                    'SINNUM
        cq = cq & " h0801_snum VARCHAR(4) DEFAULT '', "                        '순번
        cq = cq & " h0801_yoyangnum VARCHAR(8) DEFAULT '', "                  '요양기관번호
        cq = cq & " h0801_jakname VARCHAR(20) DEFAULT '', "                      '작성자
        cq = cq & " h0801_hwakname VARCHAR(20) DEFAULT '', "                   '확인자
        cq = cq & " h0801_symd VARCHAR(6) DEFAULT '', "                      '서류보존기간
        cq = cq & " h0801_chonggunsu VARCHAR(5) DEFAULT '', "                  '총근무월수
        cq = cq & " h0801_chamgo TEXT, "                               '비고
        ' The primary key is sinnum alone, so the table holds at most one row per sinnum, even
        ' though snum and yoyangnum also appear in the index.
        cq = cq & " PRIMARY KEY ( h0801_sinnum ), "
        ' The secondary index is named "name" and starts with the key column h0801_sinnum. It does
        ' not change uniqueness and serves lookups on the three columns together.
        cq = cq & " INDEX name ( h0801_sinnum, h0801_snum, h0801_yoyangnum )) "

        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(cq)
        Call DB_EXECUTE(myCon, cq, DbName)
    End Sub

    '------------------------------------------------------------------------------------------------------------------------------
    Private Sub H0802Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim cq As String = ""
        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            ' This is the widening check for h0802_code, following the same pattern as the H0702
            ' and H0703 tables.
            If Not FieldTypeExist(DbName, tbName, "h0802_code", "VARCHAR(20)") Then
                cq = " ALTER TABLE " & tbName & " "
                cq = cq & " MODIFY h0802_code VARCHAR(20) NOT NULL "
                Call DB_EXECUTE(myCon, cq, DbName)
            End If
            Exit Sub
        End If

        cq = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        cq = cq & " h0802_sinnum VARCHAR(12) NOT NULL, "                    'SINNUM
        cq = cq & " h0802_cjulnum VARCHAR(5) NOT NULL, "                    'SEQ
        cq = cq & " h0802_code VARCHAR(20) NOT NULL ,  "                            '코드
        cq = cq & " h0802_gmmyung VARCHAR(35) DEFAULT '', "                     '거래명세서상품명
        cq = cq & " h0802_ycode VARCHAR(9) DEFAULT '', "                           '약가코드
        cq = cq & " h0802_myung VARCHAR(140) DEFAULT '', "                     '품명,의약품,의료기기
        cq = cq & " h0802_size VARCHAR(140) DEFAULT '', "                          '구격
        cq = cq & " h0802_danwi VARCHAR(140) DEFAULT '', "                           '단위
        cq = cq & " h0802_julbigo VARCHAR(140) DEFAULT '', "                         '전산용비고
        cq = cq & " h0802_avgkumak DOUBLE, "                               '해당전표단가평균금액
        cq = cq & " h0802_sungubun VARCHAR(1) DEFAULT '', "                         '제약사구분
        ' The key runs sinnum, cjulnum, code, so one cjulnum may carry several codes under a
        ' sinnum.
        cq = cq & " PRIMARY KEY ( h0802_sinnum, h0802_cjulnum ,h0802_code )) "

        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(cq)
        Call DB_EXECUTE(myCon, cq, DbName)
    End Sub

    '------------------------------------------------------------------------------------------------------------------------------
    Private Sub H0803Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim cq As String = ""
        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            ' This widening step for h0803_code matches the one for the H0802 table.
            If Not FieldTypeExist(DbName, tbName, "h0803_code", "VARCHAR(20)") Then
                cq = " ALTER TABLE " & tbName & " "
                cq = cq & " MODIFY h0803_code VARCHAR(20) NOT NULL "
                Call DB_EXECUTE(myCon, cq, DbName)
            End If
            Exit Sub
        End If

        cq = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        cq = cq & " h0803_sinnum VARCHAR(12) NOT NULL, "                    'SINNUM
        cq = cq & " h0803_julnum VARCHAR(5) NOT NULL, "                     'SEQ
        cq = cq & " h0803_code VARCHAR(20) NOT NULL,  "                  'CODE1
        cq = cq & " h0803_cjulnum  VARCHAR(5) NOT NULL, "                 '입고전표건번
        cq = cq & " h0803_saupkiho VARCHAR(17) DEFAULT '', "                     '사업자등록번호
        cq = cq & " h0803_saupmyung VARCHAR(35) DEFAULT '', "                    '상호(또는업체명)
        cq = cq & " h0803_ymd VARCHAR(8) DEFAULT '', "                            '입고일자
        cq = cq & " h0803_ibsu DOUBLE, "                                  '거래수량
        cq = cq & " h0803_ibdanga DOUBLE, "                                 '전표단가
        cq = cq & " h0803_ibchongkumak DOUBLE, "                           '입고입력금액
        cq = cq & " h0803_bigo VARCHAR(140) DEFAULT '', "                             '비고
        ' This four-column key adds cjulnum to sinnum, julnum and code. The same code may repeat
        ' under one julnum for different cjulnum values.
        cq = cq & " PRIMARY KEY ( h0803_sinnum, h0803_julnum, h0803_code, h0803_cjulnum )) "

        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(cq)
        Call DB_EXECUTE(myCon, cq, DbName)
    End Sub

    '------------------------------------------------------------------------------------------------------------------------------
    Private Sub C1001Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim cq As String = ""
        If _dataTable Is Nothing Then Exit Sub
        ' Create-only: an existing table is never altered by this routine.
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            Exit Sub
        End If

        cq = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        cq = cq & " c1001_version VARCHAR(3) NOT NULL, "             '버전
        cq = cq & " c1001_sinnum VARCHAR(12) NOT NULL, "               '신고번호
        cq = cq & " c1001_snum VARCHAR(4) NOT NULL, "                  '순번
        cq = cq & " c1001_yoyangnum VARCHAR(8) NOT NULL, "             '요양기관번호
        cq = cq & " c1001_damdangname VARCHAR(20) DEFAULT '', "        '담당자 성명
        ' chonggunsu is an INTEGER with default 0 here, while the similar columns in the H0701 and
        ' H0611 tables are DOUBLE with no default.
        cq = cq & " c1001_chonggunsu INTEGER DEFAULT 0, "             ' 연간총근무수
        ' c1001_version and c1001_yoyangnum are NOT NULL but not in the key. Rows are unique on
        ' sinnum and snum alone.
        cq = cq & " PRIMARY KEY ( c1001_sinnum, c1001_snum )) "

        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(cq)
        Call DB_EXECUTE(myCon, cq, DbName)
    End Sub

    ''' <summary>
    ''' Creates the table, or for an existing one forces c1002_yscode to VARCHAR(20) NOT NULL when
    ''' FieldTypeExist does not report that type. It returns without any further change.
    ''' </summary>
    Private Sub C1002Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim cq As String = ""
        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            If Not FieldTypeExist(DbName, tbName, "c1002_yscode", "VARCHAR(20)") Then
                cq = " ALTER TABLE " & tbName & " "
                cq = cq & " MODIFY c1002_yscode VARCHAR(20) NOT NULL "
                Call DB_EXECUTE(myCon, cq, DbName)
            End If
            Exit Sub
        End If

        cq = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        cq = cq & " c1002_sinnum VARCHAR(12) NOT NULL, "                     '신고번호
        ' julnum is an INTEGER in this table, whereas the other tables here store their julnum
        ' columns as short VARCHARs.
        cq = cq & " c1002_julnum INTEGER NOT NULL, "                        '순번
        cq = cq & " c1002_codegubun VARCHAR(1) NOT NULL, "                 '코드구분
        cq = cq & " c1002_jinryogubun VARCHAR(1) NOT NULL, "               '진료과목
        cq = cq & " c1002_yscode  VARCHAR(20) DEFAULT '', "                    '약사코드
        cq = cq & " c1002_ycode VARCHAR(9) DEFAULT '', "                   '약가코드
        cq = cq & " c1002_bunryu VARCHAR(140) DEFAULT '', "                   '품명
        cq = cq & " c1002_danga DOUBLE DEFAULT 0, "                   '단가
        cq = cq & " c1002_ymd VARCHAR(8) DEFAULT '', "                    '처방일
        cq = cq & " c1002_attachfile VARCHAR(1) DEFAULT '', "                    '첨부파일
        cq = cq & " c1002_chamgo TEXT, "                           '참고사항

        ' Rows are unique on sinnum and julnum. codegubun and jinryogubun are required but do not
        ' take part in uniqueness.
        cq = cq & " PRIMARY KEY ( c1002_sinnum, c1002_julnum )) "

        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(cq)
        Call DB_EXECUTE(myCon, cq, DbName)
    End Sub

    '------------------------------------------------------------------------------------------------------------------------------
    Private Sub ChasuCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim cq As String = ""
        If _dataTable Is Nothing Then Exit Sub
        ' An existing table goes through four independent checks in a fixed order. Each ALTER runs
        ' only when its own check fails, so rerunning the routine only applies the steps that are
        ' still missing.
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            If Not FieldExist(DbName, tbName, "chasu_week") Then
                ' AFTER chasu_chamgo places the new column where the CREATE below defines it. The
                ' statement therefore needs chasu_chamgo to exist already.
                cq = " ALTER TABLE " & tbName & " ADD COLUMN chasu_week CHAR(1) DEFAULT '' AFTER chasu_chamgo "
                Call DB_EXECUTE(myCon, cq, DbName)
            End If
            If Not FieldTypeExist(DbName, tbName, "chasu_chasu", "VARCHAR(1)") Then
                ' CHANGE COLUMN with the same old and new name works like MODIFY. It forces the
                ' key column chasu_chasu to VARCHAR(1) NOT NULL when FieldTypeExist does not
                ' report that type.
                cq = " ALTER TABLE " & tbName & " CHANGE COLUMN chasu_chasu chasu_chasu VARCHAR(1) NOT NULL "
                Call DB_EXECUTE(myCon, cq, DbName)
            End If

            ' The whole group of eight columns is gated on chasu_inuser alone. If inuser exists
            ' but another column of the group does not, none of them is added.
            If Not FieldExist(DbName, tbName, "chasu_inuser") Then
                cq = " ALTER TABLE " & tbName & " "
                ' These ADD clauses carry no AFTER, so MySQL appends the columns at the end of the
                ' table in the order listed.
                cq = cq & " ADD chasu_inuser VARCHAR(20) NOT NULL,"
                cq = cq & " ADD chasu_indate VARCHAR(20) NOT NULL, "
                cq = cq & " ADD chasu_acnumber VARCHAR(20) NOT NULL, "
                cq = cq & " ADD chasu_acuser VARCHAR(20) NOT NULL,"
                cq = cq & " ADD chasu_acdate VARCHAR(20) NOT NULL, "
                cq = cq & " ADD chasu_api VARCHAR(1) NOT NULL, "
                cq = cq & " ADD chasu_etc4 VARCHAR(60) NOT NULL, "
                cq = cq & " ADD chasu_etc5 VARCHAR(60) NOT NULL "
                Call DB_EXECUTE(myCon, cq, DbName)
            End If
            ' This step must follow the inuser step. Its first column is placed AFTER
            ' chasu_indate, which the previous block guarantees, and each later column is placed
            ' after the one added just before it.
            If Not FieldExist(DbName, tbName, "chasu_sndnumber") Then
                cq = " ALTER TABLE " & tbName & " "
                ' The result is the order indate, sndnumber, snduser, snddate, acnumber, matching
                ' the column order of the CREATE statement.
                cq = cq & " ADD chasu_sndnumber VARCHAR(20) NOT NULL AFTER chasu_indate, "
                cq = cq & " ADD chasu_snduser VARCHAR(20) NOT NULL AFTER chasu_sndnumber,"
                cq = cq & " ADD chasu_snddate VARCHAR(20) NOT NULL AFTER chasu_snduser "
                Call DB_EXECUTE(myCon, cq, DbName)
            End If

            ' As in the other routines, the upgrade path ends here and never reaches the CREATE or
            ' AppendEngineQuery.
            Exit Sub
        End If

        cq = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        cq = cq & " chasu_ym VARCHAR(6) NOT NULL, "                     '진료년월
        cq = cq & " chasu_sde VARCHAR(1) NOT NULL, "                     '입내원구분
        cq = cq & " chasu_gubun VARCHAR(1) NOT NULL, "                   '진료구분
        cq = cq & " chasu_chasu VARCHAR(1) NOT NULL, "                     '청구차수
        ' The claim number is an INTEGER. Being the last of the five key columns, it numbers rows
        ' within one ym, sde, gubun and chasu.
        cq = cq & " chasu_chungno INTEGER NOT NULL , "                '청구번호 integer 로
        cq = cq & " chasu_chamgo VARCHAR(255) DEFAULT '', "                      '참고사항
        cq = cq & " chasu_week CHAR(1) DEFAULT '', "                             '주차
        cq = cq & " chasu_saup VARCHAR(2) DEFAULT '', "                          '사업장구분
        cq = cq & " chasu_weibgu VARCHAR(1) DEFAULT '', "                        '외래보호
        cq = cq & " chasu_han VARCHAR(1) DEFAULT '', "                           '한방구분
        cq = cq & " chasu_chunggu VARCHAR(1) DEFAULT '', "                       '청구분리
        cq = cq & " chasu_oldchasu VARCHAR(1) DEFAULT '', "                      '조기입력원년
        cq = cq & " chasu_ymd VARCHAR(8) DEFAULT '', "                           '입력일자
        cq = cq & " chasu_etc1 VARCHAR(255) DEFAULT '', "                        '예비항목1
        cq = cq & " chasu_etc2 VARCHAR(255) DEFAULT '', "                        '예비항목2
        cq = cq & " chasu_etc3 VARCHAR(255) DEFAULT '', "                        '예비항목3

        ' These eleven NOT NULL columns have no default. Inserts must supply them, or strict SQL
        ' mode rejects the row.
        cq = cq & " chasu_inuser VARCHAR(20) NOT NULL,"
        cq = cq & " chasu_indate VARCHAR(20) NOT NULL, "
        cq = cq & " chasu_sndnumber VARCHAR(20) NOT NULL, "
        cq = cq & " chasu_snduser VARCHAR(20) NOT NULL,"
        cq = cq & " chasu_snddate VARCHAR(20) NOT NULL, "
        cq = cq & " chasu_acnumber VARCHAR(20) NOT NULL, "
        cq = cq & " chasu_acuser VARCHAR(20) NOT NULL,"
        cq = cq & " chasu_acdate VARCHAR(20) NOT NULL, "
        cq = cq & " chasu_api VARCHAR(1) NOT NULL, "
        cq = cq & " chasu_etc4 VARCHAR(60) NOT NULL, "
        cq = cq & " chasu_etc5 VARCHAR(60) NOT NULL, "

        ' One row per year-month, sde, gubun, chasu and claim number. For example, ym 202401 with
        ' chasu "1" may hold chungno 1, 2, 3 and so on, but chungno 1 only once.
        cq = cq & " PRIMARY KEY ( chasu_ym, chasu_sde, chasu_gubun, chasu_chasu, chasu_chungno )) "


        ' The CREATE statement is only forwarded to AppendEngineQuery when DBEtc equals "4", as in
        ' every other routine here.
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(cq)
        Call DB_EXECUTE(myCon, cq, DbName)
    End Sub

    '------------------------------------------------------------------------------------------------------------------------------
    Private Sub CtCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim cq As String = ""
        If _dataTable Is Nothing Then Exit Sub
        ' An existing table without ct_auto is rebuilt in one ALTER. The old primary key is
        ' replaced by a surrogate auto-increment key, and the image and spare columns are added.
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            ' The single check on ct_auto decides the whole conversion. A table that already has
            ' ct_auto is left exactly as it is.
            If Not FieldExist(DbName, tbName, "ct_auto") Then
                ' Unlike every other ALTER in this class, this one qualifies the table with
                ' DbName.
                cq = " ALTER TABLE " & DbName & "." & tbName & " "
                ' Dropping the old key, adding ct_auto and adding the new key must stay in one
                ' statement. MySQL rejects an AUTO_INCREMENT column that is not defined as a key,
                ' and a table cannot have two primary keys at once.
                cq = cq & " DROP PRIMARY KEY, "
                ' FIRST puts ct_auto in column position one, the same place the CREATE below gives
                ' it. MySQL numbers the existing rows as the column is filled.
                cq = cq & " ADD ct_auto BIGINT NOT NULL AUTO_INCREMENT FIRST, "
                cq = cq & " ADD ct_imagefile VARCHAR(255) NOT NULL, "
                cq = cq & " ADD ct_image MEDIUMBLOB, "
                cq = cq & " ADD ct_etc1 VARCHAR(255) NOT NULL, "
                cq = cq & " ADD ct_etc2 VARCHAR(255) NOT NULL, "
                cq = cq & " ADD ct_etc3 VARCHAR(255) NOT NULL, "
                cq = cq & " ADD ct_etc4 VARCHAR(255) NOT NULL, "
                cq = cq & " ADD ct_etc5 VARCHAR(255) NOT NULL, "

                cq = cq & " ADD PRIMARY KEY ( ct_auto ), "
                ' The eight columns of the former key become the non-unique index ctindex. After
                ' conversion, duplicate combinations of them are allowed. All eight columns must
                ' already exist, since this statement does not add them.
                cq = cq & " ADD INDEX ctindex ( ct_saup, ct_jinchal, ct_chart, ct_yuhyung, ct_ymd, ct_gubun, ct_mcgubun, ct_dup ) "

                Call DB_EXECUTE(myCon, cq, DbName)
            End If
            Exit Sub
        End If

        cq = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        ' The auto-increment surrogate is the only unique identifier. Each row gets a new BIGINT
        ' value on insert.
        cq = cq & " ct_auto BIGINT NOT NULL AUTO_INCREMENT, "                     '자동증가값
        cq = cq & " ct_saup  VARCHAR(2)  NOT NULL ,   "                    '사업소
        cq = cq & " ct_jinchal VARCHAR(2) NOT NULL ,   "                    '진찰실
        cq = cq & " ct_chart VARCHAR(8) NOT NULL, "                    '차트번호
        cq = cq & " ct_yuhyung VARCHAR(2) NOT NULL ,   "                    '유형 '디폴트 '99'
        cq = cq & " ct_ymd VARCHAR(8) NOT NULL, "                    '처방일자
        cq = cq & " ct_gubun VARCHAR(8) NOT NULL, "                    '구분
        cq = cq & " ct_mcgubun VARCHAR(5) NOT NULL ,  "                    '의료기관파일일련번호
        cq = cq & " ct_dup  VARCHAR(5)  NOT NULL , "                    '중복성처방이 있는 경우
        cq = cq & " ct_path VARCHAR(100)  NOT NULL , "                    '폴더 주소
        cq = cq & " ct_imagefile VARCHAR(255) NOT NULL, "                    '이미지파일명
        cq = cq & " ct_image MEDIUMBLOB, "                    '이미지
        cq = cq & " ct_etc1 VARCHAR(255) NOT NULL, "
        cq = cq & " ct_etc2 VARCHAR(255) NOT NULL, "
        cq = cq & " ct_etc3 VARCHAR(255) NOT NULL, "
        cq = cq & " ct_etc4 VARCHAR(255) NOT NULL, "
        cq = cq & " ct_etc5 VARCHAR(255) NOT NULL, "

        ' Uniqueness rests on ct_auto alone. ctindex speeds lookups by saup, jinchal, chart,
        ' yuhyung, ymd, gubun, mcgubun and dup, in that column order, without making them unique.
        cq = cq & " PRIMARY KEY ( ct_auto ), "
        cq = cq & " INDEX ctindex ( ct_saup, ct_jinchal, ct_chart, ct_yuhyung, ct_ymd, ct_gubun, ct_mcgubun, ct_dup )) "

        ' Only the CREATE path forwards its statement. The conversion ALTER above is never passed
        ' to AppendEngineQuery, even when DBEtc is "4".
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(cq)
        Call DB_EXECUTE(myCon, cq, DbName)
    End Sub

End Class
