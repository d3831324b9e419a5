' Creates and migrates MySQL tables, one method per table, each taking an open connection, a
' database name and a table name. Every method first checks the shared _dataTable: if no table
' list is loaded it does nothing, and a row matching DbName and tbName is treated as the table
' already existing. For an existing table, some methods migrate it by adding indexes or columns,
' changing a column type, or dropping and rebuilding it, and most then return. Otherwise the
' method builds a CREATE TABLE IF NOT EXISTS statement and passes it to
' _dbEngineService.AppendEngineQuery when WSREC.DBEtc is "4" (dementiaResultListCreate always
' does). It then runs the statement through DB_EXECUTE. The existing-table checks rely on
' IndexExist, FieldExist and FieldTypeExist.
Imports MySql.Data.MySqlClient
Imports ConvenientLib.clsDB
Imports pelnodexVarSetup
Imports System.Data.OleDb
Partial Public Class clsConnection

    ''' <summary>
    ''' Brings the stayoverlist schema to its current shape. An existing table is migrated in place
    ''' by up to two ALTER TABLE statements and the method returns; a missing one is created with
    ''' the final columns and indexes directly.
    ''' </summary>
    Private Sub stayOverListCreate(myCon As MySql.Data.MySqlClient.MySqlConnection, DbName As String, tbName As String)
        Dim mySql As String = ""

        ' Without the loaded table list there is no way to tell whether the table exists, so
        ' nothing is created or altered.
        If (Me._dataTable Is Nothing) Then
            Return
        End If

        ' A matching row means the table already exists. The empty Then branch lets a missing
        ' table fall past this If to the CREATE statement.
        If Me._dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then

        Else
            ' Runs only for tables that lack solindex1 and adds the ten single-column indexes.
            ' When the older siindex is present, it is dropped in the same statement.
            If Not IndexExist(DbName, tbName, "solindex1") Then
                ' This ALTER names the stayoverlist table directly, so its target does not follow
                ' DbName or tbName the way the CREATE statement does.
                mySql = $" ALTER TABLE stayoverlist "
                If IndexExist(DbName, tbName, "siindex") Then
                    ' The trailing comma is needed because ADD clauses always follow. Every ADD
                    ' but the last also ends in a comma, so the clause list stays valid whether or
                    ' not this DROP is included.
                    mySql += $" DROP INDEX siindex, "
                End If
                mySql += $" ADD INDEX solindex1(sol_index), "
                mySql += $" ADD INDEX solindex2(sol_itauto), "
                mySql += $" ADD INDEX solindex3(sol_saup), "
                mySql += $" ADD INDEX solindex4(sol_chart), "
                mySql += $" ADD INDEX solindex5(sol_ibymd), "
                mySql += $" ADD INDEX solindex6(sol_symd), "
                mySql += $" ADD INDEX solindex7(sol_stime), "
                mySql += $" ADD INDEX solindex8(sol_eymd), "
                mySql += $" ADD INDEX solindex9(sol_etime), "
                mySql += $" ADD INDEX solindex10(sol_dc)"
                DB_EXECUTE(myCon, mySql, DbName)
            End If

            ' Replaces the single-column indexes solindex3 to solindex10 with the four composite
            ' ones. Example: an older table with only siindex first gets solindex1 to solindex10
            ' from the block above. If IndexExist then reports solindex3, this block leaves
            ' solindex1, solindex2 and solindex01 to solindex04, the same set the CREATE statement
            ' defines. A table already on that set skips both blocks.
            If IndexExist(DbName, tbName, "solindex3") Then
                mySql = "
ALTER TABLE stayoverlist  
DROP INDEX solindex3,
DROP INDEX solindex4,
DROP INDEX solindex5,
DROP INDEX solindex6,
DROP INDEX solindex7,
DROP INDEX solindex8,
DROP INDEX solindex9, 
DROP INDEX solindex10,
ADD INDEX solindex01(sol_chart, sol_ibymd, sol_symd),
ADD INDEX solindex02(sol_ibymd),
ADD INDEX solindex03(sol_symd, sol_eymd, sol_rymd),
ADD INDEX solindex04(sol_eymd, sol_symd, sol_rymd)"
                DB_EXECUTE(myCon, mySql, DbName)
            End If
            ' Existing tables never reach the CREATE statement below, whether or not an ALTER ran.
            Return
        End If


        ' A freshly created table already has solindex1 and lacks solindex3, so on later calls
        ' both migration blocks above are skipped.
        mySql = $" 
CREATE TABLE IF NOT EXISTS {DbName}.{tbName} ( 
sol_auto BIGINT NOT NULL AUTO_INCREMENT, 
sol_itauto BIGINT NOT NULL, 
sol_index VARCHAR(1) NOT NULL DEFAULT '0', 
sol_check VARCHAR(1) NOT NULL DEFAULT '0', 
sol_saup VARCHAR(2) NOT NULL, 
sol_chart VARCHAR(8) NOT NULL, 
sol_ibymd VARCHAR(8) NOT NULL, 
sol_symd VARCHAR(8) NOT NULL, 
sol_stime VARCHAR(6) NOT NULL, 
sol_eymd VARCHAR(8) NOT NULL, 
sol_etime VARCHAR(6) NOT NULL, 
sol_rymd VARCHAR(8) NOT NULL, 
sol_rtime VARCHAR(6) NOT NULL, 
sol_suname VARCHAR(50) NOT NULL, 
sol_sex VARCHAR(1) NOT NULL, 
sol_age VARCHAR(3) NOT NULL DEFAULT '0', 
sol_bscode VARCHAR(10) NOT NULL, 
sol_guardianname VARCHAR(50) NOT NULL, 
sol_relation VARCHAR(20) NOT NULL, 
sol_tel VARCHAR(30) NOT NULL, 
sol_hptel VARCHAR(30) NOT NULL, 
sol_patsign MEDIUMBLOB, 
sol_guardsign MEDIUMBLOB, 
sol_reason TEXT, 
sol_doctor VARCHAR(50) NOT NULL, 
sol_nurse VARCHAR(50) NOT NULL, 
sol_damdang VARCHAR(50) NOT NULL, 
sol_doctorsign MEDIUMBLOB, 
sol_nursesign MEDIUMBLOB, 
sol_damdangsign MEDIUMBLOB, 
sol_dc VARCHAR(1) NOT NULL DEFAULT '0', 
sol_indate VARCHAR(20) DEFAULT '', 
sol_update VARCHAR(20) DEFAULT '', 
sol_dcdate VARCHAR(20) DEFAULT '', 
sol_inuser VARCHAR(20) DEFAULT '', 
sol_upuser VARCHAR(20) DEFAULT '', 
sol_dcuser VARCHAR(20) DEFAULT '', 
sol_insign MEDIUMBLOB, 
sol_upsign MEDIUMBLOB, 
sol_dcsign MEDIUMBLOB, 
sol_incert TEXT, 
sol_upcert TEXT, 
sol_dccert TEXT, 
sol_etc1 VARCHAR(255) NOT NULL, 
sol_etc2 VARCHAR(255) NOT NULL, 
sol_etc3 VARCHAR(255) NOT NULL, 
sol_etc4 VARCHAR(255) NOT NULL, 
sol_etc5 VARCHAR(255) NOT NULL, 
PRIMARY KEY ( sol_auto ), 
INDEX solindex1(sol_index), 
INDEX solindex2(sol_itauto), 
INDEX solindex01(sol_chart, sol_ibymd, sol_symd),
INDEX solindex02(sol_ibymd),
INDEX solindex03(sol_symd, sol_eymd, sol_rymd),
INDEX solindex04(sol_eymd, sol_symd, sol_rymd)
) "

        ' The statement goes to AppendEngineQuery only when WSREC.DBEtc is "4"; DB_EXECUTE runs it
        ' in every case.
        If (WSREC.DBEtc = "4") Then
            _dbEngineService.AppendEngineQuery(mySql)
        End If

        DB_EXECUTE(myCon, mySql, DbName)
    End Sub

    ''' <summary>
    ''' Creates the drl_ result table only when the table list has no entry for it. An existing
    ''' table gets no column or index migration.
    ''' </summary>
    Private Sub dementiaResultListCreate(myCon As MySql.Data.MySqlClient.MySqlConnection, DbName As String, tbName As String)
        Dim mySql As String = ""

        If (Me._dataTable Is Nothing) Then
            Return
        End If

        If Me._dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then

        Else
            ' Existing tables return here untouched.
            Return
        End If



        ' Qualifying the name as DbName.tbName places the table in DbName regardless of which
        ' database the connection currently has selected.
        mySql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        mySql += " drl_auto BIGINT NOT NULL AUTO_INCREMENT, "
        mySql += " drl_itauto BIGINT NOT NULL, "
        mySql += " drl_jrauto BIGINT NOT NULL, "
        mySql += " drl_check VARCHAR(1) NOT NULL DEFAULT '0', "
        mySql += " drl_saup VARCHAR(2) NOT NULL, "
        mySql += " drl_weibgu VARCHAR(1) NOT NULL, "
        mySql += " drl_chart VARCHAR(8) NOT NULL, "
        mySql += " drl_ibymd VARCHAR(8) NOT NULL, "
        mySql += " drl_symd VARCHAR(8) NOT NULL, "
        mySql += " drl_eymd VARCHAR(8) NOT NULL, "
        mySql += " drl_suname VARCHAR(50) NOT NULL, "
        mySql += " drl_sex VARCHAR(1) NOT NULL, "
        mySql += " drl_age VARCHAR(3) NOT NULL DEFAULT '0', "
        mySql += " drl_bscode VARCHAR(10) NOT NULL, "
        mySql += " drl_mmse VARCHAR(10) NOT NULL, "
        mySql += " drl_cdr VARCHAR(10) NOT NULL, "
        mySql += " drl_gds VARCHAR(10) NOT NULL, "
        mySql += " drl_nurse VARCHAR(50) NOT NULL, "

        mySql += " drl_dc VARCHAR(1) NOT NULL DEFAULT '0', "
        mySql += " drl_indate VARCHAR(20) DEFAULT '', "
        mySql += " drl_update VARCHAR(20) DEFAULT '', "
        mySql += " drl_dcdate VARCHAR(20) DEFAULT '', "
        mySql += " drl_inuser VARCHAR(20) DEFAULT '', "
        mySql += " drl_upuser VARCHAR(20) DEFAULT '', "
        mySql += " drl_dcuser VARCHAR(20) DEFAULT '', "
        mySql += " drl_insign MEDIUMBLOB, "
        mySql += " drl_upsign MEDIUMBLOB, "
        mySql += " drl_dcsign MEDIUMBLOB, "
        mySql += " drl_incert TEXT, "
        mySql += " drl_upcert TEXT, "
        mySql += " drl_dccert TEXT, "
        mySql += " drl_etc1 VARCHAR(255) NOT NULL, "
        mySql += " drl_etc2 VARCHAR(255) NOT NULL, "
        mySql += " drl_etc3 VARCHAR(255) NOT NULL, "
        mySql += " drl_etc4 VARCHAR(255) NOT NULL, "
        mySql += " drl_etc5 VARCHAR(255) NOT NULL, "
        mySql += " PRIMARY KEY ( drl_auto  ), "
        ' siIndex is one eight-column composite index. Queries can use it when they filter on
        ' drl_chart, optionally followed by the next columns in order; a filter that skips
        ' drl_chart cannot use the index's leading prefix.
        mySql += " INDEX siIndex ( drl_chart, drl_itauto, drl_jrauto, drl_saup, drl_ibymd, drl_symd, drl_eymd, drl_dc )) "
        ' Unlike the other methods here, this passes the statement to AppendEngineQuery without
        ' checking WSREC.DBEtc.
        _dbEngineService.AppendEngineQuery(mySql)
        DB_EXECUTE(myCon, mySql, DbName)
    End Sub
    ''' <summary>
    ''' Creates selfmedicinehistory when the table list has no matching entry. Its primary key is
    ''' smh_ordernumber, so each order number of up to 22 characters occupies at most one row.
    ''' </summary>
    Public Sub SelfMedicineHistoryCreate(myCon As MySql.Data.MySqlClient.MySqlConnection, DbName As String, tbName As String)
        Dim mySql As String = ""

        If (Me._dataTable Is Nothing) Then
            Return
        End If

        If Me._dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then

        Else
            Return
        End If


        ' The table name is written as the fixed selfmedicinehistory without a DbName prefix.
        ' tbName therefore only drives the existence check above.
        mySql = " CREATE TABLE IF NOT EXISTS selfmedicinehistory ( 
             smh_ordernumber VARCHAR(22) NOT NULL,
             smh_chart VARCHAR(8) NOT NULL,
             smh_yoyangkiho VARCHAR(8) NOT NULL,
             smh_hospitalname VARCHAR(50) NOT NULL,
             smh_symd VARCHAR(8) NOT NULL,
             smh_eymd VARCHAR(8) NOT NULL,
             smh_bigo TEXT,
             smh_user VARCHAR(20) NOT NULL,
             PRIMARY KEY (smh_ordernumber)) "

        If (WSREC.DBEtc = "4") Then
            _dbEngineService.AppendEngineQuery(mySql)
        End If
        DB_EXECUTE(myCon, mySql, DbName)
    End Sub
    ''' <summary>
    ''' Creates KMS_USER when absent from the table list. An existing table returns with no
    ''' migration.
    ''' </summary>
    Public Sub KMS_USER_Create(myCon As MySql.Data.MySqlClient.MySqlConnection, DbName As String, tbName As String)
        Dim mySql As String = ""

        If (Me._dataTable Is Nothing) Then
            Return
        End If

        If Me._dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then

        Else
            Return
        End If


        ' As with selfmedicinehistory, the fixed name is used here, and tbName only affects the
        ' existence lookup.
        mySql = " CREATE TABLE IF NOT EXISTS KMS_USER ( "
        ' OBJECT_NO is the primary key but has no AUTO_INCREMENT, so every insert must supply a
        ' distinct value itself.
        mySql += " OBJECT_NO BIGINT NOT NULL, "
        mySql += " USER_ID VARCHAR(20) NOT NULL, "
        mySql += " SSN VARCHAR(14) DEFAULT '', "
        mySql += " USER_NAME VARCHAR(50) DEFAULT '', "
        mySql += " POSITIONS VARCHAR(50) DEFAULT '', "
        mySql += " DIVISIONS VARCHAR(100) DEFAULT '', "
        mySql += " PHONE VARCHAR(20) DEFAULT '', "
        mySql += " MOBILE VARCHAR(20) DEFAULT '', "
        mySql += " ADDRESS_N VARCHAR(10) DEFAULT '', "
        mySql += " ADDRESS_B VARCHAR(200) DEFAULT '', "
        mySql += " ADDRESS_D VARCHAR(255) DEFAULT '', "
        mySql += " EMAIL VARCHAR(200) DEFAULT '', "
        mySql += " PRIMARY KEY ( OBJECT_NO ), "
        ' The USER_ID index is not UNIQUE, so the schema allows several rows to carry the same
        ' user id.
        mySql += " INDEX IDX_KMS_USER_USERID ( USER_ID )) "

        If (WSREC.DBEtc = "4") Then
            _dbEngineService.AppendEngineQuery(mySql)
        End If
        DB_EXECUTE(myCon, mySql, DbName)
    End Sub
    ''' <summary>
    ''' Creates KMS_CERT when absent from the table list, under the fixed table name. As in
    ''' KMS_USER, OBJECT_NO is a caller-supplied primary key.
    ''' </summary>
    Public Sub KMS_CERT_Create(myCon As MySql.Data.MySqlClient.MySqlConnection, DbName As String, tbName As String)
        Dim mySql As String = ""

        If (Me._dataTable Is Nothing) Then
            Return
        End If

        If Me._dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then

        Else
            Return
        End If


        mySql = " CREATE TABLE IF NOT EXISTS KMS_CERT ( "
        mySql += " OBJECT_NO BIGINT NOT NULL, "
        mySql += " USER_ID VARCHAR(20) NOT NULL, "
        mySql += " DN VARCHAR(200) NOT NULL, "
        mySql += " SERIAL_NO VARCHAR(20) NOT NULL, "
        mySql += " VALID_FROM DATETIME, "
        mySql += " VALID_TO DATETIME, "
        mySql += " CERT TEXT, "
        ' In MySQL, a BLOB column holds at most 65,535 bytes and a TEXT column has the same byte
        ' limit. PFX and CERT values larger than that do not fit.
        mySql += " PFX BLOB, "
        mySql += " PRIMARY KEY ( OBJECT_NO ), "
        ' Because USER_ID is indexed without UNIQUE, one user id can map to several certificate
        ' rows, each with its own OBJECT_NO.
        mySql += " INDEX IDX_KMS_CERT_USERID ( USER_ID )) "

        If (WSREC.DBEtc = "4") Then
            _dbEngineService.AppendEngineQuery(mySql)
        End If
        DB_EXECUTE(myCon, mySql, DbName)
    End Sub

    ''' <summary>
    ''' Creates the ci_ table when absent; an existing table returns unchanged.
    ''' </summary>
    Private Sub careIlsu_Create(myCon As MySql.Data.MySqlClient.MySqlConnection, DbName As String, tbName As String)
        Dim mySql As String = ""

        If (Me._dataTable Is Nothing) Then
            Return
        End If

        If Me._dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then

        Else
            Return
        End If

        mySql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        mySql += " ci_saup VARCHAR(2) NOT NULL, "
        mySql += " ci_key VARCHAR(13) NOT NULL, "
        mySql += " ci_symd VARCHAR(8) NOT NULL, "
        mySql += " ci_eymd VARCHAR(8) NOT NULL, "
        mySql += " ci_field1 VARCHAR(40) NOT NULL, "
        mySql += " ci_field2 VARCHAR(11) NOT NULL, "
        mySql += " ci_field3 VARCHAR(8) NOT NULL, "
        mySql += " ci_field4 VARCHAR(8) NOT NULL, "
        mySql += " ci_field5 VARCHAR(100) NOT NULL, "
        mySql += " ci_field6 VARCHAR(100) NOT NULL, "
        mySql += " ci_field7 VARCHAR(100) NOT NULL, "
        mySql += " ci_field8 VARCHAR(100) NOT NULL, "
        mySql += " ci_field9 VARCHAR(100) NOT NULL, "
        mySql += " ci_field10 VARCHAR(100) NOT NULL, "
        ' The composite key lets the same ci_saup and ci_key pair appear more than once, provided
        ' each row has a different ci_symd. A second insert with all three values equal fails on
        ' the primary key.
        mySql += " PRIMARY KEY ( ci_saup, ci_key, ci_symd )) "

        If (WSREC.DBEtc = "4") Then
            _dbEngineService.AppendEngineQuery(mySql)
        End If
        DB_EXECUTE(myCon, mySql, DbName)


    End Sub
    ''' <summary>
    ''' Creates the eel_ table. For an existing table, it first adds the eel_yscode and eel_ysname
    ''' columns if they are missing.
    ''' </summary>
    Private Sub exErrorListCreate(myCon As MySql.Data.MySqlClient.MySqlConnection, DbName As String, tbName As String)
        Dim mySql As String = ""

        If (Me._dataTable Is Nothing) Then
            Return
        End If

        If Me._dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then

        Else
            ' Only eel_yscode is checked, and both columns are added together. Placing them AFTER
            ' eel_errorname and eel_yscode keeps the column order the same as in the CREATE
            ' statement below.
            If Not FieldExist(DbName, tbName, "eel_yscode") Then
                mySql = " ALTER TABLE " & DbName & "." & tbName & " "
                mySql += " ADD eel_yscode VARCHAR(20) NOT NULL AFTER eel_errorname, "
                mySql += " ADD eel_ysname VARCHAR(255) NOT NULL AFTER eel_yscode "
                DB_EXECUTE(myCon, mySql, DbName)
            End If
            ' Existing tables return here whether or not columns were added.
            Return
        End If


        mySql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        ' eel_auto is the auto-increment primary key, so inserts can leave it out.
        mySql += " eel_auto BIGINT(20) NOT NULL AUTO_INCREMENT, "
        mySql += " eel_chart VARCHAR(8) NOT NULL, "
        mySql += " eel_yuhyung VARCHAR(2) NOT NULL, "
        mySql += " eel_suname VARCHAR(50) NOT NULL, "
        mySql += " eel_errorcode VARCHAR(8) NOT NULL, "
        mySql += " eel_errorname VARCHAR(255) NOT NULL, "
        mySql += " eel_yscode VARCHAR(20) NOT NULL, "
        mySql += " eel_ysname VARCHAR(255) NOT NULL, "
        mySql += " eel_dc VARCHAR(1) NOT NULL DEFAULT '0', "
        mySql += " eel_inuser VARCHAR(20) NOT NULL, "
        mySql += " eel_upuser VARCHAR(20) NOT NULL, "
        mySql += " eel_dcuser VARCHAR(20) NOT NULL, "
        mySql += " eel_indate VARCHAR(20) NOT NULL, "
        mySql += " eel_update VARCHAR(20) NOT NULL, "
        mySql += " eel_dcdate VARCHAR(20) NOT NULL, "
        mySql += " eel_etc1 VARCHAR(255) NOT NULL, "
        mySql += " eel_etc2 VARCHAR(255) NOT NULL, "
        mySql += " eel_etc3 VARCHAR(255) NOT NULL, "
        mySql += " eel_etc4 VARCHAR(255) NOT NULL, "
        mySql += " eel_etc5 VARCHAR(255) NOT NULL, "
        mySql += " PRIMARY KEY ( eel_auto )) "

        If (WSREC.DBEtc = "4") Then
            _dbEngineService.AppendEngineQuery(mySql)
        End If
        DB_EXECUTE(myCon, mySql, DbName)
    End Sub
    ''' <summary>
    ''' Creates the jl_ table when absent. An existing table returns with no migration.
    ''' </summary>
    Private Sub jinListCreate(myCon As MySql.Data.MySqlClient.MySqlConnection, DbName As String, tbName As String)
        Dim mySql As String = ""

        If (Me._dataTable Is Nothing) Then
            Return
        End If

        If Me._dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then

        Else
            Return
        End If


        mySql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        mySql += " jl_gubun VARCHAR(10) NOT NULL , "
        mySql += " jl_num VARCHAR(10) NOT NULL , "
        mySql += " jl_ymd VARCHAR(8) DEFAULT '',"
        mySql += " jl_chart VARCHAR(8) DEFAULT '',"
        mySql += " jl_suname VARCHAR(50) DEFAULT '',"
        mySql += " jl_jinchal VARCHAR(2) DEFAULT '',"
        mySql += " jl_meonheo VARCHAR(30) DEFAULT '',"
        mySql += " jl_doctor VARCHAR(20) DEFAULT '',"
        mySql += " jl_saup VARCHAR(2) DEFAULT '',"
        mySql += " jl_yoyangkiho VARCHAR(8) DEFAULT '',"
        mySql += " jl_yoyangname VARCHAR(255) DEFAULT '',"

        mySql += " jl_dc VARCHAR(1) DEFAULT '0',"
        mySql += " jl_inuser VARCHAR(20) DEFAULT '',"
        mySql += " jl_upuser VARCHAR(20) DEFAULT '',"
        mySql += " jl_dcuser VARCHAR(20) DEFAULT '',"
        mySql += " jl_indate VARCHAR(20) DEFAULT '',"
        mySql += " jl_update VARCHAR(20) DEFAULT '',"
        mySql += " jl_dcdate VARCHAR(20) DEFAULT '',"

        mySql += " jl_insign MEDIUMBLOB, "
        mySql += " jl_upsign MEDIUMBLOB, "
        mySql += " jl_dcsign MEDIUMBLOB, "
        mySql += " jl_incert TEXT, "
        mySql += " jl_upcert TEXT, "
        mySql += " jl_dccert TEXT, "

        mySql += " jl_etc1 VARCHAR(255) DEFAULT '',"
        mySql += " jl_etc2 VARCHAR(255) DEFAULT '',"
        mySql += " jl_etc3 VARCHAR(255) DEFAULT '',"
        mySql += " jl_etc4 VARCHAR(255) DEFAULT '',"
        mySql += " jl_etc5 VARCHAR(255) DEFAULT '',"
        ' Rows are identified by jl_gubun plus jl_num. Every other column is nullable or has a
        ' default, so an insert that names only those two succeeds.
        mySql += " PRIMARY KEY ( jl_gubun, jl_num )) "

        If (WSREC.DBEtc = "4") Then
            _dbEngineService.AppendEngineQuery(mySql)
        End If
        DB_EXECUTE(myCon, mySql, DbName)
    End Sub

    ''' <summary>
    ''' Creates the form_ table when absent. An existing table returns untouched.
    ''' </summary>
    Private Sub IlbanFormCreate(myCon As MySql.Data.MySqlClient.MySqlConnection, DbName As String, tbName As String)
        Dim mySql As String = ""

        If (Me._dataTable Is Nothing) Then
            Return
        End If

        If Me._dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then

        Else
            Return
        End If
        mySql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        mySql += " form_gubun CHAR(3) NOT NULL , "
        mySql += " form_code VARCHAR(10) NOT NULL , "
        mySql += " form_myung VARCHAR(50) DEFAULT '',"
        ' form_dup is part of the primary key. For one form_gubun and form_code pair, rows are
        ' told apart by this signed TINYINT, which ranges from -128 to 127.
        mySql += " form_dup TINYINT NOT NULL,"
        mySql += " form_symd VARCHAR(8) DEFAULT '',"
        mySql += " form_eymd VARCHAR(8) DEFAULT '',"
        mySql += " form_form MEDIUMBLOB DEFAULT '',"
        mySql += " form_xml TEXT ,"

        mySql += " form_inuser VARCHAR(50) DEFAULT '',"
        mySql += " form_indate VARCHAR(15) DEFAULT '',"
        mySql += " form_upuser VARCHAR(50) DEFAULT '',"
        mySql += " form_update VARCHAR(15) DEFAULT '',"

        mySql += " form_etc1 VARCHAR(255) DEFAULT '',"
        mySql += " form_etc2 VARCHAR(255) DEFAULT '',"
        mySql += " form_etc3 VARCHAR(255) DEFAULT '',"
        mySql += " form_etc4 VARCHAR(255) DEFAULT '',"
        mySql += " form_etc5 VARCHAR(255) DEFAULT '',"
        ' A second row with the same gubun, code and form_dup violates the key; changing only
        ' form_dup lets it be stored.
        mySql += " PRIMARY KEY ( form_gubun, form_code, form_dup )) "
        If (WSREC.DBEtc = "4") Then
            _dbEngineService.AppendEngineQuery(mySql)
        End If
        DB_EXECUTE(myCon, mySql, DbName)
    End Sub


    ''' <summary>
    ''' Creates the vl_ table when absent. Its single-column key allows one row per vl_version of up
    ''' to 9 characters, whatever vl_program holds.
    ''' </summary>
    Private Sub verListCreate(myCon As MySql.Data.MySqlClient.MySqlConnection, DbName As String, tbName As String)
        Dim mySql As String = ""

        If (Me._dataTable Is Nothing) Then
            Return
        End If

        If Me._dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then

        Else
            Return
        End If
        mySql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        mySql += " vl_version VARCHAR(9) NOT NULL , "
        mySql += " vl_program VARCHAR(9) NOT NULL , "
        mySql += " PRIMARY KEY ( vl_version )) "
        If (WSREC.DBEtc = "4") Then
            _dbEngineService.AppendEngineQuery(mySql)
        End If
        DB_EXECUTE(myCon, mySql, DbName)
    End Sub
    ''' <summary>
    ''' Creates the ul_ table. An existing table that lacks ul_version is dropped and rebuilt, while
    ''' one that has the column returns unchanged.
    ''' </summary>
    Private Sub upListCreate(myCon As MySql.Data.MySqlClient.MySqlConnection, DbName As String, tbName As String)
        Dim mySql As String = ""

        If (Me._dataTable Is Nothing) Then
            Return
        End If

        If Me._dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then

        Else
            ' Only the presence of ul_version is tested. Other column differences in an existing
            ' table do not trigger the rebuild.
            If Not FieldExist(DbName, tbName, "ul_version") Then
                ' After this DROP, control falls through to the CREATE below, so the table is
                ' recreated in the same call with the current columns. The rows it held are gone.
                mySql = " DROP TABLE " & DbName & "." & tbName & " "
                DB_EXECUTE(myCon, mySql, DbName)
            Else
                Return
            End If
        End If
        mySql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        mySql += " ul_computername VARCHAR(50) NOT NULL, "
        mySql += " ul_version VARCHAR(20) NOT NULL, "
        mySql += " ul_date VARCHAR(20) NOT NULL, "
        mySql += " ul_uname VARCHAR(50) NOT NULL, "
        mySql += " ul_convversion VARCHAR(20) NOT NULL, "
        mySql += " ul_etc1 VARCHAR(255) DEFAULT '', "
        mySql += " ul_etc2 VARCHAR(255) DEFAULT '', "
        mySql += " ul_etc3 VARCHAR(255) DEFAULT '', "
        ' Each computer name can hold at most one row per ul_version value.
        mySql += " PRIMARY KEY ( ul_computername, ul_version )) "
        If (WSREC.DBEtc = "4") Then
            _dbEngineService.AppendEngineQuery(mySql)
        End If
        DB_EXECUTE(myCon, mySql, DbName)
    End Sub

    ''' <summary>
    ''' Creates the puc_ table. For an existing table, it only makes sure puc_date is a
    ''' self-updating TIMESTAMP.
    ''' </summary>
    Private Sub ProUpdateClientCreate(myCon As MySql.Data.MySqlClient.MySqlConnection, DbName As String, tbName As String)
        Dim mySql As String = ""

        If (Me._dataTable Is Nothing) Then
            Return
        End If


        If Me._dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then

        Else
            ' FieldTypeExist decides whether puc_date already has the TIMESTAMP type. Any other
            ' type is converted in place, and the method then returns in either case.
            If Not FieldTypeExist(DbName, tbName, "puc_date", "TIMESTAMP") Then
                ' With DEFAULT and ON UPDATE current_timestamp(), MySQL stamps puc_date on insert
                ' and refreshes it whenever another column of the row is changed.
                mySql = $" 
        ALTER TABLE {DbName + "." + tbName}
        MODIFY puc_date TIMESTAMP NOT NULL DEFAULT current_timestamp() ON UPDATE current_timestamp() "
                DB_EXECUTE(myCon, mySql, DbName)
            End If
            Return
        End If

        mySql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        mySql += " puc_gubun VARCHAR(10) NOT NULL, "
        mySql += " puc_yoyangkiho VARCHAR(14) NOT NULL, "
        mySql += " puc_computername VARCHAR(50) NOT NULL, "
        mySql += " puc_version VARCHAR(10) NOT NULL, "
        mySql += " puc_date TIMESTAMP NOT NULL DEFAULT current_timestamp() ON UPDATE current_timestamp(), "
        mySql += " puc_uname VARCHAR(10) NOT NULL, "
        mySql += " puc_etc1 VARCHAR(10) DEFAULT '', "
        mySql += " puc_etc2 VARCHAR(50) DEFAULT '', "
        mySql += " puc_etc3 VARCHAR(50) DEFAULT '', "
        ' Each gubun, yoyangkiho, computer name and version combination identifies one row.
        mySql += " PRIMARY KEY ( puc_gubun, puc_yoyangkiho, puc_computername, puc_version )) "
        If (WSREC.DBEtc = "4") Then
            _dbEngineService.AppendEngineQuery(mySql)
        End If
        DB_EXECUTE(myCon, mySql, DbName)
    End Sub
    ''' <summary>
    ''' Creates the hte_ table, keyed by hte_kor.
    ''' </summary>
    Private Sub hanToEngCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim mySql As String = ""
        If (Me._dataTable Is Nothing) Then
            Return
        End If

        ' Neither branch of this If returns, so the CREATE below runs whether or not a row
        ' matched. CREATE TABLE IF NOT EXISTS leaves an existing table as it is.
        If Me._dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then

        End If

        mySql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        mySql += " hte_kor VARCHAR(20) NOT NULL, "
        mySql += " hte_eng VARCHAR(50) NOT NULL, "
        mySql += " hte_voice MEDIUMBLOB, "
        mySql += " hte_etc1 VARCHAR(255) DEFAULT '', "
        mySql += " hte_etc2 VARCHAR(255) DEFAULT '', "
        mySql += " hte_etc3 VARCHAR(255) DEFAULT '', "
        ' Each hte_kor value of up to 20 characters maps to one row, and inserting a duplicate
        ' value fails on the key.
        mySql += " PRIMARY KEY ( hte_kor )) "

        If (WSREC.DBEtc = "4") Then
            _dbEngineService.AppendEngineQuery(mySql)
        End If
        DB_EXECUTE(myCon, mySql, DbName)
    End Sub


    ''' <summary>
    ''' Creates the ne_ table, whose rows are numbered by the auto-increment ne_auto.
    ''' </summary>
    Private Sub NedisWjCreate(myCon As MySql.Data.MySqlClient.MySqlConnection, DbName As String, tbName As String)
        Dim mySql As String = ""

        If (Me._dataTable Is Nothing) Then
            Return
        End If

        ' As in hanToEngCreate, the lookup result does not change the path, and the CREATE below
        ' always runs.
        If Me._dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then

        End If

        mySql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        mySql += " ne_auto BIGINT(20) NOT NULL  AUTO_INCREMENT, "
        mySql += " ne_eryoyangkiho VARCHAR(8) NOT NULL DEFAULT '', "
        mySql += " ne_yoyangkiho VARCHAR(8) NOT NULL DEFAULT '', "
        mySql += " ne_chart VARCHAR(8) NOT NULL DEFAULT '', "
        mySql += " ne_ymd VARCHAR(8) NOT NULL DEFAULT '', "
        mySql += " ne_time VARCHAR(4) NOT NULL DEFAULT '', "
        mySql += " ne_state CHAR(2) DEFAULT '', "
        mySql += " ne_nedisstate CHAR(2) DEFAULT '', "
        mySql += " ne_suname VARCHAR(50) DEFAULT '', "
        mySql += " ne_post VARCHAR(20) DEFAULT '', "
        mySql += " ne_jumin TEXT , "
        mySql += " ne_yuhyung VARCHAR(2) DEFAULT '', "
        mySql += " ne_eryuh CHAR(2) DEFAULT '', "
        mySql += " ne_jinchal CHAR(2) DEFAULT '', "
        mySql += " ne_jinmyung VARCHAR(50) DEFAULT '', "
        mySql += " ne_meonheo VARCHAR(8) DEFAULT '', "
        mySql += " ne_load CHAR(2) DEFAULT '', "
        mySql += " ne_tool CHAR(2) DEFAULT '', "
        mySql += " ne_eryn CHAR(2) DEFAULT '', "
        mySql += " ne_erresult CHAR(2) DEFAULT '', "
        mySql += " ne_outymd VARCHAR(8) DEFAULT '', "
        mySql += " ne_outtime VARCHAR(4) DEFAULT '', "
        mySql += " ne_ibresult VARCHAR(2) DEFAULT '', "
        mySql += " ne_teymd VARCHAR(8) DEFAULT '', "
        mySql += " ne_tetime VARCHAR(4) DEFAULT '', "

        mySql += " PRIMARY KEY (ne_auto ),"
        ' Because this index has no name, MySQL names it after its first column, ne_eryoyangkiho.
        ' It serves lookups that filter on ne_eryoyangkiho, then ne_chart, ne_ymd and ne_time in
        ' that order.
        mySql += " INDEX( ne_eryoyangkiho, ne_chart, ne_ymd, ne_time)) "

        If (WSREC.DBEtc = "4") Then
            _dbEngineService.AppendEngineQuery(mySql)
        End If
        DB_EXECUTE(myCon, mySql, DbName)
    End Sub
    ''' <summary>
    ''' Creates the no_ table. For an existing table, it first makes sure no_code has the
    ''' VARCHAR(20) type.
    ''' </summary>
    Private Sub NedisOrderCreate(myCon As MySql.Data.MySqlClient.MySqlConnection, DbName As String, tbName As String)
        Dim mySql As String = ""

        If (Me._dataTable Is Nothing) Then
            Return
        End If

        If Me._dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then

        Else
            ' When no_code is not reported as VARCHAR(20), it is changed to VARCHAR(20) NOT NULL.
            ' No Return follows, so the CREATE below still runs and leaves the existing table
            ' unchanged.
            If Not FieldTypeExist(DbName, tbName, "no_code", "VARCHAR(20)") Then
                ' This ALTER names tbName without the DbName prefix that the CREATE statement
                ' uses.
                mySql = " ALTER TABLE " & tbName & " "
                mySql += " MODIFY no_code VARCHAR(20) NOT NULL "
                DB_EXECUTE(myCon, mySql, DbName)
            End If
        End If

        mySql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        mySql += " no_auto BIGINT(20) NOT NULL  AUTO_INCREMENT, "
        mySql += " no_neauto BIGINT(20) NOT NULL DEFAULT '0', "
        mySql += " no_gubun CHAR(1) NOT NULL DEFAULT '', "
        mySql += " no_gubun2 CHAR(1) NOT NULL DEFAULT '', "
        mySql += " no_dup INT NOT NULL DEFAULT '0', "
        mySql += " no_code VARCHAR(20)  DEFAULT '', "

        mySql += " PRIMARY KEY (no_auto ),"
        ' MySQL names this unnamed index no_neauto. Lookups by no_neauto alone, or by no_neauto
        ' together with no_gubun, can use it.
        mySql += " INDEX( no_neauto, no_gubun)) "

        If (WSREC.DBEtc = "4") Then
            _dbEngineService.AppendEngineQuery(mySql)
        End If
        DB_EXECUTE(myCon, mySql, DbName)
    End Sub
End Class
