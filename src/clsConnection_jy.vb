' Keeps one MySQL table of jy_ columns at its current layout. JyCreate looks for the schema and
' table name in the settings DataTable _dataTable. When that row exists, it upgrades the table
' through a series of guarded ALTER TABLE steps; when it does not, it creates the full table. Each
' step first asks FieldExist, FieldTypeExist, IndexExist or KeyExist about one column or index,
' and runs its DDL through DB_EXECUTE only when the answer is False, so a table already in shape
' gets no statements. The CREATE TABLE text holds every column and index the upgrade steps add, so
' a new column has to be written in both places to keep the two paths alike.
Option Explicit On
Imports MySql.Data.MySqlClient
Imports ConvenientLib

Partial Public Class clsConnection

    ''' <summary>
    ''' Takes an open connection, the schema name and the table name. Both names are written into
    ''' the DataTable filter and the SQL text exactly as given, and DbName is passed to DB_EXECUTE
    ''' with every statement.
    ''' </summary>
    Public Sub JyCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        ' Each upgrade step reassigns this with = before appending, so no statement carries text
        ' from the previous one; only the CREATE path builds one long string with +=.
        Dim sqlStr As String = ""

        '_dataTable이 null 이면 테이블 셋팅 정보 null
        If _dataTable Is Nothing Then Return

        '오류가 날수가 있음
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length <> 0 Then

            ' Seven columns are added by one ALTER, but only jy_ordernumber is probed, so the
            ' whole group is treated as present or absent together.
            If Not FieldExist(DbName, tbName, "jy_ordernumber") Then '서브 주문번호
                sqlStr = " ALTER TABLE " + tbName + " "
                sqlStr += " ADD jy_ordernumber VARCHAR(30) DEFAULT '', "
                sqlStr += " ADD jy_durnumber VARCHAR(20) DEFAULT '', "
                sqlStr += " ADD jy_etc16 VARCHAR(255) DEFAULT '', "
                sqlStr += " ADD jy_etc17 VARCHAR(255) DEFAULT '', "
                sqlStr += " ADD jy_etc18 VARCHAR(255) DEFAULT '', "
                sqlStr += " ADD jy_etc19 VARCHAR(255) DEFAULT '', "
                sqlStr += " ADD jy_etc20 VARCHAR(255) DEFAULT '' "
                ' The ALTER names only tbName, while DbName travels beside it as the DB_EXECUTE
                ' argument.
                DB_EXECUTE(myCon, sqlStr, DbName)
            End If

            ' NOT NULL DEFAULT 0 lets MySQL give every existing row the value 0 as the column is
            ' added.
            If Not FieldExist(DbName, tbName, "jy_daycnt") Then
                sqlStr = $" ALTER TABLE {tbName} "
                sqlStr &= " ADD COLUMN jy_daycnt int(11) NOT NULL DEFAULT 0 "
                DB_EXECUTE(myCon, sqlStr, DbName)
            End If

            ' emrjyindex3 covers the pair jy_jrauto, jy_milto, the same columns the CREATE path
            ' declares for it.
            If Not IndexExist(DbName, tbName, "emrjyindex3") Then
                ' Unlike the other steps, this statement qualifies the table as DbName.tbName.
                sqlStr = $" ALTER TABLE {DbName}.{tbName} "
                sqlStr &= " ADD INDEX emrjyindex3 ( jy_jrauto, jy_milto ) "
                DB_EXECUTE(myCon, sqlStr, DbName)
            End If

            ' As in the first group, the presence of jy_changeorder stands for all eight columns
            ' in this ALTER, including the two CHAR(1) flags that default to '0'.
            If Not FieldExist(DbName, tbName, "jy_changeorder") Then 'VB6에 작성하니 옮기기 귀찮다. (170417 버전기준으로 추가되었음)
                sqlStr = " ALTER TABLE " + tbName + " "
                sqlStr += " ADD jy_changeorder CHAR(1) DEFAULT '0', "
                sqlStr += " ADD jy_notpulv CHAR(1) DEFAULT '0', "
                sqlStr += " ADD jy_onotpulv CHAR(1) DEFAULT '0', "
                sqlStr += " ADD jy_etc21 VARCHAR(255) DEFAULT '', "
                sqlStr += " ADD jy_etc22 VARCHAR(255) DEFAULT '', "
                sqlStr += " ADD jy_etc23 VARCHAR(255) DEFAULT '', "
                sqlStr += " ADD jy_etc24 VARCHAR(255) DEFAULT '', "
                sqlStr += " ADD jy_etc25 VARCHAR(255) DEFAULT '' "
                DB_EXECUTE(myCon, sqlStr, DbName)
            End If

            '[2025-09-26] 병원 요청으로 진료과 코드 3자리 > 5자리로 변경(추가)
            If Not FieldTypeExist(DbName, tbName, "jy_dpcode", "VARCHAR(5)") Then
                ' CHANGE with the same old and new name only retypes the column. jy_dpcode and
                ' jy_odpcode are widened together even though only jy_dpcode's type is checked.
                ' For example, a table whose jy_dpcode is VARCHAR(3) ends with both columns as
                ' VARCHAR(5) DEFAULT ''.
                sqlStr = " ALTER TABLE " & tbName
                sqlStr += " CHANGE jy_dpcode jy_dpcode VARCHAR(5)  DEFAULT '', "
                sqlStr += " CHANGE jy_odpcode jy_odpcode VARCHAR(5)  DEFAULT '' "
                DB_EXECUTE(myCon, sqlStr, DbName)
            End If

            '[2026-02-02] 병원 요청으로 수술코드 길이 16 > 20으로 변경(추가)
            If Not FieldTypeExist(DbName, tbName, "jy_yscode", "VARCHAR(20)") Then
                sqlStr = " ALTER TABLE " & tbName & " "
                ' MODIFY redefines the whole column, so any attribute not written in this
                ' statement, such as an earlier default, is not carried over.
                sqlStr += " MODIFY jy_yscode VARCHAR(20) NOT NULL "
                DB_EXECUTE(myCon, sqlStr, DbName)
            End If

            If Not FieldExist(DbName, tbName, "jy_bubcode") Then
                ' AFTER jy_jcode places jy_bubcode where the CREATE path declares it, and needs
                ' jy_jcode to exist; the five etc columns go to the end. Because the new columns
                ' are NOT NULL with no DEFAULT, existing rows receive the type's implicit default,
                ' an empty string.
                sqlStr = $"
                            ALTER TABLE {tbName}
                            ADD COLUMN jy_bubcode VARCHAR(2) NOT NULL AFTER jy_jcode,
                            ADD COLUMN jy_etc26 VARCHAR(50) NOT NULL,
                            ADD COLUMN jy_etc27 VARCHAR(50) NOT NULL,
                            ADD COLUMN jy_etc28 VARCHAR(50) NOT NULL,
                            ADD COLUMN jy_etc29 VARCHAR(50) NOT NULL,
                            ADD COLUMN jy_etc30 VARCHAR(50) NOT NULL"
                DB_EXECUTE(myCon, sqlStr, DbName)
            End If

            If Not FieldExist(DbName, tbName, "jy_jgubun") Then
                ' Single-column step, guarded by jy_jgubun itself.
                sqlStr = $"
                            ALTER TABLE {tbName}
                            ADD COLUMN jy_jgubun VARCHAR(10) NOT NULL"
                DB_EXECUTE(myCon, sqlStr, DbName)
            End If

            If Not FieldExist(DbName, tbName, "jy_ordercount") Then
                ' AFTER jy_orderchongto requires that column to exist. Existing rows get 0 in the
                ' new INTEGER NOT NULL column.
                sqlStr = $"
                ALTER TABLE {tbName}
                ADD COLUMN jy_ordercount INTEGER NOT NULL AFTER jy_orderchongto "
                DB_EXECUTE(myCon, sqlStr, DbName)
            End If

            If Not FieldExist(DbName, tbName, "jy_kind") Then
                ' jy_kind is the probe for thirty-one columns: jy_kind itself plus ten numbered
                ' triples of jy_timeN VARCHAR(4), jy_chkN VARCHAR(1) and jy_userN VARCHAR(10),
                ' with N running from 1 to 10.
                sqlStr = $"
                ALTER TABLE {tbName}
                ADD COLUMN jy_kind VARCHAR(1) NOT NULL,
                ADD COLUMN jy_time1 VARCHAR(4) NOT NULL,
                ADD COLUMN jy_chk1 VARCHAR(1) NOT NULL,
                ADD COLUMN jy_user1 VARCHAR(10) NOT NULL,
                ADD COLUMN jy_time2 VARCHAR(4) NOT NULL,
                ADD COLUMN jy_chk2 VARCHAR(1) NOT NULL,
                ADD COLUMN jy_user2 VARCHAR(10) NOT NULL,
                ADD COLUMN jy_time3 VARCHAR(4) NOT NULL,
                ADD COLUMN jy_chk3 VARCHAR(1) NOT NULL,
                ADD COLUMN jy_user3 VARCHAR(10) NOT NULL,
                ADD COLUMN jy_time4 VARCHAR(4) NOT NULL,
                ADD COLUMN jy_chk4 VARCHAR(1) NOT NULL,
                ADD COLUMN jy_user4 VARCHAR(10) NOT NULL,
                ADD COLUMN jy_time5 VARCHAR(4) NOT NULL,
                ADD COLUMN jy_chk5 VARCHAR(1) NOT NULL,
                ADD COLUMN jy_user5 VARCHAR(10) NOT NULL,
                ADD COLUMN jy_time6 VARCHAR(4) NOT NULL,
                ADD COLUMN jy_chk6 VARCHAR(1) NOT NULL,
                ADD COLUMN jy_user6 VARCHAR(10) NOT NULL,
                ADD COLUMN jy_time7 VARCHAR(4) NOT NULL,
                ADD COLUMN jy_chk7 VARCHAR(1) NOT NULL,
                ADD COLUMN jy_user7 VARCHAR(10) NOT NULL,
                ADD COLUMN jy_time8 VARCHAR(4) NOT NULL,
                ADD COLUMN jy_chk8 VARCHAR(1) NOT NULL,
                ADD COLUMN jy_user8 VARCHAR(10) NOT NULL,
                ADD COLUMN jy_time9 VARCHAR(4) NOT NULL,
                ADD COLUMN jy_chk9 VARCHAR(1) NOT NULL,
                ADD COLUMN jy_user9 VARCHAR(10) NOT NULL,
                ADD COLUMN jy_time10 VARCHAR(4) NOT NULL,
                ADD COLUMN jy_chk10 VARCHAR(1) NOT NULL,
                ADD COLUMN jy_user10 VARCHAR(10) NOT NULL"
                DB_EXECUTE(myCon, sqlStr, DbName)
            End If

            ' KeyExist receives the index name and the four expected columns. When it answers
            ' False, emrjyindex is dropped and rebuilt on (jy_chart, jy_ymd, jy_weibgu,
            ' jy_yuhyung); the DROP KEY in the same statement needs the index to exist already.
            If Not KeyExist(DbName, tbName, "emrjyindex", "jy_chart", "jy_ymd", "jy_weibgu", "jy_yuhyung") Then
                sqlStr = $"
ALTER TABLE {tbName}
DROP KEY emrjyindex,
ADD KEY emrjyindex(jy_chart, jy_ymd, jy_weibgu, jy_yuhyung)"
                DB_EXECUTE(myCon, sqlStr, DbName)
            End If

            ' Tables that have a settings row stop here and never reach the CREATE TABLE below.
            Exit Sub
        End If

        ' Reached only when _dataTable has no row for this schema and table. IF NOT EXISTS makes
        ' the statement do nothing when the table is already there, and in that case none of the
        ' upgrade steps above run on this call.
        sqlStr = "  CREATE TABLE IF NOT EXISTS " + DbName + "." + tbName + " ( "
        ' jy_auto is the AUTO_INCREMENT column that the PRIMARY KEY clause at the end of the list
        ' refers to.
        sqlStr += " jy_auto BIGINT NOT NULL AUTO_INCREMENT, "
        sqlStr += " jy_jrauto BIGINT DEFAULT 0, "             '접수 자동번호
        sqlStr += " jy_saup VARCHAR(2) NOT NULL, "           '사업소코드
        sqlStr += " jy_weibgu VARCHAR(1) NOT NULL, "         '1.외래 2.입원(외입구분)
        sqlStr += " jy_chart VARCHAR(8) NOT NULL, "              '차트번호
        sqlStr += " jy_yuhyung VARCHAR(2) NOT NULL, "       '1.신환,2.구환(신구환)
        sqlStr += " jy_jinchal VARCHAR(2) NOT NULL, "       '1.초진,2.재진(초재진)
        sqlStr += " jy_dd VARCHAR(2) NOT NULL, "             '접수차수
        sqlStr += " jy_ymd VARCHAR(8) NOT NULL, "                '진료일자
        sqlStr += " jy_dup INTEGER NOT NULL, "              '진료순번
        sqlStr += " jy_mcauto BIGINT DEFAULT 0, "           '의료보장 자동번호 
        sqlStr += " jy_yscode VARCHAR(20) DEFAULT '', "          '수술코드
        sqlStr += " jy_myung VARCHAR(255) DEFAULT '', "          '진료행위명
        sqlStr += " jy_gu VARCHAR(1) DEFAULT '', "              '1.행위 2.약품 3.치료재료 
        sqlStr += " jy_wecode VARCHAR(2) DEFAULT '', "         '외래코드
        sqlStr += " jy_hcode VARCHAR(2) DEFAULT '', "         '행위코드
        sqlStr += " jy_mcode VARCHAR(2) DEFAULT '', "         '진찰검사코드
        sqlStr += " jy_danga DOUBLE DEFAULT 0, "            '단가 (정수형에서 실수형으로 변경)
        sqlStr += " jy_jumsu DOUBLE DEFAULT 0, "              '점수
        sqlStr += " jy_ilto DOUBLE DEFAULT 0, "               '총금액
        sqlStr += " jy_haesu INTEGER DEFAULT 0, "              '투약일수
        sqlStr += " jy_chongto INTEGER DEFAULT 0, "            '총회수
        sqlStr += " jy_htoyak DOUBLE DEFAULT 0, "           '내복약총투약량
        sqlStr += " jy_yongbup VARCHAR(100) DEFAULT '', "      '  '용법
        sqlStr += " jy_simya VARCHAR(1) DEFAULT '', "            '  '0.추일 1.연건
        sqlStr += " jy_extendcode VARCHAR(150) DEFAULT '', "      '  '추가코드
        sqlStr += " jy_gyobu INTEGER DEFAULT 0, "            '  '0.비급여처방 1.급여처방 2.선택급여(진단코드) 가 0이면 발생 : '급여구분
        sqlStr += " jy_kumak DOUBLE DEFAULT 0, "           '금액 건강보험분
        sqlStr += " jy_gumymd VARCHAR(8) DEFAULT '', "           '입력일자
        sqlStr += " jy_changeymd VARCHAR(8) DEFAULT '', "        '  '변경일자
        sqlStr += " jy_gschk VARCHAR(1) DEFAULT '', "            '  '변경여부
        sqlStr += " jy_username VARCHAR(20) DEFAULT '', "        '  '성명
        sqlStr += " jy_giwang VARCHAR(1) DEFAULT '0', "          '  '기왕력자료수정여부
        sqlStr += " jy_dpgubun VARCHAR(2) DEFAULT '', "          '  '진료과구분
        sqlStr += " jy_dpcode VARCHAR(5) DEFAULT '', "          '  '진료과 코드 
        sqlStr += " jy_sutakkiho VARCHAR(8) DEFAULT '', "        '  '수탁코드기호 
        sqlStr += " jy_send VARCHAR(1) DEFAULT '', "        ' 재전송 
        sqlStr += " jy_bcode VARCHAR(2) DEFAULT '', "        ' 분류 
        sqlStr += " jy_jcode VARCHAR(2) DEFAULT '', "        ' 지역 
        sqlStr += " jy_bubcode VARCHAR(2) NOT NULL, "        ' 중분류
        sqlStr += " jy_chamgo VARCHAR(255) DEFAULT '', "      '  '참고사항
        sqlStr += " jy_bs VARCHAR(1) DEFAULT '0', "     ' 보유재고 
        sqlStr += " jy_rilto DOUBLE DEFAULT 0, "           '금액 비급여 본인부담금 
        sqlStr += " jy_milto DOUBLE DEFAULT 0, "           '금액 건강보험 공단부담금
        sqlStr += " jy_lilto DOUBLE DEFAULT 0, "           '금액 의료급여 본인부담금
        sqlStr += " jy_dilto DOUBLE DEFAULT 0, "           '금액 의료급여 공단부담금
        sqlStr += " jy_bilto DOUBLE DEFAULT 0, "           '금액 전액부담금
        sqlStr += " jy_ybchasu VARCHAR(20) DEFAULT '', "
        sqlStr += " jy_etc1 VARCHAR(255) DEFAULT '', "           '기타사항시간
        sqlStr += " jy_etc2 VARCHAR(255) DEFAULT '', "
        sqlStr += " jy_etc3 VARCHAR(255) DEFAULT '', "
        sqlStr += " jy_etc4 VARCHAR(255) DEFAULT '', "
        sqlStr += " jy_etc5 VARCHAR(255) DEFAULT '', "
        sqlStr += " jy_dc VARCHAR(1) NOT NULL DEFAULT '0', "      '0.정상 1.수납 2.반부 3.수납반부
        sqlStr += " jy_orderday VARCHAR(20) DEFAULT '', "      '처방일시
        sqlStr += " jy_orderchongto INTEGER DEFAULT 0, "   '1.통합
        ' Placed right after jy_orderchongto, the same position the upgrade step asks for with its
        ' AFTER clause.
        sqlStr += " jy_ordercount INTEGER NOT NULL, "
        sqlStr += " jy_tewonyak VARCHAR(1) DEFAULT '0', "   '0.통합 1.원외
        sqlStr += " jy_ogu VARCHAR(1) DEFAULT '', "     ' '0.외과처방지시 1.내과처방지시 : 외과의 지시사항을 간호사가 수행하는 관계로 이부분을 간호보고서에 허용하지 않는분 참조
        sqlStr += " jy_owecode VARCHAR(2) DEFAULT '', "     ' 전투약지시 외래코드
        sqlStr += " jy_oilto DOUBLE DEFAULT 0, "       ' 금액
        sqlStr += " jy_ohaesu INTEGER DEFAULT 0, "   ' 일당투약지시 해수
        sqlStr += " jy_ochongto INTEGER DEFAULT 0, "  ' 일당투약지시 총회수
        sqlStr += " jy_oyongbup VARCHAR(100) DEFAULT '', "    ' 전투약지시 용법
        sqlStr += " jy_osimya VARCHAR(1) DEFAULT '', "   ' 전투약지시 0.추일 1.연건
        sqlStr += " jy_ogonghyu VARCHAR(1) DEFAULT '', "    '  공휴일투약량
        sqlStr += " jy_ostat VARCHAR(1) DEFAULT '', "    '  '조제상태
        sqlStr += " jy_ogschk VARCHAR(1) DEFAULT '', "

        '※ jy_oextendcode 2016-04-27 항목수정
        sqlStr += " jy_oextendcode VARCHAR(150) DEFAULT '', "  ' 전투약지시 추가코드 
        sqlStr += " jy_ochamgo VARCHAR(255) DEFAULT '', "     ' 전투약지시 참고
        sqlStr += " jy_ogiwang VARCHAR(1) DEFAULT '0', "        ' 전투약지시 기왕력자료수정여부
        sqlStr += " jy_odpgubun VARCHAR(2) DEFAULT '', "        ' 전투약지시 진료과 구분 
        sqlStr += " jy_odpcode VARCHAR(5) DEFAULT '', "         ' 전투약지시 진료과 코드
        sqlStr += " jy_osend VARCHAR(1) DEFAULT '', "        ' 재전송 
        sqlStr += " jy_docdate VARCHAR(20) DEFAULT '', "    ' 작성일시
        sqlStr += " jy_dcdate VARCHAR(20) DEFAULT '', "    ' 디씨입력일시
        sqlStr += " jy_pudate VARCHAR(255) DEFAULT '', "    ' 조재처방전발병일시
        sqlStr += " jy_actdate VARCHAR(255) DEFAULT '', "   ' 실제시행일시
        sqlStr += " jy_docuser VARCHAR(20) DEFAULT '', "    '  작성자성명
        sqlStr += " jy_upuser VARCHAR(20) DEFAULT '', "     ' 업데이터 성명
        sqlStr += " jy_dcuser VARCHAR(20) DEFAULT '', "     ' 디씨입력자 성명
        sqlStr += " jy_puuser VARCHAR(255) DEFAULT '', "   '  조재처방전발병자성명
        sqlStr += " jy_actuser VARCHAR(255) DEFAULT '', "   '  실제시행자성명
        ' The MEDIUMBLOB and TEXT columns here carry no DEFAULT and no NOT NULL, so a row inserted
        ' without them holds NULL.
        sqlStr += " jy_insign MEDIUMBLOB, "
        sqlStr += " jy_docsign MEDIUMBLOB, "              '작성자 사인
        sqlStr += " jy_upsign MEDIUMBLOB, "           '  업데이터 사인
        sqlStr += " jy_dcsign MEDIUMBLOB, "           '  디씨입력자 사인
        sqlStr += " jy_pusign MEDIUMBLOB, "           '  조제처방전발병자사인
        sqlStr += " jy_actsign MEDIUMBLOB, "           '  실제시행자사인
        sqlStr += " jy_incert TEXT, "
        sqlStr += " jy_doccert TEXT, "          '  작성자 인증(SHA256) (장기간 저장하지않기에 크기가커서 TEXT)아마 256 가능
        sqlStr += " jy_upcert TEXT, "           '  업데이터 인증(SHA256) (장기간 저장하지않기에 크기가커서 TEXT)아마 256 가능
        sqlStr += " jy_dccert TEXT, "           '  디씨입력자 인증(SHA256) (장기간 저장하지않기에 크기가커서 TEXT)아마 256 가능
        sqlStr += " jy_pucert TEXT, "           '  조제처방전발병자 인증(SHA256) (장기간 저장하지않기에 크기가커서 TEXT)아마 256 가능
        sqlStr += " jy_actcert TEXT, "          '  실제시행자 인증(SHA256) (장기간 저장하지않기에 크기가커서 TEXT)아마 256 가능
        sqlStr += " jy_etc6 VARCHAR(255) DEFAULT '', "           '기타사항 
        sqlStr += " jy_etc7 VARCHAR(255) DEFAULT '', "
        sqlStr += " jy_etc8 VARCHAR(255) DEFAULT '', "
        sqlStr += " jy_etc9 VARCHAR(255) DEFAULT '', "
        sqlStr += " jy_etc10 VARCHAR(255) DEFAULT '', "
        sqlStr += " jy_etc11 VARCHAR(255) DEFAULT '', "
        sqlStr += " jy_etc12 VARCHAR(255) DEFAULT '', "
        sqlStr += " jy_etc13 VARCHAR(255) DEFAULT '', "
        sqlStr += " jy_etc14 VARCHAR(255) DEFAULT '', "
        sqlStr += " jy_etc15 VARCHAR(255) DEFAULT '', "
        sqlStr += " jy_ordernumber VARCHAR(30) DEFAULT '', "   '서브 주문번호
        sqlStr += " jy_durnumber VARCHAR(20) DEFAULT '', "     '두레라 코드
        sqlStr += " jy_etc16 VARCHAR(255) DEFAULT '', "          '기타사항 
        sqlStr += " jy_etc17 VARCHAR(255) DEFAULT '', "
        sqlStr += " jy_etc18 VARCHAR(255) DEFAULT '', "
        sqlStr += " jy_etc19 VARCHAR(255) DEFAULT '', "
        sqlStr += " jy_etc20 VARCHAR(255) DEFAULT '', "
        ' This fragment ends without a trailing space; the next fragment's leading space keeps the
        ' tokens apart.
        sqlStr += " jy_daycnt int(11) NOT NULL DEFAULT 0,"

        sqlStr += " jy_changeorder CHAR(1) DEFAULT '0', " 'VB6에 작성하니 옮기기 귀찮다. 
        sqlStr += " jy_notpulv CHAR(1) DEFAULT '0', "
        sqlStr += " jy_onotpulv CHAR(1) DEFAULT '0', "
        sqlStr += " jy_etc21 VARCHAR(255) DEFAULT '', "
        sqlStr += " jy_etc22 VARCHAR(255) DEFAULT '', "
        sqlStr += " jy_etc23 VARCHAR(255) DEFAULT '', "
        sqlStr += " jy_etc24 VARCHAR(255) DEFAULT '', "
        sqlStr += " jy_etc25 VARCHAR(255) DEFAULT '', "
        sqlStr += " jy_etc26 VARCHAR(50) NOT NULL, "
        sqlStr += " jy_etc27 VARCHAR(50) NOT NULL, "
        sqlStr += " jy_etc28 VARCHAR(50) NOT NULL, "
        sqlStr += " jy_etc29 VARCHAR(50) NOT NULL, "
        ' One multi-line literal carries jy_etc30 through jy_user10. Its trailing comma is needed
        ' because the key definitions follow.
        sqlStr += " jy_etc30 VARCHAR(50) NOT NULL,
                jy_jgubun VARCHAR(10) NOT NULL,
                jy_kind VARCHAR(1) NOT NULL,
                jy_time1 VARCHAR(4) NOT NULL,
                jy_chk1 VARCHAR(1) NOT NULL,
                jy_user1 VARCHAR(10) NOT NULL,
                jy_time2 VARCHAR(4) NOT NULL,
                jy_chk2 VARCHAR(1) NOT NULL,
                jy_user2 VARCHAR(10) NOT NULL,
                jy_time3 VARCHAR(4) NOT NULL,
                jy_chk3 VARCHAR(1) NOT NULL,
                jy_user3 VARCHAR(10) NOT NULL,
                jy_time4 VARCHAR(4) NOT NULL,
                jy_chk4 VARCHAR(1) NOT NULL,
                jy_user4 VARCHAR(10) NOT NULL,
                jy_time5 VARCHAR(4) NOT NULL,
                jy_chk5 VARCHAR(1) NOT NULL,
                jy_user5 VARCHAR(10) NOT NULL,
                jy_time6 VARCHAR(4) NOT NULL,
                jy_chk6 VARCHAR(1) NOT NULL,
                jy_user6 VARCHAR(10) NOT NULL,
                jy_time7 VARCHAR(4) NOT NULL,
                jy_chk7 VARCHAR(1) NOT NULL,
                jy_user7 VARCHAR(10) NOT NULL,
                jy_time8 VARCHAR(4) NOT NULL,
                jy_chk8 VARCHAR(1) NOT NULL,
                jy_user8 VARCHAR(10) NOT NULL,
                jy_time9 VARCHAR(4) NOT NULL,
                jy_chk9 VARCHAR(1) NOT NULL,
                jy_user9 VARCHAR(10) NOT NULL,
                jy_time10 VARCHAR(4) NOT NULL,
                jy_chk10 VARCHAR(1) NOT NULL,
                jy_user10 VARCHAR(10) NOT NULL,"

        ' These indexes are what IndexExist and KeyExist compare against on upgraded tables;
        ' emrjyindex1 and emrjyindex2 have no upgrade step of their own.
        sqlStr += " PRIMARY KEY ( jy_auto ), "
        sqlStr += " INDEX emrjyindex (jy_chart, jy_ymd, jy_weibgu, jy_yuhyung), "
        sqlStr += " INDEX emrjyindex1 ( jy_yscode, jy_chart, jy_ymd, jy_dd, jy_jrauto, jy_hcode, jy_mcode, jy_gu, jy_wecode ), "
        sqlStr += " INDEX emrjyindex2 ( jy_ymd, jy_saup, jy_weibgu, jy_jrauto, jy_jinchal, jy_hcode, jy_docuser ), "
        ' The second closing parenthesis ends the column list opened after the table name.
        sqlStr += " INDEX emrjyindex3 ( jy_jrauto, jy_milto )) "

        ' Only when WSREC.DBEtc equals "4" is the finished statement handed to
        ' _dbEngineService.AppendEngineQuery, and DB_EXECUTE runs it in every case.
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(sqlStr)
        End If
        DB_EXECUTE(myCon, sqlStr, DbName)

    End Sub


End Class
