' Creates or upgrades the MySQL tables for the msg2 layout, the two msg4 layouts, and the ur and
' hm layouts, with one method per layout. Each method first looks up the database and table name
' in the shared _dataTable. With no matching row, it builds a single CREATE TABLE IF NOT EXISTS
' statement. With a matching row, it treats the table as existing and only issues ALTER statements
' for columns or indexes that FieldExist or IndexExist report as missing. All SQL runs through
' DB_EXECUTE on the caller's connection, and when WSREC.DBEtc is "4" each CREATE statement is also
' handed to _dbEngineService.AppendEngineQuery first. If _dataTable is Nothing, every method
' returns without sending any SQL.
Option Strict Off
Option Explicit On

Imports MySql.Data.MySqlClient

Partial Public Class clsConnection


    ''' <summary>
    ''' Brings the msg2 table to the current layout. A row in _dataTable for this database and table
    ''' marks the table as present, and then only the pieces checked below are added. No row means
    ''' the full CREATE further down is sent instead. The caller owns myCon and must pass it ready
    ''' for DB_EXECUTE.
    ''' </summary>
    Public Sub nMessage2Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim szSqls As String = ""
        Dim szMsg As String = ""
        Dim RtnVal As Boolean

        ' Without the lookup table there is no way to tell an existing table from a new one, so
        ' neither the create nor the upgrade path runs.
        If _dataTable Is Nothing Then Exit Sub

        ' The filter matches the database column against DbName and the table-name column against
        ' tbName, so both values must match a stored row for the table to count as existing.
        Dim filter As String = $"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'"
        ' Only the count of matched rows is used; their other columns are never read in this
        ' method.
        Dim rows As DataRow() = _dataTable.Select(filter)  '// 일치하는 row에만 접근

        ' Zero matches falls through to the CREATE TABLE below. Any match, whether one row or
        ' several, takes the upgrade path and returns before the CREATE.
        If rows.Length = 0 Then
            '//없음
            '//테이블은 설정에 영향을 받지않는것들
        Else
            '// 설정에 따라서 다르게 만들어지는것들
            '// 먼저 데이터 변환관련 체크 
            If Not FieldExist(DbName, tbName, "msg2_enctype") Then
                ' One ALTER both adds msg2_enctype and sets msg2_jumin to VARCHAR(48) NOT NULL,
                ' the same width the CREATE uses. The check is keyed on msg2_enctype alone, so
                ' once that column exists, msg2_jumin is left as it is.
                szSqls = " ALTER TABLE " & tbName & " "
                szSqls = szSqls & " ADD msg2_enctype VARCHAR(1) DEFAULT 'Y', "
                ' The comma at the end of the previous fragment joins the ADD and MODIFY clauses
                ' into one ALTER; the last clause carries no comma.
                szSqls = szSqls & " MODIFY msg2_jumin VARCHAR(48) NOT NULL "

                RtnVal = DB_EXECUTE(myCon, szSqls, DbName)
            End If
            ' msg2_etc31 stands for the whole batch etc31 to etc40. If it exists, the batch is
            ' skipped, so a table that has etc31 but lacks, say, etc35 is not repaired here.
            If Not FieldExist(DbName, tbName, "msg2_etc31") Then
                ' ADD without a position appends each column at the end of the table. Running the
                ' enctype step, then the etc31 batch, then the etc41 batch therefore reproduces
                ' the CREATE order. For example, a table ending at etc30 gets msg2_enctype, then
                ' etc31 to etc40, then etc41 to etc50.
                szSqls = " ALTER TABLE " & tbName & " "
                szSqls = szSqls & " ADD msg2_etc31 VARCHAR(255) DEFAULT '', "
                szSqls = szSqls & " ADD msg2_etc32 VARCHAR(255) DEFAULT '', "
                szSqls = szSqls & " ADD msg2_etc33 VARCHAR(255) DEFAULT '', "
                szSqls = szSqls & " ADD msg2_etc34 VARCHAR(255) DEFAULT '', "
                szSqls = szSqls & " ADD msg2_etc35 VARCHAR(255) DEFAULT '', "
                szSqls = szSqls & " ADD msg2_etc36 VARCHAR(255) DEFAULT '', "
                szSqls = szSqls & " ADD msg2_etc37 VARCHAR(255) DEFAULT '', "
                szSqls = szSqls & " ADD msg2_etc38 VARCHAR(255) DEFAULT '', "
                szSqls = szSqls & " ADD msg2_etc39 VARCHAR(255) DEFAULT '', "
                ' The last ADD of a batch has no trailing comma; extending the batch means adding
                ' a comma to this fragment first.
                szSqls = szSqls & " ADD msg2_etc40 VARCHAR(255) DEFAULT '' "

                RtnVal = DB_EXECUTE(myCon, szSqls, DbName)
            End If
            ' Same pattern for etc41 to etc50, keyed on msg2_etc41 only, so this batch runs
            ' independently of whether the etc31 batch was just added.
            If Not FieldExist(DbName, tbName, "msg2_etc41") Then
                szSqls = " ALTER TABLE " & tbName & " "
                szSqls = szSqls & " ADD msg2_etc41 VARCHAR(255) DEFAULT '', "
                szSqls = szSqls & " ADD msg2_etc42 VARCHAR(255) DEFAULT '', "
                szSqls = szSqls & " ADD msg2_etc43 VARCHAR(255) DEFAULT '', "
                szSqls = szSqls & " ADD msg2_etc44 VARCHAR(255) DEFAULT '', "
                szSqls = szSqls & " ADD msg2_etc45 VARCHAR(255) DEFAULT '', "
                szSqls = szSqls & " ADD msg2_etc46 VARCHAR(255) DEFAULT '', "
                szSqls = szSqls & " ADD msg2_etc47 VARCHAR(255) DEFAULT '', "
                szSqls = szSqls & " ADD msg2_etc48 VARCHAR(255) DEFAULT '', "
                szSqls = szSqls & " ADD msg2_etc49 VARCHAR(255) DEFAULT '', "
                szSqls = szSqls & " ADD msg2_etc50 VARCHAR(255) DEFAULT '' "

                RtnVal = DB_EXECUTE(myCon, szSqls, DbName)
            End If

            ' The index is checked separately from the columns, so a table that already has every
            ' etc column still gains msg2_index_01 if it lacks it. The ALTER needs msg2_jumin,
            ' msg2_ymd and msg2_yuhyung to exist in the table.
            If Not IndexExist(DbName, tbName, "msg2_index_01") Then

                szSqls = " ALTER TABLE " & tbName & " "
                szSqls = szSqls & " ADD INDEX msg2_index_01 ( msg2_jumin, msg2_ymd, msg2_yuhyung ) "

                RtnVal = DB_EXECUTE(myCon, szSqls, DbName)

            End If
            ' Returning here keeps the upgrade path from also sending the CREATE. On an existing
            ' table, IF NOT EXISTS would make that CREATE do nothing anyway.
            Exit Sub
        End If

        ' Unlike the ALTER statements above, which name only tbName, the CREATE qualifies the
        ' table as DbName.tbName.
        szSqls = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        szSqls = szSqls & " msg2_yoyangkiho VARCHAR(8) NOT NULL, "
        szSqls = szSqls & " msg2_ymd VARCHAR(8) NOT NULL, "
        szSqls = szSqls & " msg2_jumin VARCHAR(48) NOT NULL, "
        szSqls = szSqls & " msg2_suname VARCHAR(50) NOT NULL, "
        szSqls = szSqls & " msg2_saup VARCHAR(2) NOT NULL, "
        szSqls = szSqls & " msg2_jinchal VARCHAR(2) NOT NULL, "
        szSqls = szSqls & " msg2_yuhyung VARCHAR(2) DEFAULT '', "
        szSqls = szSqls & " msg2_jongbl VARCHAR(1) DEFAULT '', "
        szSqls = szSqls & " msg2_type VARCHAR(1) DEFAULT '', "
        szSqls = szSqls & " msg2_chymd VARCHAR(8) DEFAULT '', "
        szSqls = szSqls & " msg2_piboname VARCHAR(50) DEFAULT '', "
        szSqls = szSqls & " msg2_saupkiho VARCHAR(11) DEFAULT '', "
        szSqls = szSqls & " msg2_sisulkiho VARCHAR(11) DEFAULT '', "
        szSqls = szSqls & " msg2_resymd VARCHAR(8) DEFAULT '', "
        szSqls = szSqls & " msg2_specialcode VARCHAR(4) DEFAULT '', "
        ' Amount-like columns are DOUBLE with default 0, while code and date columns are
        ' fixed-width VARCHARs defaulting to the empty string.
        szSqls = szSqls & " msg2_dmdrest DOUBLE DEFAULT 0, "
        szSqls = szSqls & " msg2_ykiho1 VARCHAR(8) DEFAULT '', "
        szSqls = szSqls & " msg2_ykiho2 VARCHAR(8) DEFAULT '', "
        szSqls = szSqls & " msg2_ykiho3 VARCHAR(8) DEFAULT '', "
        szSqls = szSqls & " msg2_ykiho4 VARCHAR(8) DEFAULT '', "
        szSqls = szSqls & " msg2_ymyung1 VARCHAR(50) DEFAULT '', "
        szSqls = szSqls & " msg2_ymyung2 VARCHAR(50) DEFAULT '', "
        szSqls = szSqls & " msg2_ymyung3 VARCHAR(50) DEFAULT '', "
        szSqls = szSqls & " msg2_ymyung4 VARCHAR(50) DEFAULT '', "
        szSqls = szSqls & " msg2_dprtyn VARCHAR(1) DEFAULT '', "
        szSqls = szSqls & " msg2_obstymd VARCHAR(8) DEFAULT '', "
        szSqls = szSqls & " msg2_requestyn VARCHAR(8) DEFAULT '', "
        szSqls = szSqls & " msg2_clientinfo VARCHAR(50) DEFAULT '', "
        szSqls = szSqls & " msg2_clientjumin VARCHAR(13) DEFAULT '', "
        szSqls = szSqls & " msg2_date VARCHAR(14) DEFAULT '', "

        szSqls = szSqls & " msg2_etc1 VARCHAR(255) DEFAULT '', "
        szSqls = szSqls & " msg2_etc2 VARCHAR(255) DEFAULT '', "
        szSqls = szSqls & " msg2_etc3 VARCHAR(255) DEFAULT '', "
        szSqls = szSqls & " msg2_etc4 VARCHAR(255) DEFAULT '', "
        szSqls = szSqls & " msg2_etc5 VARCHAR(255) DEFAULT '', "
        ' msg2_baby defaults to the character '0', not the empty string, so rows inserted without
        ' it read back as '0'.
        szSqls = szSqls & " msg2_baby VARCHAR(1) DEFAULT '0', "
        szSqls = szSqls & " msg2_motherjumin VARCHAR(13) DEFAULT '', "
        szSqls = szSqls & " msg2_etc6 VARCHAR(255) DEFAULT '', "
        szSqls = szSqls & " msg2_etc7 VARCHAR(255) DEFAULT '', "
        szSqls = szSqls & " msg2_etc8 VARCHAR(255) DEFAULT '', "
        szSqls = szSqls & " msg2_etc9 VARCHAR(255) DEFAULT '', "
        szSqls = szSqls & " msg2_etc10 VARCHAR(255) DEFAULT '', "

        szSqls = szSqls & " msg2_pregyn VARCHAR(1) DEFAULT '0', "
        szSqls = szSqls & " msg2_pregrest DOUBLE DEFAULT 0, "

        szSqls = szSqls & " msg2_etc11 VARCHAR(255) DEFAULT '', "
        szSqls = szSqls & " msg2_etc12 VARCHAR(255) DEFAULT '', "
        szSqls = szSqls & " msg2_etc13 VARCHAR(255) DEFAULT '', "
        szSqls = szSqls & " msg2_etc14 VARCHAR(255) DEFAULT '', "
        szSqls = szSqls & " msg2_etc15 VARCHAR(255) DEFAULT '', "

        szSqls = szSqls & " msg2_resdate VARCHAR(8) DEFAULT '', "
        szSqls = szSqls & " msg2_etc16 VARCHAR(255) DEFAULT '', "
        szSqls = szSqls & " msg2_etc17 VARCHAR(255) DEFAULT '', "
        szSqls = szSqls & " msg2_etc18 VARCHAR(255) DEFAULT '', "
        szSqls = szSqls & " msg2_etc19 VARCHAR(255) DEFAULT '', "
        szSqls = szSqls & " msg2_etc20 VARCHAR(255) DEFAULT '', "
        szSqls = szSqls & " msg2_etc21 VARCHAR(255) DEFAULT '', "
        szSqls = szSqls & " msg2_etc22 VARCHAR(255) DEFAULT '', "
        szSqls = szSqls & " msg2_etc23 VARCHAR(255) DEFAULT '', "
        szSqls = szSqls & " msg2_etc24 VARCHAR(255) DEFAULT '', "
        szSqls = szSqls & " msg2_etc25 VARCHAR(255) DEFAULT '', "
        szSqls = szSqls & " msg2_etc26 VARCHAR(255) DEFAULT '', "
        szSqls = szSqls & " msg2_etc27 VARCHAR(255) DEFAULT '', "
        szSqls = szSqls & " msg2_etc28 VARCHAR(255) DEFAULT '', "
        szSqls = szSqls & " msg2_etc29 VARCHAR(255) DEFAULT '', "
        szSqls = szSqls & " msg2_etc30 VARCHAR(255) DEFAULT '', "

        ' msg2_enctype sits between etc30 and etc31 here, which is the position the upgrade path
        ' also produces on a table that ends at etc30.
        szSqls = szSqls & " msg2_enctype VARCHAR(1) DEFAULT 'Y', "

        szSqls = szSqls & " msg2_etc31 VARCHAR(255) DEFAULT '', "
        szSqls = szSqls & " msg2_etc32 VARCHAR(255) DEFAULT '', "
        szSqls = szSqls & " msg2_etc33 VARCHAR(255) DEFAULT '', "
        szSqls = szSqls & " msg2_etc34 VARCHAR(255) DEFAULT '', "
        szSqls = szSqls & " msg2_etc35 VARCHAR(255) DEFAULT '', "
        szSqls = szSqls & " msg2_etc36 VARCHAR(255) DEFAULT '', "
        szSqls = szSqls & " msg2_etc37 VARCHAR(255) DEFAULT '', "
        szSqls = szSqls & " msg2_etc38 VARCHAR(255) DEFAULT '', "
        szSqls = szSqls & " msg2_etc39 VARCHAR(255) DEFAULT '', "
        szSqls = szSqls & " msg2_etc40 VARCHAR(255) DEFAULT '', "

        szSqls = szSqls & " msg2_etc41 VARCHAR(255) DEFAULT '', "
        szSqls = szSqls & " msg2_etc42 VARCHAR(255) DEFAULT '', "
        szSqls = szSqls & " msg2_etc43 VARCHAR(255) DEFAULT '', "
        szSqls = szSqls & " msg2_etc44 VARCHAR(255) DEFAULT '', "
        szSqls = szSqls & " msg2_etc45 VARCHAR(255) DEFAULT '', "
        szSqls = szSqls & " msg2_etc46 VARCHAR(255) DEFAULT '', "
        szSqls = szSqls & " msg2_etc47 VARCHAR(255) DEFAULT '', "
        szSqls = szSqls & " msg2_etc48 VARCHAR(255) DEFAULT '', "
        szSqls = szSqls & " msg2_etc49 VARCHAR(255) DEFAULT '', "
        szSqls = szSqls & " msg2_etc50 VARCHAR(255) DEFAULT '', "


        ' The six-column primary key makes each combination of yoyangkiho, ymd, jumin, suname,
        ' saup and jinchal unique. A second plain INSERT with the same six values is rejected by
        ' MySQL.
        szSqls = szSqls & " PRIMARY KEY ( msg2_yoyangkiho, msg2_ymd, msg2_jumin, msg2_suname, msg2_saup, msg2_jinchal ), "

        ' The double closing parenthesis ends both the index definition and the column list. Any
        ' new column must be inserted before the PRIMARY KEY fragment, keeping its trailing comma.
        szSqls = szSqls & " INDEX msg2_index_01 ( msg2_jumin, msg2_ymd, msg2_yuhyung )) "

        ' Only CREATE statements are passed to AppendEngineQuery; the ALTER statements in the
        ' upgrade path are not. The call happens before the statement is executed.
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(szSqls)

        RtnVal = DB_EXECUTE(myCon, szSqls, DbName)

    End Sub


    ''' <summary>
    ''' Same create-or-upgrade flow as nMessage2Create, for the msg4 layout that carries
    ''' msg4_jinchal and msg4_ymd. Its only upgrade step adds msg4_enctype together with setting
    ''' msg4_jumin to VARCHAR(48) NOT NULL.
    ''' </summary>
    Public Sub nMessage4Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim szSqls As String = ""
        Dim szMsg As String = ""
        Dim RtnVal As Boolean

        ' A missing lookup table means nothing is created or upgraded.
        If _dataTable Is Nothing Then Exit Sub

        Dim filter As String = $"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'"
        Dim rows As DataRow() = _dataTable.Select(filter)  '// 일치하는 row에만 접근

        ' No matching row leads to the CREATE; any matching row leads to the upgrade check and an
        ' early return.
        If rows.Length = 0 Then
            '//없음
        Else
            '// 설정에 따라서 다르게 만들어지는것들
            If Not FieldExist(DbName, tbName, "msg4_enctype") Then
                ' As with msg2, the presence of msg4_enctype is the single marker for both changes
                ' in this statement, so msg4_jumin is modified only on tables still lacking
                ' msg4_enctype.
                szSqls = " ALTER TABLE " & tbName & " "
                szSqls = szSqls & " ADD msg4_enctype VARCHAR(1) DEFAULT 'Y', "
                szSqls = szSqls & " MODIFY msg4_jumin VARCHAR(48) NOT NULL "

                RtnVal = DB_EXECUTE(myCon, szSqls, DbName)
            End If
            ' Returning here keeps the CREATE from being sent for a table already listed in
            ' _dataTable.
            Exit Sub
        End If

        szSqls = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        ' MySQL fills msg4_auto, so every inserted row gets its own number, and the primary key
        ' never rejects rows that repeat the same saup, chart, date and other values.
        szSqls = szSqls & " msg4_auto BIGINT NOT NULL AUTO_INCREMENT, "
        szSqls = szSqls & " msg4_saup VARCHAR(2) NOT NULL, "
        szSqls = szSqls & " msg4_weibgu VARCHAR(1) NOT NULL, "
        szSqls = szSqls & " msg4_chart VARCHAR(8) NOT NULL, "
        szSqls = szSqls & " msg4_yuhyung VARCHAR(2) NOT NULL, "
        szSqls = szSqls & " msg4_jinchal VARCHAR(8) NOT NULL, "            '//외래는 진료과, 입원은 이관입원일자
        szSqls = szSqls & " msg4_ymd VARCHAR(8) NOT NULL, "
        szSqls = szSqls & " msg4_kwamok VARCHAR(4) DEFAULT '', "
        szSqls = szSqls & " msg4_gubun VARCHAR(1) DEFAULT '0', "
        szSqls = szSqls & " msg4_jumin VARCHAR(48) DEFAULT '', "
        szSqls = szSqls & " msg4_suname VARCHAR(50) DEFAULT '', "
        szSqls = szSqls & " msg4_jongbl VARCHAR(1) DEFAULT '', "
        szSqls = szSqls & " msg4_m2resymd VARCHAR(8) DEFAULT '', "     '//입원예정일자
        szSqls = szSqls & " msg4_m2specialcode VARCHAR(4) DEFAULT '', "
        szSqls = szSqls & " msg4_m2dmdrest DOUBLE DEFAULT 0, "
        szSqls = szSqls & " msg4_m2ykiho1 VARCHAR(8) DEFAULT '', "
        szSqls = szSqls & " msg4_m2ykiho2 VARCHAR(8) DEFAULT '', "
        szSqls = szSqls & " msg4_m2ykiho3 VARCHAR(8) DEFAULT '', "
        szSqls = szSqls & " msg4_m2ykiho4 VARCHAR(8) DEFAULT '', "
        szSqls = szSqls & " msg4_m2ymyung1 VARCHAR(50) DEFAULT '', "
        szSqls = szSqls & " msg4_m2ymyung2 VARCHAR(50) DEFAULT '', "
        szSqls = szSqls & " msg4_m2ymyung3 VARCHAR(50) DEFAULT '', "
        szSqls = szSqls & " msg4_m2ymyung4 VARCHAR(50) DEFAULT '', "
        ' Columns with the m2 prefix mirror msg2 columns of the same suffix, such as msg2_resymd,
        ' msg2_specialcode and msg2_ykiho1 to msg2_ykiho4, stored alongside the msg4 values.
        szSqls = szSqls & " msg4_m2requestyn VARCHAR(1) DEFAULT '', "


        szSqls = szSqls & " msg4_bongubun VARCHAR(1) DEFAULT '', "
        szSqls = szSqls & " msg4_ilsu INTEGER DEFAULT 0, "
        szSqls = szSqls & " msg4_toyakilsu INTEGER DEFAULT 0, "
        szSqls = szSqls & " msg4_bonkumak DOUBLE DEFAULT 0, "
        szSqls = szSqls & " msg4_dmdkumak DOUBLE DEFAULT 0, "
        szSqls = szSqls & " msg4_chungkumak DOUBLE DEFAULT 0, "
        szSqls = szSqls & " msg4_dmdrest DOUBLE DEFAULT 0, "
        szSqls = szSqls & " msg4_skcode VARCHAR(5) DEFAULT '', "       '//세부내역별 삭감코드
        szSqls = szSqls & " msg4_outykiho VARCHAR(8) DEFAULT '', "
        szSqls = szSqls & " msg4_ingubun VARCHAR(1) DEFAULT '9', "        '// 미지정은 9로 표현
        szSqls = szSqls & " msg4_gyobuyn VARCHAR(1) DEFAULT 'N', "
        szSqls = szSqls & " msg4_gyobu VARCHAR(13) DEFAULT '', "       '// gyobuyn = Y면 신청확인번호
        szSqls = szSqls & " msg4_disnumber VARCHAR(23) DEFAULT '', "
        szSqls = szSqls & " msg4_specialcode VARCHAR(4) DEFAULT '', "
        szSqls = szSqls & " msg4_requestyn VARCHAR(1) DEFAULT '', "
        szSqls = szSqls & " msg4_clientinfo VARCHAR(50) DEFAULT '', "
        szSqls = szSqls & " msg4_clientjumin VARCHAR(13) DEFAULT '', "
        szSqls = szSqls & " msg4_senddate VARCHAR(14) DEFAULT '', "
        szSqls = szSqls & " msg4_admtype VARCHAR(2) DEFAULT '', "
        szSqls = szSqls & " msg4_admnumber VARCHAR(23) DEFAULT '', "
        ' The adm columns repeat the plain amount, code and flag columns under a separate prefix,
        ' each with the same type and default as its plain counterpart.
        szSqls = szSqls & " msg4_admbongubun VARCHAR(1) DEFAULT '', "
        szSqls = szSqls & " msg4_admilsu INTEGER DEFAULT 0, "
        szSqls = szSqls & " msg4_admtoyakilsu INTEGER DEFAULT 0, "
        szSqls = szSqls & " msg4_admbonkumak DOUBLE DEFAULT 0, "
        szSqls = szSqls & " msg4_admdmdkumak DOUBLE DEFAULT 0, "
        szSqls = szSqls & " msg4_admchungkumak DOUBLE DEFAULT 0, "
        szSqls = szSqls & " msg4_admdmdrest DOUBLE DEFAULT 0, "
        szSqls = szSqls & " msg4_admskcode VARCHAR(5) DEFAULT '', "
        szSqls = szSqls & " msg4_admingubun VARCHAR(1) DEFAULT '9', "     '// 미지정은 9로 표현
        szSqls = szSqls & " msg4_admgyobuyn VARCHAR(1) DEFAULT 'N', "
        szSqls = szSqls & " msg4_admgyobu VARCHAR(13) DEFAULT '', "
        szSqls = szSqls & " msg4_admdisnumber VARCHAR(23) DEFAULT '', "
        szSqls = szSqls & " msg4_admspecialcode VARCHAR(4) DEFAULT '', "
        szSqls = szSqls & " msg4_admrequestyn VARCHAR(1) DEFAULT '', "
        szSqls = szSqls & " msg4_admdate VARCHAR(14) DEFAULT '', "
        szSqls = szSqls & " msg4_admprogram VARCHAR(30) DEFAULT '', "
        ' The can columns hold a type, an amount, a 14-character date and client fields, following
        ' the widths used by msg4_senddate and msg4_clientinfo.
        szSqls = szSqls & " msg4_cantype VARCHAR(2) DEFAULT '', "
        szSqls = szSqls & " msg4_candmdrest DOUBLE DEFAULT 0, "
        szSqls = szSqls & " msg4_candate VARCHAR(14) DEFAULT '', "
        szSqls = szSqls & " msg4_canclientinfo VARCHAR(50) DEFAULT '', "
        szSqls = szSqls & " msg4_canclientjumin VARCHAR(13) DEFAULT '', "

        szSqls = szSqls & " msg4_etc1 VARCHAR(255) DEFAULT '', "
        szSqls = szSqls & " msg4_etc2 VARCHAR(255) DEFAULT '', "
        szSqls = szSqls & " msg4_etc3 VARCHAR(255) DEFAULT '', "
        szSqls = szSqls & " msg4_etc4 VARCHAR(255) DEFAULT '', "
        szSqls = szSqls & " msg4_etc5 VARCHAR(255) DEFAULT '', "
        szSqls = szSqls & " msg4_baby VARCHAR(1) DEFAULT '0', "
        szSqls = szSqls & " msg4_motherjumin VARCHAR(13) DEFAULT '', "
        szSqls = szSqls & " msg4_etc6 VARCHAR(255) DEFAULT '', "
        szSqls = szSqls & " msg4_etc7 VARCHAR(255) DEFAULT '', "
        szSqls = szSqls & " msg4_etc8 VARCHAR(255) DEFAULT '', "
        szSqls = szSqls & " msg4_etc9 VARCHAR(255) DEFAULT '', "
        szSqls = szSqls & " msg4_etc10 VARCHAR(255) DEFAULT '', "

        ' Separate preg flags and amounts exist for the m2, plain, adm and can groups; the flags
        ' default to '0' and the amounts to 0.
        szSqls = szSqls & " msg4_m2pregyn VARCHAR(1) DEFAULT '0', "
        szSqls = szSqls & " msg4_m2pregrest DOUBLE DEFAULT 0, "
        szSqls = szSqls & " msg4_pregyn VARCHAR(1) DEFAULT '0', "
        szSqls = szSqls & " msg4_pregkumak DOUBLE DEFAULT 0, "
        szSqls = szSqls & " msg4_pregbigup DOUBLE DEFAULT 0, "
        szSqls = szSqls & " msg4_pregrest DOUBLE DEFAULT 0, "
        szSqls = szSqls & " msg4_admpregyn VARCHAR(1) DEFAULT '0', "
        szSqls = szSqls & " msg4_admpregkumak DOUBLE DEFAULT 0, "
        szSqls = szSqls & " msg4_admpregbigup DOUBLE DEFAULT 0, "
        szSqls = szSqls & " msg4_admpregrest DOUBLE DEFAULT 0, "
        szSqls = szSqls & " msg4_canpregrest DOUBLE DEFAULT 0, "

        szSqls = szSqls & " msg4_etc11 VARCHAR(255) DEFAULT '', "
        szSqls = szSqls & " msg4_etc12 VARCHAR(255) DEFAULT '', "
        szSqls = szSqls & " msg4_etc13 VARCHAR(255) DEFAULT '', "
        szSqls = szSqls & " msg4_etc14 VARCHAR(255) DEFAULT '', "
        szSqls = szSqls & " msg4_etc15 VARCHAR(255) DEFAULT '', "

        szSqls = szSqls & " msg4_enctype VARCHAR(1) DEFAULT 'Y', "

        ' msg4_auto is the AUTO_INCREMENT column, so it must be part of a key, which the primary
        ' key here provides.
        szSqls = szSqls & " PRIMARY KEY ( msg4_auto ), "
        ' msg4index is not unique, so several rows may share all seven of its columns. Queries
        ' filtering on a leading prefix of that list, starting with msg4_saup, can use it.
        szSqls = szSqls & " INDEX msg4index ( msg4_saup, msg4_weibgu, msg4_chart, msg4_yuhyung, msg4_jinchal, msg4_ymd, msg4_kwamok )) "

        ' As in the other methods, only the CREATE is passed to AppendEngineQuery, before it is
        ' executed.
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(szSqls)

        RtnVal = DB_EXECUTE(myCon, szSqls, DbName)
    End Sub


    ''' <summary>
    ''' Builds the second msg4 layout, with the same msg4_ prefix and the same msg4_enctype upgrade
    ''' as nMessage4Create. It is keyed by msg4_ibymd, msg4_chymd, msg4_teymd and msg4_jabo instead
    ''' of msg4_jinchal and msg4_ymd. It omits the m2, bongubun, baby, motherjumin and etc6 to etc15
    ''' columns.
    ''' </summary>
    Public Sub nMessage4InCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim szSqls As String = ""
        Dim szMsg As String = ""
        Dim RtnVal As Boolean

        ' A missing lookup table means nothing is created or upgraded.
        If _dataTable Is Nothing Then Exit Sub

        Dim filter As String = $"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'"
        Dim rows As DataRow() = _dataTable.Select(filter)  '// 일치하는 row에만 접근

        ' No matching row leads to the CREATE; any matching row leads to the msg4_enctype check
        ' and an early return.
        If rows.Length = 0 Then
            '//없음
        Else
            '// 설정에 따라서 다르게 만들어지는것들
            If Not FieldExist(DbName, tbName, "msg4_enctype") Then
                ' The ALTER statement is identical to the one in nMessage4Create, so either layout
                ' is upgraded the same way once msg4_enctype is found missing.
                szSqls = " ALTER TABLE " & tbName & " "
                szSqls = szSqls & " ADD msg4_enctype VARCHAR(1) DEFAULT 'Y', "
                szSqls = szSqls & " MODIFY msg4_jumin VARCHAR(48) NOT NULL "

                RtnVal = DB_EXECUTE(myCon, szSqls, DbName)
            End If
            Exit Sub
        End If

        szSqls = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        szSqls = szSqls & " msg4_auto BIGINT NOT NULL AUTO_INCREMENT, "
        szSqls = szSqls & " msg4_saup VARCHAR(2) NOT NULL, "
        szSqls = szSqls & " msg4_weibgu VARCHAR(1) NOT NULL, "
        szSqls = szSqls & " msg4_chart VARCHAR(8) NOT NULL, "
        szSqls = szSqls & " msg4_yuhyung VARCHAR(2) NOT NULL, "
        ' msg4_ibymd, msg4_chymd and msg4_teymd are NOT NULL without defaults, so every insert
        ' must supply them, together with msg4_jabo.
        szSqls = szSqls & " msg4_ibymd VARCHAR(8) NOT NULL, "
        szSqls = szSqls & " msg4_chymd VARCHAR(8) NOT NULL, "
        szSqls = szSqls & " msg4_teymd VARCHAR(8) NOT NULL, "
        szSqls = szSqls & " msg4_jabo VARCHAR(1) NOT NULL, "
        szSqls = szSqls & " msg4_kwamok VARCHAR(4) DEFAULT '', "
        szSqls = szSqls & " msg4_gubun VARCHAR(1) DEFAULT '0', "
        szSqls = szSqls & " msg4_jumin VARCHAR(48) DEFAULT '', "
        szSqls = szSqls & " msg4_suname VARCHAR(50) DEFAULT '', "
        szSqls = szSqls & " msg4_jongbl VARCHAR(1) DEFAULT '', "
        szSqls = szSqls & " msg4_ilsu INTEGER DEFAULT 0, "
        szSqls = szSqls & " msg4_toyakilsu INTEGER DEFAULT 0, "
        szSqls = szSqls & " msg4_bonkumak DOUBLE DEFAULT 0, "
        szSqls = szSqls & " msg4_dmdkumak DOUBLE DEFAULT 0, "
        szSqls = szSqls & " msg4_chungkumak DOUBLE DEFAULT 0, "
        szSqls = szSqls & " msg4_dmdrest DOUBLE DEFAULT 0, "
        szSqls = szSqls & " msg4_skcode VARCHAR(5) DEFAULT '', "       '//세부내역별 삭감코드
        szSqls = szSqls & " msg4_outykiho VARCHAR(8) DEFAULT '', "
        ' msg4_ingubun and msg4_admingubun default to '1' here, whereas the other msg4 layout
        ' defaults them to '9'.
        szSqls = szSqls & " msg4_ingubun VARCHAR(1) DEFAULT '1', "
        szSqls = szSqls & " msg4_gyobuyn VARCHAR(1) DEFAULT 'N', "
        szSqls = szSqls & " msg4_gyobu VARCHAR(13) DEFAULT '', "       '// gyobuyn = Y면 신청확인번호
        szSqls = szSqls & " msg4_disnumber VARCHAR(23) DEFAULT '', "
        szSqls = szSqls & " msg4_specialcode VARCHAR(4) DEFAULT '', "
        szSqls = szSqls & " msg4_requestyn VARCHAR(1) DEFAULT '', "
        szSqls = szSqls & " msg4_clientinfo VARCHAR(50) DEFAULT '', "
        szSqls = szSqls & " msg4_clientjumin VARCHAR(13) DEFAULT '', "
        szSqls = szSqls & " msg4_senddate VARCHAR(14) DEFAULT '', "
        szSqls = szSqls & " msg4_admtype VARCHAR(2) DEFAULT '', "
        szSqls = szSqls & " msg4_admnumber VARCHAR(23) DEFAULT '', "
        szSqls = szSqls & " msg4_admilsu INTEGER DEFAULT 0, "
        szSqls = szSqls & " msg4_admtoyakilsu INTEGER DEFAULT 0, "
        szSqls = szSqls & " msg4_admbonkumak DOUBLE DEFAULT 0, "
        szSqls = szSqls & " msg4_admdmdkumak DOUBLE DEFAULT 0, "
        szSqls = szSqls & " msg4_admchungkumak DOUBLE DEFAULT 0, "
        szSqls = szSqls & " msg4_admdmdrest DOUBLE DEFAULT 0, "
        szSqls = szSqls & " msg4_admskcode VARCHAR(5) DEFAULT '', "
        szSqls = szSqls & " msg4_admingubun VARCHAR(1) DEFAULT '1', "
        szSqls = szSqls & " msg4_admgyobuyn VARCHAR(1) DEFAULT 'N', "
        szSqls = szSqls & " msg4_admgyobu VARCHAR(13) DEFAULT '', "
        szSqls = szSqls & " msg4_admdisnumber VARCHAR(23) DEFAULT '', "
        szSqls = szSqls & " msg4_admspecialcode VARCHAR(4) DEFAULT '', "
        szSqls = szSqls & " msg4_admdate VARCHAR(14) DEFAULT '', "
        szSqls = szSqls & " msg4_admprogram VARCHAR(30) DEFAULT '', "
        szSqls = szSqls & " msg4_cantype VARCHAR(2) DEFAULT '', "
        szSqls = szSqls & " msg4_candmdrest DOUBLE DEFAULT 0, "
        szSqls = szSqls & " msg4_candate VARCHAR(14) DEFAULT '', "
        szSqls = szSqls & " msg4_canclientinfo VARCHAR(50) DEFAULT '', "
        szSqls = szSqls & " msg4_canclientjumin VARCHAR(13) DEFAULT '', "

        szSqls = szSqls & " msg4_etc1 VARCHAR(255) DEFAULT '', "
        szSqls = szSqls & " msg4_etc2 VARCHAR(255) DEFAULT '', "
        szSqls = szSqls & " msg4_etc3 VARCHAR(255) DEFAULT '', "
        szSqls = szSqls & " msg4_etc4 VARCHAR(255) DEFAULT '', "
        szSqls = szSqls & " msg4_etc5 VARCHAR(255) DEFAULT '', "
        ' The preg columns follow etc5 directly here; there is no m2 preg pair in this layout.
        szSqls = szSqls & " msg4_pregyn VARCHAR(1) DEFAULT '0', "
        szSqls = szSqls & " msg4_pregkumak DOUBLE DEFAULT 0, "
        szSqls = szSqls & " msg4_pregbigup DOUBLE DEFAULT 0, "
        szSqls = szSqls & " msg4_pregrest DOUBLE DEFAULT 0, "
        szSqls = szSqls & " msg4_admpregyn VARCHAR(1) DEFAULT '0', "
        szSqls = szSqls & " msg4_admpregkumak DOUBLE DEFAULT 0, "
        szSqls = szSqls & " msg4_admpregbigup DOUBLE DEFAULT 0, "
        szSqls = szSqls & " msg4_admpregrest DOUBLE DEFAULT 0, "
        szSqls = szSqls & " msg4_canpregrest DOUBLE DEFAULT 0, "

        szSqls = szSqls & " msg4_enctype VARCHAR(1) DEFAULT 'Y', "

        ' As in the other msg4 layout, rows are identified only by msg4_auto, and duplicates in
        ' the business columns are allowed.
        szSqls = szSqls & " PRIMARY KEY ( msg4_auto ), "
        ' The index follows the key column order saup, weibgu, chart, yuhyung, then the three
        ' dates and msg4_jabo, so lookups that skip msg4_saup cannot use it from the left.
        szSqls = szSqls & " INDEX msg4index ( msg4_saup, msg4_weibgu, msg4_chart, msg4_yuhyung, msg4_ibymd, msg4_chymd, msg4_teymd, msg4_jabo )) "

        ' Only this CREATE is handed to AppendEngineQuery when WSREC.DBEtc is "4".
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(szSqls)

        RtnVal = DB_EXECUTE(myCon, szSqls, DbName)
    End Sub


    ''' <summary>
    ''' Creates or upgrades the ur table. The upgrade adds ur_enctype and sets both ur_hostjumin and
    ''' ur_jumin to VARCHAR(48) NOT NULL in one ALTER.
    ''' </summary>
    Private Sub UrclientCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim szSqls As String = ""
        Dim szMsg As String = ""
        Dim RtnVal As Boolean
        ' A missing lookup table means nothing is created or upgraded.
        If _dataTable Is Nothing Then Exit Sub

        Dim filter As String = $"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'"
        Dim rows As DataRow() = _dataTable.Select(filter)  '// 일치하는 row에만 접근

        ' No matching row leads to the CREATE below; any matching row leads to the upgrade check
        ' and an early return.
        If rows.Length = 0 Then
            '//없음 아래 테이블 생성
        Else

            ' Both jumin columns are changed in the same statement as ur_enctype, so they are only
            ' modified on a table that still lacks ur_enctype.
            If Not FieldExist(DbName, tbName, "ur_enctype") Then
                szSqls = " ALTER TABLE " & tbName & " "
                szSqls = szSqls & " ADD ur_enctype VARCHAR(1) DEFAULT 'Y', "          '// 데이터 처리구분 Y, N
                szSqls = szSqls & " MODIFY ur_hostjumin VARCHAR(48) NOT NULL, "
                szSqls = szSqls & " MODIFY ur_jumin VARCHAR(48) NOT NULL "

                RtnVal = DB_EXECUTE(myCon, szSqls, DbName)
            End If
            ' Returning here keeps the CREATE from being sent for a table already listed in
            ' _dataTable.
            Exit Sub
        End If

        szSqls = "CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & "("
        ' ur_num is the sole primary key column and is a plain VARCHAR, so MySQL does not generate
        ' it; each insert must supply a value not already used.
        szSqls = szSqls & " ur_num VARCHAR(10) NOT NULL, "
        szSqls = szSqls & " ur_chartnum VARCHAR(8) DEFAULT '', "
        szSqls = szSqls & " ur_yuhyung VARCHAR(2) DEFAULT '', "  '// 외래, 입원
        szSqls = szSqls & " ur_ymd VARCHAR(8) DEFAULT '', "
        szSqls = szSqls & " ur_saupkiho VARCHAR(2) DEFAULT '', "
        szSqls = szSqls & " ur_jinchal VARCHAR(2) DEFAULT '', "
        szSqls = szSqls & " ur_bokiho VARCHAR(8) DEFAULT '', "
        szSqls = szSqls & " ur_hostname VARCHAR(10) DEFAULT '', "
        ' Fresh tables declare ur_hostjumin as VARCHAR(48), the same width the upgrade branch
        ' gives it, so its width does not depend on which path built the table.
        szSqls = szSqls & " ur_hostjumin VARCHAR(48) DEFAULT '', "    '// 피 보험자 정보
        szSqls = szSqls & " ur_suname VARCHAR(50) DEFAULT '', "
        szSqls = szSqls & " ur_jumin VARCHAR(48) DEFAULT '', "      '// 환자
        szSqls = szSqls & " ur_juso VARCHAR(255) DEFAULT '', "      '// 주소
        szSqls = szSqls & " ur_skmyung VARCHAR(100) DEFAULT '', "     '// 시군구 명
        szSqls = szSqls & " ur_skcode VARCHAR(8) DEFAULT '', "     '// 시군구 코드
        szSqls = szSqls & " ur_startymd VARCHAR(8) DEFAULT '', "    '// 사용시작일자
        szSqls = szSqls & " ur_endymd VARCHAR(8) DEFAULT '', "    '// 사용종료일자
        ' ur_weibgu is CHAR(1), the only fixed-length column in this table.
        szSqls = szSqls & " ur_weibgu CHAR(1) DEFAULT '', "   '// 의료재가구분
        szSqls = szSqls & " ur_uremyung VARCHAR(100) DEFAULT '', "    '// 우리동네 기관명
        szSqls = szSqls & " ur_urejuso VARCHAR(255) DEFAULT '', "   '// 우리동네 주소
        ' ur_neyong is TEXT with no DEFAULT, so a row inserted without it holds NULL rather than
        ' the empty string the other columns get.
        szSqls = szSqls & " ur_neyong TEXT, "
        szSqls = szSqls & " ur_balymd VARCHAR(8) DEFAULT '', "   '// 발행일자
        szSqls = szSqls & " ur_doctor VARCHAR(10) DEFAULT '', "
        szSqls = szSqls & " ur_username VARCHAR(20) DEFAULT '', "

        szSqls = szSqls & " ur_etc1 VARCHAR(255) DEFAULT '', "
        szSqls = szSqls & " ur_etc2 VARCHAR(255) DEFAULT '', "
        szSqls = szSqls & " ur_etc3 VARCHAR(255) DEFAULT '', "
        szSqls = szSqls & " ur_etc4 VARCHAR(255) DEFAULT '', "
        szSqls = szSqls & " ur_etc5 VARCHAR(255) DEFAULT '', "

        szSqls = szSqls & " ur_enctype VARCHAR(1) DEFAULT 'Y', "          '// 데이터 처리구분 Y, N

        szSqls = szSqls & " PRIMARY KEY ( ur_num ), "
        ' This index is named name and leads with ur_num, which the primary key already covers,
        ' followed by ur_chartnum.
        szSqls = szSqls & " INDEX name(ur_num,ur_chartnum)) "
        ' Only this CREATE is handed to AppendEngineQuery when WSREC.DBEtc is "4".
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(szSqls)
        RtnVal = DB_EXECUTE(myCon, szSqls, DbName)

    End Sub

    ''' <summary>
    ''' Creates the hm table only. When _dataTable already lists the table, the method returns
    ''' without any ALTER, so layout changes here reach only newly created tables.
    ''' </summary>
    Private Sub HmSetCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim szSqls As String = ""
        Dim szMsg As String = ""
        Dim RtnVal As Boolean
        ' A missing lookup table means nothing is created.
        If _dataTable Is Nothing Then Exit Sub

        Dim filter As String = $"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'"
        Dim rows As DataRow() = _dataTable.Select(filter)  '// 일치하는 row에만 접근

        ' Unlike the other methods, a matching row leads straight to the return, with no
        ' FieldExist or IndexExist checks.
        If rows.Length = 0 Then
            '//없음 아래 테이블 생성
        Else
            Exit Sub
        End If


        szSqls = "CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & "("
        ' hm_hcode, hm_mcode and hm_gubun are NOT NULL because they form the composite primary
        ' key.
        szSqls = szSqls & " hm_hcode VARCHAR(2) NOT NULL, "
        szSqls = szSqls & " hm_mcode VARCHAR(2) NOT NULL, "
        szSqls = szSqls & " hm_gubun VARCHAR(2) NOT NULL, "
        ' The remaining hm columns have no DEFAULT and accept NULL, so omitted values read back as
        ' NULL rather than the empty strings used in the other tables.
        szSqls = szSqls & " hm_shang VARCHAR(2), "
        szSqls = szSqls & " hm_smok VARCHAR(2), "
        szSqls = szSqls & " hm_dhang VARCHAR(2), "
        szSqls = szSqls & " hm_dmok VARCHAR(2), "
        szSqls = szSqls & " hm_ehang VARCHAR(2), "
        szSqls = szSqls & " hm_emok VARCHAR(2), "

        szSqls = szSqls & " hm_etc1 VARCHAR(255) , "    '// 계열 + 행 + 목
        szSqls = szSqls & " hm_etc2 VARCHAR(255) , "
        szSqls = szSqls & " hm_etc3 VARCHAR(255) , "
        szSqls = szSqls & " hm_etc4 VARCHAR(255) , "
        szSqls = szSqls & " hm_etc5 VARCHAR(255) , "

        ' At most one row can exist per combination of hm_hcode, hm_mcode and hm_gubun; no
        ' secondary index is declared.
        szSqls = szSqls & " PRIMARY KEY(hm_hcode, hm_mcode, hm_gubun)) "

        ' Only this CREATE is handed to AppendEngineQuery when WSREC.DBEtc is "4", before
        ' DB_EXECUTE sends it.
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(szSqls)

        RtnVal = DB_EXECUTE(myCon, szSqls, DbName)

    End Sub

End Class
