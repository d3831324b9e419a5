' Each routine builds the DDL for one MySQL table and runs it through DB_EXECUTE on the connection
' it is given. All five first look up the database and table name in the shared _dataTable
' catalog. A missing row means the table is absent, so a full CREATE TABLE IF NOT EXISTS is sent.
' A present row leads either to an immediate return or to column checks through FieldExist and
' FieldTypeExist that issue ALTER TABLE statements. Every routine returns without touching the
' database when _dataTable is Nothing, so the catalog must be loaded before any of them is called;
' only the create path, and only when WSREC.DBEtc is "4", also passes the statement to
' _dbEngineService.AppendEngineQuery before executing it.
Option Explicit On
Imports System
Imports ConvenientLib
Imports MySql.Data.MySqlClient

Partial Public Class clsConnection

    ''' <summary>
    ''' Brings the table of em_ columns up to its full layout, where most count or flag columns are
    ''' paired with an _b sibling placed directly after them. An existing table is upgraded in three
    ''' ordered steps, each keyed on one marker column. A new table is created with every column in
    ''' a single statement.
    ''' </summary>
    Private Sub EMCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim sQuery As String = ""

        ' Without the catalog there is no way to tell the create case from the upgrade case, so
        ' nothing is done at all.
        If _dataTable Is Nothing Then Exit Sub
        ' The catalog is filtered on its database and table-name columns. Zero matching rows means
        ' the table is absent: the empty Then branch falls through to the CREATE further down. Any
        ' match takes the upgrade path in the Else branch.
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            ' em_soaicu marks the first upgrade step. It has to exist before the next batch runs,
            ' because that batch places em_soaonlyicu and em_soaicu_b after it, so these blocks
            ' must stay in this order.
            If FieldExist(DbName, tbName, "em_soaicu") = False Then
                ' Assigning with = rather than += starts a fresh statement, so no text from an
                ' earlier block carries into this one. The table name is qualified with DbName
                ' here, as in the CREATE statement.
                sQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                sQuery += " ADD em_soaicu VARCHAR(3) DEFAULT '' AFTER em_sinicu "
                DB_EXECUTE(myCon, sQuery, DbName)
            End If
            ' em_emsoabs stands in for the whole batch below. The single ALTER runs only when that
            ' one column is missing, and it adds every listed column in one statement, so MySQL
            ' rejects the entire statement with a duplicate-column error if any one of them is
            ' already present.
            If FieldExist(DbName, tbName, "em_emsoabs") = False Then
                sQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                ' MySQL applies the ADD clauses left to right. A clause may therefore name, in its
                ' AFTER part, a column added by an earlier clause of the same statement, as
                ' em_emumapbs does with em_emsoabs. Moving a line above the clause that creates
                ' its AFTER target makes the statement fail.
                sQuery += " ADD em_emsoabs  CHAR(3) DEFAULT '' AFTER em_embs, "
                sQuery += " ADD em_emumapbs  CHAR(3) DEFAULT '' AFTER em_emsoabs, "
                sQuery += " ADD em_emilbanbs  CHAR(3) DEFAULT '' AFTER em_emumapbs, "
                sQuery += " ADD em_medicu  CHAR(3) DEFAULT '' AFTER em_ilbanicu, "
                sQuery += " ADD em_gsicu  CHAR(3) DEFAULT '' AFTER em_medicu, "
                sQuery += " ADD em_nsicu  CHAR(3) DEFAULT '' AFTER em_gsicu, "
                sQuery += " ADD em_soaonlyicu  CHAR(3) DEFAULT '' AFTER em_soaicu, "
                sQuery += " ADD em_icu1  CHAR(3) DEFAULT '' AFTER em_nsicu, "
                sQuery += " ADD em_icu2  CHAR(3) DEFAULT '' AFTER em_icu1, "
                sQuery += " ADD em_icu3  CHAR(3) DEFAULT '' AFTER em_icu2, "
                sQuery += " ADD em_icu4  CHAR(3) DEFAULT '' AFTER em_icu3, "
                sQuery += " ADD em_icu5  CHAR(3) DEFAULT '' AFTER em_icu4, "

                sQuery += " ADD em_eronlybs  CHAR(3) DEFAULT '' AFTER em_emilbanbs, "                                   ' 응급실 특정진료권역 외상소생실진료
                sQuery += " ADD em_soaonlybs  CHAR(3) DEFAULT '' AFTER em_bs, "                                         ' 특정진료권역 외상의학과 진료권 추가
                sQuery += " ADD em_tronlybs  CHAR(3) DEFAULT '' AFTER em_opbs, "                                        ' 특정진료권역 외상전문진료권 추가
                sQuery += " ADD em_tronlyop  CHAR(3) DEFAULT '' AFTER em_tronlybs, "                                    ' 특정진료권역 외상전문수술실 추가
                sQuery += " ADD em_psybs  CHAR(3) DEFAULT '' AFTER em_tronlyop, "                                    ' 특정진료권역 정신분야 진료권 추가
                sQuery += " ADD em_umapbs  CHAR(3) DEFAULT '' AFTER em_psybs, "                                     ' 특정진료권역 음압격리병상 추가
                sQuery += " ADD em_bunman  CHAR(3) DEFAULT '' AFTER em_umapbs, "                                    ' 분만수
                sQuery += " ADD em_hohupsoa  CHAR(3) DEFAULT '' AFTER em_hohup, "
                sQuery += " ADD em_incubator  CHAR(3) DEFAULT '' AFTER em_hohupsoa, "
                sQuery += " ADD em_crrt  CHAR(3) DEFAULT '' AFTER em_incubator, "
                sQuery += " ADD em_ecmo  CHAR(3) DEFAULT '' AFTER em_crrt, "
                sQuery += " ADD em_hospinfo17 CHAR(3) DEFAULT '' AFTER em_ecmo, "
                sQuery += " ADD em_hospinfo18  CHAR(3) DEFAULT '' AFTER em_hospinfo17, "
                sQuery += " ADD em_hospinfo19  CHAR(3) DEFAULT '' AFTER em_hospinfo18,  "
                ' The _b siblings follow, each placed right after its base column; every base
                ' column named here must already exist or be added by a clause above.
                sQuery += " ADD em_embs_b VARCHAR(3) DEFAULT '' AFTER em_embs, "
                sQuery += " ADD em_emsoabs_b CHAR(3) DEFAULT '' AFTER em_emsoabs, "
                sQuery += " ADD em_emumapbs_b CHAR(3) DEFAULT '' AFTER em_emumapbs, "
                sQuery += " ADD em_emilbanbs_b  CHAR(3) DEFAULT '' AFTER em_emilbanbs, "
                sQuery += " ADD em_opbs_b VARCHAR(3) DEFAULT '' AFTER em_opbs, "
                sQuery += " ADD em_tronlybs_b  CHAR(3) DEFAULT '' AFTER em_tronlybs, "
                sQuery += " ADD em_tronlyop_b  CHAR(3) DEFAULT '' AFTER em_tronlyop,  "
                sQuery += " ADD em_psybs_b  CHAR(3) DEFAULT '' AFTER em_psybs, "
                sQuery += " ADD em_umapbs_b  CHAR(3) DEFAULT '' AFTER em_umapbs, "
                sQuery += " ADD em_bunman_b  CHAR(3) DEFAULT '' AFTER em_bunman, "
                sQuery += " ADD em_sinicu_b VARCHAR(3) DEFAULT '' AFTER em_sinicu, "
                sQuery += " ADD em_soaicu_b VARCHAR(3) DEFAULT '' AFTER em_soaicu, "
                sQuery += " ADD em_soaonlyicu_b  CHAR(3) DEFAULT '' AFTER em_soaonlyicu,  "
                sQuery += " ADD em_babyicu_b VARCHAR(3) DEFAULT '' AFTER em_babyicu, "
                sQuery += " ADD em_hyicu_b VARCHAR(3) DEFAULT '' AFTER em_hyicu, "
                sQuery += " ADD em_ilbanicu_b VARCHAR(3) DEFAULT '' AFTER em_ilbanicu, "
                sQuery += " ADD em_medicu_b VARCHAR(3) DEFAULT '' AFTER em_medicu, "
                sQuery += " ADD em_gsicu_b VARCHAR(3) DEFAULT '' AFTER em_gsicu, "
                sQuery += " ADD em_nsicu_b VARCHAR(3) DEFAULT '' AFTER em_nsicu, "
                sQuery += " ADD em_icu1_b VARCHAR(3) DEFAULT '' AFTER em_icu1, "
                sQuery += " ADD em_icu2_b VARCHAR(3) DEFAULT '' AFTER em_icu2, "
                sQuery += " ADD em_icu3_b VARCHAR(3) DEFAULT '' AFTER em_icu3, "
                sQuery += " ADD em_icu4_b VARCHAR(3) DEFAULT '' AFTER  em_icu4,  "
                sQuery += " ADD em_icu5_b  CHAR(3) DEFAULT '' AFTER em_icu5, "
                sQuery += " ADD em_ct_b VARCHAR(1) DEFAULT '' AFTER em_ct, "
                sQuery += " ADD em_mri_b VARCHAR(1) DEFAULT '' AFTER em_mri, "
                sQuery += " ADD em_angio_b VARCHAR(1) DEFAULT '' AFTER em_angio, "
                sQuery += " ADD em_hohup_b VARCHAR(1) DEFAULT '' AFTER em_hohup, "
                sQuery += " ADD em_hohupsoa_b  CHAR(3) DEFAULT '' AFTER em_hohupsoa, "
                sQuery += " ADD em_incubator_b  CHAR(3) DEFAULT '' AFTER em_incubator, "
                sQuery += " ADD em_crrt_b  CHAR(3) DEFAULT '' AFTER em_crrt, "
                sQuery += " ADD em_ecmo_b  CHAR(3) DEFAULT '' AFTER em_ecmo, "
                sQuery += " ADD em_hospinfo17_b CHAR(3) DEFAULT '' AFTER em_hospinfo17, "
                sQuery += " ADD em_hospinfo18_b CHAR(3) DEFAULT '' AFTER em_hospinfo18, "
                sQuery += " ADD em_hospinfo19_b CHAR(3) DEFAULT '' AFTER em_hospinfo19, "
                sQuery += " ADD em_bs_b VARCHAR(10) DEFAULT '' AFTER em_bs, "
                ' The last clause has no trailing comma, because a comma here would leave the
                ' statement ending in a dangling separator that MySQL cannot parse.
                sQuery += " ADD em_soaonlybs_b  CHAR(3) DEFAULT '' AFTER em_soaonlybs "

                DB_EXECUTE(myCon, sQuery, DbName)
            End If
            ' em_hospinfo20 is checked last because both of its columns are placed after
            ' em_hospinfo19_b, which only the previous batch adds on an older table.
            If FieldExist(DbName, tbName, "em_hospinfo20") = False Then
                sQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                sQuery += " ADD em_hospinfo20 VARCHAR(3) DEFAULT '' AFTER em_hospinfo19_b, "
                sQuery += " ADD em_hospinfo20_b VARCHAR(3) DEFAULT '' AFTER em_hospinfo19_b "

                DB_EXECUTE(myCon, sQuery, DbName)
            End If
            ' An existing table never reaches the CREATE below, whatever the three checks found.
            Exit Sub
        End If

        ' IF NOT EXISTS makes this a no-op if the table was created after the catalog was read, so
        ' a stale catalog causes no error here.
        sQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        ' em_ymd and em_time are the only NOT NULL columns, since both form the primary key; every
        ' other column defaults to an empty string.
        sQuery += " em_ymd VARCHAR(8) NOT NULL, "
        sQuery += " em_time VARCHAR(6) NOT NULL, "
        sQuery += " em_id VARCHAR(8) DEFAULT '', "
        sQuery += " em_embs VARCHAR(3) DEFAULT '', "
        ' In the CREATE layout each _b column is declared directly after its base column, with the
        ' same type.
        sQuery += " em_embs_b VARCHAR(3) DEFAULT '', "
        sQuery += " em_emsoabs CHAR(3) DEFAULT '', "                                                        ' 응급실 응급의료기관 적용 진료권역 외상 (응급실)
        sQuery += " em_emsoabs_b CHAR(3) DEFAULT '', "                                                      ' 응급실 응급의료기관 적용 진료권역 외상 (응급실) 전일 증감
        sQuery += " em_emumapbs CHAR(3) DEFAULT '', "                                                       ' 응급실 응급의료기관 적용 진료권역 외상(음압격리병상)
        sQuery += " em_emumapbs_b CHAR(3) DEFAULT '', "                                                     ' 응급실 응급의료기관 적용 진료권역 외상(음압격리병상) 전일 증감
        sQuery += " em_emilbanbs  CHAR(3) DEFAULT '', "                                                     ' 응급실 응급의료기관 적용 진료권역외상(일반) 
        sQuery += " em_emilbanbs_b  CHAR(3) DEFAULT '', "                                                   ' 응급실 응급의료기관 적용 진료권역외상(일반) 전일 증감
        sQuery += " em_eronlybs  CHAR(3) DEFAULT '', "                                                      ' 응급실 특정진료권역 외상소생실진료
        sQuery += " em_opbs VARCHAR(3) DEFAULT '', "
        sQuery += " em_opbs_b VARCHAR(3) DEFAULT '', "
        sQuery += " em_tronlybs  CHAR(3) DEFAULT '', "                                                      ' 특정진료권역 외상전문진료권
        sQuery += " em_tronlybs_b  CHAR(3) DEFAULT '', "                                                    ' 특정진료권역 외상전문진료권 전일 증감
        sQuery += " em_tronlyop  CHAR(3) DEFAULT '',  "                                                    ' 특정진료권역 외상전문수술실
        sQuery += " em_tronlyop_b  CHAR(3) DEFAULT '',  "                                                 ' 특정진료권역 외상전문수술실 전일 증감
        sQuery += " em_psybs  CHAR(3) DEFAULT '', "                                                     ' 특정진료권역 정신분야 진료권
        sQuery += " em_psybs_b  CHAR(3) DEFAULT '', "                                                  ' 특정진료권역 정신분야 진료권 전일 증감
        sQuery += " em_umapbs  CHAR(3) DEFAULT '', "                                                    ' 특정진료권역 음압격리병상
        sQuery += " em_umapbs_b  CHAR(3) DEFAULT '', "                                                 ' 특정진료권역 음압격리병상 전일 증감
        sQuery += " em_bunman  CHAR(3) DEFAULT '', "                                                   ' 분만수
        sQuery += " em_bunman_b  CHAR(3) DEFAULT '', "                                                ' 분만수 전일 증감

        ' em_sinicu is the column that the first upgrade step places em_soaicu after, so it is
        ' assumed to exist in every table this routine upgrades.
        sQuery += " em_sinicu VARCHAR(3) DEFAULT '',"
        sQuery += " em_sinicu_b VARCHAR(3) DEFAULT '',"
        sQuery += " em_soaicu VARCHAR(3) DEFAULT '', "                                                      ' 중환자실 일반 (외상)
        sQuery += " em_soaicu_b VARCHAR(3) DEFAULT '', "                                                    ' 중환자실 일반 (외상)  전일 증감
        sQuery += " em_soaonlyicu  CHAR(3) DEFAULT '',  "                                                   ' 중환자실 일반 (외상(전문))
        sQuery += " em_soaonlyicu_b  CHAR(3) DEFAULT '',  "                                                ' 부산 응급의료기관 적용 중환자실 일반 (외상(전문))
        sQuery += " em_babyicu VARCHAR(3) DEFAULT '', "
        sQuery += " em_babyicu_b VARCHAR(3) DEFAULT '', "
        sQuery += " em_hyicu VARCHAR(3) DEFAULT '', "
        sQuery += " em_hyicu_b VARCHAR(3) DEFAULT '', "
        sQuery += " em_ilbanicu VARCHAR(3) DEFAULT '', "
        sQuery += " em_ilbanicu_b VARCHAR(3) DEFAULT '', "
        sQuery += " em_medicu VARCHAR(3) DEFAULT '', "                                                      ' 의학과 ICU
        sQuery += " em_medicu_b VARCHAR(3) DEFAULT '', "                                                    ' 의학과 ICU 
        sQuery += " em_gsicu VARCHAR(3) DEFAULT '', "                                                       ' 외과 ICU 
        sQuery += " em_gsicu_b VARCHAR(3) DEFAULT '', "                                                     ' 외과 ICU 
        sQuery += " em_nsicu VARCHAR(3) DEFAULT '', "                                                       ' 신경외과 ICU 
        sQuery += " em_nsicu_b VARCHAR(3) DEFAULT '', "                                                     ' 신경외과 ICU 
        sQuery += " em_icu1 VARCHAR(3) DEFAULT '', "                                                        ' 특정진료권역 ICU 
        sQuery += " em_icu1_b VARCHAR(3) DEFAULT '', "                                                      ' 특정진료권역 ICU 
        sQuery += " em_icu2 VARCHAR(3) DEFAULT '', "                                                        ' 특정진료권역 ICU 
        sQuery += " em_icu2_b VARCHAR(3) DEFAULT '', "                                                      ' 특정진료권역 ICU 
        sQuery += " em_icu3 VARCHAR(3) DEFAULT '', "                                                        ' 특정진료권역 ICU 
        sQuery += " em_icu3_b VARCHAR(3) DEFAULT '', "                                                      ' 특정진료권역 ICU 
        sQuery += " em_icu4 VARCHAR(3) DEFAULT '',  "                                                       ' 특정진료권역 ICU 
        sQuery += " em_icu4_b VARCHAR(3) DEFAULT '',  "                                                     ' 특정진료권역 ICU 
        sQuery += " em_icu5  CHAR(3) DEFAULT '', "                                                            ' 특정진료권역 ICU 
        sQuery += " em_icu5_b  CHAR(3) DEFAULT '', "                                                         ' 특정진료권역 ICU 
        ' em_name is the one wider text column; em_ct, em_mri, em_angio and em_hohup and their _b
        ' siblings hold a single character each.
        sQuery += " em_name VARCHAR(50) DEFAULT '', "
        sQuery += " em_ct VARCHAR(1) DEFAULT '', "
        sQuery += " em_ct_b VARCHAR(1) DEFAULT '', "
        sQuery += " em_mri VARCHAR(1) DEFAULT '', "
        sQuery += " em_mri_b VARCHAR(1) DEFAULT '', "
        sQuery += " em_angio VARCHAR(1) DEFAULT '', "
        sQuery += " em_angio_b VARCHAR(1) DEFAULT '', "
        sQuery += " em_hohup VARCHAR(1) DEFAULT '', "
        sQuery += " em_hohup_b VARCHAR(1) DEFAULT '', "
        sQuery += " em_hohupsoa  CHAR(3) DEFAULT '', "                                                        ' 외상처치가 가능한 일반호흡기치료기 (소아)
        sQuery += " em_hohupsoa_b  CHAR(3) DEFAULT '', "                                                      ' 외상처치가 가능한 일반호흡기치료기 (소아)
        sQuery += " em_incubator  CHAR(3) DEFAULT '', "                                                       ' 소아용 인큐베이터
        sQuery += " em_incubator_b  CHAR(3) DEFAULT '', "                                                     ' 소아용 인큐베이터
        sQuery += " em_crrt  CHAR(3) DEFAULT '', "                                                            ' 지속적 혈액정화요법기
        sQuery += " em_crrt_b  CHAR(3) DEFAULT '', "                                                          ' 지속적 혈액정화요법기
        sQuery += " em_ecmo  CHAR(3) DEFAULT '', "                                                             ' 체외막산소화장치
        sQuery += " em_ecmo_b  CHAR(3) DEFAULT '', "                                                           ' 체외막산소화장치
        sQuery += " em_hospinfo17 CHAR(3) DEFAULT '', "
        sQuery += " em_hospinfo17_b CHAR(3) DEFAULT '', "
        sQuery += " em_hospinfo18 CHAR(3) DEFAULT '', "
        sQuery += " em_hospinfo18_b CHAR(3) DEFAULT '', "

        sQuery += " em_hospinfo19 CHAR(3) DEFAULT '', "
        sQuery += " em_hospinfo19_b CHAR(3) DEFAULT '', "
        sQuery += " em_hospinfo20 CHAR(3) DEFAULT '', "
        sQuery += " em_hospinfo20_b CHAR(3) DEFAULT '', "

        sQuery += " em_bs VARCHAR(10) DEFAULT '', "
        sQuery += " em_bs_b VARCHAR(10) DEFAULT '', "
        sQuery += " em_soaonlybs  CHAR(3) DEFAULT '', "                                                       ' 부산 응급의료기관 적용 진료권역 외상(전문에서) 외상의학과 진료권
        sQuery += " em_soaonlybs_b  CHAR(3) DEFAULT '', "                                                     ' 부산 응급의료기관 적용 진료권역 외상(전문에서) 외상의학과 진료권
        ' em_etc1 to em_etc3 are free VARCHAR(255) slots that no upgrade step touches.
        sQuery += " em_etc1 VARCHAR(255) DEFAULT '', "
        sQuery += " em_etc2 VARCHAR(255) DEFAULT '', "
        sQuery += " em_etc3 VARCHAR(255) DEFAULT '', "

        ' The key makes the date and time pair unique, so at most one row exists per em_ymd and
        ' em_time combination; MySQL rejects a second insert with the same pair.
        sQuery += " PRIMARY KEY ( em_ymd, em_time )) "
        ' With DBEtc equal to "4", the same CREATE text is also handed to _dbEngineService before
        ' it is executed; the ALTER statements above are never passed on this way.
        If WSREC.DBEtc = "4" Then
            Call _dbEngineService.AppendEngineQuery(sQuery)
        End If

        DB_EXECUTE(myCon, sQuery, DbName)
    End Sub

    ''' <summary>
    ''' Create-only: when the catalog lists the table, the routine returns at once without checking
    ''' or altering any column. A change to this column list therefore affects only tables created
    ''' after the change.
    ''' </summary>
    Private Sub EMBSCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim sQuery As String = ""

        If _dataTable Is Nothing Then Exit Sub
        ' The Else with Exit Sub on the same line makes every listed table return here; only an
        ' unlisted table continues to the CREATE.
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else : Exit Sub
        End If

        ' The catalog has already shown the table to be absent; IF NOT EXISTS also covers a table
        ' created since the catalog was read.
        sQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        sQuery += " embs_inymd VARCHAR(8) NOT NULL, "                                                                 '일자
        sQuery += " embs_intime VARCHAR(6) NOT NULL, "                                                                '시간
        sQuery += " embs_inout VARCHAR(1) DEFAULT '', "                                                               '입원,외래 구분
        sQuery += " embs_chart VARCHAR(8) DEFAULT '', "                                                               '차트번호
        sQuery += " embs_outymd VARCHAR(8) DEFAULT '', "                                                              '퇴원일자
        sQuery += " embs_outtime VARCHAR(6) DEFAULT '', "                                                             '퇴원시간
        sQuery += " embs_bed VARCHAR(3) DEFAULT '', "                                                                 '침상번호
        sQuery += " embs_name VARCHAR(50) DEFAULT '', "                                                               '환자성명
        sQuery += " embs_age VARCHAR(3) DEFAULT '', "                                                                 '나이
        sQuery += " embs_sex VARCHAR(3) DEFAULT '', "                                                                 '성별
        sQuery += " embs_jumin VARCHAR(48) DEFAULT '', "                                                              '주민번호
        sQuery += " embs_remark VARCHAR(255) DEFAULT '', "                                                            '특이사항

        sQuery += " embs_etc1 VARCHAR(255) DEFAULT '', "                        '비고1
        sQuery += " embs_etc2 VARCHAR(255) DEFAULT '', "                        '비고2
        sQuery += " embs_etc3 VARCHAR(255) DEFAULT '', "                        '비고3
        sQuery += " embs_user VARCHAR(10) DEFAULT '', "                         '작업자

        ' Rows are keyed by embs_inymd and embs_intime alone, not by embs_chart, so two rows that
        ' share both of those values cannot coexist.
        sQuery += " PRIMARY KEY ( embs_inymd, embs_intime )) "                  'key
        ' As in the other routines, the engine service receives the statement only when
        ' WSREC.DBEtc is "4".
        If WSREC.DBEtc = "4" Then
            Call _dbEngineService.AppendEngineQuery(sQuery)
        End If

        DB_EXECUTE(myCon, sQuery, DbName)
    End Sub

    ''' <summary>
    ''' Also create-only. An existing table is left exactly as it is, and no column is added or
    ''' retyped later.
    ''' </summary>
    Private Sub EMSaupCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim sQuery As String = ""

        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else : Exit Sub
        End If

        ' No PRIMARY KEY clause follows, so MySQL enforces no uniqueness on any column of this
        ' table, emsaup_username included.
        sQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        ' emsaup_ftpjuso has neither NOT NULL nor a DEFAULT, so a row inserted without it holds
        ' NULL rather than an empty string.
        sQuery += " emsaup_ftpjuso VARCHAR(30), "                               'FTP주소
        ' emsaup_username is the only NOT NULL column, so an insert must supply it.
        sQuery += " emsaup_username VARCHAR(20) NOT NULL, "                     'FTP 아이디
        sQuery += " emsaup_password VARCHAR(20) DEFAULT '', "                   'FTP 패스워드
        sQuery += " emsaup_time VARCHAR(2) DEFAULT '', "                        'FTP 접속시간
        sQuery += " emsaup_an VARCHAR(1) DEFAULT '', "                          ' 핵심치료 다학제안뇩여부

        sQuery += " emsaup_ct VARCHAR(1) DEFAULT '', "                          'CT 보유여부
        sQuery += " emsaup_mri VARCHAR(1) DEFAULT '', "                         ' MRI 보유여부
        sQuery += " emsaup_angio VARCHAR(20) DEFAULT '', "                      ' 혈관조영실
        sQuery += " emsaup_hohup VARCHAR(1) DEFAULT '', "                       ' 흉부초음파 보유여부

        sQuery += " emsaup_etc1 VARCHAR(100) DEFAULT '', "                        ' 기타사항1
        sQuery += " emsaup_etc2 VARCHAR(100) DEFAULT '', "                        ' 기타사항2
        sQuery += " emsaup_etc3 VARCHAR(100) DEFAULT '', "                        ' 기타사항3
        sQuery += " emsaup_etc4 VARCHAR(100) DEFAULT '', "                        ' 기타사항4
        sQuery += " emsaup_etc5 VARCHAR(100) DEFAULT '', "                        ' 기타사항5
        ' The last column definition and the closing parenthesis of the table share this line.
        sQuery += " emsaup_etc6 VARCHAR(100) DEFAULT '' ) "                       ' 기타사항6
        If WSREC.DBEtc = "4" Then
            Call _dbEngineService.AppendEngineQuery(sQuery)
        End If

        DB_EXECUTE(myCon, sQuery, DbName)
    End Sub


    ''' <summary>
    ''' On a new table, creates the sys_ table keyed on eight columns. On an existing table, it only
    ''' makes sure sys_yscode has the VARCHAR(20) type.
    ''' </summary>
    Private Sub SYSCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim sQuery As String = ""

        ' Without the catalog the routine cannot choose between creating and retyping, so it does
        ' nothing.
        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            ' The column is redefined whenever FieldTypeExist does not confirm VARCHAR(20) for
            ' sys_yscode.
            If FieldTypeExist(DbName, tbName, "sys_yscode", "VARCHAR(20)") = False Then
                ' The table name is not prefixed with DbName here, unlike in the CREATE statement;
                ' DbName reaches DB_EXECUTE only as its argument.
                sQuery = " ALTER TABLE " & tbName & " "
                ' NOT NULL is restated because MODIFY replaces the whole column definition, and
                ' sys_yscode is also a primary key column.
                sQuery += " MODIFY sys_yscode VARCHAR(20) NOT NULL "

                DB_EXECUTE(myCon, sQuery, DbName)
            End If
            ' The type of sys_yscode is the only thing checked on an existing table; other columns
            ' are not compared.
            Exit Sub
        End If


        sQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        sQuery += " sys_saup VARCHAR(2) NOT NULL, "                                     '사업자
        sQuery += " sys_weibgu VARCHAR(1) NOT NULL, "                                   '외래구분
        sQuery += " sys_jinchal VARCHAR(2) NOT NULL, "                                  '진단구분
        sQuery += " sys_ymd VARCHAR(8) NOT NULL, "                                      '진료일자
        sQuery += " sys_chart VARCHAR(8) NOT NULL, "                                    '차트번호
        sQuery += " sys_yuhyung VARCHAR(2) NOT NULL, "
        sQuery += " sys_yscode VARCHAR(20) NOT NULL, "                                  '코드
        ' sys_dup is the last key column. It lets the same sys_yscode appear several times under
        ' identical sys_saup, sys_weibgu, sys_jinchal, sys_ymd, sys_chart and sys_yuhyung values,
        ' provided each row has a different number.
        sQuery += " sys_dup INTEGER NOT NULL, "
        sQuery += " sys_myung VARCHAR(60) DEFAULT '', "                                 '명칭
        sQuery += " sys_gmcode VARCHAR(1) DEFAULT '', "                                 '급여비급여
        sQuery += " sys_ilto DOUBLE DEFAULT 0, "                                        '1회투약량
        sQuery += " sys_chongto DOUBLE DEFAULT 0, "                                     '총투약량
        sQuery += " sys_hcode VARCHAR(2) DEFAULT '', "                                  '실시횟수코드
        sQuery += " sys_yongbup VARCHAR(100) DEFAULT '', "                              '용법코드
        sQuery += " sys_chamgo VARCHAR(255) DEFAULT '', "                               '필름사이로
        sQuery += " sys_etc1 VARCHAR(100) DEFAULT '', "                                 '기타1
        sQuery += " sys_etc2 VARCHAR(100) DEFAULT '', "                                 '기타2
        sQuery += " sys_etc3 VARCHAR(100) DEFAULT '', "                                 '기타3

        ' All eight key columns are declared NOT NULL above. The key therefore spans saup, weibgu,
        ' jinchal, date, chart, yuhyung, code and the sys_dup counter.
        sQuery += " PRIMARY KEY ( sys_saup, sys_weibgu, sys_jinchal, sys_ymd, sys_chart, sys_yuhyung, sys_yscode, sys_dup )) " 'key
        If WSREC.DBEtc = "4" Then
            Call _dbEngineService.AppendEngineQuery(sQuery)
        End If

        DB_EXECUTE(myCon, sQuery, DbName)
    End Sub

    ''' <summary>
    ''' Creates the rech_ table, or upgrades an existing one with two independent checks that can
    ''' both run in the same call.
    ''' </summary>
    Private Sub RECHCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim sQuery As String = ""

        If _dataTable Is Nothing Then Exit Sub
        ' Zero catalog rows sends the routine to the CREATE; any match runs the two checks below
        ' and then returns.
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            ' rech_etc4 stands in for the five columns rech_etc4 to rech_etc8, which are added
            ' together; the batch runs only when rech_etc4 is missing.
            If FieldExist(DbName, tbName, "rech_etc4") = False Then
                ' With no AFTER clause, each new column is appended at the end of the table in the
                ' order listed. The table name is used here without DbName.
                sQuery = " ALTER TABLE " & tbName
                sQuery += " ADD COLUMN rech_etc4 VARCHAR(255) DEFAULT '', "
                sQuery += " ADD COLUMN rech_etc5 VARCHAR(255) DEFAULT '', "
                sQuery += " ADD COLUMN rech_etc6 VARCHAR(255) DEFAULT '', "
                sQuery += " ADD COLUMN rech_etc7 VARCHAR(255) DEFAULT '', "
                sQuery += " ADD COLUMN rech_etc8 VARCHAR(255) DEFAULT '' "

                DB_EXECUTE(myCon, sQuery, DbName)
            End If

            ' This type check runs whether or not the extra columns were just added, so one call
            ' can issue two ALTER statements.
            If FieldTypeExist(DbName, tbName, "rech_yscode", "VARCHAR(20)") = False Then
                ' MODIFY restates NOT NULL because it replaces the full column definition, and
                ' rech_yscode belongs to the primary key.
                sQuery = " ALTER TABLE " & tbName & " "
                sQuery += " MODIFY rech_yscode VARCHAR(20) NOT NULL "

                DB_EXECUTE(myCon, sQuery, DbName)
            End If

            Exit Sub
        End If


        sQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        sQuery += " rech_saup VARCHAR(2) NOT NULL, "                                        '사업자
        sQuery += " rech_weibgu VARCHAR(1) NOT NULL, "                                      '외래구분
        sQuery += " rech_jinchal VARCHAR(2) NOT NULL, "                                     '진료과
        sQuery += " rech_ymd VARCHAR(8) NOT NULL, "                                         '진료일자
        sQuery += " rech_chart VARCHAR(8) NOT NULL, "                                       '차트번호
        sQuery += " rech_yuhyung VARCHAR(2) NOT NULL, "                                     '처방구분
        sQuery += " rech_prn VARCHAR(1) NOT NULL,  "                                        '주기
        sQuery += " rech_yscode VARCHAR(20) NOT NULL, "                                     '코드

        ' rech_dup closes the key, letting the same rech_yscode repeat under otherwise identical
        ' key values as long as each rech_dup differs.
        sQuery += " rech_dup INTEGER NOT NULL, "                                            '중복
        sQuery += " rech_bscode VARCHAR(9) DEFAULT '', "                                    '급여공단코드
        sQuery += " rech_myung VARCHAR(60) DEFAULT '', "                                    '처방명
        sQuery += " rech_chk VARCHAR(1) DEFAULT '', "                                       '외진,비외진구분
        sQuery += " rech_ilto DOUBLE DEFAULT 0, "                                           '1회투약량
        sQuery += " rech_chongto DOUBLE DEFAULT 0, "                                        '총투약량
        sQuery += " rech_hcode VARCHAR(2) DEFAULT '', "                                     '실시횟수코드
        sQuery += " rech_yongbup VARCHAR(100) DEFAULT '', "                                 '용법코드
        sQuery += " rech_chamgo VARCHAR(255) DEFAULT '', "                                  '비고
        sQuery += " rech_etc1 VARCHAR(100) DEFAULT '', "                                    '가능한항목
        sQuery += " rech_etc2 VARCHAR(100) DEFAULT '', "                                    '서식
        sQuery += " rech_etc3 VARCHAR(100) DEFAULT '', "                                    '전달사항
        sQuery += " rech_etc4 VARCHAR(255) DEFAULT '', "                                    '처방렌즈도수
        sQuery += " rech_etc5 VARCHAR(255) DEFAULT '', "                                    '처방렌즈도수
        sQuery += " rech_etc6 VARCHAR(255) DEFAULT '', "
        sQuery += " rech_etc7 VARCHAR(255) DEFAULT '', "                                    '처방렌즈도수
        sQuery += " rech_etc8 VARCHAR(255) DEFAULT '', "                                    '처방의사명

        ' The key covers eight columns; rech_prn is also NOT NULL but is not part of it, so two
        ' rows differing only in rech_prn still collide.
        sQuery += " PRIMARY KEY ( rech_saup, rech_weibgu, rech_jinchal, rech_ymd, rech_chart, rech_yuhyung, rech_yscode, rech_dup )) " 'key
        ' Only the create path is forwarded to the engine service; the two ALTER checks above are
        ' not.
        If WSREC.DBEtc = "4" Then
            Call _dbEngineService.AppendEngineQuery(sQuery)
        End If

        DB_EXECUTE(myCon, sQuery, DbName)
    End Sub

End Class
