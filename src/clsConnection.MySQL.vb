' Creates and upgrades MySQL tables so that each one named by the caller has the columns, keys and
' indexes the rest of the program expects. Every Sub takes an open connection, a database name and
' a table name, then looks for a matching row in the in-memory schema list _dataTable. With no row
' it builds one CREATE TABLE IF NOT EXISTS statement. With a row it runs only the ALTER statements
' whose FieldExist, IndexExist, FieldTypeExist or PrimaryKeyExist guard fails. All statements go
' through DB_EXECUTE, and when WSREC.DBEtc is "4" each CREATE text is first handed to
' _dbEngineService.AppendEngineQuery; _dataTable must be loaded before any of these Subs is
' called, otherwise they do nothing.
Option Strict Off
Option Explicit On
Imports MySql.Data
Imports MySql.Data.MySqlClient
Imports pelnodexVarSetup.clsVarSetup
Imports ConvenientLib

Partial Public Class clsConnection

    ''' <summary>
    ''' Builds or upgrades the con table. A fresh table gets the full column set at once. An
    ''' existing table is brought forward in three independent guarded steps, so an older table may
    ''' pass through all three in one call while a current one runs none.
    ''' </summary>
    Private Sub ConsultCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim Query As String = ""
        ' Log becomes True only when DbName in lower case is cs2002log, so "CS2002LOG" also
        ' matches. A Nothing DbName makes the ?. expression Nothing, which VB compares as an empty
        ' string, so Log is False.
        Dim Log As Boolean = DbName?.ToLower = "cs2002log"

        ' With no schema list there is no way to tell create from upgrade, so the Sub returns
        ' without touching the database.
        If (_dataTable Is Nothing) Then Return

        ' The filter matches the 데이터베이스 and 테이블명 columns against the two names. Zero rows is read
        ' as "table not present yet" and leads to CREATE; one or more rows leads to the upgrade
        ' branch.
        Dim dtRows() As DataRow = _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'")
        If (dtRows.Length = 0) Then
            ' The Logs object supplies SQL fragments for the start of the column list and for the
            ' key clause, chosen by the "con" prefix and the Log flag. Because the neighbouring
            ' lines add no separator of their own, each non-empty fragment has to carry its own
            ' trailing comma for the statement to stay valid.
            Dim Logs As New Logs("con", Log)
            Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Query &= $" {Logs.GetField} "  'logs.getfield 사용
            Query &= " con_saup VARCHAR(2) NOT NULL, "
            Query &= " con_weibgu VARCHAR(1) NOT NULL, "
            Query &= " con_chart VARCHAR(8) NOT NULL, "
            Query &= " con_toyuhyung VARCHAR(2) NOT NULL, "
            Query &= " con_ibymd VARCHAR(8) NOT NULL, "
            Query &= " con_ymd VARCHAR(8) NOT NULL, "
            Query &= " con_tojinchal VARCHAR(2) NOT NULL, "
            Query &= " con_fromjinchal VARCHAR(2) NOT NULL, "
            Query &= " con_fromyuhyung VARCHAR(2) DEFAULT '', "
            Query &= " con_endymd VARCHAR(8) DEFAULT '', "
            Query &= " con_gubun VARCHAR(1) DEFAULT '0', "
            Query &= " con_suname VARCHAR(50) DEFAULT '', "
            Query &= " con_sex VARCHAR(2) DEFAULT '', "
            Query &= " con_nai VARCHAR(10) DEFAULT '', "
            Query &= " con_bscode VARCHAR(9) DEFAULT '', "
            Query &= " con_kwamok VARCHAR(2) DEFAULT '', "
            Query &= " con_request TEXT, "
            Query &= " con_consult TEXT, "
            Query &= " con_username VARCHAR(20) DEFAULT '', "
            Query &= " con_etc1 VARCHAR(100) DEFAULT '', "
            Query &= " con_etc2 VARCHAR(100) DEFAULT '', "
            Query &= " con_etc3 VARCHAR(100) DEFAULT '', "
            ' con_status, con_end and con_dc are NOT NULL with default '0', so rows inserted
            ' without them still satisfy the constraints.
            Query &= " con_status VARCHAR(1) NOT NULL DEFAULT '0', "
            Query &= " con_end VARCHAR(1) NOT NULL DEFAULT '0', "
            Query &= " con_dc VARCHAR(1) NOT NULL DEFAULT '0', "
            Query &= " con_indate VARCHAR(20) DEFAULT '', "
            Query &= " con_update VARCHAR(20) DEFAULT '', "
            Query &= " con_dcdate VARCHAR(20) DEFAULT '', "
            Query &= " con_upuser VARCHAR(20) DEFAULT '', "
            Query &= " con_dcuser VARCHAR(20) DEFAULT '', "
            Query &= " con_insign MEDIUMBLOB, "
            Query &= " con_upsign MEDIUMBLOB, "
            Query &= " con_dcsign MEDIUMBLOB, "
            Query &= " con_incert TEXT, "
            Query &= " con_upcert TEXT, "
            Query &= " con_dccert TEXT, "
            Query &= " con_reqinsign MEDIUMBLOB, "
            Query &= " con_requpsign MEDIUMBLOB, "
            Query &= " con_reqdcsign MEDIUMBLOB, "
            Query &= " con_reqindate VARCHAR(20) DEFAULT '', "
            Query &= " con_requpdate VARCHAR(20) DEFAULT '', "
            Query &= " con_reqdcdate VARCHAR(20) DEFAULT '', "
            Query &= " con_etc4 VARCHAR(255) DEFAULT '', "
            Query &= " con_etc5 VARCHAR(255) DEFAULT '', "
            Query &= " con_etc6 VARCHAR(255) DEFAULT '', "
            Query &= " con_etc7 VARCHAR(255) DEFAULT '', "
            Query &= " con_etc8 VARCHAR(255) DEFAULT '', "
            Query &= " con_etc9 VARCHAR(255) DEFAULT '', "
            Query &= " con_etc10 VARCHAR(255) DEFAULT '', "
            ' The key text from Logs sits between the last column and the first INDEX clause, so a
            ' fresh table's primary key is decided entirely by Logs.
            Query &= $" {Logs.GetPrimary} "  'logs.getprimary 사용
            ' Fourteen single-column indexes are created here. These same names are checked and
            ' added by the upgrade branch below, so both paths end with the same index set.
            Query &= " INDEX conindex1(con_saup), "
            Query &= " INDEX conindex2(con_weibgu), "
            Query &= " INDEX conindex3(con_chart), "
            Query &= " INDEX conindex4(con_toyuhyung), "
            Query &= " INDEX conindex5(con_ibymd), "
            Query &= " INDEX conindex6(con_ymd), "
            Query &= " INDEX conindex7(con_tojinchal), "
            Query &= " INDEX conindex8(con_fromjinchal), "
            Query &= " INDEX conindex9(con_fromyuhyung), "
            Query &= " INDEX conindex10(con_endymd), "
            Query &= " INDEX conindex11(con_gubun), "
            Query &= " INDEX conindex12(con_suname), "
            Query &= " INDEX conindex13(con_bscode), "
            ' The second closing parenthesis ends the column list that was opened after the table
            ' name.
            Query &= " INDEX conindex14(con_dc)) "
            ' Only the CREATE text is passed to the engine service. The ALTER statements in the
            ' upgrade branch are never appended.
            If (WSREC.DBEtc = "4") Then _dbEngineService.AppendEngineQuery(Query)

            ' DbName is passed along with the query, while the table name inside the query is
            ' already qualified with DbName.
            Call DB_EXECUTE(myCon, Query, DbName)
        Else
            '2020-03-02 요구사항 반영 1
            If (Not FieldExist(DbName, tbName, "con_dc")) Then
                ' A missing con_dc marks the oldest layout. This single ALTER drops the old
                ' primary key, adds con_auto as the first column and makes it the new key. It also
                ' adds the status, audit and signature columns and the composite index
                ' emrconindex2, so the table never sits half-converted between separate
                ' statements.
                Query = " ALTER TABLE " & DbName & "." & tbName & " "
                Query &= " DROP PRIMARY KEY,"
                ' MySQL only accepts an AUTO_INCREMENT column if it is part of a key. Adding
                ' con_auto and the ADD PRIMARY KEY on it in the same statement is what lets this
                ' clause succeed.
                Query &= " ADD con_auto BIGINT NOT NULL AUTO_INCREMENT FIRST, "
                Query &= " ADD con_status VARCHAR(1) NOT NULL DEFAULT '0', "
                Query &= " ADD con_end VARCHAR(1) NOT NULL DEFAULT '0', "
                Query &= " ADD con_dc VARCHAR(1) NOT NULL DEFAULT '0', "
                Query &= " ADD con_indate VARCHAR(20) DEFAULT '', "
                Query &= " ADD con_update VARCHAR(20) DEFAULT '', "
                Query &= " ADD con_dcdate VARCHAR(20) DEFAULT '', "
                Query &= " ADD con_upuser VARCHAR(20) DEFAULT '', "
                Query &= " ADD con_dcuser VARCHAR(20) DEFAULT '', "
                Query &= " ADD con_insign MEDIUMBLOB, "
                Query &= " ADD con_upsign MEDIUMBLOB, "
                Query &= " ADD con_dcsign MEDIUMBLOB, "
                Query &= " ADD con_incert TEXT, "
                Query &= " ADD con_upcert TEXT, "
                Query &= " ADD con_dccert TEXT, "
                Query &= " ADD con_etc4 VARCHAR(255) DEFAULT '', "
                Query &= " ADD con_etc5 VARCHAR(255) DEFAULT '', "
                Query &= " ADD con_etc6 VARCHAR(255) DEFAULT '', "
                Query &= " ADD con_etc7 VARCHAR(255) DEFAULT '', "
                Query &= " ADD con_etc8 VARCHAR(255) DEFAULT '', "
                Query &= " ADD con_etc9 VARCHAR(255) DEFAULT '', "
                Query &= " ADD con_etc10 VARCHAR(255) DEFAULT '', "
                Query &= " ADD PRIMARY KEY ( con_auto ), "
                Query &= " ADD INDEX emrconindex2 ( con_saup, con_weibgu, con_chart, con_toyuhyung, con_ibymd, con_ymd, con_tojinchal, con_fromjinchal, con_status, con_end, con_dc ) "

                Call DB_EXECUTE(myCon, Query, DbName)

                ' Backfills con_end for rows that existed before the upgrade. con_dc was just
                ' added with default '0', so the con_dc <> '1' test matches every row at this
                ' point.
                Query = " UPDATE " & DbName & "." & tbName & " SET "
                Query &= " con_end = '1' "
                ' This is a string comparison on 8-character dates. For example, '20200302' <
                ' '20991231', so that row gets con_end '1', while a row holding '20991231' keeps
                ' '0'. An empty con_endymd also sorts before '20991231', so it is marked ended
                ' too.
                Query &= " WHERE con_endymd < '20991231' "
                Query &= " AND con_dc <> '1' "

                Call DB_EXECUTE(myCon, Query, DbName)
            End If

            ' The presence of conindex1 decides whether the single-column index set is already in
            ' place. On a table just converted above, conindex1 is still missing, so the
            ' emrconindex2 added a moment earlier is dropped again here and replaced.
            If (Not IndexExist(DbName, tbName, "conindex1")) Then
                ' Each older index is dropped only if present, because dropping an index that does
                ' not exist makes MySQL raise an error.
                If (IndexExist(DbName, tbName, "emrconindex")) Then
                    Query = " ALTER TABLE " & DbName & "." & tbName
                    Query &= " DROP INDEX emrconindex "
                    Call DB_EXECUTE(myCon, Query, DbName)
                End If
                If (IndexExist(DbName, tbName, "emrconindex2")) Then
                    Query = " ALTER TABLE " & DbName & "." & tbName
                    Query &= " DROP INDEX emrconindex2 "
                    Call DB_EXECUTE(myCon, Query, DbName)
                End If
                ' All fourteen indexes are added in one statement, matching the INDEX clauses used
                ' by the CREATE path.
                Query = " ALTER TABLE " & DbName & "." & tbName
                Query &= " ADD INDEX conindex1(con_saup), "
                Query &= " ADD INDEX conindex2(con_weibgu), "
                Query &= " ADD INDEX conindex3(con_chart), "
                Query &= " ADD INDEX conindex4(con_toyuhyung), "
                Query &= " ADD INDEX conindex5(con_ibymd), "
                Query &= " ADD INDEX conindex6(con_ymd), "
                Query &= " ADD INDEX conindex7(con_tojinchal), "
                Query &= " ADD INDEX conindex8(con_fromjinchal), "
                Query &= " ADD INDEX conindex9(con_fromyuhyung), "
                Query &= " ADD INDEX conindex10(con_endymd), "
                Query &= " ADD INDEX conindex11(con_gubun), "
                Query &= " ADD INDEX conindex12(con_suname), "
                Query &= " ADD INDEX conindex13(con_bscode), "
                Query &= " ADD INDEX conindex14(con_dc) "
                Call DB_EXECUTE(myCon, Query, DbName)
            End If

            ' con_reqinsign acts as the marker for the whole group of six request-signature
            ' columns. If it exists, the group is assumed complete and nothing here runs.
            If (Not FieldExist(DbName, tbName, "con_reqinsign")) Then
                ' The table name is unqualified in this statement, so it resolves against
                ' whichever database the connection currently has selected rather than against
                ' DbName.
                Query = " ALTER TABLE " & tbName
                ' Each AFTER clause names a column added earlier in the same statement, so the six
                ' columns must stay in this order to land directly after con_dccert.
                Query &= $" ADD COLUMN con_reqinsign MEDIUMBLOB AFTER con_dccert, 
               ADD COLUMN con_requpsign MEDIUMBLOB AFTER con_reqinsign,
               ADD COLUMN con_reqdcsign MEDIUMBLOB AFTER con_requpsign,
               ADD COLUMN con_reqindate VARCHAR(20) DEFAULT '' AFTER con_reqdcsign,
               ADD COLUMN con_requpdate VARCHAR(20) DEFAULT '' AFTER con_reqindate,
               ADD COLUMN con_reqdcdate VARCHAR(20) DEFAULT '' AFTER con_requpdate"

                Call DB_EXECUTE(myCon, Query, DbName)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Creates or upgrades the jsd table and, unlike the other Subs here, is Public and takes a Log
    ''' flag. Log True builds a log variant with an auto-increment key and extra log columns; Log
    ''' False builds a plain table keyed on six data columns.
    ''' </summary>
    Public Sub JSDCreate(myCon As MySqlConnection, DbName As String, tbName As String, Optional Log As Boolean = False)

        Dim Query As String = ""

        If (_dataTable Is Nothing) Then Return

        Dim dtRows() As DataRow = _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'")
        If (dtRows.Length = 0) Then
            Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            ' The six log columns come before the data columns. jsd_logdatetime fills itself with
            ' CURRENT_TIMESTAMP, so inserts need not supply it.
            If Log Then
                Query &= "jsd_logauto int(11) NOT NULL AUTO_INCREMENT,"
                Query &= "jsd_logdatetime DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP,"
                Query &= "jsd_loggubun VARCHAR(1) NOT NULL,"
                Query &= "jsd_loguser VARCHAR(20) NOT NULL,"
                Query &= "jsd_logcomputer VARCHAR(30) NOT NULL,"
                Query &= "jsd_logtext VARCHAR(100) NOT NULL DEFAULT '',"
            End If
            Query &= " jsd_saup VARCHAR(2) NOT NULL, "
            Query &= " jsd_ymd VARCHAR(8) NOT NULL, "
            Query &= " jsd_gubun VARCHAR(1) NOT NULL, "
            Query &= " jsd_chk VARCHAR(2) NOT NULL, "
            Query &= " jsd_time VARCHAR(8) NOT NULL, "
            Query &= " jsd_chart VARCHAR(8) NOT NULL, "
            Query &= " jsd_yuhyung VARCHAR(2) DEFAULT '', "
            Query &= " jsd_jongbl VARCHAR(2) DEFAULT '', "
            Query &= " jsd_jinchal VARCHAR(2) DEFAULT '', "
            Query &= " jsd_suname VARCHAR(50) DEFAULT '', "
            Query &= " jsd_jumin VARCHAR(48) DEFAULT '', "
            Query &= " jsd_sex VARCHAR(2) DEFAULT '', "
            Query &= " jsd_nai VARCHAR(10) DEFAULT '', "
            Query &= " jsd_etc1 VARCHAR(100) DEFAULT '', "
            Query &= " jsd_etc2 VARCHAR(100) DEFAULT '', "
            Query &= " jsd_etc3 VARCHAR(100) DEFAULT '', "
            Query &= " jsd_kwamok VARCHAR(2) DEFAULT '', "
            ' In the log variant, the same data values may repeat across rows because only
            ' jsd_logauto is the key. The six indexes let those repeated rows still be searched by
            ' the same columns the plain variant keys on.
            If Log Then
                Query &= " PRIMARY KEY ( jsd_logauto ), "
                Query &= " INDEX jsdindex1(jsd_saup), "
                Query &= " INDEX jsdindex2(jsd_ymd), "
                Query &= " INDEX jsdindex3(jsd_gubun), "
                Query &= " INDEX jsdindex4(jsd_chk), "
                Query &= " INDEX jsdindex5(jsd_time), "
                Query &= " INDEX jsdindex6(jsd_chart) "
                Query &= " ) "
            Else
                ' In the plain variant a row is identified by saup, ymd, gubun, chk, time and
                ' chart together. For example, a second insert with the same six values is
                ' rejected as a duplicate key even if jsd_suname differs.
                Query &= " PRIMARY KEY ( jsd_saup, jsd_ymd, jsd_gubun, jsd_chk, jsd_time, jsd_chart )) "
            End If

            If (WSREC.DBEtc = "4") Then _dbEngineService.AppendEngineQuery(Query)

            Call DB_EXECUTE(myCon, Query, DbName)
        Else

            ' The upgrade branch never adds the log columns. A table that was created without them
            ' stays that way, whatever Log is set to.
            If (Not FieldExist(DbName, tbName, "jsd_kwamok")) Then
                Query = " ALTER TABLE " & DbName & "." & tbName & " "
                Query &= " ADD jsd_kwamok VARCHAR(2) DEFAULT '' "
                Call DB_EXECUTE(myCon, Query, DbName)
            End If
            ' When jsd_chk does not report type VARCHAR(2), CHANGE keeps the name and redefines
            ' the column as varchar(2) with default ''.
            If (Not FieldTypeExist(DbName, tbName, "jsd_chk", "VARCHAR(2)")) Then
                Query = " ALTER TABLE " & DbName & "." & tbName & " "
                Query &= " change jsd_chk jsd_chk varchar(2) DEFAULT '' "
                Call DB_EXECUTE(myCon, Query, DbName)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Creates the mix table keyed on the pair mix_code and mix_jcode. The upgrade path only widens
    ''' those two code columns.
    ''' </summary>
    Private Sub MIXCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim Query As String = ""

        If (_dataTable Is Nothing) Then Return

        Dim dtRows() As DataRow = _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'")
        If (dtRows.Length = 0) Then
            Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Query &= " mix_code VARCHAR(20) NOT NULL, "
            Query &= " mix_jcode VARCHAR(20) NOT NULL, "
            Query &= " mix_myung VARCHAR(60) DEFAULT '', "
            Query &= " mix_jmyung VARCHAR(60) DEFAULT '', "
            Query &= " mix_yongbup VARCHAR(3) DEFAULT '', "
            Query &= " mix_user VARCHAR(20) DEFAULT '', "
            Query &= " mix_etc1 VARCHAR(100) DEFAULT '', "
            Query &= " mix_etc2 VARCHAR(100) DEFAULT '', "
            Query &= " mix_etc3 VARCHAR(100) DEFAULT '', "
            Query &= " PRIMARY KEY ( mix_code, mix_jcode )) "

            If (WSREC.DBEtc = "4") Then _dbEngineService.AppendEngineQuery(Query)

            Call DB_EXECUTE(myCon, Query, DbName)
        Else
            '2019-09-07 수가코드 크기 확대
            If (Not FieldTypeExist(DbName, tbName, "mix_code", "VARCHAR(20)")) Then
                ' One type check on mix_code decides whether both code columns are modified.
                ' mix_jcode is assumed to share mix_code's width. The table name is unqualified,
                ' so it resolves against the connection's current database.
                Query = " ALTER TABLE " & tbName & " "
                Query &= " MODIFY mix_code VARCHAR(20) NOT NULL, "
                Query &= " MODIFY mix_jcode VARCHAR(20) NOT NULL "
                Call DB_EXECUTE(myCon, Query, DbName)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Creates the fd table. Rows get a surrogate fd_auto key, and two secondary indexes allow
    ''' lookup either by the fd_jrauto and fd_jyauto pair or by site, date, chart, code and fd_dup
    ''' sequence.
    ''' </summary>
    Private Sub FDCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim Query As String = ""

        If (_dataTable Is Nothing) Then Return

        Dim dtRows() As DataRow = _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'")
        If (dtRows.Length = 0) Then
            Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Query &= " fd_auto BIGINT NOT NULL AUTO_INCREMENT, "
            Query &= " fd_jrauto BIGINT DEFAULT 0, "
            Query &= " fd_jyauto BIGINT DEFAULT 0, "
            Query &= " fd_saup VARCHAR(2) DEFAULT '', "           '수진자사업장
            Query &= " fd_ymd VARCHAR(8) DEFAULT '', "            '내원일자
            Query &= " fd_chart VARCHAR(8) DEFAULT '', "          '수진자등록번호
            Query &= " fd_yscode VARCHAR(20) DEFAULT '', "         '유전자명
            Query &= " fd_dup INTEGER DEFAULT 0, "               '유전자명순번
            Query &= " fd_Bchk VARCHAR(1) DEFAULT '', "
            Query &= " fd_Lchk VARCHAR(1) DEFAULT '', "
            Query &= " fd_Dchk VARCHAR(1) DEFAULT '', "
            Query &= " fd_Kchk VARCHAR(1) DEFAULT '', "           '심사진료과
            Query &= " fd_bscode VARCHAR(9) DEFAULT '', "         '분류기호
            Query &= " fd_suname VARCHAR(50) DEFAULT '', "        '수진자성명
            Query &= " fd_sex VARCHAR(2) DEFAULT '', "            '성별
            Query &= " fd_age VARCHAR(5) DEFAULT '', "            '나이
            Query &= " fd_brcode VARCHAR(5) DEFAULT '', "         '진료과목
            Query &= " fd_yongbup VARCHAR(100) DEFAULT '', "      '처방용법
            Query &= " fd_user VARCHAR(20) DEFAULT '', "          '기록자
            Query &= " fd_etc1 VARCHAR(255) DEFAULT '', "         '기타
            Query &= " fd_etc2 VARCHAR(255) DEFAULT '', "         '기타
            Query &= " fd_etc3 VARCHAR(255) DEFAULT '', "         '기타
            ' Because the key is fd_auto alone, nothing in the table stops two rows sharing the
            ' same saup, ymd, chart, yscode and dup values. Only emrfdindex1 indexes that
            ' combination, without making it unique.
            Query &= " PRIMARY KEY( fd_auto ), "                 '유전자명key
            Query &= " INDEX emrfdindex ( fd_jrauto, fd_jyauto ), "
            Query &= " INDEX emrfdindex1 ( fd_saup, fd_ymd, fd_chart, fd_yscode, fd_dup )) "

            If (WSREC.DBEtc = "4") Then _dbEngineService.AppendEngineQuery(Query)

            Call DB_EXECUTE(myCon, Query, DbName)
        Else
            '2019-09-07 수가코드 크기 확대
            If (Not FieldTypeExist(DbName, tbName, "fd_yscode", "VARCHAR(20)")) Then
                ' The upgrade redefines fd_yscode as VARCHAR(20) NOT NULL with no DEFAULT clause.
                ' The column's definition after this step differs from the DEFAULT '' form used on
                ' creation.
                Query = " ALTER TABLE " & tbName & " "
                Query &= " MODIFY fd_yscode VARCHAR(20) NOT NULL "
                Call DB_EXECUTE(myCon, Query, DbName)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Creates the sot table keyed on date, chart and a three-character sequence number. There is
    ''' no upgrade branch, so an existing table is left as it is.
    ''' </summary>
    Private Sub SOTCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim Query As String = ""

        If (_dataTable Is Nothing) Then Return

        Dim dtRows() As DataRow = _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'")
        If (dtRows.Length = 0) Then
            Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Query &= " sot_ymd VARCHAR(8) NOT NULL, "             '내원일자
            Query &= " sot_chart VARCHAR(8) NOT NULL, "           '수진자등록번호
            Query &= " sot_num VARCHAR(3) NOT NULL, "             '일련번호
            Query &= " sot_suname VARCHAR(50) DEFAULT '', "        '수진자성명
            Query &= " sot_jumin VARCHAR(48) DEFAULT '', "         '수진자주민번호
            Query &= " sot_prejindan TEXT, "                     '내원시진단명
            Query &= " sot_postjindan TEXT, "                    '퇴원시진단명
            Query &= " sot_title TEXT, "                         '제목
            Query &= " sot_neyong TEXT, "                        '내용
            Query &= " sot_user VARCHAR(20) DEFAULT '', "          '기록자
            Query &= " sot_etc1 VARCHAR(100) DEFAULT '', "         '기타
            Query &= " sot_etc2 VARCHAR(100) DEFAULT '', "         '기타
            ' sot_num is VARCHAR(3), so the key allows up to three characters of sequence per
            ' patient per date, and the values compare as text. For example, '10' sorts before '9'
            ' unless the numbers are zero-padded.
            Query &= " PRIMARY KEY ( sot_ymd, sot_chart, sot_num )) "

            If (WSREC.DBEtc = "4") Then _dbEngineService.AppendEngineQuery(Query)

            Call DB_EXECUTE(myCon, Query, DbName)
        End If

    End Sub

    ''' <summary>
    ''' Creates the ot table with one row per chart per date, since the key is ot_ymd and ot_chart.
    ''' An existing table is never altered here.
    ''' </summary>
    Private Sub OTCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim Query As String = ""

        If (_dataTable Is Nothing) Then Return

        Dim dtRows() As DataRow = _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'")
        If (dtRows.Length = 0) Then
            Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Query &= " ot_ymd VARCHAR(8) NOT NULL, "             '내원일자
            Query &= " ot_chart VARCHAR(8) NOT NULL, "           '수진자등록번호
            Query &= " ot_suname VARCHAR(50) DEFAULT '', "        '수진자성명
            Query &= " ot_jumin VARCHAR(48) DEFAULT '', "         '수진자주민번호
            Query &= " ot_bscode VARCHAR(10) DEFAULT '', "         '분류기호
            Query &= " ot_yuhyung VARCHAR(2) DEFAULT '', "         '내원유형
            Query &= " ot_jinchal VARCHAR(2) DEFAULT '', "         '내원진찰과목
            Query &= " ot_kwamok VARCHAR(2) DEFAULT '', "         '심사진료과목
            Query &= " ot_surgeon1 VARCHAR(10) DEFAULT '', "       '집도의명
            Query &= " ot_meonheo1 VARCHAR(10) DEFAULT '', "       '면허종류
            Query &= " ot_surgeon2 VARCHAR(10) DEFAULT '', "       '집도의명
            Query &= " ot_meonheo2 VARCHAR(10) DEFAULT '', "       '면허종류
            Query &= " ot_surgeon3 VARCHAR(10) DEFAULT '', "       '집도의명
            Query &= " ot_meonheo3 VARCHAR(10) DEFAULT '', "       '면허종류
            Query &= " ot_asis1 VARCHAR(10) DEFAULT '', "         '보조자명
            Query &= " ot_asis2 VARCHAR(10) DEFAULT '', "         '보조자명
            Query &= " ot_asis3 VARCHAR(10) DEFAULT '', "         '보조자명
            Query &= " ot_nurse1 VARCHAR(10) DEFAULT '', "        '순회간호사
            Query &= " ot_nurse2 VARCHAR(10) DEFAULT '', "        '순회간호사
            Query &= " ot_susulsil VARCHAR(10) DEFAULT '', "      '수술실
            Query &= " ot_time VARCHAR(6) DEFAULT '', "           '수술시간
            Query &= " ot_height VARCHAR(3) DEFAULT '', "          '신장
            Query &= " ot_weight VARCHAR(5) DEFAULT '', "          '체중
            Query &= " ot_etc1 VARCHAR(100) DEFAULT '', "         '기타
            Query &= " or_etc2 VARCHAR(100) DEFAULT '', "         '기타
            Query &= " ot_user VARCHAR(20) DEFAULT '', "           '기록자
            ' A second record for the same patient on the same date collides on this key, so later
            ' data for that date has to update the existing row.
            Query &= " PRIMARY KEY( ot_ymd, ot_chart )) "           'OTkey

            If (WSREC.DBEtc = "4") Then _dbEngineService.AppendEngineQuery(Query)

            Call DB_EXECUTE(myCon, Query, DbName)
        End If

    End Sub

    ''' <summary>
    ''' Creates the computer table, one row per computer_name. Existing tables are upgraded in four
    ''' column groups, and each group is guarded by the first column it adds.
    ''' </summary>
    Private Sub ComputerCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim Query As String = ""

        If (_dataTable Is Nothing) Then Return

        Dim dtRows() As DataRow = _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'")
        If (dtRows.Length = 0) Then
            Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Query &= " computer_name VARCHAR(30) NOT NULL, "
            Query &= " computer_uname VARCHAR(30) DEFAULT '', "
            Query &= " computer_bigo VARCHAR(100) DEFAULT '', "
            Query &= " computer_ip VARCHAR(20) DEFAULT '', "  'IP
            Query &= " computer_port VARCHAR(10) DEFAULT '', "  'port
            Query &= " computer_etc1 VARCHAR(255) DEFAULT '', "  'etc
            Query &= " computer_etc2 VARCHAR(255) DEFAULT '', "  'etc
            Query &= " computer_etc3 VARCHAR(255) DEFAULT '', "  'etc
            Query &= " computer_winversion VARCHAR(10) DEFAULT '', " 'os버전
            Query &= " computer_framework VARCHAR(100) DEFAULT '', "  'framework
            Query &= " computer_buildversion VARCHAR(20) DEFAULT '', "  'build버전
            Query &= " computer_versionname VARCHAR(200) DEFAULT '', "  'build버전명
            ' Stored as TINYINT, so in MySQL the count ranges from -128 to 127.
            Query &= " computer_excludingmessages TINYINT DEFAULT 0, "  '제외할메시지건수
            Query &= " PRIMARY KEY ( computer_name )) "

            If (WSREC.DBEtc = "4") Then _dbEngineService.AppendEngineQuery(Query)

            Call DB_EXECUTE(myCon, Query, DbName)
        Else
            ' Each group is checked separately. For example, a table that already has computer_ip
            ' but lacks computer_winversion skips this block and runs the next three.
            If (Not FieldExist(DbName, tbName, "computer_ip")) Then
                ' The existence checks use tbName, but the ALTER statements in this branch name
                ' the table computer literally and unqualified. So they act on the table called
                ' computer in the connection's current database, whatever tbName holds.
                Query = " ALTER TABLE computer "
                Query &= " ADD computer_ip VARCHAR(20) DEFAULT '', "
                Query &= " ADD computer_port VARCHAR(10) DEFAULT '', "
                Query &= " ADD computer_etc1 VARCHAR(255) DEFAULT '', "
                Query &= " ADD computer_etc2 VARCHAR(255) DEFAULT '', "
                Query &= " ADD computer_etc3 VARCHAR(255) DEFAULT '' "
                Call DB_EXECUTE(myCon, Query, DbName)
            End If
            If (Not FieldExist(DbName, tbName, "computer_winversion")) Then
                Query = " ALTER TABLE computer "
                Query &= " ADD computer_winversion VARCHAR(10) DEFAULT '', "
                Query &= " ADD computer_framework VARCHAR(100) DEFAULT '' "
                Call DB_EXECUTE(myCon, Query, DbName)
            End If
            If (Not FieldExist(DbName, tbName, "computer_buildversion")) Then
                Query = " ALTER TABLE computer "
                Query &= " ADD computer_buildversion VARCHAR(20) DEFAULT '', "
                Query &= " ADD computer_versionname VARCHAR(200) DEFAULT '' "
                Call DB_EXECUTE(myCon, Query, DbName)
            End If
            ' This guard only looks for computer_excludingmessages, so it runs on its own even
            ' when all the earlier groups are already present.
            If (Not FieldExist(DbName, tbName, "computer_excludingmessages")) Then
                Query = "ALTER TABLE computer "
                Query &= "ADD computer_excludingmessages TINYINT DEFAULT 0"
                Call DB_EXECUTE(myCon, Query, DbName)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Creates the imc table keyed on code, dup and jinchal. For an existing table it rebuilds the
    ''' primary key whenever PrimaryKeyExist does not confirm that exact three-column key.
    ''' </summary>
    Private Sub imcCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim Query As String = ""

        If (_dataTable Is Nothing) Then Return

        Dim dtRows() As DataRow = _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'")
        If (dtRows.Length = 0) Then
            Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Query &= " imc_code  VARCHAR(5) NOT NULL, "
            Query &= " imc_dup int NOT NULL, "
            Query &= " imc_jinchal VARCHAR(2) DEFAULT '', "
            Query &= " imc_myung VARCHAR(255) DEFAULT '', "
            Query &= " imc_kwamok VARCHAR(2) DEFAULT '', "
            Query &= " imc_path VARCHAR(255) DEFAULT '', "
            Query &= " PRIMARY KEY ( imc_code, imc_dup, imc_jinchal )) "

            If (WSREC.DBEtc = "4") Then _dbEngineService.AppendEngineQuery(Query)

            Call DB_EXECUTE(myCon, Query, DbName)
        Else
            ' The column list is passed as an array, so the check concerns the full key and not a
            ' single column.
            If (Not PrimaryKeyExist(DbName, tbName, {"imc_code", "imc_dup", "imc_jinchal"})) Then
                ' DROP and ADD PRIMARY KEY run in one statement, so the table is never left
                ' without a key between them. If existing rows repeat the same code, dup and
                ' jinchal, MySQL rejects the whole ALTER with a duplicate-key error and the old
                ' key stays.
                Query = " ALTER TABLE " & tbName
                Query &= " DROP PRIMARY KEY, "
                Query &= " ADD PRIMARY KEY(imc_code, imc_dup, imc_jinchal)"
                Call DB_EXECUTE(myCon, Query, DbName)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Creates the cprt table, which holds one entry per output type and left/top position. It is
    ''' create-only.
    ''' </summary>
    Private Sub CPrtCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim Query As String = ""

        If (_dataTable Is Nothing) Then Return

        Dim dtRows() As DataRow = _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'")
        If (dtRows.Length = 0) Then
            Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Query &= " cprt_prtgubun VARCHAR(1) NOT NULL, "  '출력물
            Query &= " cprt_left VARCHAR(3) NOT NULL, "  '가로
            Query &= " cprt_top VARCHAR(3) NOT NULL, "  '세로
            Query &= " cprt_code VARCHAR(3) DEFAULT '', "  '코드
            Query &= " cprt_font VARCHAR(3) DEFAULT '', "  '폰트
            Query &= " cprt_bold VARCHAR(1) DEFAULT '', "  '굵은체
            Query &= " cprt_allskip VARCHAR(3) DEFAULT '', "  '줄바꿈
            Query &= " cprt_etc VARCHAR(3) DEFAULT '', "  '기타
            ' Positions are VARCHAR(3) text. For example, left '10' and left '010' count as
            ' different keys, and '10' sorts before '9'.
            Query &= " PRIMARY KEY ( cprt_prtgubun, cprt_left, cprt_top )) "

            If (WSREC.DBEtc = "4") Then _dbEngineService.AppendEngineQuery(Query)

            Call DB_EXECUTE(myCon, Query, DbName)
        End If

    End Sub

    ''' <summary>
    ''' Creates the kpoint lookup table, with a two-character code as its only key. An existing
    ''' table is not altered.
    ''' </summary>
    Private Sub KPointCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim Query As String = ""

        If (_dataTable Is Nothing) Then Return

        Dim dtRows() As DataRow = _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'")
        If (dtRows.Length = 0) Then
            Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Query &= " kpoint_code VARCHAR(2) NOT NULL, "     '코드
            Query &= " kpoint_myung VARCHAR(255) DEFAULT '', "   '명칭
            Query &= " PRIMARY KEY ( kpoint_code )) "

            If (WSREC.DBEtc = "4") Then _dbEngineService.AppendEngineQuery(Query)

            Call DB_EXECUTE(myCon, Query, DbName)
        End If

    End Sub

    ''' <summary>
    ''' Creates the cer table, keyed on a four-character cer_code, with a name and two spare
    ''' columns. There is no upgrade branch, so the columns of an existing table stay as they are.
    ''' </summary>
    Private Sub CerCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim Query As String = ""

        If (_dataTable Is Nothing) Then Return

        Dim dtRows() As DataRow = _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'")
        If (dtRows.Length = 0) Then
            Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Query &= " cer_code VARCHAR(4) NOT NULL, "        '증명서코드
            Query &= " cer_myung VARCHAR(255) DEFAULT '', "      '증명서명
            Query &= " cer_etc1 VARCHAR(100) DEFAULT '', "      '기타
            Query &= " cer_etc2 VARCHAR(100) DEFAULT '', "      '기타
            Query &= " PRIMARY KEY ( cer_code )) "

            If (WSREC.DBEtc = "4") Then _dbEngineService.AppendEngineQuery(Query)

            Call DB_EXECUTE(myCon, Query, DbName)
        End If

    End Sub


End Class
