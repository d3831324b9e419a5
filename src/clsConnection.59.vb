' Creates or updates the MySQL tables for documents, SMS, KakaoBiz messaging, code mappings, birth
' records and similar forms, one private Sub per table. Each Sub first checks the in-memory
' _dataTable for a row whose database-name and table-name columns match DbName and tbName. If such
' a row exists, the table counts as present: some Subs stop there, and others check columns or
' indexes with FieldExist, FieldTypeExist or IndexExist and run ALTER statements to bring it up to
' date. If no row matches, the Sub builds a CREATE TABLE IF NOT EXISTS statement, passes it to
' _dbEngineService.AppendEngineQuery (always for the two Kakao tables, otherwise only when
' WSREC.DBEtc is "4"), and then runs it through DB_EXECUTE. So _dataTable must be loaded before
' any of these Subs is called, and when it is Nothing every Sub does nothing at all.
Option Strict Off
Option Explicit On

Imports MySql.Data.MySqlClient
Partial Public Class clsConnection




#Region " MySQLTable Create "


    ''' <summary>
    ''' Creates the general document table with fixed identifying columns and fifty generic
    ''' doc_col1..doc_col50 text slots. An existing table is left as it is, because this Sub has no
    ''' column or index update step.
    ''' </summary>
    Private Sub IlbanDocCreate(myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim SQL As String = ""

        ' With no table list loaded there is no way to tell whether the table exists, so the Sub
        ' runs no SQL at all.
        If _dataTable Is Nothing Then Exit Sub

        ' The filter pins both names, so with DbName "db1" and tbName "t1" it becomes a match on
        ' 'db1' and 't1'. A table of the same name in another database does not count as present.
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length > 0 Then
            Exit Sub
        End If

        ' The table name is qualified with DbName, so the statement targets that database whatever
        ' the connection's default is. IF NOT EXISTS stops a second run from failing if the table
        ' appears after _dataTable was loaded.
        SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        SQL &= " doc_gubun VARCHAR(1) NOT NULL, "
        SQL &= " doc_num VARCHAR(10) NOT NULL, "
        SQL &= " doc_saup VARCHAR(2) , "
        SQL &= " doc_chart VARCHAR(8) NOT NULL, "
        ' doc_jumin is part of the primary key and is declared NOT NULL, so every row needs a
        ' value here, along with doc_gubun, doc_num and doc_chart.
        SQL &= " doc_jumin VARCHAR(48) NOT NULL, "
        SQL &= " doc_name VARCHAR(50) DEFAULT '', "
        SQL &= " doc_yuhyung VARCHAR(2) DEFAULT '', "
        SQL &= " doc_jinchal VARCHAR(2) DEFAULT '', "
        SQL &= " doc_juso VARCHAR(255) DEFAULT '', "
        SQL &= " doc_col1 VARCHAR(255) DEFAULT '', "
        SQL &= " doc_col2 VARCHAR(255) DEFAULT '', "
        SQL &= " doc_col3 VARCHAR(255) DEFAULT '', "
        SQL &= " doc_col4 VARCHAR(255) DEFAULT '', "
        SQL &= " doc_col5 VARCHAR(255) DEFAULT '', "
        SQL &= " doc_col6 VARCHAR(255) DEFAULT '', "
        SQL &= " doc_col7 VARCHAR(255) DEFAULT '', "
        SQL &= " doc_col8 VARCHAR(255) DEFAULT '', "
        SQL &= " doc_col9 VARCHAR(255) DEFAULT '', "
        SQL &= " doc_col10 VARCHAR(255) DEFAULT '', "
        SQL &= " doc_col11 VARCHAR(255) DEFAULT '', "
        SQL &= " doc_col12 VARCHAR(255) DEFAULT '', "
        SQL &= " doc_col13 VARCHAR(255) DEFAULT '', "
        SQL &= " doc_col14 VARCHAR(255) DEFAULT '', "
        SQL &= " doc_col15 VARCHAR(255) DEFAULT '', "
        SQL &= " doc_col16 VARCHAR(255) DEFAULT '', "
        SQL &= " doc_col17 VARCHAR(255) DEFAULT '', "
        SQL &= " doc_col18 VARCHAR(255) DEFAULT '', "
        SQL &= " doc_col19 VARCHAR(255) DEFAULT '', "
        SQL &= " doc_col20 VARCHAR(255) DEFAULT '', "
        SQL &= " doc_col21 VARCHAR(255) DEFAULT '', "
        SQL &= " doc_col22 VARCHAR(255) DEFAULT '', "
        SQL &= " doc_col23 VARCHAR(255) DEFAULT '', "
        SQL &= " doc_col24 VARCHAR(255) DEFAULT '', "
        SQL &= " doc_col25 VARCHAR(255) DEFAULT '', "
        SQL &= " doc_col26 VARCHAR(255) DEFAULT '', "
        SQL &= " doc_col27 VARCHAR(255) DEFAULT '', "
        SQL &= " doc_col28 VARCHAR(255) DEFAULT '', "
        SQL &= " doc_col29 VARCHAR(255) DEFAULT '', "
        SQL &= " doc_col30 VARCHAR(255) DEFAULT '', "
        SQL &= " doc_col31 VARCHAR(255) DEFAULT '', "
        SQL &= " doc_col32 VARCHAR(255) DEFAULT '', "
        SQL &= " doc_col33 VARCHAR(255) DEFAULT '', "
        SQL &= " doc_col34 VARCHAR(255) DEFAULT '', "
        SQL &= " doc_col35 VARCHAR(255) DEFAULT '', "
        SQL &= " doc_col36 VARCHAR(255) DEFAULT '', "
        SQL &= " doc_col37 VARCHAR(255) DEFAULT '', "
        SQL &= " doc_col38 VARCHAR(255) DEFAULT '', "
        SQL &= " doc_col39 VARCHAR(255) DEFAULT '', "
        SQL &= " doc_col40 VARCHAR(255) DEFAULT '', "
        SQL &= " doc_col41 VARCHAR(255) DEFAULT '', "
        SQL &= " doc_col42 VARCHAR(255) DEFAULT '', "
        SQL &= " doc_col43 VARCHAR(255) DEFAULT '', "
        SQL &= " doc_col44 VARCHAR(255) DEFAULT '', "
        SQL &= " doc_col45 VARCHAR(255) DEFAULT '', "
        SQL &= " doc_col46 VARCHAR(255) DEFAULT '', "
        SQL &= " doc_col47 VARCHAR(255) DEFAULT '', "
        SQL &= " doc_col48 VARCHAR(255) DEFAULT '', "
        SQL &= " doc_col49 VARCHAR(255) DEFAULT '', "
        SQL &= " doc_col50 VARCHAR(255) DEFAULT '', "
        ' Because of the four-column composite key, the same doc_gubun and doc_num may repeat for
        ' different doc_chart or doc_jumin values, but the full combination must be unique.
        SQL &= " PRIMARY KEY ( doc_gubun, doc_num, doc_chart, doc_jumin )) "

        ' The statement is also handed to the engine service only in this mode. It is still
        ' executed below in every case.
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(SQL)
        End If

        ' Execution comes after the optional AppendEngineQuery call, so the service receives the
        ' text before the table is actually created.
        DB_EXECUTE(myCon, SQL, DbName)

    End Sub

    ''' <summary>
    ''' Manages the SMS send list. New tables get all columns and indexes at once. Existing ones are
    ''' upgraded so that sms_msg becomes TEXT and the click and center indexes exist.
    ''' </summary>
    Private Sub BrSMSListCreate(myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SQL As String = ""


        If _dataTable Is Nothing Then Exit Sub

        ' For an existing table only upgrade steps run. The Exit Sub at the end of this branch
        ' keeps the CREATE below from being built.
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length > 0 Then

            ' When FieldTypeExist does not report sms_msg as TEXT, the column is converted so that
            ' long messages fit.
            If FieldTypeExist(DbName, tbName, "sms_msg", "TEXT") = False Then

                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                SQL = SQL & " MODIFY sms_msg TEXT "
                DB_EXECUTE(myCon, SQL, DbName)

            End If

            ' Only smsindex_00 is checked, but both smsindex_00 and smsindex_01 are added in one
            ' ALTER. The pair is treated as present or absent together. The table name is not
            ' prefixed with DbName here, so MySQL resolves it against the connection's default
            ' database.
            If IndexExist(DbName, tbName, "smsindex_00") = False Then
                SQL = $" 
        ALTER TABLE {tbName} 
        ADD INDEX smsindex_00 ( sms_click ),
        ADD INDEX smsindex_01 ( sms_center ) "
                DB_EXECUTE(myCon, SQL, DbName)
            End If

            ' Leaving here keeps the CREATE statement from being built for a table that already
            ' exists.
            Exit Sub

        End If

        ' sms_auto is a BIGINT AUTO_INCREMENT primary key, so MySQL assigns row identity and
        ' inserts can leave it out.
        SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        SQL &= " sms_auto BIGINT NOT NULL AUTO_INCREMENT, "
        SQL &= " sms_saup VARCHAR(2) NOT NULL, "
        SQL &= " sms_jogun VARCHAR(2) NOT NULL, "
        SQL &= " sms_jogun1 VARCHAR(8) DEFAULT '', "
        SQL &= " sms_num DOUBLE NOT NULL, "
        SQL &= " sms_sendymd VARCHAR(14) NOT NULL, "
        SQL &= " sms_reserve VARCHAR(1) NOT NULL, "
        SQL &= " sms_chart VARCHAR(8) NOT NULL, "
        SQL &= " sms_name VARCHAR(50) NOT NULL, "
        SQL &= " sms_hptel VARCHAR(15) NOT NULL, "
        SQL &= " sms_dup INTEGER NOT NULL, "
        SQL &= " sms_msg TEXT, "
        SQL &= " sms_regymd DATETIME , "
        SQL &= " sms_sender VARCHAR(20) DEFAULT '', "
        SQL &= " sms_sendtel VARCHAR(15) DEFAULT '', "
        SQL &= " sms_click VARCHAR(1) DEFAULT '', "
        SQL &= " sms_center VARCHAR(1) DEFAULT '', "
        SQL &= " sms_etc1 VARCHAR(255) DEFAULT '', "
        SQL &= " sms_etc2 VARCHAR(255) DEFAULT '', "
        SQL &= " sms_etc3 VARCHAR(255) DEFAULT '', "
        SQL &= " sms_etc4 VARCHAR(255) DEFAULT '', "
        SQL &= " sms_etc5 VARCHAR(255) DEFAULT '', "
        SQL &= " PRIMARY KEY ( sms_auto ), "
        ' The composite smsindex covers send date, reservation flag, chart, phone and dup columns
        ' in that order. Lookups that filter on sms_sendymd first can use it.
        SQL &= " INDEX smsindex ( sms_sendymd, sms_reserve, sms_chart, sms_hptel, sms_dup ), "
        ' These two indexes match the ones the upgrade branch adds, so new and upgraded tables end
        ' up with the same index names.
        SQL &= " INDEX smsindex_00 ( sms_click ), "
        SQL &= " INDEX smsindex_01 ( sms_center ) "
        SQL &= " ) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(SQL)
        End If

        DB_EXECUTE(myCon, SQL, DbName)
    End Sub

    ''' <summary>
    ''' Manages the SMS message template table keyed by msg_code. Existing tables get the
    ''' msg_default flag column if it is missing.
    ''' </summary>
    Private Sub SMSMsgCreate(myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SQL As String = ""


        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length > 0 Then


            ' When FieldTypeExist does not report msg_default as CHAR(1), the column is added
            ' right after msg_message. The NOT NULL DEFAULT '' gives existing rows an empty value.
            If FieldTypeExist(DbName, tbName, "msg_default", "CHAR(1)") = False Then

                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                SQL = SQL & " ADD msg_default CHAR(1) NOT NULL DEFAULT '' AFTER msg_message "
                DB_EXECUTE(myCon, SQL, DbName)

            End If

            Exit Sub

        End If

        ' The fresh definition already includes msg_default in the same position the upgrade
        ' places it, so both paths produce the same column order.
        SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        SQL &= " msg_code VARCHAR(5) NOT NULL, "
        SQL &= " msg_myung VARCHAR(30) NOT NULL DEFAULT '', "
        SQL &= " msg_message VARCHAR(255) NOT NULL DEFAULT '', "
        SQL &= " msg_default CHAR(1) NOT NULL DEFAULT '', "
        SQL &= " PRIMARY KEY( msg_code ))"

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(SQL)
        End If

        DB_EXECUTE(myCon, SQL, DbName)
    End Sub

    ''' <summary>
    ''' Manages the table keyed by sms_yscode, sms_hcode and sms_mcode. Existing tables have
    ''' sms_yscode widened to VARCHAR(20).
    ''' </summary>
    Private Sub SMSYjCreate(myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SQL As String = ""


        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length > 0 Then

            ' sms_yscode is part of the primary key, so the MODIFY keeps it NOT NULL. The ALTER
            ' uses the bare table name, which MySQL resolves against the connection's default
            ' database.
            If FieldTypeExist(DbName, tbName, "sms_yscode", "VARCHAR(20)") = False Then
                SQL = " ALTER TABLE " & tbName & " "
                SQL = SQL & " MODIFY sms_yscode VARCHAR(20) NOT NULL "
                DB_EXECUTE(myCon, SQL, DbName)
            End If

            Exit Sub

        End If

        ' The three-column key allows one sms_yscode to map to many hcode/mcode pairs. Each exact
        ' triple may appear only once.
        SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        SQL &= " sms_yscode VARCHAR(20) NOT NULL, "
        SQL &= " sms_hcode VARCHAR(2) NOT NULL, "
        SQL &= " sms_mcode VARCHAR(2) NOT NULL, "
        SQL &= " sms_myung VARCHAR(20) NOT NULL, "
        SQL &= " sms_etc1 VARCHAR(255) DEFAULT '', "
        SQL &= " sms_etc2 VARCHAR(255) DEFAULT '', "
        SQL &= " sms_etc3 VARCHAR(255) DEFAULT '', "
        SQL &= " sms_etc4 VARCHAR(255) DEFAULT '', "
        SQL &= " sms_etc5 VARCHAR(255) DEFAULT '', "
        SQL &= " PRIMARY KEY ( sms_yscode, sms_hcode, sms_mcode) )"

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(SQL)
        End If

        DB_EXECUTE(myCon, SQL, DbName)
    End Sub

    ''' <summary>
    ''' Creates the automatic SMS send settings table. An existing table is not altered.
    ''' </summary>
    Private Sub SMSAutoSendCreate(myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SQL As String = ""


        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length > 0 Then
            Exit Sub
        End If

        ' All columns except sas_auto have defaults (empty string or 0), so a row can be inserted
        ' with any subset of settings. sas_auto is generated by AUTO_INCREMENT.
        SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        SQL &= " sas_auto BIGINT NOT NULL AUTO_INCREMENT, "
        SQL &= " sas_saup VARCHAR(2) DEFAULT '', "
        SQL &= " sas_jogun VARCHAR(2) DEFAULT '', "
        SQL &= " sas_jogun1 VARCHAR(8) DEFAULT '', "
        SQL &= " sas_type VARCHAR(1) DEFAULT '', "
        SQL &= " sas_termday INTEGER DEFAULT 0, "
        SQL &= " sas_termhour INTEGER DEFAULT 0, "
        SQL &= " sas_sendtime VARCHAR(8) DEFAULT '', "
        SQL &= " sas_name VARCHAR(255) DEFAULT '', "
        SQL &= " sas_msg VARCHAR(255) DEFAULT '', "
        SQL &= " sas_sender VARCHAR(255) DEFAULT '', "
        SQL &= " sas_sendtel VARCHAR(20) DEFAULT '', "
        SQL &= " sas_etc1 VARCHAR(255) DEFAULT '', "
        SQL &= " sas_etc2 VARCHAR(255) DEFAULT '', "
        SQL &= " sas_etc3 VARCHAR(255) DEFAULT '', "
        SQL &= " sas_etc4 VARCHAR(255) DEFAULT '', "
        SQL &= " sas_etc5 VARCHAR(255) DEFAULT '', "
        SQL &= " PRIMARY KEY ( sas_auto )) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(SQL)
        End If

        DB_EXECUTE(myCon, SQL, DbName)
    End Sub

    ''' <summary>
    ''' Creates the KakaoBiz message list table. This Sub has no upgrade path for an existing table.
    ''' </summary>
    Private Sub kakaobizmsglistCreate(myCon As MySqlConnection, ByVal DbNAme As String, ByVal tbName As String)

        Dim SQL As String = ""

        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbNAme, tbName)).Length > 0 Then
            Exit Sub
        End If


        ' kbm_sendstat defaults to '0', so new rows start in that state unless the insert sets it.
        ' kbm_senddate has no NOT NULL and may stay NULL until it is filled in.
        SQL = $" CREATE TABLE IF NOT EXISTS {DbNAme}.{tbName} (
             kbm_auto INTEGER NOT NULL AUTO_INCREMENT,
             kbm_senddate VARCHAR(19),
             kbm_sendstat VARCHAR(1) NOT NULL DEFAULT '0',
             kbm_rphone VARCHAR(20) NOT NULL,
             kbm_tempcode VARCHAR(20) NOT NULL,
             kbm_msg TEXT,
             kbm_reserved VARCHAR(1) NOT NULL,
             kbm_button1 TEXT,
             kbm_button2 TEXT,
             kbm_button3 TEXT,
             kbm_button4 TEXT,
             kbm_button5 TEXT,
             kbm_etc1 VARCHAR(255) DEFAULT '',
             kbm_etc2 VARCHAR(255) DEFAULT '',
             kbm_etc3 VARCHAR(255) DEFAULT '',
             kbm_etc4 VARCHAR(255) DEFAULT '',
             kbm_etc5 VARCHAR(255) DEFAULT '',
             PRIMARY KEY (kbm_auto)) "

        ' Unlike most Subs here, the statement is passed to AppendEngineQuery on every call, with
        ' no WSREC.DBEtc check.
        _dbEngineService.AppendEngineQuery(SQL)

        DB_EXECUTE(myCon, SQL, DbNAme)

    End Sub

    ''' <summary>
    ''' Creates the KakaoBiz template table keyed by kbt_code, with five name/path/type link groups.
    ''' An existing table is not touched.
    ''' </summary>
    Private Sub KakaoBizTemplateCreate(myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SQL As String = ""

        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length > 0 Then
            Exit Sub
        End If

        ' Every column is NOT NULL and none has a DEFAULT. Inserts therefore need to supply a
        ' value for each one, including the unused link slots and the etc columns.
        SQL = $" CREATE TABLE IF NOT EXISTS {DbName}.{tbName} ( 
             kbt_code VARCHAR(8) NOT NULL, 
             kbt_title VARCHAR(20) NOT NULL,
             kbt_yuhyung VARCHAR(2) NOT NULL,
             kbt_content TEXT NOT NULL,
             kbt_addcontent TEXT NOT NULL,
             kbt_admsg TEXT NOT NULL,
             kbt_link1name VARCHAR(20) NOT NULL,
             kbt_link1path VARCHAR(255) NOT NULL,
             kbt_link1type VARCHAR(2) NOT NULL,
             kbt_link2name VARCHAR(20) NOT NULL,
             kbt_link2path VARCHAR(255) NOT NULL,
             kbt_link2type VARCHAR(2) NOT NULL,
             kbt_link3name VARCHAR(20) NOT NULL,
             kbt_link3path VARCHAR(255) NOT NULL,
             kbt_link3type VARCHAR(2) NOT NULL,
             kbt_link4name VARCHAR(20) NOT NULL,
             kbt_link4path VARCHAR(255) NOT NULL,
             kbt_link4type VARCHAR(2) NOT NULL,
             kbt_link5name VARCHAR(20) NOT NULL,
             kbt_link5path VARCHAR(255) NOT NULL,
             kbt_link5type VARCHAR(2) NOT NULL,
             kbt_use CHAR(1) NOT NULL,
             kbt_etc1 VARCHAR(255) NOT NULL,
             kbt_etc2 VARCHAR(255) NOT NULL,
             kbt_etc3 VARCHAR(255) NOT NULL,
             kbt_etc4 VARCHAR(255) NOT NULL,
             kbt_etc5 VARCHAR(255) NOT NULL,
             PRIMARY KEY (kbt_code)) "

        ' As with the message list, this is passed to the engine service without any WSREC.DBEtc
        ' condition.
        _dbEngineService.AppendEngineQuery(SQL)

        DB_EXECUTE(myCon, SQL, DbName)
    End Sub

    ''' <summary>
    ''' Manages the code-mapping table keyed by vis_vcode, vis_gubun, vis_skcode and vis_dup.
    ''' Existing tables are brought up to date with vis_skcode2, vis_pathogen and the visindex1 and
    ''' visindex2 indexes.
    ''' </summary>
    Private Sub VcodeInSkCreate(myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim SQL As String = ""

        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length > 0 Then

            ' When vis_skcode2 is missing, one ALTER adds both new columns after vis_etc3 and both
            ' indexes. The steps below then act only on whatever is still out of date.
            If FieldExist(DbName, tbName, "vis_skcode2") = False Then
                SQL = " ALTER TABLE " & tbName & " "
                SQL = SQL & " ADD vis_skcode2 VARCHAR(6) DEFAULT '' AFTER vis_etc3, "
                SQL = SQL & " ADD vis_pathogen VARCHAR(10) DEFAULT '' AFTER vis_skcode2, "
                SQL = SQL & " ADD INDEX visindex1(vis_skcode), "
                SQL = SQL & " ADD INDEX visindex2(vis_skcode2) "
                DB_EXECUTE(myCon, SQL, DbName)
            End If
            ' Brings vis_skcode2 to VARCHAR(6) when FieldTypeExist does not report that type, for
            ' example on a table where the column was created with another length.
            If Not FieldTypeExist(DbName, tbName, "vis_skcode2", "VARCHAR(6)") Then
                SQL = $"
                ALTER TABLE {tbName}
                MODIFY COLUMN vis_skcode2 VARCHAR(6) DEFAULT ''"
                DB_EXECUTE(myCon, SQL, DbName)
            End If

            ' The indexes are checked one at a time, so a table that already has one of them only
            ' receives the other.
            If Not IndexExist(DbName, tbName, "visindex1") Then
                SQL = $"
                ALTER TABLE {tbName}
                ADD INDEX visindex1(vis_skcode)"
                DB_EXECUTE(myCon, SQL, DbName)
            End If

            If Not IndexExist(DbName, tbName, "visindex2") Then
                SQL = $"
                ALTER TABLE {tbName}
                ADD INDEX visindex2(vis_skcode2)"
                DB_EXECUTE(myCon, SQL, DbName)
            End If

            Exit Sub

        End If

        ' New tables get vis_skcode2 and vis_pathogen and both indexes in their final form,
        ' matching what the upgrade steps produce.
        SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        SQL &= " vis_vcode VARCHAR(8) NOT NULL, "
        SQL &= " vis_gubun VARCHAR(1) NOT NULL, "
        SQL &= " vis_skcode VARCHAR(6) NOT NULL, "
        SQL &= " vis_dup INTEGER NOT NULL, "
        SQL &= " vis_vmyung VARCHAR(255) DEFAULT '', "
        SQL &= " vis_skmyung VARCHAR(255) DEFAULT '', "
        SQL &= " vis_etc1 VARCHAR(255) DEFAULT '', "
        SQL &= " vis_etc2 VARCHAR(255) DEFAULT '', "
        SQL &= " vis_etc3 VARCHAR(255) DEFAULT '', "
        SQL &= " vis_skcode2 VARCHAR(6) DEFAULT '', "
        SQL &= " vis_pathogen VARCHAR(10) DEFAULT '', "
        ' With vis_dup in the key, the same vcode, gubun and skcode combination can be stored more
        ' than once under different vis_dup values.
        SQL &= " PRIMARY KEY ( vis_vcode, vis_gubun, vis_skcode, vis_dup ), "
        SQL &= " INDEX visindex1(vis_skcode), "
        SQL &= " INDEX visindex2(vis_skcode2) "
        SQL &= " ) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(SQL)
        End If

        DB_EXECUTE(myCon, SQL, DbName)
    End Sub

    ''' <summary>
    ''' Creates the birth record table keyed by eborn_num. An existing table is not altered.
    ''' </summary>
    Private Sub EngbornCreate(myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim SQL As String = ""

        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length > 0 Then
            Exit Sub
        End If

        SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        SQL &= " eborn_num VARCHAR(20) NOT NULL, "
        SQL &= " eborn_chartnum VARCHAR(8) DEFAULT '', "
        SQL &= " eborn_saupkiho VARCHAR(2) DEFAULT '', "
        SQL &= " eborn_mothername VARCHAR(20) DEFAULT '', "
        SQL &= " eborn_motherborn VARCHAR(8) DEFAULT '', "
        SQL &= " eborn_motherpost VARCHAR(6) DEFAULT '', "
        SQL &= " eborn_tel VARCHAR(20) DEFAULT '', "
        SQL &= " eborn_fathername VARCHAR(20) DEFAULT '', "
        SQL &= " eborn_fatherborn VARCHAR(8) DEFAULT '', "
        SQL &= " eborn_palce VARCHAR(200) DEFAULT '', "
        SQL &= " eborn_ymd VARCHAR(8) DEFAULT '', "
        SQL &= " eborn_hm VARCHAR(4) DEFAULT '', "
        SQL &= " eborn_gender VARCHAR(2) DEFAULT '', "
        SQL &= " eborn_babyname VARCHAR(20) DEFAULT '', "
        SQL &= " eborn_weight VARCHAR(6) DEFAULT '', "
        SQL &= " eborn_balhang VARCHAR(8) DEFAULT '', "
        SQL &= " eborn_meonheo VARCHAR(10) DEFAULT '', "
        SQL &= " eborn_doctorname VARCHAR(20) DEFAULT '', "
        SQL &= " eborn_yuhyung VARCHAR(2) DEFAULT '', "
        SQL &= " eborn_user VARCHAR(10) DEFAULT '', "
        SQL &= " eborn_motherpalce VARCHAR(20) DEFAULT '', "
        SQL &= " eborn_fatherpalce VARCHAR(20) DEFAULT '', "
        SQL &= " eborn_motherjuso VARCHAR(200) DEFAULT '',"
        SQL &= " eborn_email VARCHAR(20) DEFAULT '', "
        SQL &= " eborn_Physician TEXT, "
        SQL &= " PRIMARY KEY ( eborn_num ), "
        ' The secondary index named "name" covers eborn_num followed by eborn_chartnum.
        SQL &= " INDEX name ( eborn_num, eborn_chartnum )) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(SQL)
        End If

        DB_EXECUTE(myCon, SQL, DbName)
    End Sub

    ''' <summary>
    ''' Creates the site list table keyed by sl_gubun and sl_code. This Sub only ever creates the
    ''' table and never alters it.
    ''' </summary>
    Private Sub SiteListCreate(myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SQL As String = ""


        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length > 0 Then
            Exit Sub
        End If

        ' The composite key lets the same sl_code appear under different sl_gubun values.
        SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        SQL &= " sl_gubun VARCHAR(1) NOT NULL, "
        SQL &= " sl_code VARCHAR(10) NOT NULL, "
        SQL &= " sl_site VARCHAR(100) DEFAULT '', "
        SQL &= " sl_tel VARCHAR(20) DEFAULT '', "
        SQL &= " sl_etc1 VARCHAR(255) DEFAULT '', "
        SQL &= " sl_etc2 VARCHAR(255) DEFAULT '', "
        SQL &= " sl_etc3 VARCHAR(255) DEFAULT '', "
        SQL &= " PRIMARY KEY ( sl_gubun, sl_code )) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(SQL)
        End If

        DB_EXECUTE(myCon, SQL, DbName)
    End Sub

    ''' <summary>
    ''' Manages the form table keyed by gnro_num. Existing tables without gnro_enctype get that
    ''' column, and gnro_sujumin is set to VARCHAR(48) in the same step.
    ''' </summary>
    Private Sub GnrojindanCreate(myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim SQL As String = ""

        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length > 0 Then

            ' Only the absence of gnro_enctype triggers this upgrade. A table that already has it
            ' is assumed to have the widened gnro_sujumin too, so the column is not checked
            ' separately.
            If FieldExist(DbName, tbName, "gnro_enctype") = False Then
                ' Both changes go in one ALTER so they apply together. The new column's DEFAULT
                ' 'Y' fills existing rows with 'Y'. The table name here is not prefixed with
                ' DbName.
                SQL = " ALTER TABLE " & tbName & " "
                SQL = SQL & " ADD gnro_enctype VARCHAR(1) DEFAULT 'Y', "
                SQL = SQL & " MODIFY gnro_sujumin VARCHAR(48) NOT NULL "
                DB_EXECUTE(myCon, SQL, DbName)
            End If
            Exit Sub

        End If

        ' The fresh definition already holds gnro_sujumin at 48 characters and gnro_enctype with
        ' default 'Y', so new tables need none of the upgrade above.
        SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        SQL &= " gnro_num VARCHAR(20) NOT NULL, "
        SQL &= " gnro_chartnum VARCHAR(8) DEFAULT '', "
        SQL &= " gnro_saupkiho VARCHAR(2) DEFAULT '', "
        SQL &= " gnro_suname VARCHAR(50) DEFAULT '', "
        SQL &= " gnro_sujumin VARCHAR(48) DEFAULT '', "
        SQL &= " gnro_born VARCHAR(8) DEFAULT '', "
        SQL &= " gnro_neyong1 VARCHAR(50) DEFAULT '', "
        SQL &= " gnro_neyong2 VARCHAR(50) DEFAULT '', "
        SQL &= " gnro_kcdno1 VARCHAR(20) DEFAULT '', "
        SQL &= " gnro_kcdno2 VARCHAR(20) DEFAULT '', "
        SQL &= " gnro_jin1 VARCHAR(8) DEFAULT '', "
        SQL &= " gnro_jin2 VARCHAR(8) DEFAULT '', "
        SQL &= " gnro_ryo1 VARCHAR(8) DEFAULT '', "
        SQL &= " gnro_ryo2 VARCHAR(8) DEFAULT '', "
        SQL &= " gnro_jangae VARCHAR(80) DEFAULT '', "
        SQL &= " gnro_jangaegb VARCHAR(20) DEFAULT '', "
        SQL &= " gnro_jilhwan1 VARCHAR(50) DEFAULT '', "
        SQL &= " gnro_jilhwan2 VARCHAR(50) DEFAULT '', "
        SQL &= " gnro_dan1 VARCHAR(1) DEFAULT '', "
        SQL &= " gnro_dan2 VARCHAR(1) DEFAULT '', "
        SQL &= " gnro_gey VARCHAR(1) DEFAULT '', "
        SQL &= " gnro_chiryogh VARCHAR(100) DEFAULT '', "
        SQL &= " gnro_feelsayou VARCHAR(80) DEFAULT '', "
        SQL &= " gnro_siki VARCHAR(8) DEFAULT '', "
        SQL &= " gnro_balhang VARCHAR(8) DEFAULT '', "
        SQL &= " gnro_meonheo VARCHAR(10) DEFAULT '', "
        SQL &= " gnro_hosname3 VARCHAR(50) DEFAULT '', "
        SQL &= " gnro_jinryo VARCHAR(20) DEFAULT '', "
        SQL &= " gnro_doctorname VARCHAR(20) DEFAULT '', "
        SQL &= " gnro_username VARCHAR(20) DEFAULT '', "
        SQL &= " gnro_yuhyung VARCHAR(20) DEFAULT '', "
        SQL &= " gnro_hosjuso VARCHAR(200) DEFAULT '', "
        SQL &= " gnro_hosphone VARCHAR(20) DEFAULT '', "
        SQL &= " gnro_chironeyoung TEXT, "
        SQL &= " gnro_juso VARCHAR(100) DEFAULT '', "
        SQL &= " gnro_tel VARCHAR(15) DEFAULT '', "
        SQL &= " gnro_plan VARCHAR(80) DEFAULT '', "
        SQL &= " gnro_form VARCHAR(1)  DEFAULT '1', "
        SQL &= " gnro_sdisease1 VARCHAR(255), "
        SQL &= " gnro_sdisease2 VARCHAR(255), "
        SQL &= " gnro_valuation1 TEXT, "
        SQL &= " gnro_valuation2 TEXT, "
        SQL &= " gnro_vcheck1 VARCHAR(1) DEFAULT '0', "
        SQL &= " gnro_vcheck2 VARCHAR(1) DEFAULT '0', "
        SQL &= " gnro_symptoms TEXT, "
        SQL &= " gnro_particulars TEXT, "
        SQL &= " gnro_meonheo2 VARCHAR(10) DEFAULT '', "
        SQL &= " gnro_etc1 VARCHAR(255) DEFAULT '', "
        SQL &= " gnro_etc2 VARCHAR(255) DEFAULT '', "
        SQL &= " gnro_etc3 VARCHAR(255) DEFAULT '', "
        SQL &= " gnro_etc4 VARCHAR(255) DEFAULT '', "
        SQL &= " gnro_etc5 VARCHAR(255) DEFAULT '', "
        SQL &= " gnro_bar1 VARCHAR(10) DEFAULT'' ,"
        SQL &= " gnro_bar2 VARCHAR(10) DEFAULT '' ,"
        SQL &= " gnro_jinr1 VARCHAR(10) DEFAULT '' ,"
        SQL &= " gnro_jinr2 VARCHAR(10) DEFAULT '' ,"
        SQL &= " gnro_symptoms2 VARCHAR(255) DEFAULT '', "
        SQL &= " gnro_ChiroNeyoung2 VARCHAR(100) DEFAULT '', "
        SQL &= " gnro_Particulars2 TEXT , "
        SQL &= " gnro_Gey2 VARCHAR(1) DEFAULT '', "
        SQL &= " gnro_ChiryoGH2 VARCHAR(100) DEFAULT '', "
        ' This default matches the one the upgrade branch uses, so rows in new and upgraded tables
        ' get the same value when the insert leaves gnro_enctype out.
        SQL &= " gnro_enctype VARCHAR(1) DEFAULT 'Y', "
        SQL &= " PRIMARY KEY ( gnro_num ), "
        SQL &= " INDEX name ( gnro_num, gnro_chartnum )) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(SQL)
        End If


        ' As in the other Subs, execution follows the optional AppendEngineQuery call and uses
        ' DbName as the database argument.
        DB_EXECUTE(myCon, SQL, DbName)
    End Sub

#End Region

End Class
