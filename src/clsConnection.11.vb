' Creates or upgrades MySQL tables one database and table name at a time. Each routine first looks
' the pair up in _dataTable. When no row matches, it builds a CREATE TABLE IF NOT EXISTS
' statement; otherwise it runs ALTER TABLE steps guarded by FieldExist or FieldTypeExist, so
' running it again skips steps whose checks now pass. If _dataTable is Nothing, every routine
' returns without touching the database, so it has to be filled before any of these are called.
' Statements run through DB_EXECUTE with the connection and DbName, and when WSREC.DBEtc is "4"
' each CREATE statement is also handed to _dbEngineService.AppendEngineQuery.
Option Strict Off
Option Explicit On

Imports MySql.Data.MySqlClient
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.VisualBasic
Imports ConvenientLib
Imports pelnodexVarSetup.clsVarSetup
Imports System.Windows.Forms

Partial Public Class clsConnection

    ''' <summary>
    ''' Adds the dosing columns to an existing mce table and adjusts column types, or creates the
    ''' full table when the pair is absent; the upgrade blocks run in order because later ones
    ''' depend on columns added by earlier ones.
    ''' </summary>
    Private Sub MceCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim oderbyQuery As String = ""

        If _dataTable Is Nothing Then Exit Sub
        ' A result of zero rows means the database/table pair is absent, so control jumps to the
        ' CREATE path; any match falls through to the upgrade checks instead.
        If (_dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))).Length = 0 Then GoTo CreateTb


        ' MODIFY replaces the whole column definition, so DEFAULT '0' is restated here; dropping
        ' it from this text would remove the default from the column.
        If FieldTypeExist(DbName, tbName, "mce_haesu", "VARCHAR(3)") = False Then

            oderbyQuery = " ALTER TABLE " & DbName & "." & tbName & " "
            oderbyQuery += " MODIFY mce_haesu  VARCHAR(3) DEFAULT '0' "
            DB_EXECUTE(myCon, oderbyQuery, DbName)
        End If

        ' Only mce_code's type is tested, yet mce_yscode is changed in the same statement, so the
        ' two move to VARCHAR(20) NOT NULL together; this ALTER names the table without the DbName
        ' prefix.
        If FieldTypeExist(DbName, tbName, "mce_code", "VARCHAR(20)") = False Then
            oderbyQuery = " ALTER TABLE " & tbName & " "
            oderbyQuery += " MODIFY mce_code VARCHAR(20) NOT NULL, "
            oderbyQuery += " MODIFY mce_yscode VARCHAR(20) NOT NULL "
            DB_EXECUTE(myCon, oderbyQuery, DbName)
        End If

        ' Only mce_onedose is tested, and the three columns are added in one statement chained by
        ' AFTER. The result is the order mce_yongbup, mce_onedose, mce_interval, mce_maxhaesu, the
        ' same as in CREATE, which requires mce_yongbup to exist already.
        If FieldExist(DbName, tbName, "mce_onedose") = False Then
            oderbyQuery = $"
                ALTER TABLE {tbName}
                ADD COLUMN mce_onedose VARCHAR(50) NOT NULL AFTER mce_yongbup, 
                ADD COLUMN mce_interval VARCHAR(50) NOT NULL AFTER mce_onedose,
                ADD COLUMN mce_maxhaesu VARCHAR(50) NOT NULL AFTER mce_interval"
            DB_EXECUTE(myCon, oderbyQuery, DbName)
        End If

        ' Placed after the ADD block so that mce_maxhaesu exists on any table that reached this
        ' point without it.
        If FieldTypeExist(DbName, tbName, "mce_maxhaesu", "VARCHAR(50)") = False Then
            oderbyQuery = $"
ALTER TABLE {tbName}
MODIFY COLUMN mce_maxhaesu VARCHAR(50) NOT NULL"
            DB_EXECUTE(myCon, oderbyQuery, DbName)
        End If

        ' Stops an existing table from falling through into the CREATE TABLE code below the label.
        Exit Sub

' Reached only through the GoTo, when _dataTable has no row for this database and table.
CreateTb:

        oderbyQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        oderbyQuery += " mce_code  VARCHAR(20)  NOT NULL, "
        oderbyQuery += " mce_index VARCHAR(1) NOT NULL, "
        oderbyQuery += " mce_yscode VARCHAR(20) NOT NULL, "
        oderbyQuery += " mce_dup int NOT NULL, "
        oderbyQuery += " mce_yewe VARCHAR(2) DEFAULT '', "
        oderbyQuery += " mce_gupyeo VARCHAR(1) DEFAULT '', "
        oderbyQuery += " mce_ilto VARCHAR(8) DEFAULT '0',  "
        oderbyQuery += " mce_chongto VARCHAR(3) DEFAULT '0', "
        oderbyQuery += " mce_haesu VARCHAR(3) DEFAULT '0', "
        oderbyQuery += " mce_yongbup VARCHAR(100) DEFAULT '', "
        ' The three dosing columns are NOT NULL with no default, matching the columns the ALTER
        ' path adds.
        oderbyQuery += " mce_onedose VARCHAR(50) NOT NULL,  
mce_interval VARCHAR(50) NOT NULL,
mce_maxhaesu VARCHAR(50) NOT NULL, "
        oderbyQuery += " mce_username VARCHAR(20) DEFAULT '', "
        oderbyQuery += " mce_etc1 VARCHAR(255) DEFAULT '', "
        oderbyQuery += " mce_etc2 VARCHAR(255) DEFAULT '', "
        oderbyQuery += " mce_etc3 VARCHAR(255) DEFAULT '', "
        oderbyQuery += " mce_chamgo VARCHAR(255) DEFAULT '', "
        oderbyQuery += " mce_etc4 VARCHAR(255) DEFAULT '', "
        oderbyQuery += " mce_etc5 VARCHAR(255) DEFAULT '', "
        oderbyQuery += " mce_etc6 VARCHAR(255) DEFAULT '', "
        ' Rows are unique per (mce_code, mce_index, mce_yscode, mce_dup), so the same three codes
        ' can repeat with different integer mce_dup values.
        oderbyQuery += " PRIMARY KEY ( mce_code, mce_index, mce_yscode, mce_dup ))  "

        ' Only the CREATE text is passed to AppendEngineQuery, and it is passed before execution;
        ' none of the ALTER statements above go through this call.
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(oderbyQuery)
        End If

        DB_EXECUTE(myCon, oderbyQuery, DbName)
    End Sub

    ''' <summary>
    ''' Same lookup-then-create pattern, with a single type upgrade for cc_mccode.
    ''' </summary>
    Private Sub MccCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim oderbyQuery As String = ""

        If _dataTable Is Nothing Then Exit Sub
        If (_dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))).Length = 0 Then GoTo CreateTb


        ' NOT NULL is restated because MODIFY rewrites the full column; the table name is not
        ' prefixed with DbName here.
        If FieldTypeExist(DbName, tbName, "cc_mccode", "VARCHAR(20)") = False Then
            oderbyQuery = " ALTER TABLE " & tbName & " "
            oderbyQuery += " MODIFY cc_mccode VARCHAR(20) NOT NULL "
            DB_EXECUTE(myCon, oderbyQuery, DbName)
        End If

        Exit Sub

CreateTb:

        oderbyQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        oderbyQuery += " cc_mccode VARCHAR(20)  NOT NULL, "
        oderbyQuery += " cc_gubun VARCHAR(1) NOT NULL, "
        oderbyQuery += " cc_dup INTEGER  NOT NULL, "
        oderbyQuery += " cc_myung VARCHAR(255) DEFAULT '', "
        ' Key (cc_mccode, cc_gubun, cc_dup) lets one code appear once per gubun and dup number.
        oderbyQuery += " PRIMARY KEY ( cc_mccode, cc_gubun, cc_dup ))  "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(oderbyQuery)
        End If

        DB_EXECUTE(myCon, oderbyQuery, DbName)
    End Sub

    ''' <summary>
    ''' Declared without Private, so it can be called from outside the class. It has no upgrade
    ''' steps, so an existing table is left unchanged.
    ''' </summary>
    Sub PtCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim oderbyQuery As String = ""

        If _dataTable Is Nothing Then Exit Sub
        If (_dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))).Length = 0 Then GoTo CreateTb


        Exit Sub

CreateTb:

        oderbyQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        oderbyQuery += " pt_post VARCHAR(6) NOT NULL, "
        oderbyQuery += " pt_no VARCHAR(3) NOT NULL, "
        oderbyQuery += " pt_myung VARCHAR(255) DEFAULT '',  "
        oderbyQuery += " pt_yakching VARCHAR(255) DEFAULT '',  "
        oderbyQuery += " pt_sunwi CHAR(1) DEFAULT '',  "
        oderbyQuery += " pt_username VARCHAR(20) DEFAULT '',  "
        oderbyQuery += " pt_ri VARCHAR(255) DEFAULT '',  "
        oderbyQuery += " pt_doseo VARCHAR(255) DEFAULT '',  "
        oderbyQuery += " pt_apt VARCHAR(255) DEFAULT '',  "
        ' The primary key is (pt_post, pt_no), and the extra index leads with pt_myung so that
        ' lookups by name can use it.
        oderbyQuery += " PRIMARY KEY ( pt_post, pt_no ), "
        oderbyQuery += " INDEX PtIndex ( pt_myung, pt_post ))  "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(oderbyQuery)
        End If

        DB_EXECUTE(myCon, oderbyQuery, DbName)
    End Sub

    ''' <summary>
    ''' Widens kt_username, then adds kt_seq; the two checks are independent but run in this order.
    ''' </summary>
    Sub KtCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim oderbyQuery As String = ""

        If _dataTable Is Nothing Then Exit Sub
        If (_dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))).Length = 0 Then GoTo CreateTb


        ' The full definition, including DEFAULT '', is restated, since MODIFY would otherwise
        ' drop the default.
        If FieldTypeExist(DbName, tbName, "kt_username", "VARCHAR(50)") = False Then
            oderbyQuery = " ALTER TABLE " & DbName & "." & tbName & " "
            oderbyQuery += " MODIFY kt_username VARCHAR(50) DEFAULT '' "
            DB_EXECUTE(myCon, oderbyQuery, DbName)
        End If

        ' DEFAULT 0 gives every existing row a value, so the NOT NULL constraint holds the moment
        ' the column appears after kt_username.
        If FieldExist(DbName, tbName, "kt_seq") = False Then
            oderbyQuery = $" ALTER TABLE {tbName}
               ADD COLUMN kt_seq INTEGER NOT NULL DEFAULT 0 AFTER kt_username "
            DB_EXECUTE(myCon, oderbyQuery, DbName)
        End If
        Exit Sub

CreateTb:

        oderbyQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        oderbyQuery += " kt_code  VARCHAR(4) NOT NULL, "
        oderbyQuery += " kt_myung VARCHAR(100) DEFAULT '', "
        oderbyQuery += " kt_kita VARCHAR(4) DEFAULT '', "
        oderbyQuery += " kt_username VARCHAR(50) DEFAULT '', "
        oderbyQuery += " kt_seq INTEGER NOT NULL DEFAULT 0, "
        oderbyQuery += " PRIMARY KEY (kt_code))  "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(oderbyQuery)
        End If

        DB_EXECUTE(myCon, oderbyQuery, DbName)
    End Sub

    ''' <summary>
    ''' Brings an existing sk table up to the layout of the CREATE below through three grouped
    ''' ALTERs, or creates it outright.
    ''' </summary>
    Private Sub SkCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim oderbyQuery As String = ""

        If _dataTable Is Nothing Then Exit Sub
        If (_dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))).Length = 0 Then GoTo CreateTb


        ' Only sk_agemax is tested, and sk_agemin is added in the same statement, so the pair
        ' appears together; a table holding one without the other would not be touched.
        If FieldExist(DbName, tbName, "sk_agemax") = False Then
            oderbyQuery = " ALTER TABLE " & DbName & "." & tbName & " "
            oderbyQuery += " ADD sk_agemax VARCHAR(3) DEFAULT '', "
            oderbyQuery += " ADD sk_agemin VARCHAR(3) DEFAULT '' "
            DB_EXECUTE(myCon, oderbyQuery, DbName)
        End If

        ' sk_engmyung is widened alongside sk_kormyung even though only sk_kormyung's type is
        ' checked.
        If FieldTypeExist(DbName, tbName, "sk_kormyung", "VARCHAR(255)") = False Then
            oderbyQuery = " ALTER TABLE " & tbName & " "
            oderbyQuery += " MODIFY sk_kormyung VARCHAR(255) DEFAULT '', "
            oderbyQuery += " MODIFY sk_engmyung VARCHAR(255) DEFAULT '' "
            DB_EXECUTE(myCon, oderbyQuery, DbName)
        End If

        ' sk_notmain stands as the marker for all four columns added here; existing rows get '0'
        ' for sk_notmain and '' for the etc columns.
        If FieldExist(DbName, tbName, "sk_notmain") = False Then
            oderbyQuery = " ALTER TABLE " & tbName & " "
            oderbyQuery += " ADD sk_notmain VARCHAR(1) DEFAULT '0', "
            oderbyQuery += " ADD sk_etc4 VARCHAR(255) DEFAULT '', "
            oderbyQuery += " ADD sk_etc5 VARCHAR(255) DEFAULT '', "
            oderbyQuery += " ADD sk_etc6 VARCHAR(255) DEFAULT '' "
            DB_EXECUTE(myCon, oderbyQuery, DbName)
        End If

        Exit Sub

CreateTb:

        oderbyQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        oderbyQuery += " sk_code VARCHAR(6) NOT NULL, "
        oderbyQuery += " sk_ymd VARCHAR(8) NOT NULL, "
        oderbyQuery += " sk_kormyung VARCHAR(255) DEFAULT '', "
        oderbyQuery += " sk_engmyung VARCHAR(255) DEFAULT '', "
        oderbyQuery += " sk_chcode VARCHAR(6) DEFAULT '', "
        oderbyQuery += " sk_kwamok VARCHAR(2) DEFAULT '', "
        oderbyQuery += " sk_mansung VARCHAR(1) DEFAULT '', "
        oderbyQuery += " sk_specialcode VARCHAR(4) DEFAULT '', "
        oderbyQuery += " sk_jungji VARCHAR(8) DEFAULT '', "
        oderbyQuery += " sk_username VARCHAR(20) DEFAULT '', "
        oderbyQuery += " sk_imperfect VARCHAR(1) DEFAULT '0', "
        oderbyQuery += " sk_sex VARCHAR(1) DEFAULT '', "
        oderbyQuery += " sk_etc1 VARCHAR(255) DEFAULT '', "
        oderbyQuery += " sk_etc2 VARCHAR(255) DEFAULT '', "
        oderbyQuery += " sk_etc3 VARCHAR(255) DEFAULT '', "
        oderbyQuery += " sk_agemax VARCHAR(3) DEFAULT '', "
        oderbyQuery += " sk_agemin VARCHAR(3) DEFAULT '', "
        oderbyQuery += " sk_notmain VARCHAR(1) DEFAULT '0', "
        oderbyQuery += " sk_etc4 VARCHAR(255) DEFAULT '', "
        oderbyQuery += " sk_etc5 VARCHAR(255) DEFAULT '', "
        oderbyQuery += " sk_etc6 VARCHAR(255) DEFAULT '', "
        ' Rows are keyed by code plus the eight-character sk_ymd, so one code can hold several
        ' dated rows.
        oderbyQuery += " PRIMARY KEY (sk_code, sk_ymd ), "
        ' Both name indexes end with the full primary key, so a search by Korean or English name
        ' can read the key from the index alone.
        oderbyQuery += " INDEX skIndex1 ( sk_kormyung, sk_code, sk_ymd ), "
        oderbyQuery += " INDEX skIndex2 ( sk_engmyung, sk_code, sk_ymd )) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(oderbyQuery)
        End If

        DB_EXECUTE(myCon, oderbyQuery, DbName)
    End Sub

    ''' <summary>
    ''' Builds an sk table with the same prefix but keyed by sk_jinchal and with 50-character name
    ''' columns. It has no upgrade path, so an existing table stays as it is.
    ''' </summary>
    Private Sub SkQueryCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim oderbyQuery As String = ""

        If _dataTable Is Nothing Then Exit Sub
        If (_dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))).Length = 0 Then GoTo CreateTb

        Exit Sub

CreateTb:

        oderbyQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        oderbyQuery += " sk_code VARCHAR(6) NOT NULL, "
        oderbyQuery += " sk_jinchal VARCHAR(2) NOT NULL, "
        oderbyQuery += " sk_kormyung VARCHAR(50) DEFAULT '', "
        oderbyQuery += " sk_engmyung VARCHAR(50) DEFAULT '', "
        oderbyQuery += " sk_chcode VARCHAR(6) DEFAULT '', "
        oderbyQuery += " sk_kwamok VARCHAR(2) DEFAULT '',  "
        oderbyQuery += " sk_username VARCHAR(20) DEFAULT '', "
        ' Index names are local to each table, so reusing skIndex1 and skIndex2 from the SkCreate
        ' layout does not clash.
        oderbyQuery += " PRIMARY KEY ( sk_code, sk_jinchal ), "
        oderbyQuery += " INDEX skIndex1 ( sk_kormyung, sk_code, sk_jinchal ), "
        oderbyQuery += " INDEX skIndex2 ( sk_engmyung, sk_code, sk_jinchal )) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(oderbyQuery)
        End If

        DB_EXECUTE(myCon, oderbyQuery, DbName)
    End Sub

    ''' <summary>
    ''' Creates the skn table only when it is missing, with no upgrade steps.
    ''' </summary>
    Private Sub SkNamesCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim oderbyQuery As String = ""

        If _dataTable Is Nothing Then Exit Sub
        If (_dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))).Length = 0 Then GoTo CreateTb


        Exit Sub

CreateTb:

        oderbyQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        oderbyQuery += " skn_code VARCHAR(6) NOT NULL, "
        oderbyQuery += " skn_ymd VARCHAR(8) NOT NULL, "
        oderbyQuery += " skn_ilyun INTEGER NOT NULL, "
        oderbyQuery += " skn_kormyung VARCHAR(255) DEFAULT '', "
        oderbyQuery += " skn_engmyung VARCHAR(255) DEFAULT '', "
        oderbyQuery += " skn_etc1 VARCHAR(255) DEFAULT '', "
        oderbyQuery += " skn_etc2 VARCHAR(255) DEFAULT '', "
        oderbyQuery += " skn_etc3 VARCHAR(255) DEFAULT '', "
        ' skn_ilyun completes the key, allowing several name rows under one code and date.
        oderbyQuery += " PRIMARY KEY ( skn_code, skn_ymd, skn_ilyun ))  "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(oderbyQuery)
        End If

        DB_EXECUTE(myCon, oderbyQuery, DbName)
    End Sub

    ''' <summary>
    ''' Changes so_myung to TEXT on existing tables; otherwise it creates the table.
    ''' </summary>
    Private Sub SoCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim oderbyQuery As String = ""

        If _dataTable Is Nothing Then Exit Sub
        If (_dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))).Length = 0 Then GoTo CreateTb

        ' TEXT is restated without a DEFAULT clause; MySQL does not accept literal defaults on
        ' TEXT columns, which is also why CREATE leaves so_myung without one.
        If FieldTypeExist(DbName, tbName, "so_myung", "TEXT") = False Then
            oderbyQuery = " ALTER TABLE " & tbName & " "
            oderbyQuery += " MODIFY so_myung TEXT "
            DB_EXECUTE(myCon, oderbyQuery, DbName)
        End If

        Exit Sub

CreateTb:

        oderbyQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        oderbyQuery += " so_code  VARCHAR(11) NOT NULL , "
        oderbyQuery += " so_gubun VARCHAR(1) NOT NULL  , "
        oderbyQuery += " so_name VARCHAR(100) DEFAULT '', "
        oderbyQuery += " so_myung TEXT, "
        oderbyQuery += " so_username VARCHAR(20) DEFAULT '', "
        oderbyQuery += " so_etc1 VARCHAR(255) DEFAULT '', "
        oderbyQuery += " so_etc2 VARCHAR(255) DEFAULT '', "
        oderbyQuery += " so_etc3 VARCHAR(255) DEFAULT '', "
        oderbyQuery += " PRIMARY KEY ( so_code, so_gubun ))  "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(oderbyQuery)
        End If

        DB_EXECUTE(myCon, oderbyQuery, DbName)
    End Sub

    ''' <summary>
    ''' Creates the ye table only when it is missing; an existing table is never altered.
    ''' </summary>
    Private Sub YeCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim oderbyQuery As String = ""

        If _dataTable Is Nothing Then Exit Sub
        If (_dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))).Length = 0 Then GoTo CreateTb

        Exit Sub

CreateTb:

        oderbyQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        oderbyQuery += " ye_mcode VARCHAR(2) NOT NULL , "
        oderbyQuery += " ye_chasu VARCHAR(1) NOT NULL  , "
        ' Both term bounds are DOUBLE with default 0, so a row inserted without them reads as the
        ' range 0 to 0.
        oderbyQuery += " ye_sterm DOUBLE DEFAULT 0, "
        oderbyQuery += " ye_eterm DOUBLE DEFAULT 0, "
        oderbyQuery += " ye_danwi VARCHAR(10) DEFAULT '', "
        oderbyQuery += " ye_chamgo VARCHAR(100) DEFAULT '', "
        oderbyQuery += " ye_username VARCHAR(20) DEFAULT '', "
        oderbyQuery += " PRIMARY KEY ( ye_mcode, ye_chasu ))   "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(oderbyQuery)
        End If

        DB_EXECUTE(myCon, oderbyQuery, DbName)
    End Sub


    ''' <summary>
    ''' Widens yb_yscode on existing tables; otherwise it creates the table with a four-part key.
    ''' </summary>
    Private Sub YbCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim oderbyQuery As String = ""

        If _dataTable Is Nothing Then Exit Sub
        If (_dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))).Length = 0 Then GoTo CreateTb

        ' This MODIFY sets NOT NULL without a default, while CREATE declares the column DEFAULT
        ' '', so the two paths leave the column with different definitions.
        If FieldTypeExist(DbName, tbName, "yb_yscode", "VARCHAR(20)") = False Then
            oderbyQuery = " ALTER TABLE " & tbName & " "
            oderbyQuery += " MODIFY yb_yscode VARCHAR(20) NOT NULL "
            DB_EXECUTE(myCon, oderbyQuery, DbName)
        End If

        Exit Sub

CreateTb:

        oderbyQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        oderbyQuery += " yb_chart VARCHAR(8) NOT NULL, "
        oderbyQuery += " yb_ymd  VARCHAR(8) NOT NULL, "
        oderbyQuery += " yb_mcode VARCHAR(8) NOT NULL, "
        oderbyQuery += " yb_chasu VARCHAR(1) NOT NULL, "
        oderbyQuery += " yb_yscode VARCHAR(20) DEFAULT '', "
        oderbyQuery += " yb_ysmyung VARCHAR(100) DEFAULT '', "
        oderbyQuery += " yb_username VARCHAR(20) DEFAULT '', "
        oderbyQuery += " PRIMARY KEY ( yb_chart, yb_ymd, yb_mcode, yb_chasu ))   "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(oderbyQuery)
        End If

        DB_EXECUTE(myCon, oderbyQuery, DbName)
    End Sub

    ''' <summary>
    ''' Upgrades an sm table through five ordered ALTER blocks or creates it with the final layout.
    ''' The AFTER clauses rely on the earlier blocks having run.
    ''' </summary>
    Private Sub SmCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim oderbyQuery As String = ""

        If _dataTable Is Nothing Then Exit Sub
        If (_dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))).Length = 0 Then GoTo CreateTb

        ' The key change and the new column go in one ALTER, so the table is never committed
        ' without a primary key between steps.
        If FieldExist(DbName, tbName, "sm_yanghan") = False Then
            oderbyQuery = " ALTER TABLE " & DbName & "." & tbName & " "

            oderbyQuery += " DROP PRIMARY KEY, "


            ' FIRST puts sm_yanghan at column one, and DEFAULT 'Y' fills every existing row. As a
            ' result, the new key (sm_yanghan, sm_code) stays unique only while the existing
            ' sm_code values are unique.
            oderbyQuery += " ADD sm_yanghan VARCHAR(1) NOT NULL DEFAULT 'Y' FIRST, "
            oderbyQuery += " ADD PRIMARY KEY ( sm_yanghan, sm_code ) "

            DB_EXECUTE(myCon, oderbyQuery, DbName)
        End If

        ' sm_jkycode is placed AFTER sm_gmmyung, a column added earlier in this same statement.
        If FieldExist(DbName, tbName, "sm_gmmyung") = False Then
            oderbyQuery = " ALTER TABLE " & tbName & " "
            oderbyQuery += " ADD sm_gmmyung VARCHAR(100) DEFAULT '' AFTER sm_gmcode, "
            oderbyQuery += " ADD sm_jkycode VARCHAR(9) DEFAULT '' AFTER sm_gmmyung "
            DB_EXECUTE(myCon, oderbyQuery, DbName)
        End If

        ' Requires sm_jkycode from the previous block. On an old table the chain gives sm_gmcode,
        ' sm_gmmyung, sm_jkycode, sm_jungji before the next block runs.
        If FieldExist(DbName, tbName, "sm_jungji") = False Then
            oderbyQuery = " ALTER TABLE " & tbName & " "
            oderbyQuery += " ADD sm_jungji VARCHAR(8) DEFAULT '' AFTER sm_jkycode "
            DB_EXECUTE(myCon, oderbyQuery, DbName)
        End If

        ' Inserting after sm_gmmyung shifts sm_jkycode and sm_jungji right, giving sm_gmcode,
        ' sm_gmmyung, sm_ysgmcode, sm_ysgmmyung, sm_jkycode, sm_jungji, which is the CREATE order.
        If FieldExist(DbName, tbName, "sm_ysgmcode") = False Then
            oderbyQuery = " ALTER TABLE " & tbName & " "
            oderbyQuery += " ADD sm_ysgmcode VARCHAR(10) DEFAULT '' AFTER sm_gmmyung, "
            oderbyQuery += " ADD sm_ysgmmyung VARCHAR(100) DEFAULT '' AFTER sm_ysgmcode "
            DB_EXECUTE(myCon, oderbyQuery, DbName)
        End If

        ' Runs after the key rebuild, so the widened sm_code is still part of the (sm_yanghan,
        ' sm_code) primary key.
        If FieldTypeExist(DbName, tbName, "sm_code", "VARCHAR(20)") = False Then
            oderbyQuery = " ALTER TABLE " & tbName & " "
            oderbyQuery += " MODIFY sm_code VARCHAR(20) NOT NULL "
            DB_EXECUTE(myCon, oderbyQuery, DbName)
        End If

        Exit Sub

CreateTb:

        oderbyQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        oderbyQuery += " sm_yanghan VARCHAR(1) NOT NULL DEFAULT 'Y', "
        oderbyQuery += " sm_code VARCHAR(20) NOT NULL  , "
        oderbyQuery += " sm_myung VARCHAR(100) DEFAULT '', "
        oderbyQuery += " sm_size VARCHAR(20) DEFAULT '', "
        oderbyQuery += " sm_kibonjego VARCHAR(5) DEFAULT '0', "
        oderbyQuery += " sm_maxdanwi VARCHAR(15) DEFAULT '', "
        oderbyQuery += " sm_maxsu VARCHAR(8) DEFAULT '0', "
        oderbyQuery += " sm_kibondanwi VARCHAR(15) DEFAULT '', "
        oderbyQuery += " sm_mindanwi VARCHAR(15) DEFAULT '', "
        oderbyQuery += " sm_minsu VARCHAR(8) DEFAULT '0' , "
        oderbyQuery += " sm_ibdanga DOUBLE DEFAULT 0, "
        oderbyQuery += " sm_bodanga DOUBLE DEFAULT 0, "
        oderbyQuery += " sm_ildanga DOUBLE DEFAULT 0, "
        oderbyQuery += " sm_yongdo VARCHAR(20) DEFAULT '', "
        oderbyQuery += " sm_sungbun VARCHAR(20) DEFAULT '', "
        oderbyQuery += " sm_gmcode VARCHAR(5) DEFAULT '', "
        oderbyQuery += " sm_gmmyung VARCHAR(100) DEFAULT '', "
        oderbyQuery += " sm_ysgmcode VARCHAR(10) DEFAULT '', "
        oderbyQuery += " sm_ysgmmyung VARCHAR(100) DEFAULT '', "
        oderbyQuery += " sm_jkycode VARCHAR(9) DEFAULT '', "
        oderbyQuery += " sm_jungji VARCHAR(8) DEFAULT '', "
        oderbyQuery += " sm_stymd  VARCHAR(8) DEFAULT '', "
        oderbyQuery += " sm_ltymd VARCHAR(8) DEFAULT '', "
        oderbyQuery += " sm_lastib VARCHAR(5) DEFAULT '', "
        oderbyQuery += " sm_lastibsu VARCHAR(5) DEFAULT '0', "
        oderbyQuery += " sm_lastibdanga VARCHAR(8) DEFAULT '0', "
        oderbyQuery += " sm_lastibdanwi VARCHAR(15) DEFAULT '', "
        oderbyQuery += " sm_memo VARCHAR(255) DEFAULT '', "
        oderbyQuery += " sm_username VARCHAR(20) DEFAULT '', "
        oderbyQuery += " sm_etc1 VARCHAR(60) DEFAULT '',  "
        oderbyQuery += " sm_etc2 VARCHAR(60) DEFAULT '', "
        oderbyQuery += " sm_etc3 VARCHAR(60) DEFAULT '', "
        oderbyQuery += " sm_etc4 VARCHAR(60) DEFAULT '', "
        oderbyQuery += " sm_etc5 VARCHAR(60) DEFAULT '',  "
        oderbyQuery += " PRIMARY KEY ( sm_yanghan, sm_code ))  "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(oderbyQuery)
        End If

        DB_EXECUTE(myCon, oderbyQuery, DbName)
    End Sub


    ''' <summary>
    ''' Creates the readonlylog table under a fixed name; tbName only feeds the lookup in
    ''' _dataTable.
    ''' </summary>
    Private Sub ReadonlylogCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim oderbyQuery As String = ""

        If _dataTable Is Nothing Then Exit Sub
        ' There is no Exit Sub before the label, so both results of this lookup reach CreateTb; IF
        ' NOT EXISTS leaves an existing table untouched.
        If (_dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))).Length = 0 Then GoTo CreateTb

CreateTb:

        ' The table name has no DbName prefix, so it is created in whatever database the executed
        ' statement resolves to.
        oderbyQuery = " CREATE TABLE IF NOT EXISTS readonlylog ( "
        oderbyQuery += " id INT AUTO_INCREMENT PRIMARY KEY, "
        oderbyQuery += " db_name VARCHAR(30) NOT NULL DEFAULT '', "
        oderbyQuery += " table_name VARCHAR(50) NOT NULL DEFAULT '', "
        oderbyQuery += " updated_at DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP, "
        ' At most one row can exist per (db_name, table_name) pair, and id is generated by
        ' AUTO_INCREMENT.
        oderbyQuery += " UNIQUE KEY UK_DBNameTableName (db_name, table_name) "
        oderbyQuery += " ) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(oderbyQuery)
        End If

        DB_EXECUTE(myCon, oderbyQuery, DbName)
    End Sub

    ''' <summary>
    ''' Builds a ps table whose extra columns and key depend on whether tbName ends in "log".
    ''' </summary>
    Private Sub PrintStatusCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        ' The flag comes from the last three characters only; for example, a name ending "_log"
        ' gives True, and one ending "_lg" gives False.
        Dim isLog As Boolean = Right(tbName, 3) = "log"
        Dim oderbyQuery As String = ""

        If _dataTable Is Nothing Then Exit Sub
        If (_dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))).Length = 0 Then GoTo CreateTb

' As in ReadonlylogCreate, both lookup results land here, so the CREATE runs whenever _dataTable
' is set.
CreateTb:

        Dim field As Logs = New Logs("ps", isLog)
        ' Log tables get a plain index, so the same (ps_ymd, ps_jyauto, ps_bucode) can repeat
        ' there, while other tables enforce one row per triple.
        Dim primaryKey As String = If(isLog, "INDEX psindex (ps_ymd, ps_jyauto, ps_bucode) ", "UNIQUE KEY uniq_ps_ymd_jyauto_bucode (ps_ymd, ps_jyauto, ps_bucode) ")

        oderbyQuery = $" CREATE TABLE IF NOT EXISTS {DbName}.{tbName} ( "

        ' Text from GetField follows the opening parenthesis directly and precedes ps_ymd, so it
        ' must be empty or end with a comma for the statement to parse.
        oderbyQuery += field.GetField
        oderbyQuery += " ps_ymd VARCHAR(8) NOT NULL DEFAULT '', "
        oderbyQuery += " ps_jyauto BIGINT DEFAULT 0, "
        oderbyQuery += " ps_bucode VARCHAR(20) NOT NULL DEFAULT '', "
        oderbyQuery += " ps_chk VARCHAR(20) NOT NULL DEFAULT '0', "
        ' ps_indate is set when a row is inserted, while ps_update stays NULL until the first
        ' UPDATE, when MySQL sets it to the current time.
        oderbyQuery += " ps_indate DATETIME DEFAULT CURRENT_TIMESTAMP, "
        oderbyQuery += " ps_inuser VARCHAR(20) NOT NULL DEFAULT '', "
        oderbyQuery += " ps_update DATETIME DEFAULT NULL ON UPDATE CURRENT_TIMESTAMP, "
        oderbyQuery += " ps_upuser VARCHAR(20) NOT NULL DEFAULT '', "
        ' The ps_upuser line already ends in a comma, so GetPrimary must be empty or end in a
        ' comma before the key clause that follows.
        oderbyQuery += $" {field.GetPrimary} "
        oderbyQuery += $" {primaryKey} "
        oderbyQuery += " ) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(oderbyQuery)
        End If

        DB_EXECUTE(myCon, oderbyQuery, DbName)
    End Sub

    ''' <summary>
    ''' Creates the jn table only when it is missing; no column is upgraded on an existing table.
    ''' </summary>
    Private Sub KJnCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim oderbyQuery As String = ""

        If _dataTable Is Nothing Then Exit Sub
        If (_dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))).Length = 0 Then GoTo CreateTb


        Exit Sub

CreateTb:

        oderbyQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        oderbyQuery += " jn_code VARCHAR(10) NOT NULL, "
        oderbyQuery += " jn_gubun VARCHAR(2) NOT NULL, "
        ' jn_myung is TEXT with no default, unlike the VARCHAR columns around it.
        oderbyQuery += " jn_myung TEXT, "
        oderbyQuery += " jn_username VARCHAR(20) DEFAULT '', "
        oderbyQuery += " PRIMARY KEY ( jn_code, jn_gubun )) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(oderbyQuery)
        End If

        DB_EXECUTE(myCon, oderbyQuery, DbName)
    End Sub
End Class
