' Builds or upgrades a set of MySQL tables, one private routine per table, each given an open
' connection, a database name and a table name. Each routine first looks up the name pair in the
' cached _dataTable catalog. With no catalog it issues no SQL. With a matching row it runs only
' the column, type and index upgrades that FieldExist, FieldTypeExist or IndexExist report as
' missing. With no row it issues a CREATE TABLE IF NOT EXISTS carrying the full layout. Because
' the catalog picks the path, a table created in one call receives its upgrades only on a later
' call, once the catalog lists it.
Option Strict Off
Option Explicit On

Imports MySql.Data.MySqlClient

Partial Public Class clsConnection

    ''' <summary>
    ''' Ensures the sigag_ table exists with the sigag_enctype flag column. An existing table
    ''' without that column gets a single ALTER that both adds the flag with default 'Y' and
    ''' redefines sigag_jumin as VARCHAR(48) NOT NULL, so the two changes succeed or fail together.
    ''' A new table is created already holding both.
    ''' </summary>
    Private Sub SigagsogenCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strQuery As String

        strQuery = ""
        With Me
            ' Without a catalog the routine has no way to test whether the table exists, so it
            ' returns before building any statement, creating and upgrading nothing.
            If _dataTable Is Nothing Then
                Exit Sub
            Else
                ' The filter matches rows whose 데이터베이스 and 테이블명 columns equal DbName and tbName.
                ' Zero matches fall through the empty Then branch to the CREATE below; one or more
                ' matches run the upgrade steps and exit. Example: DbName emr with tbName
                ' sigagsogen yields the filter 데이터베이스 = 'emr' AND 테이블명 = 'sigagsogen'.
                If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
                Else
                    ' Only sigag_enctype is tested. Once it exists, the sigag_jumin change is
                    ' taken as done too and is never applied again.
                    If (FieldExist(DbName, tbName, "sigag_enctype") = False) Then
                        strQuery = " ALTER TABLE " & tbName & " "
                        ' Adding a column with a DEFAULT fills every existing row with 'Y', the
                        ' same value a new row gets when no value is given.
                        strQuery = strQuery & " ADD sigag_enctype VARCHAR(1) DEFAULT 'Y', "
                        strQuery = strQuery & " MODIFY sigag_jumin VARCHAR(48) NOT NULL "
                        DB_EXECUTE(myCon, strQuery, DbName)
                    End If
                    ' Leaving here keeps a table the catalog already lists from also reaching the
                    ' CREATE statement below.
                    Exit Sub
                End If
            End If
        End With

        ' Reached only when the catalog has no row for the pair. IF NOT EXISTS turns the statement
        ' into a no-op rather than an error when the table exists but the catalog lacks it; no
        ' upgrade runs in that call.
        strQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        strQuery = strQuery & " sigag_num VARCHAR(20) NOT NULL, "
        strQuery = strQuery & " sigag_chartnum VARCHAR(8) NOT NULL, "
        strQuery = strQuery & " sigag_saupkiho VARCHAR(2) DEFAULT '' , "
        strQuery = strQuery & " sigag_suname VARCHAR(50) DEFAULT '' , "
        ' Created at 48 characters, the same width the upgrade path gives sigag_jumin in older
        ' tables.
        strQuery = strQuery & " sigag_jumin VARCHAR(48) DEFAULT '' , "
        strQuery = strQuery & " sigag_jinryo VARCHAR(20) DEFAULT '', "
        strQuery = strQuery & " sigag_yuhyung VARCHAR(20) DEFAULT '', "
        strQuery = strQuery & " sigag_juso VARCHAR(200) DEFAULT '', "
        strQuery = strQuery & " sigag_tel VARCHAR(20) DEFAULT '', "
        strQuery = strQuery & " sigag_balhang VARCHAR(8) DEFAULT '', "
        strQuery = strQuery & " sigag_dan1 VARCHAR(1) DEFAULT '', "
        strQuery = strQuery & " sigag_dan2 VARCHAR(1) DEFAULT '', "
        strQuery = strQuery & " sigag_dan3 VARCHAR(1) DEFAULT '', "
        strQuery = strQuery & " sigag_dan4 VARCHAR(1) DEFAULT '', "
        strQuery = strQuery & " sigag_dan5 VARCHAR(1) DEFAULT '', "
        strQuery = strQuery & " sigag_dan6 VARCHAR(1) DEFAULT '', "
        strQuery = strQuery & " sigag_dan7 VARCHAR(1) DEFAULT '', "
        strQuery = strQuery & " sigag_dan8 VARCHAR(1) DEFAULT '', "
        strQuery = strQuery & " sigag_dan9 VARCHAR(1) DEFAULT '', "
        strQuery = strQuery & " sigag_dan10 VARCHAR(2) DEFAULT '', "
        strQuery = strQuery & " sigag_eye1 VARCHAR(40) DEFAULT '', "
        strQuery = strQuery & " sigag_eye2 VARCHAR(40) DEFAULT '', "
        strQuery = strQuery & " sigag_eye3 VARCHAR(40) DEFAULT '', "
        strQuery = strQuery & " sigag_eye4 VARCHAR(40) DEFAULT '', "
        strQuery = strQuery & " sigag_eye5 VARCHAR(40) DEFAULT '', "
        strQuery = strQuery & " sigag_eye6 VARCHAR(40) DEFAULT '', "
        strQuery = strQuery & " sigag_eye7 VARCHAR(40) DEFAULT '', "
        strQuery = strQuery & " sigag_eye8 VARCHAR(40) DEFAULT '', "
        strQuery = strQuery & " sigag_eye9 VARCHAR(40) DEFAULT '', "
        strQuery = strQuery & " sigag_eye10 VARCHAR(40) DEFAULT '', "
        strQuery = strQuery & " sigag_righteye VARCHAR(40) DEFAULT '', "
        strQuery = strQuery & " sigag_righteye1 VARCHAR(40) DEFAULT '', "
        strQuery = strQuery & " sigag_righteye2 VARCHAR(60) DEFAULT '', "
        strQuery = strQuery & " sigag_lefteye VARCHAR(40) DEFAULT '', "
        strQuery = strQuery & " sigag_lefteye1 VARCHAR(40) DEFAULT '', "
        strQuery = strQuery & " sigag_lefteye2 VARCHAR(60) DEFAULT '', "
        strQuery = strQuery & " sigag_Feelsayou VARCHAR(100) DEFAULT '', "
        strQuery = strQuery & " sigag_Feelsayou1 VARCHAR(100) DEFAULT '', "
        ' The TEXT column has no DEFAULT and allows NULL, so an insert that omits it stores NULL
        ' rather than an empty string.
        strQuery = strQuery & " sigag_Feelsayou2 TEXT, "
        strQuery = strQuery & " sigag_sph VARCHAR(20) DEFAULT '', "
        strQuery = strQuery & " sigag_sph1 VARCHAR(20) DEFAULT '', "
        strQuery = strQuery & " sigag_cyl VARCHAR(20) DEFAULT '', "
        strQuery = strQuery & " sigag_cyl1 VARCHAR(20) DEFAULT '', "
        strQuery = strQuery & " sigag_hosname3 VARCHAR(50) DEFAULT '', "
        strQuery = strQuery & " sigag_hosphone VARCHAR(15) DEFAULT '', "
        strQuery = strQuery & " sigag_meonheo VARCHAR(10) DEFAULT '', "
        strQuery = strQuery & " sigag_hosjuso VARCHAR(200) DEFAULT '', "
        strQuery = strQuery & " sigag_doctorname VARCHAR(20) DEFAULT '', "
        strQuery = strQuery & " sigag_username VARCHAR(50) DEFAULT '', "
        ' New rows default to 'Y', matching what the upgrade path writes into existing rows.
        strQuery = strQuery & " sigag_enctype VARCHAR(1) DEFAULT 'Y', "
        ' sigag_num alone is the key, so each value occurs once. The index named name repeats it
        ' together with sigag_chartnum, so filters on that leading pair can use it.
        strQuery = strQuery & " PRIMARY KEY (sigag_num), "
        strQuery = strQuery & " INDEX name (sigag_num, sigag_chartnum))"

        ' The CREATE text also goes to _dbEngineService.AppendEngineQuery, and before DB_EXECUTE,
        ' only when WSREC.DBEtc is exactly the string "4". For any other value, "3" or empty for
        ' example, only DB_EXECUTE runs. The ALTER statements on the upgrade path are never passed
        ' to that service in any routine here.
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(strQuery)
        DB_EXECUTE(myCon, strQuery, DbName)
    End Sub

    ''' <summary>
    ''' Ensures the hsm_ table, keyed by hsm_code, exists with hsm_convert and a 20-character
    ''' hsm_code. On an existing table the two upgrades are tested separately, so either can run
    ''' without the other.
    ''' </summary>
    Private Sub HsmCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strQuery As String

        strQuery = ""
        With Me
            If _dataTable Is Nothing Then
                Exit Sub
            Else
                If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
                Else
                    ' AFTER hsm_etc5 puts the new column in the position the CREATE layout gives
                    ' it. MySQL rejects the ALTER with an unknown-column error if hsm_etc5 is
                    ' absent. Existing rows receive 'N' through the DEFAULT.
                    If (FieldExist(DbName, tbName, "hsm_convert") = False) Then
                        strQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                        strQuery = strQuery & " ADD hsm_convert VARCHAR(1) DEFAULT 'N' AFTER hsm_etc5 "
                        DB_EXECUTE(myCon, strQuery, DbName)
                    End If

                    ' Runs whenever FieldTypeExist reports that hsm_code is not VARCHAR(20). The
                    ' MODIFY restates NOT NULL because a MODIFY replaces the whole column
                    ' definition, and hsm_code is the primary key.
                    If (FieldTypeExist(DbName, tbName, "hsm_code", "VARCHAR(20)") = False) Then
                        strQuery = " ALTER TABLE " & tbName & " "
                        strQuery = strQuery & " MODIFY hsm_code VARCHAR(20) NOT NULL "
                        DB_EXECUTE(myCon, strQuery, DbName)
                    End If
                    Exit Sub
                End If
            End If
        End With

        strQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        strQuery = strQuery & " hsm_code VARCHAR(20) NOT NULL  , "
        strQuery = strQuery & " hsm_myung VARCHAR(100) DEFAULT '', "
        strQuery = strQuery & " hsm_size VARCHAR(20) DEFAULT '', "
        ' hsm_kibonjego, hsm_maxsu, hsm_minsu and the hsm_lastib columns are VARCHAR with the text
        ' default '0', so arithmetic on them needs conversion. Only hsm_ibdanga, hsm_bodanga and
        ' hsm_ildanga are numeric DOUBLE columns.
        strQuery = strQuery & " hsm_kibonjego VARCHAR(5) DEFAULT '0', "
        strQuery = strQuery & " hsm_maxdanwi VARCHAR(15) DEFAULT '', "
        strQuery = strQuery & " hsm_maxsu VARCHAR(8) DEFAULT '0', "
        strQuery = strQuery & " hsm_kibondanwi VARCHAR(15) DEFAULT '', "
        strQuery = strQuery & " hsm_mindanwi VARCHAR(15) DEFAULT '', "
        strQuery = strQuery & " hsm_minsu VARCHAR(8) DEFAULT '0' , "
        strQuery = strQuery & " hsm_ibdanga DOUBLE DEFAULT 0, "
        strQuery = strQuery & " hsm_bodanga DOUBLE DEFAULT 0, "
        strQuery = strQuery & " hsm_ildanga DOUBLE DEFAULT 0, "
        strQuery = strQuery & " hsm_yongdo VARCHAR(20) DEFAULT '', "
        strQuery = strQuery & " hsm_sungbun VARCHAR(20) DEFAULT '', "
        strQuery = strQuery & " hsm_gmcode VARCHAR(5) DEFAULT '', "
        strQuery = strQuery & " hsm_stymd  VARCHAR(8) DEFAULT '', "
        strQuery = strQuery & " hsm_ltymd VARCHAR(8) DEFAULT '', "
        strQuery = strQuery & " hsm_lastib VARCHAR(5) DEFAULT '', "
        strQuery = strQuery & " hsm_lastibsu VARCHAR(5) DEFAULT '0', "
        strQuery = strQuery & " hsm_lastibdanga VARCHAR(8) DEFAULT '0', "
        strQuery = strQuery & " hsm_lastibdanwi VARCHAR(15) DEFAULT '', "
        strQuery = strQuery & " hsm_memo VARCHAR(255) DEFAULT '', "
        strQuery = strQuery & " hsm_username VARCHAR(20) DEFAULT '', "
        strQuery = strQuery & " hsm_etc1 VARCHAR(60) DEFAULT '',  "
        strQuery = strQuery & " hsm_etc2 VARCHAR(60) DEFAULT '', "
        strQuery = strQuery & " hsm_etc3 VARCHAR(60) DEFAULT '', "
        strQuery = strQuery & " hsm_etc4 VARCHAR(60) DEFAULT '', "
        strQuery = strQuery & " hsm_etc5 VARCHAR(60) DEFAULT '',  "
        strQuery = strQuery & " hsm_convert VARCHAR(1) DEFAULT 'N',  "
        ' hsm_code is the only key column, so the table holds one row per code.
        strQuery = strQuery & " PRIMARY KEY ( hsm_code ))  "

        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(strQuery)
        DB_EXECUTE(myCon, strQuery, DbName)
    End Sub

    ''' <summary>
    ''' Ensures the hcd_ table exists, keyed by the three parts hcd_gmgubun, hcd_gmcode and
    ''' hcd_smcode. Older tables get the hcd_convert flag, default 'N', placed directly after
    ''' hcd_username.
    ''' </summary>
    Private Sub HCdCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strQuery As String

        strQuery = ""
        With Me
            If _dataTable Is Nothing Then
                Exit Sub
            Else
                If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
                Else
                    If (FieldExist(DbName, tbName, "hcd_convert") = False) Then
                        strQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                        strQuery = strQuery & " ADD hcd_convert VARCHAR(1) DEFAULT 'N' AFTER hcd_username "
                        DB_EXECUTE(myCon, strQuery, DbName)
                    End If
                    Exit Sub
                End If
            End If
        End With

        strQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        strQuery = strQuery & " hcd_gmgubun VARCHAR(1) NOT NULL, "
        strQuery = strQuery & " hcd_gmcode VARCHAR(4) NOT NULL, "
        strQuery = strQuery & " hcd_smcode VARCHAR(8) NOT NULL, "
        strQuery = strQuery & " hcd_ymd VARCHAR(8) DEFAULT '', "
        ' hcd_danga has no DEFAULT and allows NULL, so an insert that omits it stores NULL, not 0.
        strQuery = strQuery & " hcd_danga DOUBLE, "
        strQuery = strQuery & " hcd_username VARCHAR(20) DEFAULT '', "
        strQuery = strQuery & " hcd_convert VARCHAR(1) DEFAULT 'N', "
        ' Each combination of the three parts occurs once. For example ('A','0001','00000001') and
        ' ('A','0001','00000002') can coexist, but a second ('A','0001','00000001') is rejected as
        ' a duplicate key.
        strQuery = strQuery & " PRIMARY KEY ( hcd_gmgubun, hcd_gmcode, hcd_smcode )) "

        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(strQuery)
        DB_EXECUTE(myCon, strQuery, DbName)
    End Sub

    ''' <summary>
    ''' Ensures the hcp_ table exists, keyed by hcp_ymd, hcp_ibgubun and the three-character
    ''' hcp_num. Older tables get hcp_convert after hcp_gmmyung, with 'N' filled into existing rows.
    ''' </summary>
    Private Sub HCpCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strQuery As String

        strQuery = ""
        With Me
            If _dataTable Is Nothing Then
                Exit Sub
            Else
                If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
                Else
                    If (FieldExist(DbName, tbName, "hcp_convert") = False) Then
                        strQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                        strQuery = strQuery & " ADD hcp_convert VARCHAR(1) DEFAULT 'N' AFTER hcp_gmmyung "
                        DB_EXECUTE(myCon, strQuery, DbName)
                    End If
                    Exit Sub
                End If
            End If
        End With

        strQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        strQuery = strQuery & " hcp_ymd VARCHAR(8) NOT NULL, "
        strQuery = strQuery & " hcp_ibgubun VARCHAR(1) NOT NULL, "
        strQuery = strQuery & " hcp_num VARCHAR(3) NOT NULL, "
        strQuery = strQuery & " hcp_gmgubun VARCHAR(1) DEFAULT '', "
        strQuery = strQuery & " hcp_gmcode VARCHAR(4) DEFAULT '', "
        strQuery = strQuery & " hcp_gmmyung VARCHAR(60) DEFAULT '', "
        strQuery = strQuery & " hcp_convert VARCHAR(1) DEFAULT 'N', "
        ' The key spans all three NOT NULL columns; hcp_gmgubun, hcp_gmcode and hcp_gmmyung are
        ' plain attributes and may repeat across rows.
        strQuery = strQuery & " PRIMARY KEY ( hcp_ymd, hcp_ibgubun, hcp_num)) "

        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(strQuery)
        DB_EXECUTE(myCon, strQuery, DbName)
    End Sub

    ''' <summary>
    ''' Ensures the hcj_ table exists. Older tables get two columns through separate checks:
    ''' hcj_smmyung directly after hcj_smcode, and hcj_convert directly after hcj_etc5. Each check
    ''' stands alone, so a table missing only one column gets only that one.
    ''' </summary>
    Private Sub HCJCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strQuery As String

        strQuery = ""
        With Me
            If _dataTable Is Nothing Then
                Exit Sub
            Else
                If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
                Else
                    ' hcj_smmyung is tested and added before hcj_convert, but neither placement
                    ' depends on the other column, so the two steps would also work in reverse
                    ' order.
                    If (FieldExist(DbName, tbName, "hcj_smmyung") = False) Then
                        strQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                        strQuery = strQuery & " ADD hcj_smmyung VARCHAR(255) DEFAULT '' AFTER hcj_smcode "
                        DB_EXECUTE(myCon, strQuery, DbName)
                    End If

                    If (FieldExist(DbName, tbName, "hcj_convert") = False) Then
                        strQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                        strQuery = strQuery & " ADD hcj_convert VARCHAR(1) DEFAULT 'N' AFTER hcj_etc5 "
                        DB_EXECUTE(myCon, strQuery, DbName)
                    End If

                    Exit Sub
                End If
            End If
        End With

        strQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        strQuery = strQuery & " hcj_ymd VARCHAR(8) NOT NULL, "
        strQuery = strQuery & " hcj_num VARCHAR(5) NOT NULL, "
        strQuery = strQuery & " hcj_gmgubun VARCHAR(1) NOT NULL, "
        strQuery = strQuery & " hcj_gmcode VARCHAR(4) NOT NULL, "
        ' hcj_dup is part of the key. The same hcj_smcode can therefore appear several times under
        ' one hcj_ymd, hcj_num, hcj_gmgubun and hcj_gmcode, provided each row has a different
        ' hcj_dup value, for example 1 and 2.
        strQuery = strQuery & " hcj_dup INTEGER NOT NULL, "
        strQuery = strQuery & " hcj_smcode VARCHAR(8) NOT NULL, "
        strQuery = strQuery & " hcj_smmyung VARCHAR(255) DEFAULT '', "
        strQuery = strQuery & " hcj_gubun VARCHAR(1) DEFAULT '', "
        strQuery = strQuery & " hcj_danwigubun VARCHAR(1) DEFAULT '', "
        strQuery = strQuery & " hcj_danwi VARCHAR(10) DEFAULT '', "
        ' hcj_su, hcj_danga and hcj_kumak allow NULL and have no default, so values omitted on
        ' insert become NULL rather than zero.
        strQuery = strQuery & " hcj_su INTEGER, "
        strQuery = strQuery & " hcj_danga DOUBLE, "
        strQuery = strQuery & " hcj_kumak DOUBLE, "
        strQuery = strQuery & " hcj_user VARCHAR(10) DEFAULT '', "
        strQuery = strQuery & " hcj_etc1 VARCHAR(60) DEFAULT '', "
        strQuery = strQuery & " hcj_etc2 VARCHAR(60) DEFAULT '', "
        strQuery = strQuery & " hcj_etc3 VARCHAR(60) DEFAULT '', "
        strQuery = strQuery & " hcj_etc4 VARCHAR(60) DEFAULT '', "
        strQuery = strQuery & " hcj_etc5 VARCHAR(60) DEFAULT '', "
        strQuery = strQuery & " hcj_convert VARCHAR(1) DEFAULT 'N', "
        strQuery = strQuery & " PRIMARY KEY ( hcj_ymd, hcj_num, hcj_gmgubun, hcj_gmcode, hcj_dup, hcj_smcode )) "

        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(strQuery)
        DB_EXECUTE(myCon, strQuery, DbName)
    End Sub

    ''' <summary>
    ''' Ensures the hkj_ table exists, keyed by hkj_ymd, hkj_num, hkj_gmgubun and hkj_gmcode. Older
    ''' tables get hkj_convert after hkj_chamgo, default 'N'.
    ''' </summary>
    Private Sub hKjCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strQuery As String

        strQuery = ""
        With Me
            If _dataTable Is Nothing Then
                Exit Sub
            Else
                If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
                Else
                    If (FieldExist(DbName, tbName, "hkj_convert") = False) Then
                        strQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                        strQuery = strQuery & " ADD hkj_convert VARCHAR(1) DEFAULT 'N' AFTER hkj_chamgo "
                        DB_EXECUTE(myCon, strQuery, DbName)
                    End If
                    Exit Sub
                End If
            End If
        End With

        strQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        strQuery = strQuery & " hkj_ymd VARCHAR(8) NOT NULL, "
        strQuery = strQuery & " hkj_num VARCHAR(5) NOT NULL, "
        strQuery = strQuery & " hkj_gmgubun VARCHAR(1) NOT NULL, "
        strQuery = strQuery & " hkj_gmcode VARCHAR(4) NOT NULL, "
        ' The four amount columns are DOUBLE without defaults, so an insert that omits one leaves
        ' NULL there. SQL SUM over such a column skips NULL rows instead of counting them as zero.
        strQuery = strQuery & " hkj_cardkumak DOUBLE, "
        strQuery = strQuery & " hkj_cashkumak DOUBLE, "
        strQuery = strQuery & " hkj_aumkumak DOUBLE, "
        strQuery = strQuery & " hkj_dckumak DOUBLE, "
        strQuery = strQuery & " hkj_mulnum VARCHAR(10) DEFAULT '', "
        strQuery = strQuery & " hkj_mulsu INTEGER, "
        strQuery = strQuery & " hkj_unim DOUBLE, "
        strQuery = strQuery & " hkj_chamgo VARCHAR(20) DEFAULT '', "
        strQuery = strQuery & " hkj_convert VARCHAR(1) DEFAULT 'N', "
        strQuery = strQuery & " PRIMARY KEY ( hkj_ymd, hkj_num, hkj_gmgubun, hkj_gmcode )) "

        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(strQuery)
        DB_EXECUTE(myCon, strQuery, DbName)
    End Sub

    ''' <summary>
    ''' Ensures the pg_ table exists with the document, signature, certificate and extra columns,
    ''' and with the emrpsyindex index. A newly created table still carries psyindex, so the index
    ''' swap in the upgrade branch runs on the first call after the catalog lists the table.
    ''' </summary>
    Private Sub PsyGroupTherapyCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strQuery As String

        strQuery = ""
        With Me
            If _dataTable Is Nothing Then
                Exit Sub
            Else
                If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
                Else
                    ' pg_docdate is the marker for the whole batch. If it is absent, all 15
                    ' columns from pg_docdate through pg_etc10 are added in one ALTER; if it
                    ' exists, none of them is tested. MySQL rejects the whole statement with a
                    ' duplicate-column error if any of the other 14 already exists.
                    If (FieldExist(DbName, tbName, "pg_docdate") = False) Then
                        strQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                        strQuery = strQuery & " ADD pg_docdate VARCHAR(20) DEFAULT '', "
                        strQuery = strQuery & " ADD pg_docuser VARCHAR(20) DEFAULT '', "
                        ' MEDIUMBLOB and TEXT columns get no DEFAULT, so existing rows hold NULL
                        ' in them after the ALTER.
                        strQuery = strQuery & " ADD pg_insign MEDIUMBLOB, "
                        strQuery = strQuery & " ADD pg_docsign MEDIUMBLOB, "
                        strQuery = strQuery & " ADD pg_upsign MEDIUMBLOB, "
                        strQuery = strQuery & " ADD pg_dcsign MEDIUMBLOB, "
                        strQuery = strQuery & " ADD pg_incert TEXT, "
                        strQuery = strQuery & " ADD pg_doccert TEXT, "
                        strQuery = strQuery & " ADD pg_upcert TEXT, "
                        strQuery = strQuery & " ADD pg_dccert TEXT, "
                        strQuery = strQuery & " ADD pg_etc6 VARCHAR(255) DEFAULT '', "
                        strQuery = strQuery & " ADD pg_etc7 VARCHAR(255) DEFAULT '', "
                        strQuery = strQuery & " ADD pg_etc8 VARCHAR(255) DEFAULT '', "
                        strQuery = strQuery & " ADD pg_etc9 VARCHAR(255) DEFAULT '', "
                        strQuery = strQuery & " ADD pg_etc10 VARCHAR(255) DEFAULT '' "
                        DB_EXECUTE(myCon, strQuery, DbName)
                    End If
                    ' emrpsyindex covers the same four columns as psyindex. It is added first and
                    ' psyindex dropped second, so an index on those columns stays in place between
                    ' the two statements. MySQL fails the DROP INDEX if psyindex does not exist on
                    ' the table.
                    If (IndexExist(DbName, tbName, "emrpsyindex") = False) Then
                        strQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                        strQuery = strQuery & " ADD INDEX emrpsyindex ( pg_gubun, pg_ymd, pg_dup, pg_cancel ) "
                        DB_EXECUTE(myCon, strQuery, DbName)
                        strQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                        strQuery = strQuery & " DROP INDEX psyindex "
                        DB_EXECUTE(myCon, strQuery, DbName)
                    End If
                    Exit Sub
                End If
            End If
        End With

        strQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        ' MySQL requires an AUTO_INCREMENT column to be indexed as a key, which PRIMARY KEY (
        ' pg_auto ) below provides. Each insert that leaves pg_auto out receives the next value.
        strQuery = strQuery & " pg_auto DOUBLE NOT NULL AUTO_INCREMENT, "
        strQuery = strQuery & " pg_gubun VARCHAR(9) DEFAULT '', "
        strQuery = strQuery & " pg_cancel VARCHAR(1) DEFAULT '0', "
        strQuery = strQuery & " pg_ymd VARCHAR(8) DEFAULT '', "
        strQuery = strQuery & " pg_dup INTEGER DEFAULT 0, "
        strQuery = strQuery & " pg_stime VARCHAR(8) DEFAULT '', "
        strQuery = strQuery & " pg_etime VARCHAR(8) DEFAULT '', "
        strQuery = strQuery & " pg_jinchal VARCHAR(2) DEFAULT '', "
        strQuery = strQuery & " pg_groupindex VARCHAR(1) DEFAULT '', "
        strQuery = strQuery & " pg_group VARCHAR(10) DEFAULT '', "
        strQuery = strQuery & " pg_groupname VARCHAR(100) DEFAULT '', "
        strQuery = strQuery & " pg_place TEXT, "
        strQuery = strQuery & " pg_host VARCHAR(100) DEFAULT '', "
        strQuery = strQuery & " pg_assistant VARCHAR(100) DEFAULT '', "
        strQuery = strQuery & " pg_program VARCHAR(255) DEFAULT '', "
        strQuery = strQuery & " pg_theme VARCHAR(255) DEFAULT '', "
        strQuery = strQuery & " pg_content TEXT, "
        strQuery = strQuery & " pg_contentrtf TEXT, "
        strQuery = strQuery & " pg_persons VARCHAR(255) DEFAULT '', "
        strQuery = strQuery & " pg_indate VARCHAR(20) DEFAULT '', "
        strQuery = strQuery & " pg_username VARCHAR(20) DEFAULT '', "
        strQuery = strQuery & " pg_update VARCHAR(20) DEFAULT '', "
        strQuery = strQuery & " pg_updateuser VARCHAR(20) DEFAULT '', "
        strQuery = strQuery & " pg_cadate VARCHAR(20) DEFAULT '', "
        strQuery = strQuery & " pg_canceluser VARCHAR(20) DEFAULT '', "
        strQuery = strQuery & " pg_etc1 VARCHAR(255) DEFAULT '', "
        strQuery = strQuery & " pg_etc2 VARCHAR(255) DEFAULT '', "
        strQuery = strQuery & " pg_etc3 VARCHAR(255) DEFAULT '', "
        strQuery = strQuery & " pg_etc4 VARCHAR(255) DEFAULT '', "
        strQuery = strQuery & " pg_etc5 VARCHAR(255) DEFAULT '', "
        strQuery = strQuery & " pg_docdate VARCHAR(20) DEFAULT '', "
        strQuery = strQuery & " pg_docuser VARCHAR(20) DEFAULT '', "
        strQuery = strQuery & " pg_insign MEDIUMBLOB, "
        strQuery = strQuery & " pg_docsign MEDIUMBLOB, "
        strQuery = strQuery & " pg_upsign MEDIUMBLOB, "
        strQuery = strQuery & " pg_dcsign MEDIUMBLOB, "
        strQuery = strQuery & " pg_incert TEXT, "
        strQuery = strQuery & " pg_doccert TEXT, "
        strQuery = strQuery & " pg_upcert TEXT, "
        strQuery = strQuery & " pg_dccert TEXT, "
        strQuery = strQuery & " pg_etc6 VARCHAR(255) DEFAULT '', "
        strQuery = strQuery & " pg_etc7 VARCHAR(255) DEFAULT '', "
        strQuery = strQuery & " pg_etc8 VARCHAR(255) DEFAULT '', "
        strQuery = strQuery & " pg_etc9 VARCHAR(255) DEFAULT '', "
        strQuery = strQuery & " pg_etc10 VARCHAR(255) DEFAULT '', "
        strQuery = strQuery & " PRIMARY KEY ( pg_auto ), "
        ' New tables are created with psyindex, not emrpsyindex. The upgrade branch replaces it on
        ' a later call by adding emrpsyindex and then dropping psyindex.
        strQuery = strQuery & " INDEX psyindex ( pg_gubun, pg_ymd, pg_dup, pg_cancel )) "

        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(strQuery)
        DB_EXECUTE(myCon, strQuery, DbName)
    End Sub

    ''' <summary>
    ''' Ensures the ps_ table exists with the document column batch, a 20-character ps_yscode and
    ''' three emrpsyindex indexes, each upgrade guarded by its own check. New tables are created
    ''' with emrpsyindex and emrpsyindex2 only, so emrpsyindex3 is added by the upgrade branch once
    ''' the catalog lists the table.
    ''' </summary>
    Private Sub PsySingleTherapyCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strQuery As String

        strQuery = ""
        With Me
            If _dataTable Is Nothing Then
                Exit Sub
            Else
                If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
                Else
                    ' As with the pg_ table, ps_docdate is the marker for all 15 columns, which
                    ' are added together in one statement.
                    If (FieldExist(DbName, tbName, "ps_docdate") = False) Then
                        strQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                        strQuery = strQuery & " ADD ps_docdate VARCHAR(20) DEFAULT '', "
                        strQuery = strQuery & " ADD ps_docuser VARCHAR(20) DEFAULT '', "
                        strQuery = strQuery & " ADD ps_insign MEDIUMBLOB, "
                        strQuery = strQuery & " ADD ps_docsign MEDIUMBLOB, "
                        strQuery = strQuery & " ADD ps_upsign MEDIUMBLOB, "
                        strQuery = strQuery & " ADD ps_dcsign MEDIUMBLOB, "
                        strQuery = strQuery & " ADD ps_incert TEXT, "
                        strQuery = strQuery & " ADD ps_doccert TEXT, "
                        strQuery = strQuery & " ADD ps_upcert TEXT, "
                        strQuery = strQuery & " ADD ps_dccert TEXT, "
                        strQuery = strQuery & " ADD ps_etc6 VARCHAR(255) DEFAULT '', "
                        strQuery = strQuery & " ADD ps_etc7 VARCHAR(255) DEFAULT '', "
                        strQuery = strQuery & " ADD ps_etc8 VARCHAR(255) DEFAULT '', "
                        strQuery = strQuery & " ADD ps_etc9 VARCHAR(255) DEFAULT '', "
                        strQuery = strQuery & " ADD ps_etc10 VARCHAR(255) DEFAULT '' "
                        DB_EXECUTE(myCon, strQuery, DbName)
                    End If
                    ' Adds the nine-column emrpsyindex, led by ps_gubun and ps_pgauto, and then
                    ' drops psyindex. The drop is reached only when emrpsyindex was missing, so a
                    ' table created by this routine, which already has emrpsyindex, never attempts
                    ' it.
                    If (IndexExist(DbName, tbName, "emrpsyindex") = False) Then
                        strQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                        strQuery = strQuery & " ADD INDEX emrpsyindex ( ps_gubun, ps_pgauto, ps_saup, ps_weibgu, ps_chart, ps_jinchal, ps_ymd, ps_dup, ps_cancel ) "
                        DB_EXECUTE(myCon, strQuery, DbName)
                        strQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                        strQuery = strQuery & " DROP INDEX psyindex "
                        DB_EXECUTE(myCon, strQuery, DbName)
                    End If
                    ' Matches emrpsyindex without ps_pgauto. Through the leftmost-prefix rule,
                    ' queries filtering on ps_gubun, ps_saup and the following columns can use it
                    ' without supplying a ps_pgauto value.
                    If (IndexExist(DbName, tbName, "emrpsyindex2") = False) Then
                        strQuery = " ALTER TABLE psysingletherapy "
                        strQuery = strQuery & " ADD INDEX emrpsyindex2 (ps_gubun, ps_saup, ps_weibgu, ps_chart, ps_jinchal, ps_ymd, ps_dup, ps_cancel) "
                        DB_EXECUTE(myCon, strQuery, DbName)
                    End If
                    ' Redefines ps_yscode as VARCHAR(20) NOT NULL whenever FieldTypeExist reports
                    ' a different type. Under MySQL strict mode, existing NULL values in the
                    ' column make this MODIFY fail.
                    If (FieldTypeExist(DbName, tbName, "ps_yscode", "VARCHAR(20)") = False) Then
                        strQuery = " ALTER TABLE " & tbName & " "
                        strQuery = strQuery & " MODIFY ps_yscode VARCHAR(20) NOT NULL "
                        DB_EXECUTE(myCon, strQuery, DbName)
                    End If
                    ' A two-column index on ps_chart and ps_ymd. It is the only index in this
                    ' routine that leads with ps_chart, so lookups by chart and date can use it
                    ' without ps_gubun.
                    If (IndexExist(DbName, tbName, "emrpsyindex3") = False) Then
                        strQuery = " ALTER TABLE psysingletherapy "
                        strQuery = strQuery & " ADD INDEX emrpsyindex3(ps_chart, ps_ymd) "
                        DB_EXECUTE(myCon, strQuery, DbName)
                    End If
                    Exit Sub
                End If
            End If
        End With

        strQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        strQuery = strQuery & " ps_auto DOUBLE NOT NULL AUTO_INCREMENT, "
        ' ps_pgauto, and ps_jyauto further down, are NOT NULL with no default, so inserts must
        ' supply both. Under MySQL strict mode an omitted value is rejected.
        strQuery = strQuery & " ps_pgauto DOUBLE NOT NULL, "
        strQuery = strQuery & " ps_gubun VARCHAR(9) DEFAULT '', "
        strQuery = strQuery & " ps_cancel VARCHAR(1) DEFAULT '0', "
        strQuery = strQuery & " ps_saup VARCHAR(2) DEFAULT '', "
        strQuery = strQuery & " ps_weibgu VARCHAR(1) DEFAULT '', "
        strQuery = strQuery & " ps_chart VARCHAR(8) DEFAULT '', "
        strQuery = strQuery & " ps_jinchal VARCHAR(2) DEFAULT '', "
        strQuery = strQuery & " ps_ymd VARCHAR(8) DEFAULT '', "
        strQuery = strQuery & " ps_dup INTEGER DEFAULT 0, "
        strQuery = strQuery & " ps_stime VARCHAR(8) DEFAULT '', "
        strQuery = strQuery & " ps_etime VARCHAR(8) DEFAULT '', "
        strQuery = strQuery & " ps_suname VARCHAR(50) DEFAULT '', "
        strQuery = strQuery & " ps_ibymd VARCHAR(8) DEFAULT '', "
        strQuery = strQuery & " ps_sex VARCHAR(1) DEFAULT '', "
        ' ps_age is an INTEGER defaulting to 0, so a row inserted without an age reads as 0 rather
        ' than NULL.
        strQuery = strQuery & " ps_age INTEGER DEFAULT 0, "
        strQuery = strQuery & " ps_bscode VARCHAR(12) DEFAULT '', "
        strQuery = strQuery & " ps_groupindex VARCHAR(1) DEFAULT '', "
        strQuery = strQuery & " ps_group VARCHAR(10) DEFAULT '', "
        strQuery = strQuery & " ps_groupname VARCHAR(100) DEFAULT '', "
        strQuery = strQuery & " ps_program VARCHAR(255) DEFAULT '', "
        strQuery = strQuery & " ps_theme VARCHAR(255) DEFAULT '', "
        strQuery = strQuery & " ps_content TEXT, "
        strQuery = strQuery & " ps_contentrtf TEXT, "
        strQuery = strQuery & " ps_yscode VARCHAR(20) DEFAULT '', "
        strQuery = strQuery & " ps_ysmyung VARCHAR(255) DEFAULT '', "
        strQuery = strQuery & " ps_jyauto DOUBLE NOT NULL, "
        strQuery = strQuery & " ps_indate VARCHAR(20) DEFAULT '', "
        strQuery = strQuery & " ps_username VARCHAR(20) DEFAULT '', "
        strQuery = strQuery & " ps_update VARCHAR(20) DEFAULT '', "
        strQuery = strQuery & " ps_updateuser VARCHAR(20) DEFAULT '', "
        strQuery = strQuery & " ps_cadate VARCHAR(20) DEFAULT '', "
        strQuery = strQuery & " ps_canceluser VARCHAR(20) DEFAULT '', "
        strQuery = strQuery & " ps_etc1 VARCHAR(255) DEFAULT '', "
        strQuery = strQuery & " ps_etc2 VARCHAR(255) DEFAULT '', "
        strQuery = strQuery & " ps_etc3 VARCHAR(255) DEFAULT '', "
        strQuery = strQuery & " ps_etc4 VARCHAR(255) DEFAULT '', "
        strQuery = strQuery & " ps_etc5 VARCHAR(255) DEFAULT '', "
        strQuery = strQuery & " ps_docdate VARCHAR(20) DEFAULT '', "
        strQuery = strQuery & " ps_docuser VARCHAR(20) DEFAULT '', "
        strQuery = strQuery & " ps_insign MEDIUMBLOB, "
        strQuery = strQuery & " ps_docsign MEDIUMBLOB, "
        strQuery = strQuery & " ps_upsign MEDIUMBLOB, "
        strQuery = strQuery & " ps_dcsign MEDIUMBLOB, "
        strQuery = strQuery & " ps_incert TEXT, "
        strQuery = strQuery & " ps_doccert TEXT, "
        strQuery = strQuery & " ps_upcert TEXT, "
        strQuery = strQuery & " ps_dccert TEXT, "
        strQuery = strQuery & " ps_etc6 VARCHAR(255) DEFAULT '', "
        strQuery = strQuery & " ps_etc7 VARCHAR(255) DEFAULT '', "
        strQuery = strQuery & " ps_etc8 VARCHAR(255) DEFAULT '', "
        strQuery = strQuery & " ps_etc9 VARCHAR(255) DEFAULT '', "
        strQuery = strQuery & " ps_etc10 VARCHAR(255) DEFAULT '', "
        ' ps_auto, like pg_auto, is a DOUBLE AUTO_INCREMENT column and becomes a valid key through
        ' this PRIMARY KEY clause.
        strQuery = strQuery & " PRIMARY KEY ( ps_auto ), "
        strQuery = strQuery & " INDEX emrpsyindex ( ps_gubun, ps_pgauto, ps_saup, ps_weibgu, ps_chart, ps_jinchal, ps_ymd, ps_dup, ps_cancel ), "
        strQuery = strQuery & " INDEX emrpsyindex2 (ps_gubun, ps_saup, ps_weibgu, ps_chart, ps_jinchal, ps_ymd, ps_dup, ps_cancel)) "

        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(strQuery)
        DB_EXECUTE(myCon, strQuery, DbName)
    End Sub

End Class
