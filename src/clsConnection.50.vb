' Creates or upgrades MySQL tables for several record types, one method per table, each taking an
' open connection, a database name and a table name. Every method first consults the shared
' _dataTable. If it is Nothing, nothing happens. If no row matches the database and table name, a
' full CREATE TABLE IF NOT EXISTS statement is built and run. Otherwise the method either returns
' or, in KardexCreate and HMdCreate, runs ALTER TABLE steps guarded by FieldExist, IndexExist and
' FieldTypeExist. Statements run through DB_EXECUTE, and the create statements go to
' _dbEngineService.AppendEngineQuery first when WSREC.DBEtc is "4".
Imports MySql.Data.MySqlClient
Imports ConvenientLib

Imports cspVarSetup.clsVarSetup

Partial Public Class clsConnection


    ''' <summary>
    ''' Builds the CREATE statement by appending one column clause at a time. When _dataTable
    ''' already has a matching row, the method returns without touching the table, so a column added
    ''' to this list reaches only databases where the table is still absent.
    ''' </summary>
    Public Sub SsjakCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)        '수술발생 테이블 생성 120327
        Dim Query As String = ""

        ' Without _dataTable the method returns before any SQL is built, so no table is created;
        ' _dataTable has to be loaded before these methods are called.
        If _dataTable Is Nothing Then Exit Sub
        ' Select returns the rows whose two columns equal DbName and tbName. For DbName "a" and
        ' tbName "b" the filter compares against 'a' and 'b'. Zero rows falls through to creation,
        ' while one match or several duplicates alike lead to Return.
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
            '맞는거
        Else
            '아니면 패스
            Return
        End If

        ' IF NOT EXISTS lets the statement succeed without change when MySQL already has the table
        ' even though _dataTable had no row for it.
        Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        ' jak_auto is filled by MySQL and becomes the primary key declared at the end; jak_itauto
        ' is NOT NULL with no default, so every insert must supply it.
        Query = Query & " jak_auto BIGINT NOT NULL AUTO_INCREMENT, "
        Query = Query & " jak_itauto BIGINT NOT NULL, "
        ' Only jak_auto, jak_itauto, jak_ymd and jak_jinchal are NOT NULL. Every other column
        ' defaults to an empty string, or to NULL for the TEXT columns, so inserts may leave them
        ' out.
        Query = Query & " jak_ymd VARCHAR(8) NOT NULL, "
        Query = Query & " jak_jinchal VARCHAR(50) NOT NULL, "  '20131208 20->50
        Query = Query & " jak_nurse VARCHAR(50) DEFAULT '' , "  '20131208 20->50
        Query = Query & " jak_wonjo VARCHAR(255) DEFAULT '', "
        Query = Query & " jak_wonchart VARCHAR(255) DEFAULT '' , "
        Query = Query & " jak_wonne TEXT , "
        Query = Query & " jak_mijo VARCHAR(255) DEFAULT '', "
        Query = Query & " jak_michart VARCHAR(255) DEFAULT '' , "
        Query = Query & " jak_mine TEXT , "
        Query = Query & " jak_bejo VARCHAR(255) DEFAULT '', "
        Query = Query & " jak_bechart VARCHAR(255) DEFAULT '' , "
        Query = Query & " jak_bene TEXT , "
        Query = Query & " jak_chijo VARCHAR(255) DEFAULT '', "
        Query = Query & " jak_chichart VARCHAR(255) DEFAULT '' , "
        Query = Query & " jak_chine TEXT , "
        Query = Query & " jak_exjo VARCHAR(255) DEFAULT '', "
        Query = Query & " jak_exchart VARCHAR(255) DEFAULT '' , "
        Query = Query & " jak_exne TEXT , "
        Query = Query & " jak_check CHAR(1) DEFAULT '', "
        Query = Query & " jak_username VARCHAR(20) DEFAULT '', "
        Query = Query & " jak_etc1 VARCHAR(255) DEFAULT '', "
        Query = Query & " jak_etc2 VARCHAR(255) DEFAULT '', "
        Query = Query & " jak_etc3 VARCHAR(255) DEFAULT '', "
        Query = Query & " jak_etc4 VARCHAR(255) DEFAULT '', "
        Query = Query & " jak_etc5 VARCHAR(255) DEFAULT '', "
        Query = Query & " PRIMARY KEY ( jak_auto ), "
        ' MySQL uses a composite index by its leftmost columns, so filters on jak_ymd alone or on
        ' both columns can use jakindex, but a filter on jak_jinchal alone cannot.
        Query = Query & " INDEX jakindex ( jak_ymd, jak_jinchal))"

        ' The statement is appended to _dbEngineService only when WSREC.DBEtc equals "4", and in
        ' every case it is then executed on myCon.
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(Query)
        DB_EXECUTE(myCon, Query, DbName)
    End Sub

    ''' <summary>
    ''' Unlike the other tables here, the key is the caller-supplied dntp_code rather than an
    ''' auto-increment column, so inserting a code that is already present fails on the primary key.
    ''' </summary>
    Public Sub DnTpCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)      '관절부위 테이블 생성 120222
        Dim Query As String = ""

        ' Same guard as the other creators: a missing _dataTable or a matching row means no
        ' statement is built, and an existing table is never altered here.
        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
            '맞는거
        Else
            '아니면 패스
            Return
        End If

        'dntp_code = 부위코드, dntp_myung = 열린부위명칭 , dntp_dc = [R] or [L], dntp_user = 사용자

        Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( " & vbCrLf &
            "            dntp_code VARCHAR(8) NOT NULL," & vbCrLf &
            "            dntp_myung TEXT NOT NULL," & vbCrLf &
            "            dntp_dc CHAR(1) NOT NULL," & vbCrLf &
            "            dntp_user VARCHAR(20) NOT NULL," & vbCrLf &
            "            PRIMARY KEY (dntp_code)) "

        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(Query)
        DB_EXECUTE(myCon, Query, DbName)
    End Sub

    ''' <summary>
    ''' Follows the same check-then-create pattern as SsjakCreate; an existing table is left exactly
    ''' as it is, with no ALTER steps.
    ''' </summary>
    Public Sub SsAadCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)      '수술동의서 테이블 생성 120221
        Dim Query As String = ""

        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
            '맞는거
        Else
            '아니면 패스
            Return
        End If

        ' Every column after aad_suname is optional, defaulting to an empty string, so an insert
        ' needs only aad_itauto, aad_ymd, aad_chart, aad_yuhyung and aad_suname.
        Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        Query = Query & " aad_auto BIGINT NOT NULL AUTO_INCREMENT, "
        Query = Query & " aad_itauto BIGINT NOT NULL, "
        Query = Query & " aad_ymd VARCHAR(8) NOT NULL, "
        Query = Query & " aad_chart VARCHAR(8) NOT NULL, "
        Query = Query & " aad_yuhyung CHAR(2) NOT NULL, "
        Query = Query & " aad_suname VARCHAR(50) NOT NULL, "   '20131208 20->50
        Query = Query & " aad_check CHAR(1) DEFAULT '', "
        Query = Query & " aad_nai VARCHAR(3) DEFAULT '', "
        Query = Query & " aad_sex VARCHAR(1) DEFAULT '', "
        Query = Query & " aad_jumin VARCHAR(48) DEFAULT '', "
        Query = Query & " aad_jinchal VARCHAR(2) DEFAULT '', "
        Query = Query & " aad_tel VARCHAR(13) DEFAULT '', "
        Query = Query & " aad_bs VARCHAR(13) DEFAULT '', "
        Query = Query & " aad_juso VARCHAR(100) DEFAULT '', "
        Query = Query & " aad_ibymd VARCHAR(13) DEFAULT '', "
        Query = Query & " aad_jaeib CHAR(1) DEFAULT '', "
        Query = Query & " aad_teymd VARCHAR(13) DEFAULT '', "
        Query = Query & " aad_ilsu VARCHAR(5) DEFAULT '', "
        Query = Query & " aad_junymd1 VARCHAR(13) DEFAULT '', "
        Query = Query & " aad_junjin1 VARCHAR(2) DEFAULT '', "
        Query = Query & " aad_junymd2 VARCHAR(13) DEFAULT '', "
        Query = Query & " aad_junjin2 VARCHAR(2) DEFAULT '', "
        Query = Query & " aad_boname VARCHAR(50) DEFAULT '', "
        Query = Query & " aad_bojuso VARCHAR(255) DEFAULT '', "
        Query = Query & " aad_botel VARCHAR(13) DEFAULT '', "
        Query = Query & " aad_skcode1 VARCHAR(13) DEFAULT '', "
        Query = Query & " aad_skcode2 VARCHAR(13) DEFAULT '', "
        Query = Query & " aad_skcode3 VARCHAR(13) DEFAULT '', "
        Query = Query & " aad_skcode4 VARCHAR(13) DEFAULT '', "
        Query = Query & " aad_skmyung1 VARCHAR(255) DEFAULT '', "
        Query = Query & " aad_skmyung2 VARCHAR(255) DEFAULT '', "
        Query = Query & " aad_skmyung3 VARCHAR(255) DEFAULT '', "
        Query = Query & " aad_skmyung4 VARCHAR(255) DEFAULT '', "
        Query = Query & " aad_sucode1 VARCHAR(13) DEFAULT '', "
        Query = Query & " aad_sucode2 VARCHAR(13) DEFAULT '', "
        Query = Query & " aad_sumyung1 VARCHAR(255) DEFAULT '', "
        Query = Query & " aad_sumyung2 VARCHAR(255) DEFAULT '', "
        Query = Query & " aad_recov CHAR(1) DEFAULT '', "
        Query = Query & " aad_impro CHAR(1) DEFAULT '', "
        Query = Query & " aad_notimpro CHAR(1) DEFAULT '', "
        Query = Query & " aad_nottrea CHAR(1) DEFAULT '', "
        Query = Query & " aad_disagain CHAR(1) DEFAULT '', "
        Query = Query & " aad_dismori CHAR(1) DEFAULT '', "
        Query = Query & " aad_infehos CHAR(1) DEFAULT '', "
        Query = Query & " aad_post CHAR(1) DEFAULT '', "
        Query = Query & " aad_infeadmi CHAR(1) DEFAULT '', "
        Query = Query & " aad_under48 CHAR(1) DEFAULT '', "
        Query = Query & " aad_over48 CHAR(1) DEFAULT '', "
        Query = Query & " aad_neon CHAR(1) DEFAULT '', "
        Query = Query & " aad_mater CHAR(1) DEFAULT '', "
        Query = Query & " aad_within CHAR(1) DEFAULT '', "
        Query = Query & " aad_anest CHAR(1) DEFAULT '', "
        Query = Query & " aad_after CHAR(1) DEFAULT '', "
        Query = Query & " aad_autopsy CHAR(1) DEFAULT '', "
        Query = Query & " aad_yesno CHAR(1) DEFAULT '', "
        Query = Query & " aad_folymd VARCHAR(8) DEFAULT '', "
        Query = Query & " aad_recymd VARCHAR(8) DEFAULT '', "
        Query = Query & " aad_resi VARCHAR(50) DEFAULT '', "
        Query = Query & " aad_staff VARCHAR(50) DEFAULT '', "
        Query = Query & " aad_rra VARCHAR(50) DEFAULT '', "
        Query = Query & " aad_username VARCHAR(20) DEFAULT '', "
        Query = Query & " aad_etc1 VARCHAR(255) DEFAULT '', "
        Query = Query & " aad_etc2 VARCHAR(255) DEFAULT '', "
        Query = Query & " aad_etc3 VARCHAR(255) DEFAULT '', "
        Query = Query & " aad_etc4 VARCHAR(255) DEFAULT '', "
        Query = Query & " aad_etc5 VARCHAR(255) DEFAULT '', "
        Query = Query & " PRIMARY KEY ( aad_auto ), "
        ' The seven-column index serves filters that begin with aad_ymd. Because only a leftmost
        ' prefix of the index is usable, a search by aad_chart or aad_jumin alone does not benefit
        ' from it.
        Query = Query & " INDEX aadindex ( aad_ymd, aad_chart, aad_yuhyung, aad_suname, aad_jumin, aad_jinchal,  aad_ibymd ))"


        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(Query)
        DB_EXECUTE(myCon, Query, DbName)
    End Sub


    ''' <summary>
    ''' Here a matching row in _dataTable triggers an upgrade of the existing table. Each missing
    ''' column or index is detected on its own and added by a separate statement, so repeated runs
    ''' add only what is still missing. isLog is passed only to Logs, whose text forms the leading
    ''' columns and the primary-key clause of a new table.
    ''' </summary>
    Public Sub KardexCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String, Optional ByVal isLog As Boolean = False)
        Dim Query As String = ""
        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
            '맞는거
        Else
            '아니면 패스
            If FieldExist(DbName, tbName, "kar_rtf") = False Then        'kar_rtf 컬럼이 없다면..
                Query = " ALTER TABLE " & tbName & " "
                Query = Query & " ADD kar_rtf TEXT "

                DB_EXECUTE(myCon, Query, DbName)
            End If

            If FieldExist(DbName, tbName, "kar_pasthistoryrtf") = False Then        'kar_pasthistoryrtf 컬럼이 없다면..
                Query = " ALTER TABLE " & tbName & " "
                Query = Query & " ADD kar_pasthistoryrtf TEXT "

                DB_EXECUTE(myCon, Query, DbName)
            End If
            ' The two index checks are independent, so a table missing only one of kardexindex2
            ' and kadex_index_00 gets just that one added.
            If IndexExist(DbName, tbName, "kardexindex2") = False Then
                Query = $" ALTER TABLE {DbName}.{tbName} "
                Query = Query & " ADD INDEX kardexindex2 ( kar_chart ) "
                DB_EXECUTE(myCon, Query, DbName)
            End If

            If IndexExist(DbName, tbName, "kadex_index_00") = False Then
                Query = $" ALTER TABLE {DbName}.{tbName} "
                Query = Query & " ADD INDEX kadex_index_00 ( kar_chart, kar_ibymd, kar_ymd, kar_saup ) "
                DB_EXECUTE(myCon, Query, DbName)
            End If

            ' kar_bigo2 is placed after kar_bigo and kar_rtf2 after kar_rtf. The AFTER kar_rtf
            ' clause needs kar_rtf to exist, which the first step of this branch ensures, so that
            ' step must stay ahead of this one. Only kar_bigo2's presence is checked, and both
            ' columns are added in the single statement.
            If FieldExist(DbName, tbName, "kar_bigo2") = False Then
                Query = $" ALTER TABLE {DbName}.{tbName} " & vbCrLf &
                    "               ADD kar_bigo2 TEXT AFTER kar_bigo," & vbCrLf &
                    "               ADD kar_rtf2 TEXT AFTER kar_rtf "
                DB_EXECUTE(myCon, Query, DbName)
            End If


            ' Returning here keeps the existing-table path from reaching the CREATE statement
            ' below.
            Return
        End If

        ' Logs receives the column prefix "kar" and the isLog flag, and supplies the text spliced
        ' into the statement below.
        Dim sp As New Logs("kar", isLog)


        ' The fragments from sp are inserted with nothing after them. GetField_NonText must
        ' therefore end where the next column clause can follow, and GetPrimary must end where the
        ' INDEX clauses can follow, or the statement is malformed.
        Query = " " & vbCrLf &
            $"                CREATE TABLE IF NOT EXISTS {DbName}.{tbName} (  " & vbCrLf &
            $"                {sp.GetField_NonText}" & vbCrLf &
            "                kar_itauto BIGINT NOT NULL," & vbCrLf &
            "                kar_ibymd VARCHAR(8) DEFAULT ''," & vbCrLf &
            "                kar_ymd VARCHAR(8) NOT NULL," & vbCrLf &
            "                kar_shift VARCHAR(1) NOT NULL," & vbCrLf &
            "                kar_saup VARCHAR(2) DEFAULT ''," & vbCrLf &
            "                kar_chart VARCHAR(8) NOT NULL," & vbCrLf &
            "                kar_yuhyung CHAR(2) NOT NULL," & vbCrLf &
            "                kar_suname VARCHAR(50) NOT NULL," & vbCrLf &
            "                kar_check CHAR(1) DEFAULT ''," & vbCrLf &
            "                kar_nai VARCHAR(3) DEFAULT ''," & vbCrLf &
            "                kar_sex VARCHAR(1) DEFAULT ''," & vbCrLf &
            "                kar_jumin VARCHAR(48) DEFAULT ''," & vbCrLf &
            "                kar_jinchal VARCHAR(2) DEFAULT ''," & vbCrLf &
            "                kar_bscode VARCHAR(13) DEFAULT ''," & vbCrLf &
            "                kar_hd INTEGER DEFAULT 0," & vbCrLf &
            "                kar_opymd VARCHAR(8) NOT NULL," & vbCrLf &
            "                kar_pod INTEGER DEFAULT 0," & vbCrLf &
            "                kar_opname VARCHAR(255) NOT NULL," & vbCrLf &
            "                kar_pasthistory TEXT," & vbCrLf &
            "                kar_bigo TEXT," & vbCrLf &
            "                kar_bigo2 TEXT," & vbCrLf &
            "                kar_outnurse VARCHAR(255) DEFAULT ''," & vbCrLf &
            "                kar_outnursesign MEDIUMBLOB," & vbCrLf &
            "                kar_innurse VARCHAR(255) DEFAULT ''," & vbCrLf &
            "                kar_innursesign MEDIUMBLOB," & vbCrLf &
            "                kar_username VARCHAR(20) DEFAULT ''," & vbCrLf &
            "                kar_etc1 VARCHAR(255) DEFAULT ''," & vbCrLf &
            "                kar_etc2 VARCHAR(255) DEFAULT ''," & vbCrLf &
            "                kar_etc3 VARCHAR(255) DEFAULT ''," & vbCrLf &
            "                kar_etc4 VARCHAR(255) DEFAULT ''," & vbCrLf &
            "                kar_etc5 VARCHAR(255) DEFAULT ''," & vbCrLf &
            "                kar_rtf TEXT," & vbCrLf &
            "                kar_rtf2 TEXT," & vbCrLf &
            "                kar_pasthistoryrtf TEXT," & vbCrLf &
            $"                {sp.GetPrimary}" & vbCrLf &
            "                INDEX kardexindex ( kar_ymd, kar_saup, kar_chart, kar_yuhyung, kar_suname, kar_jumin )," & vbCrLf &
            "                INDEX kardexindex2 ( kar_chart )," & vbCrLf &
            "                INDEX kadex_index_00 ( kar_chart, kar_ibymd, kar_ymd, kar_saup )" & vbCrLf &
            "                )"

        'kar_itauto => 만약 키커리의 고유번호를 참조해야될경우 일련번호로 변환해서 비교해야함

        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(Query)
        ' A new table already has kar_bigo2, kar_rtf, kar_rtf2, kar_pasthistoryrtf, kardexindex2
        ' and kadex_index_00. On a later run the upgrade branch therefore finds each of them and
        ' adds nothing.
        DB_EXECUTE(myCon, Query, DbName)
    End Sub

    ''' <summary>
    ''' Uses the same _dataTable check as the public creators. On an existing table it runs up to
    ''' four guarded ALTER statements, and otherwise it builds the full definition with Logs text
    ''' around the column list.
    ''' </summary>
    Private Sub HMdCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)        '의사기록소견부 테이블 생성
        Dim Query As String = ""

        ' isLog is worked out here rather than passed in: it is True only when DbName equals
        ' "cs2002log", and it is then handed to Logs.
        Dim isLog As Boolean = DbName = "cs2002log"
        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
            '맞는거
        Else
            '아니면 패스
            If FieldExist(DbName, tbName, "md_dc") = False Then       'md_dc 컬럼이 없다면..
                Query = " ALTER TABLE " & DbName & "." & tbName & " "
                ' The old primary key is dropped while md_auto is added FIRST and made the new
                ' primary key in the same ALTER. MySQL requires an AUTO_INCREMENT column to be
                ' part of a key, so adding md_auto in a separate statement before the key would
                ' fail. MySQL numbers the existing rows when the column is added.
                Query = Query & " DROP PRIMARY KEY,"

                Query = Query & " ADD md_auto BIGINT NOT NULL AUTO_INCREMENT FIRST, "
                ' NOT NULL with DEFAULT '0' lets md_dc be added to a table that already holds
                ' rows, each of which receives '0'.
                Query = Query & " ADD md_dc VARCHAR(1) NOT NULL DEFAULT '0', "
                Query = Query & " ADD md_sign1 MEDIUMBLOB, "
                Query = Query & " ADD md_sign2 MEDIUMBLOB, "
                Query = Query & " ADD md_sign3 MEDIUMBLOB, "
                Query = Query & " ADD md_sign4 MEDIUMBLOB, "
                Query = Query & " ADD md_sign5 MEDIUMBLOB, "
                Query = Query & " ADD md_sign6 MEDIUMBLOB, "
                Query = Query & " ADD md_cert1 TEXT, "
                Query = Query & " ADD md_cert2 TEXT, "
                Query = Query & " ADD md_cert3 TEXT, "
                Query = Query & " ADD md_cert4 TEXT, "
                Query = Query & " ADD md_cert5 TEXT, "
                Query = Query & " ADD md_cert6 TEXT, "
                Query = Query & " ADD md_etc6 VARCHAR(255) DEFAULT '', "
                Query = Query & " ADD md_etc7 VARCHAR(255) DEFAULT '', "
                Query = Query & " ADD md_etc8 VARCHAR(255) DEFAULT '', "
                Query = Query & " ADD md_etc9 VARCHAR(255) DEFAULT '', "
                Query = Query & " ADD md_etc10 VARCHAR(255) DEFAULT '', "
                Query = Query & " ADD PRIMARY KEY ( md_auto ), "
                Query = Query & " ADD INDEX emrmdindex ( md_saup, md_chart, md_ibymd, md_ymd, md_dup, md_dc ) "

                DB_EXECUTE(myCon, Query, DbName)
            End If

            ' Runs whether or not the md_dc step above ran, so a table upgraded earlier but still
            ' lacking this index gets it here.
            If IndexExist(DbName, tbName, "emrmdindex2") = False Then
                Query = " ALTER TABLE " & DbName & "." & tbName & " "
                Query = Query & " ADD INDEX emrmdindex2 ( md_chart, md_ibymd, md_ymd, md_jyauto, md_yscode, md_dc ) "
                DB_EXECUTE(myCon, Query, DbName)
            End If

            ' Independent of the other index checks, so each missing index is added on its own.
            If IndexExist(DbName, tbName, "emrmdindex3") = False Then
                Query = " ALTER TABLE " & DbName & "." & tbName & " "
                Query = Query & " ADD INDEX emrmdindex3 ( md_saup, md_chart, md_ymd, md_jyauto, md_dc ) "
                DB_EXECUTE(myCon, Query, DbName)
            End If

            ' FieldTypeExist compares md_yscode's current type with VARCHAR(20), and any other
            ' result triggers the MODIFY that widens the column in place.
            If FieldTypeExist(DbName, tbName, "md_yscode", "VARCHAR(20)") = False Then
                Query = " ALTER TABLE " & tbName & " "
                Query = Query & " MODIFY md_yscode VARCHAR(20) NOT NULL "
                DB_EXECUTE(myCon, Query, DbName)
            End If
            ' Returning ends the upgrade path before the CREATE statement is built.
            Return
        End If

        ' The leading columns come from sp.GetField, whereas KardexCreate uses GetField_NonText;
        ' the statement relies on that text ending where md_saup's clause can follow.
        Dim sp As New Logs("md", isLog)
        '뉴인터페이스에서 최초 파일생성시....
        Query = " " & vbCrLf &
            $"CREATE TABLE IF NOT EXISTS {DbName}.{tbName} ( " & vbCrLf &
            $"{sp.GetField}" & vbCrLf &
            "md_saup VARCHAR(2) NOT NULL, " & vbCrLf &
            "md_chart VARCHAR(8) NOT NULL, " & vbCrLf &
            "md_ibymd VARCHAR(8) NOT NULL, " & vbCrLf &
            "md_ymd VARCHAR(8) NOT NULL, " & vbCrLf &
            "md_dup INTEGER NOT NULL, " & vbCrLf &
            "md_teymd VARCHAR(8) DEFAULT '', " & vbCrLf &
            "md_yuhyung VARCHAR(2) DEFAULT '', " & vbCrLf &
            "md_bscode VARCHAR(9) DEFAULT '', " & vbCrLf &
            "md_jinchal VARCHAR(2) DEFAULT '', " & vbCrLf &
            "md_suname VARCHAR(50) DEFAULT '', " & vbCrLf &
            "md_jumin VARCHAR(48) DEFAULT '', " & vbCrLf &
            "md_nurse VARCHAR(10) DEFAULT '', " & vbCrLf &
            "md_weymd VARCHAR(8) DEFAULT '', " & vbCrLf &
            "md_ilto VARCHAR(8) DEFAULT '', " & vbCrLf &
            "md_haesu INTEGER DEFAULT 0, " & vbCrLf &
            "md_hcode VARCHAR(2) DEFAULT '', " & vbCrLf &
            "md_mcode VARCHAR(2) DEFAULT '', " & vbCrLf &
            "md_yongbup VARCHAR(100) DEFAULT '', " & vbCrLf &
            "md_chamgo VARCHAR(255) DEFAULT '', " & vbCrLf &
            "md_yscode VARCHAR(20) DEFAULT '',  " & vbCrLf &
            "md_chk1 VARCHAR(1) DEFAULT '', " & vbCrLf &
            "md_user1 VARCHAR(10) DEFAULT '', " & vbCrLf &
            "md_time1 VARCHAR(8) DEFAULT '', " & vbCrLf &
            "md_chk2 VARCHAR(1) DEFAULT '', " & vbCrLf &
            "md_user2 VARCHAR(10) DEFAULT '', " & vbCrLf &
            "md_time2 VARCHAR(8) DEFAULT '', " & vbCrLf &
            "md_chk3  VARCHAR(1) DEFAULT '', " & vbCrLf &
            "md_user3 VARCHAR(10) DEFAULT '', " & vbCrLf &
            "md_time3 VARCHAR(8) DEFAULT '', " & vbCrLf &
            "md_chk4 VARCHAR(1) DEFAULT '', " & vbCrLf &
            "md_user4 VARCHAR(10) DEFAULT '', " & vbCrLf &
            "md_time4 VARCHAR(8) DEFAULT '', " & vbCrLf &
            "md_chk5 VARCHAR(1) DEFAULT '', " & vbCrLf &
            "md_user5 VARCHAR(10) DEFAULT '', " & vbCrLf &
            "md_time5 VARCHAR(8) DEFAULT '', " & vbCrLf &
            "md_chk6 VARCHAR(1) DEFAULT '', " & vbCrLf &
            "md_user6 VARCHAR(10) DEFAULT '', " & vbCrLf &
            "md_time6 VARCHAR(6) DEFAULT '', " & vbCrLf &
            "md_username VARCHAR(20) DEFAULT '', " & vbCrLf &
            "md_jyauto BIGINT DEFAULT 0, " & vbCrLf &
            "md_etc1 VARCHAR(255) DEFAULT '', " & vbCrLf &
            "md_etc2 VARCHAR(255) DEFAULT '', " & vbCrLf &
            "md_etc3 VARCHAR(255) DEFAULT '', " & vbCrLf &
            "md_etc4 VARCHAR(255) DEFAULT '', " & vbCrLf &
            "md_etc5 VARCHAR(255) DEFAULT '', " & vbCrLf &
            "md_dc VARCHAR(1) NOT NULL DEFAULT '0'," & vbCrLf &
            "md_sign1 MEDIUMBLOB, " & vbCrLf &
            "md_sign2 MEDIUMBLOB, " & vbCrLf &
            "md_sign3 MEDIUMBLOB, " & vbCrLf &
            "md_sign4 MEDIUMBLOB, " & vbCrLf &
            "md_sign5 MEDIUMBLOB, " & vbCrLf &
            "md_sign6 MEDIUMBLOB, " & vbCrLf &
            "md_cert1 TEXT, " & vbCrLf &
            "md_cert2 TEXT, " & vbCrLf &
            "md_cert3 TEXT, " & vbCrLf &
            "md_cert4 TEXT, " & vbCrLf &
            "md_cert5 TEXT, " & vbCrLf &
            "md_cert6 TEXT, " & vbCrLf &
            "md_etc6 VARCHAR(255) DEFAULT '', " & vbCrLf &
            "md_etc7 VARCHAR(255) DEFAULT '', " & vbCrLf &
            "md_etc8 VARCHAR(255) DEFAULT '', " & vbCrLf &
            "md_etc9 VARCHAR(255) DEFAULT '', " & vbCrLf &
            "md_etc10 VARCHAR(255) DEFAULT '', " & vbCrLf &
            $"{sp.GetPrimary}" & vbCrLf &
            "INDEX emrmdindex ( md_saup, md_chart, md_ibymd, md_ymd, md_dup, md_dc ), " & vbCrLf &
            "INDEX emrmdindex2 ( md_chart, md_ibymd, md_ymd, md_jyauto, md_yscode, md_dc ), " & vbCrLf &
            "INDEX emrmdindex3 ( md_saup, md_chart, md_ymd, md_jyauto, md_dc )) "

        'MySQL 관련 추가사항이면 아래줄 주석도 추가해주세요.
        'MSSQL 관련 추가사항이여도 아래줄 주석도 추가해주세요.
        'Type Changed md_yscode VARCHAR(9) DEFAULT '', => VARCHAR(20)
        'VARCHAR(9) 인 경우 비급여 수가코드가 9자리를 초과하는 경우가 발생할 수 있음.

        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(Query)
        ' A table created here already has md_dc, the sign and cert columns, md_etc6 to md_etc10,
        ' md_yscode as VARCHAR(20) and all three emrmdindex indexes, so the upgrade branch finds
        ' these on later runs.
        DB_EXECUTE(myCon, Query, DbName)
    End Sub
End Class
