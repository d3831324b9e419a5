' Creates or upgrades six kinds of MySQL tables: an sl_ table keyed by (sl_snauto, sl_seq), a ca_
' payment-approval table, a ca_ log table with extra audit columns, a caa_ table, and two
' health-check result tables (ad_ and re_). Each routine first looks up the database and table
' name in the shared _dataTable catalog. No matching row means the table is treated as absent, so
' a full CREATE TABLE IF NOT EXISTS is built and run through DB_EXECUTE. A matching row leads
' instead to FieldExist or FieldTypeExist probes, each of which can trigger an ALTER TABLE for
' columns added or retyped later. When WSREC.DBEtc is "4", the CREATE text is also passed to
' _dbEngineService.AppendEngineQuery before it runs, but the ALTER statements never are.
Option Strict Off
Option Explicit On

Imports MySql.Data.MySqlClient
Imports Convenient
Imports pelnodexVarSetup.clsVarSetup


Partial Public Class clsConnection

    ''' <summary>
    ''' Builds or upgrades the sl_ table. The existing-table path keys on a single marker column,
    ''' sl_bonkumak: if it is missing, all fifteen later columns are added in one statement, and if
    ''' it is present, nothing is changed.
    ''' </summary>
    Private Sub slCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim TbSchem As String = ""
        ' Without the catalog there is no way to tell create from upgrade, so the routine silently
        ' does nothing. _dataTable must therefore be loaded before any of these routines is
        ' called.
        If _dataTable Is Nothing Then Exit Sub
        ' Both names are placed inside single quotes in a DataTable.Select filter, so neither may
        ' contain a quote character. Any matching row counts as "table exists", and duplicate rows
        ' change nothing.
        Dim dtl() As DataRow = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))
        ' An empty match means the table is absent from the catalog. IF NOT EXISTS still makes the
        ' CREATE a no-op if the table is actually present on the server.
        If dtl.Length = 0 Then
            ' The table is qualified as DbName.tbName, so the statement does not depend on which
            ' database the connection currently has selected.
            TbSchem = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            TbSchem = TbSchem & " sl_snauto BIGINT NOT NULL, "
            TbSchem = TbSchem & " sl_seq INTEGER NOT NULL, "

            TbSchem = TbSchem & " sl_yscode VARCHAR(20) NOT NULL, "
            TbSchem = TbSchem & " sl_ycode VARCHAR(9)  NOT NULL, "
            TbSchem = TbSchem & " sl_ysmyung VARCHAR(255) NOT NULL, "
            TbSchem = TbSchem & " sl_yakgu VARCHAR(1) NOT NULL, "
            TbSchem = TbSchem & " sl_hcode VARCHAR(2) NOT NULL, "
            TbSchem = TbSchem & " sl_mcode VARCHAR(2) NOT NULL, "
            TbSchem = TbSchem & " sl_gasan VARCHAR(1) NOT NULL, "
            TbSchem = TbSchem & " sl_ysgu VARCHAR(1) NOT NULL, "
            TbSchem = TbSchem & " sl_gu VARCHAR(1) NOT NULL, "
            TbSchem = TbSchem & " sl_wecode VARCHAR(2) NOT NULL, "
            TbSchem = TbSchem & " sl_ilto DOUBLE NOT NULL, "
            TbSchem = TbSchem & " sl_haesu INTEGER NOT NULL, "
            TbSchem = TbSchem & " sl_chongto INTEGER NOT NULL, "
            TbSchem = TbSchem & " sl_htoyak DOUBLE NOT NULL, "
            TbSchem = TbSchem & " sl_danga DOUBLE NOT NULL, "
            TbSchem = TbSchem & " sl_kumak DOUBLE NOT NULL, "
            TbSchem = TbSchem & " sl_mdanga DOUBLE NOT NULL, "
            TbSchem = TbSchem & " sl_cdanga DOUBLE NOT NULL, "
            TbSchem = TbSchem & " sl_drugmargin DOUBLE NOT NULL, "
            ' sl_addcode is the only column in this table with a default ('0'). Every other NOT
            ' NULL column here has no default, so inserts must supply all of them.
            TbSchem = TbSchem & " sl_addcode VARCHAR(1) NOT NULL DEFAULT '0', " '구분코드1: 본인부담보금정액,2: 본인부담보금정률,3: 선택의료금액,4: 전액,6: 질권설정금액,5: 선택금액
            TbSchem = TbSchem & " sl_bonkumak DOUBLE NOT NULL, "
            TbSchem = TbSchem & " sl_chungkumak DOUBLE NOT NULL, "
            TbSchem = TbSchem & " sl_allkumak DOUBLE NOT NULL, "
            TbSchem = TbSchem & " sl_selectkumak DOUBLE NOT NULL, "
            TbSchem = TbSchem & " sl_bigupkumak DOUBLE NOT NULL, "
            TbSchem = TbSchem & " sl_fymd VARCHAR(8) NOT NULL, "
            TbSchem = TbSchem & " sl_lymd VARCHAR(8) NOT NULL, "
            TbSchem = TbSchem & " sl_dpgubun VARCHAR(2) NOT NULL, "
            TbSchem = TbSchem & " sl_dpcode VARCHAR(5) NOT NULL, "
            TbSchem = TbSchem & " sl_dpyoyangkiho VARCHAR(8) NOT NULL, "
            TbSchem = TbSchem & " sl_ohcode VARCHAR(2) NOT NULL, "
            TbSchem = TbSchem & " sl_omcode VARCHAR(2) NOT NULL, "
            TbSchem = TbSchem & " sl_saup VARCHAR(2) NOT NULL, "
            TbSchem = TbSchem & " sl_hanbang VARCHAR(1) NOT NULL, "
            ' The composite key allows many rows per sl_snauto, provided each one has a distinct
            ' sl_seq. A second insert with the same pair is rejected.
            TbSchem = TbSchem & " PRIMARY KEY ( sl_snauto, sl_seq ), "
            ' The index leads with sl_hcode and sl_mcode, so lookups filtering on those two
            ' columns, optionally narrowed by item code and name, can use it.
            TbSchem = TbSchem & " INDEX slIndex ( sl_hcode, sl_mcode, sl_yscode, sl_ysmyung ) )"
            ' Only the CREATE text is mirrored to the engine service, and only when DBEtc equals
            ' "4". It is appended before execution, so it is recorded even if DB_EXECUTE then
            ' fails.
            If Me.WSREC.DBEtc = "4" Then
                _dbEngineService.AppendEngineQuery(TbSchem)
            End If

            ' DB_EXECUTE receives the connection and database name along with the statement text.
            ' Its handling of errors is defined elsewhere in the class.
            Call DB_EXECUTE(myCon, TbSchem, DbName)
        Else
            ' sl_bonkumak stands in for the whole later column group. A table that has it but
            ' lacks, for example, sl_hanbang is left as is.
            If FieldExist(DbName, tbName, "sl_bonkumak") = False Then
                ' All additions go in one ALTER, so MySQL applies them together. If any of these
                ' columns already exists, the duplicate-column error rejects the entire statement.
                TbSchem = " ALTER TABLE " & DbName & "." & tbName & " "
                TbSchem = TbSchem & " ADD sl_addcode VARCHAR(1) NOT NULL DEFAULT '0', " '구분코드1: 본인부담보금정액,2: 본인부담보금정률,3: 선택의료금액,4: 전액
                ' These NOT NULL columns have no DEFAULT. MySQL therefore fills existing rows with
                ' the type's implicit value: 0 for DOUBLE, an empty string for VARCHAR.
                TbSchem = TbSchem & " ADD sl_bonkumak DOUBLE NOT NULL, "
                TbSchem = TbSchem & " ADD sl_chungkumak DOUBLE NOT NULL, "
                TbSchem = TbSchem & " ADD sl_allkumak DOUBLE NOT NULL, "
                TbSchem = TbSchem & " ADD sl_selectkumak DOUBLE NOT NULL, "
                TbSchem = TbSchem & " ADD sl_bigupkumak DOUBLE NOT NULL, "
                TbSchem = TbSchem & " ADD sl_fymd VARCHAR(8) NOT NULL, "
                TbSchem = TbSchem & " ADD sl_lymd VARCHAR(8) NOT NULL, "
                TbSchem = TbSchem & " ADD sl_dpgubun VARCHAR(2) NOT NULL, "
                TbSchem = TbSchem & " ADD sl_dpcode VARCHAR(5) NOT NULL, "
                TbSchem = TbSchem & " ADD sl_dpyoyangkiho VARCHAR(8) NOT NULL, "
                TbSchem = TbSchem & " ADD sl_ohcode VARCHAR(2) NOT NULL, "
                TbSchem = TbSchem & " ADD sl_omcode VARCHAR(2) NOT NULL, "
                TbSchem = TbSchem & " ADD sl_saup VARCHAR(2) NOT NULL, "
                TbSchem = TbSchem & " ADD sl_hanbang VARCHAR(1) NOT NULL "
                Call DB_EXECUTE(myCon, TbSchem, DbName)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Builds or upgrades the ca_ approval table. Unlike slCreate, the upgrade path runs four
    ''' independent checks in sequence, so a table missing several items receives several separate
    ''' ALTER statements.
    ''' </summary>
    Private Sub CashCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim TbSchem As String = ""
        If _dataTable Is Nothing Then Exit Sub
        Dim dtl() As DataRow = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))
        If dtl.Length = 0 Then
            TbSchem = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            TbSchem = TbSchem & " ca_gubun VARCHAR(1) NOT NULL, "
            TbSchem = TbSchem & " ca_ymd VARCHAR(8) NOT NULL, "
            TbSchem = TbSchem & " ca_number DOUBLE NOT NULL, "
            TbSchem = TbSchem & " ca_cancel VARCHAR(1) NOT NULL, "
            TbSchem = TbSchem & " ca_sunapgu VARCHAR(1) NOT NULL, "
            TbSchem = TbSchem & " ca_saup VARCHAR(2) DEFAULT '', "
            TbSchem = TbSchem & " ca_weibgu VARCHAR(2) DEFAULT '', "
            TbSchem = TbSchem & " ca_chart VARCHAR(8) DEFAULT '', "
            TbSchem = TbSchem & " ca_yuhyung VARCHAR(2) DEFAULT '', "
            TbSchem = TbSchem & " ca_jinchal VARCHAR(2) DEFAULT '', "
            TbSchem = TbSchem & " ca_suname VARCHAR(50) DEFAULT '', "
            ' ca_jumin is TEXT, with no length limit and no default. The upgrade path below
            ' converts older tables whose ca_jumin has any other type.
            TbSchem = TbSchem & " ca_jumin TEXT , "
            TbSchem = TbSchem & " ca_cash DOUBLE DEFAULT 0, "
            TbSchem = TbSchem & " ca_okymd VARCHAR(14) DEFAULT '', "
            ' ca_authnum is NOT NULL without a default and is part of the primary key, so every
            ' insert must supply it.
            TbSchem = TbSchem & " ca_authnum VARCHAR(20) NOT NULL, "
            TbSchem = TbSchem & " ca_kumak DOUBLE DEFAULT 0, "
            TbSchem = TbSchem & " ca_vat DOUBLE DEFAULT 0, "
            TbSchem = TbSchem & " ca_svckumak DOUBLE DEFAULT 0, "
            TbSchem = TbSchem & " ca_cardno VARCHAR(40) DEFAULT '', "
            TbSchem = TbSchem & " ca_endterm VARCHAR(4) DEFAULT '', "
            TbSchem = TbSchem & " ca_allot VARCHAR(2) DEFAULT '', "
            TbSchem = TbSchem & " ca_cardpass VARCHAR(20) DEFAULT '', "
            TbSchem = TbSchem & " ca_prevauthnum VARCHAR(15) DEFAULT '', "
            TbSchem = TbSchem & " ca_prevokymd VARCHAR(14) DEFAULT '', "
            TbSchem = TbSchem & " ca_ptcardcd VARCHAR(20) DEFAULT '', "
            TbSchem = TbSchem & " ca_ptcardno VARCHAR(20) DEFAULT '', "
            TbSchem = TbSchem & " ca_username VARCHAR(20) DEFAULT '', "
            TbSchem = TbSchem & " ca_etc1 VARCHAR(20) DEFAULT '', "
            TbSchem = TbSchem & " ca_etc2 VARCHAR(20) DEFAULT '', "
            TbSchem = TbSchem & " ca_etc3 VARCHAR(20) DEFAULT '', "
            TbSchem = TbSchem & " ca_etc4 VARCHAR(20) DEFAULT '', "
            TbSchem = TbSchem & " ca_etc5 VARCHAR(20) DEFAULT '', "
            TbSchem = TbSchem & " ca_vangu VARCHAR(2) NOT NULL, "
            TbSchem = TbSchem & " ca_enctype VARCHAR(1) DEFAULT 'Y', "
            ' A row is unique per (type, date, number, cancel flag, payment kind, approval
            ' number). For example, a cancellation of an approval differs from the original only
            ' by ca_cancel, so both rows can coexist.
            TbSchem = TbSchem & " PRIMARY KEY ( ca_gubun, ca_ymd , ca_number, ca_cancel, ca_sunapgu, ca_authnum ), "
            ' The secondary index lets lookups by ca_saup, ca_weibgu, ca_chart and the rest avoid
            ' scanning the primary key.
            TbSchem = TbSchem & " INDEX SnIndex (ca_saup, ca_weibgu, ca_chart, ca_yuhyung, ca_jinchal, ca_number, ca_authnum ))  "
            If Me.WSREC.DBEtc = "4" Then
                _dbEngineService.AppendEngineQuery(TbSchem)
            End If
            Call DB_EXECUTE(myCon, TbSchem, DbName)
        Else
            ' FieldTypeExist compares the column against the literal type text "TEXT". Any other
            ' reported type triggers the MODIFY, which rewrites existing values into TEXT.
            If FieldTypeExist(DbName, tbName, "ca_jumin", "TEXT") = False Then
                TbSchem = " ALTER TABLE " & DbName & "." & tbName & " "
                TbSchem = TbSchem & " MODIFY ca_jumin TEXT "
                Call DB_EXECUTE(myCon, TbSchem, DbName)
            End If
            ' ca_vangu is added as NOT NULL without a default, so existing rows receive an empty
            ' string.
            If FieldExist(DbName, tbName, "ca_vangu") = False Then
                TbSchem = " ALTER TABLE " & DbName & "." & tbName & " "
                TbSchem = TbSchem & " ADD ca_vangu VARCHAR(2) NOT NULL "
                Call DB_EXECUTE(myCon, TbSchem, DbName)
            End If
            If FieldExist(DbName, tbName, "ca_enctype") = False Then
                ' This ALTER uses the bare table name rather than DbName.tbName, so MySQL resolves
                ' it against the connection's current database.
                TbSchem = " ALTER TABLE " & tbName & " "
                TbSchem = TbSchem & " ADD ca_enctype VARCHAR(1) DEFAULT 'Y' "
                Call DB_EXECUTE(myCon, TbSchem, DbName)
            End If

            ' The exact string "VARCHAR(20)" is the expected type. Because ca_authnum is a key
            ' column, MODIFY keeps it in the primary key while changing its type.
            If FieldTypeExist(DbName, tbName, "ca_authnum", "VARCHAR(20)") = False Then
                ' The interpolated string spans two source lines. The embedded line break is
                ' ordinary whitespace to MySQL, so the statement reads as one ALTER.
                TbSchem = $" ALTER TABLE {DbName}.{tbName}
               MODIFY ca_authnum VARCHAR(20) "
                Call DB_EXECUTE(myCon, TbSchem, DbName)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Builds or upgrades the ca_ log table. It shares the approval table's columns and keys and
    ''' adds ca_van, ca_sysdate and ca_comname.
    ''' </summary>
    Private Sub CashLogCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim TbSchem As String = ""
        If _dataTable Is Nothing Then Exit Sub
        Dim dtl() As DataRow = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))
        If dtl.Length = 0 Then
            TbSchem = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            ' ca_van is NOT NULL with no default but is not in the primary key. Two log rows that
            ' differ only in ca_van therefore collide.
            TbSchem = TbSchem & " ca_van VARCHAR(2) NOT NULL, "
            TbSchem = TbSchem & " ca_gubun VARCHAR(1) NOT NULL, "
            TbSchem = TbSchem & " ca_ymd VARCHAR(8) NOT NULL, "
            TbSchem = TbSchem & " ca_number DOUBLE NOT NULL, "
            TbSchem = TbSchem & " ca_cancel VARCHAR(1) NOT NULL, "
            TbSchem = TbSchem & " ca_sunapgu VARCHAR(1) NOT NULL, "
            TbSchem = TbSchem & " ca_saup VARCHAR(2) DEFAULT '', "
            TbSchem = TbSchem & " ca_weibgu VARCHAR(2) DEFAULT '', "
            TbSchem = TbSchem & " ca_chart VARCHAR(8) DEFAULT '', "
            TbSchem = TbSchem & " ca_yuhyung VARCHAR(2) DEFAULT '', "
            TbSchem = TbSchem & " ca_jinchal VARCHAR(2) DEFAULT '', "
            TbSchem = TbSchem & " ca_suname VARCHAR(50) DEFAULT '', "
            TbSchem = TbSchem & " ca_jumin TEXT , "
            TbSchem = TbSchem & " ca_cash DOUBLE DEFAULT 0, "
            TbSchem = TbSchem & " ca_okymd VARCHAR(14) DEFAULT '', "
            TbSchem = TbSchem & " ca_authnum VARCHAR(20) NOT NULL, "
            TbSchem = TbSchem & " ca_kumak DOUBLE DEFAULT 0, "
            TbSchem = TbSchem & " ca_vat DOUBLE DEFAULT 0, "
            TbSchem = TbSchem & " ca_svckumak DOUBLE DEFAULT 0, "
            TbSchem = TbSchem & " ca_cardno VARCHAR(40) DEFAULT '', "
            TbSchem = TbSchem & " ca_endterm VARCHAR(4) DEFAULT '', "
            TbSchem = TbSchem & " ca_allot VARCHAR(2) DEFAULT '', "
            TbSchem = TbSchem & " ca_cardpass VARCHAR(20) DEFAULT '', "
            TbSchem = TbSchem & " ca_prevauthnum VARCHAR(15) DEFAULT '', "
            TbSchem = TbSchem & " ca_prevokymd VARCHAR(14) DEFAULT '', "
            TbSchem = TbSchem & " ca_ptcardcd VARCHAR(20) DEFAULT '', "
            TbSchem = TbSchem & " ca_ptcardno VARCHAR(20) DEFAULT '', "
            TbSchem = TbSchem & " ca_username VARCHAR(20) DEFAULT '', "
            TbSchem = TbSchem & " ca_etc1 VARCHAR(20) DEFAULT '', "
            TbSchem = TbSchem & " ca_etc2 VARCHAR(20) DEFAULT '', "
            TbSchem = TbSchem & " ca_etc3 VARCHAR(20) DEFAULT '', "
            TbSchem = TbSchem & " ca_etc4 VARCHAR(20) DEFAULT '', "
            TbSchem = TbSchem & " ca_etc5 VARCHAR(20) DEFAULT '', "
            ' ca_sysdate and ca_comname have no counterpart in the approval table created by
            ' CashCreate.
            TbSchem = TbSchem & " ca_sysdate VARCHAR(14) DEFAULT '', "
            TbSchem = TbSchem & " ca_comname VARCHAR(50) DEFAULT '', "
            TbSchem = TbSchem & " ca_enctype VARCHAR(1) DEFAULT 'Y', "
            TbSchem = TbSchem & " PRIMARY KEY ( ca_gubun, ca_ymd , ca_number, ca_cancel, ca_sunapgu, ca_authnum ), "
            TbSchem = TbSchem & " INDEX SnIndex (ca_saup, ca_weibgu, ca_chart, ca_yuhyung, ca_jinchal, ca_number, ca_authnum ))  "
            If Me.WSREC.DBEtc = "4" Then
                _dbEngineService.AppendEngineQuery(TbSchem)
            End If
            Call DB_EXECUTE(myCon, TbSchem, DbName)
        Else
            ' The missing ca_enctype column is the only trigger for converting ca_jumin to TEXT
            ' here. A log table that already has ca_enctype keeps whatever type ca_jumin has.
            If FieldExist(DbName, tbName, "ca_enctype") = False Then
                ' Like the ca_enctype change in CashCreate, this uses the unqualified table name,
                ' so it acts on the connection's current database.
                TbSchem = " ALTER TABLE " & tbName & " "
                TbSchem = TbSchem & " ADD ca_enctype VARCHAR(1) DEFAULT 'Y', "
                TbSchem = TbSchem & " MODIFY ca_jumin TEXT "
                Call DB_EXECUTE(myCon, TbSchem, DbName)
            End If
            ' The same widening of ca_authnum as in CashCreate, checked independently of the
            ' enctype step.
            If FieldTypeExist(DbName, tbName, "ca_authnum", "VARCHAR(20)") = False Then
                TbSchem = $" ALTER TABLE {DbName}.{tbName}
               MODIFY ca_authnum VARCHAR(20) "
                Call DB_EXECUTE(myCon, TbSchem, DbName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds the caa_ table. There is no upgrade branch, so a table already listed in the catalog
    ''' is never altered by this routine.
    ''' </summary>
    Private Sub CashARSCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim TbSchem As String = ""
        If _dataTable Is Nothing Then Exit Sub
        Dim dtl() As DataRow = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))
        If dtl.Length = 0 Then
            TbSchem = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            TbSchem = TbSchem & " caa_gubun VARCHAR(1) NOT NULL, "
            TbSchem = TbSchem & " caa_ymd VARCHAR(8) NOT NULL, "
            TbSchem = TbSchem & " caa_number DOUBLE NOT NULL, "
            TbSchem = TbSchem & " caa_cancel VARCHAR(1) NOT NULL, "
            TbSchem = TbSchem & " caa_sunapgu VARCHAR(1) NOT NULL, "
            TbSchem = TbSchem & " caa_saup VARCHAR(2) DEFAULT '', "
            TbSchem = TbSchem & " caa_weibgu VARCHAR(2) DEFAULT '', "
            TbSchem = TbSchem & " caa_chart VARCHAR(8) DEFAULT '', "
            TbSchem = TbSchem & " caa_yuhyung VARCHAR(2) DEFAULT '', "
            TbSchem = TbSchem & " caa_jinchal VARCHAR(2) DEFAULT '', "
            TbSchem = TbSchem & " caa_suname VARCHAR(50) DEFAULT '', "
            ' caa_jumin stays VARCHAR(48) here, whereas the ca_ tables use TEXT for the equivalent
            ' column.
            TbSchem = TbSchem & " caa_jumin VARCHAR(48) DEFAULT '', "
            TbSchem = TbSchem & " caa_cash DOUBLE DEFAULT 0, "
            TbSchem = TbSchem & " caa_okymd VARCHAR(14) DEFAULT '', "
            TbSchem = TbSchem & " caa_authnum VARCHAR(15) DEFAULT '', "
            TbSchem = TbSchem & " caa_kumak DOUBLE DEFAULT 0, "
            TbSchem = TbSchem & " caa_vat DOUBLE DEFAULT 0, "
            TbSchem = TbSchem & " caa_svckumak DOUBLE DEFAULT 0, "
            TbSchem = TbSchem & " caa_etc1 VARCHAR(20) DEFAULT '', "
            TbSchem = TbSchem & " caa_etc2 VARCHAR(20) DEFAULT '', "
            TbSchem = TbSchem & " caa_etc3 VARCHAR(20) DEFAULT '', "
            ' Unlike the ca_ tables, caa_authnum is not part of the key, so only one row may exist
            ' per (type, date, number, cancel flag, payment kind).
            TbSchem = TbSchem & " PRIMARY KEY ( caa_gubun, caa_ymd, caa_number, caa_cancel, caa_sunapgu ), "
            TbSchem = TbSchem & " INDEX SnIndex (caa_saup, caa_weibgu, caa_chart, caa_yuhyung, caa_jinchal, caa_number )) "
            If Me.WSREC.DBEtc = "4" Then
                _dbEngineService.AppendEngineQuery(TbSchem)
            End If
            ' Only the CREATE branch exists. When the catalog already lists the table, the routine
            ' ends without executing anything.
            Call DB_EXECUTE(myCon, TbSchem, DbName)
        End If
    End Sub
    ''' <summary>
    ''' Builds or upgrades the ad_ health-check table. The three upgrade checks run in order, and
    ''' each adds only its own column group.
    ''' </summary>
    Private Sub adoptCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim TbSchem As String = ""
        If _dataTable Is Nothing Then Exit Sub
        Dim dtl() As DataRow = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))
        If dtl.Length = 0 Then
            TbSchem = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            ' ad_yearnum is the sole primary key, so each year-plus-serial value identifies
            ' exactly one record.
            TbSchem = TbSchem & " ad_yearnum VARCHAR(10) NOT NULL, " '연도+일련번호
            TbSchem = TbSchem & " ad_chart VARCHAR(8) DEFAULT '', "
            TbSchem = TbSchem & " ad_suname VARCHAR(50) DEFAULT '', "
            TbSchem = TbSchem & " ad_hsuname VARCHAR(50) DEFAULT '', "
            TbSchem = TbSchem & " ad_jumin VARCHAR(48) DEFAULT '', "
            TbSchem = TbSchem & " ad_gumymd VARCHAR(8) DEFAULT '', "
            TbSchem = TbSchem & " ad_bangymd VARCHAR(8) DEFAULT '', "
            TbSchem = TbSchem & " ad_height VARCHAR(5) DEFAULT '', "
            TbSchem = TbSchem & " ad_weight VARCHAR(5) DEFAULT '', "
            TbSchem = TbSchem & " ad_chest VARCHAR(5) DEFAULT '', "
            TbSchem = TbSchem & " ad_minpressure VARCHAR(5) DEFAULT '', "
            TbSchem = TbSchem & " ad_maxpressure VARCHAR(5) DEFAULT '', "
            TbSchem = TbSchem & " ad_leye VARCHAR(5) DEFAULT '', "
            TbSchem = TbSchem & " ad_reye VARCHAR(5) DEFAULT '', "
            TbSchem = TbSchem & " ad_colorblind VARCHAR(1) DEFAULT '', "
            TbSchem = TbSchem & " ad_lear VARCHAR(5) DEFAULT '', "
            TbSchem = TbSchem & " ad_rear VARCHAR(5) DEFAULT '', "
            TbSchem = TbSchem & " ad_eyedisease VARCHAR(1) DEFAULT '', " '0:정상,1:결핍,2:질환의심
            TbSchem = TbSchem & " ad_eardisease VARCHAR(1) DEFAULT '', "
            TbSchem = TbSchem & " ad_tooth VARCHAR(1) DEFAULT '', "
            TbSchem = TbSchem & " ad_breathe VARCHAR(1) DEFAULT '', "
            TbSchem = TbSchem & " ad_got VARCHAR(5) DEFAULT '', "
            TbSchem = TbSchem & " ad_gpt VARCHAR(5) DEFAULT '', "
            TbSchem = TbSchem & " ad_nerve VARCHAR(1) DEFAULT '', "
            TbSchem = TbSchem & " ad_digest VARCHAR(1) DEFAULT '', "
            TbSchem = TbSchem & " ad_skin VARCHAR(1) DEFAULT '', "
            TbSchem = TbSchem & " ad_cycle VARCHAR(1) DEFAULT '', "
            TbSchem = TbSchem & " ad_spirit VARCHAR(1) DEFAULT '', "
            TbSchem = TbSchem & " ad_binyo VARCHAR(1) DEFAULT '', "
            TbSchem = TbSchem & " ad_blood VARCHAR(1) DEFAULT '', "
            TbSchem = TbSchem & " ad_xraynum VARCHAR(8) DEFAULT '', "
            TbSchem = TbSchem & " ad_xray VARCHAR(1) DEFAULT '', "
            TbSchem = TbSchem & " ad_kita VARCHAR(100) DEFAULT '', "
            TbSchem = TbSchem & " ad_ag VARCHAR(1) DEFAULT '', "
            TbSchem = TbSchem & " ad_ab VARCHAR(1) DEFAULT '', "
            TbSchem = TbSchem & " ad_result VARCHAR(1) DEFAULT '', "    '판독결과(0:정상인, 1:이상자, 2:재검진 필요자)
            TbSchem = TbSchem & " ad_necessary VARCHAR(1) DEFAULT '', "    '판독결과에 따른 조치(0:본인에게 재검진통보, 1:산업재해 예방조치, 2:취업권유, 3:작업장소 변경, 4:기타)
            TbSchem = TbSchem & " ad_reason VARCHAR(255) DEFAULT '', "    '부적합사유 혹은 본인에게 재검진통보 사유
            TbSchem = TbSchem & " ad_yuhyung VARCHAR(2) DEFAULT '', "   '대상자유형
            TbSchem = TbSchem & " ad_username VARCHAR(20) DEFAULT '', "      '진찰회원
            TbSchem = TbSchem & " ad_jinchal VARCHAR(10) DEFAULT '', " '진찰구분
            TbSchem = TbSchem & " ad_version VARCHAR(10) DEFAULT '', "        '건강검진 양식 서식 버전
            TbSchem = TbSchem & " ad_colorblindresult VARCHAR(100) DEFAULT '', "   '색맹판독결과
            TbSchem = TbSchem & " ad_eyeresult VARCHAR(100) DEFAULT '', "     '눈결과
            TbSchem = TbSchem & " ad_earresult VARCHAR(100) DEFAULT '', "     '귀결과
            TbSchem = TbSchem & " ad_toothresult VARCHAR(100) DEFAULT '', "       '치아결과
            TbSchem = TbSchem & " ad_breatheresult VARCHAR(100) DEFAULT '', "      '호흡기결과
            TbSchem = TbSchem & " ad_liverresult VARCHAR(100) DEFAULT '', "       '간장결과
            TbSchem = TbSchem & " ad_nerveresult VARCHAR(100) DEFAULT '', "       '신경계결과
            TbSchem = TbSchem & " ad_digestresult VARCHAR(100) DEFAULT '', "      '소화기결과
            TbSchem = TbSchem & " ad_skinresult VARCHAR(100) DEFAULT '', "        '피부결과
            TbSchem = TbSchem & " ad_cycleresult VARCHAR(100) DEFAULT '', "       '순환기결과
            TbSchem = TbSchem & " ad_spiritresult VARCHAR(100) DEFAULT '', "      '정신결과
            TbSchem = TbSchem & " ad_binyoresult VARCHAR(100) DEFAULT '', "       '비뇨생식기결과
            TbSchem = TbSchem & " ad_bloodresult VARCHAR(100) DEFAULT '', "       '혈액결과
            TbSchem = TbSchem & " ad_xrayresult VARCHAR(100) DEFAULT '', "        '흉부촬영결과
            ' ad_bigo is TEXT without a default and is the only unbounded column in this table.
            TbSchem = TbSchem & " ad_bigo TEXT, "
            TbSchem = TbSchem & " ad_doctorname VARCHAR(20) DEFAULT '', "         '판독의사
            TbSchem = TbSchem & " ad_daepyo VARCHAR(20) DEFAULT '', "         '대표자
            TbSchem = TbSchem & " ad_enctype VARCHAR(1) DEFAULT 'Y', "

            ' A single-column key: inserting a second row with an existing ad_yearnum fails rather
            ' than replacing the first.
            TbSchem = TbSchem & " PRIMARY KEY ( ad_yearnum ), "
            ' The index is named NAME. Because it leads with ad_yearnum, which is already the key,
            ' it mainly helps queries that also read ad_suname.
            TbSchem = TbSchem & " INDEX NAME ( ad_yearnum, ad_suname )) "
            If Me.WSREC.DBEtc = "4" Then
                _dbEngineService.AppendEngineQuery(TbSchem)
            End If
            Call DB_EXECUTE(myCon, TbSchem, DbName)
        Else
            ' This check is independent of the ad_version group below, so a table lacking both
            ' gets ad_jinchal first and the result columns second.
            If FieldExist(DbName, tbName, "ad_jinchal") = False Then
                TbSchem = " ALTER TABLE " & DbName & "." & tbName & " "
                TbSchem = TbSchem & " ADD COLUMN ad_jinchal VARCHAR(10) DEFAULT '' "
                Call DB_EXECUTE(myCon, TbSchem, DbName)
            End If
            ' ad_version marks the later form layout. Its absence adds all the per-area result
            ' columns, the remarks and signer columns, and widens ad_reason in one statement.
            If FieldExist(DbName, tbName, "ad_version") = False Then
                TbSchem = " ALTER TABLE " & DbName & "." & tbName & " "
                TbSchem = TbSchem & " ADD ad_version VARCHAR(10) DEFAULT '', "
                TbSchem = TbSchem & " ADD ad_colorblindresult VARCHAR(100) DEFAULT '', "
                TbSchem = TbSchem & " ADD ad_eyeresult VARCHAR(100) DEFAULT '', "
                TbSchem = TbSchem & " ADD ad_earresult VARCHAR(100) DEFAULT '', "
                TbSchem = TbSchem & " ADD ad_toothresult VARCHAR(100) DEFAULT '', "
                TbSchem = TbSchem & " ADD ad_breatheresult VARCHAR(100) DEFAULT '', "
                TbSchem = TbSchem & " ADD ad_liverresult VARCHAR(100) DEFAULT '', "
                TbSchem = TbSchem & " ADD ad_nerveresult VARCHAR(100) DEFAULT '', "
                TbSchem = TbSchem & " ADD ad_digestresult VARCHAR(100) DEFAULT '', "
                TbSchem = TbSchem & " ADD ad_skinresult VARCHAR(100) DEFAULT '', "
                TbSchem = TbSchem & " ADD ad_cycleresult VARCHAR(100) DEFAULT '', "
                TbSchem = TbSchem & " ADD ad_spiritresult VARCHAR(100) DEFAULT '', "
                TbSchem = TbSchem & " ADD ad_binyoresult VARCHAR(100) DEFAULT '', "
                TbSchem = TbSchem & " ADD ad_bloodresult VARCHAR(100) DEFAULT '', "
                TbSchem = TbSchem & " ADD ad_xrayresult VARCHAR(100) DEFAULT '', "
                TbSchem = TbSchem & " ADD ad_bigo TEXT, "
                TbSchem = TbSchem & " ADD ad_doctorname VARCHAR(20) DEFAULT '', "
                TbSchem = TbSchem & " ADD ad_daepyo VARCHAR(20) DEFAULT '', "
                ' The MODIFY is bundled with the ADDs, so ad_reason is widened to VARCHAR(255)
                ' only on tables that also lack ad_version.
                TbSchem = TbSchem & " MODIFY ad_reason VARCHAR(255) DEFAULT '' "
                Call DB_EXECUTE(myCon, TbSchem, DbName)
            End If
            ' ad_enctype's absence also triggers making ad_jumin NOT NULL. Tables created by the
            ' CREATE branch above leave ad_jumin nullable with an empty-string default, so the two
            ' paths end with different column definitions.
            If FieldExist(DbName, tbName, "ad_enctype") = False Then
                ' The unqualified table name is resolved against the connection's current
                ' database, not DbName.
                TbSchem = " ALTER TABLE " & tbName & " "
                TbSchem = TbSchem & " ADD ad_enctype VARCHAR(1) DEFAULT 'Y', "
                ' In strict SQL mode, MySQL rejects this MODIFY if any existing row holds NULL in
                ' ad_jumin, and the ADD in the same statement is rejected with it.
                TbSchem = TbSchem & " MODIFY ad_jumin VARCHAR(48) NOT NULL "
                Call DB_EXECUTE(myCon, TbSchem, DbName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds or upgrades the re_ health-check table. Three independent upgrade checks follow the
    ''' same pattern as adoptCreate.
    ''' </summary>
    Private Sub RecruitCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim TbSchem As String = ""
        If _dataTable Is Nothing Then Exit Sub
        Dim dtl() As DataRow = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))
        If dtl.Length = 0 Then
            TbSchem = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            TbSchem = TbSchem & " re_yearnum VARCHAR(10) NOT NULL, " '연도+대상자번호
            TbSchem = TbSchem & " re_chart VARCHAR(8) DEFAULT '', "
            TbSchem = TbSchem & " re_suname VARCHAR(50) DEFAULT '', "
            TbSchem = TbSchem & " re_saupchemyung VARCHAR(30) DEFAULT '', "
            TbSchem = TbSchem & " re_jumin VARCHAR(48) DEFAULT '', "
            TbSchem = TbSchem & " re_jinchal VARCHAR(2) DEFAULT '', "
            TbSchem = TbSchem & " re_bangYmd VARCHAR(8) DEFAULT '', "
            TbSchem = TbSchem & " re_judge VARCHAR(2) DEFAULT '', " '판정
            TbSchem = TbSchem & " re_pass VARCHAR(1) DEFAULT '', " '통과
            TbSchem = TbSchem & " re_bloodrh VARCHAR(1) DEFAULT '', " '혈액(Rh)
            TbSchem = TbSchem & " re_bloodabo VARCHAR(2) DEFAULT '', " '혈액(Abo)
            TbSchem = TbSchem & " re_colorblind VARCHAR(1) DEFAULT '', " '색맹
            TbSchem = TbSchem & " re_height VARCHAR(5) DEFAULT '', "            '키
            TbSchem = TbSchem & " re_weight VARCHAR(5) DEFAULT '', "          '몸무게
            TbSchem = TbSchem & " re_leye VARCHAR(5) DEFAULT '', "
            TbSchem = TbSchem & " re_reye VARCHAR(5) DEFAULT '', "
            TbSchem = TbSchem & " re_lear VARCHAR(5) DEFAULT '', "
            TbSchem = TbSchem & " re_rear VARCHAR(5) DEFAULT '', "
            TbSchem = TbSchem & " re_minpressure VARCHAR(5) DEFAULT '', "
            TbSchem = TbSchem & " re_maxpressure VARCHAR(5) DEFAULT '', "
            TbSchem = TbSchem & " re_albumin VARCHAR(7) DEFAULT '', "
            TbSchem = TbSchem & " re_glucose VARCHAR(7) DEFAULT '', "
            TbSchem = TbSchem & " re_yoro VARCHAR(7) DEFAULT '', "
            TbSchem = TbSchem & " re_xraynum VARCHAR(8) DEFAULT '', "
            TbSchem = TbSchem & " re_xraysoguen TEXT, "
            TbSchem = TbSchem & " re_bloodbulk VARCHAR(8) DEFAULT '', "
            TbSchem = TbSchem & " re_whiteblood VARCHAR(6) DEFAULT '', "
            TbSchem = TbSchem & " re_redblood VARCHAR(6) DEFAULT '', "
            TbSchem = TbSchem & " re_bloodsoguen TEXT, "
            TbSchem = TbSchem & " re_cholresterol VARCHAR(3) DEFAULT '', "
            TbSchem = TbSchem & " re_bloodsugarfore VARCHAR(3) DEFAULT '', "
            TbSchem = TbSchem & " re_bloodsugaafter VARCHAR(3) DEFAULT '', "
            TbSchem = TbSchem & " re_gangot VARCHAR(3) DEFAULT '', "
            TbSchem = TbSchem & " re_gangpt VARCHAR(3) DEFAULT '', "
            TbSchem = TbSchem & " re_ganab VARCHAR(1) DEFAULT '', "
            TbSchem = TbSchem & " re_ganag VARCHAR(1) DEFAULT '', "
            TbSchem = TbSchem & " re_serumsoguen TEXT, "
            TbSchem = TbSchem & " re_toothsoguen TEXT, "
            TbSchem = TbSchem & " re_yuhyung VARCHAR(2) DEFAULT '', "
            TbSchem = TbSchem & " re_username VARCHAR(20) DEFAULT '', "   '진찰회원
            ' These trailing varchar columns have neither NOT NULL nor a default, so rows that
            ' omit them store NULL rather than an empty string.
            TbSchem = TbSchem & " re_jamyul varchar(7) , "
            TbSchem = TbSchem & " re_gumjinymd varchar(8), "
            TbSchem = TbSchem & " re_ha1 varchar(20) , "
            TbSchem = TbSchem & " re_ha2 varchar(20) , "
            TbSchem = TbSchem & " re_ha3 varchar(20) , "
            TbSchem = TbSchem & " re_hc1 varchar(20) , "
            TbSchem = TbSchem & " re_hc2 varchar(20) , "
            TbSchem = TbSchem & " re_hc3 varchar(20) , "
            TbSchem = TbSchem & " re_ha1m varchar(20) , "
            TbSchem = TbSchem & " re_ha1w varchar(20) , "
            TbSchem = TbSchem & " re_ha2m varchar(20) , "
            TbSchem = TbSchem & " re_ha3m varchar(20) , "
            TbSchem = TbSchem & " re_ha3w varchar(20) , "
            TbSchem = TbSchem & " re_hc1m varchar(20) , "
            TbSchem = TbSchem & " re_hc2m varchar(20) , "
            TbSchem = TbSchem & " re_hc2w varchar(20) , "
            TbSchem = TbSchem & " re_hc3m varchar(20) , "
            TbSchem = TbSchem & " re_hc3w varchar(20) , "
            TbSchem = TbSchem & " re_ha1a varchar(20) , "
            TbSchem = TbSchem & " re_ha2a varchar(20) , "
            TbSchem = TbSchem & " re_ha3a varchar(20) , "
            TbSchem = TbSchem & " re_hc1a varchar(20) , "
            TbSchem = TbSchem & " re_hc2a varchar(20) , "
            TbSchem = TbSchem & " re_hc2b varchar(20) , "
            TbSchem = TbSchem & " re_hc3a varchar(20) , "
            TbSchem = TbSchem & " re_hc3b varchar(20),  "
            TbSchem = TbSchem & " re_sogyon TEXT, "
            TbSchem = TbSchem & " re_etc1 VARCHAR(255) DEFAULT '', "
            TbSchem = TbSchem & " re_etc2 VARCHAR(255) DEFAULT '', "
            TbSchem = TbSchem & " re_etc3 VARCHAR(255) DEFAULT '', "
            TbSchem = TbSchem & " re_enctype VARCHAR(1) DEFAULT 'Y', "
            ' re_yearnum alone identifies a record, so each year-plus-subject number can appear
            ' once.
            TbSchem = TbSchem & " PRIMARY KEY ( re_yearnum ), "
            TbSchem = TbSchem & " INDEX NAME ( re_yearnum, re_suname )) "
            If Me.WSREC.DBEtc = "4" Then
                _dbEngineService.AppendEngineQuery(TbSchem)
            End If
            Call DB_EXECUTE(myCon, TbSchem, DbName)
        Else
            ' re_sogyon's absence triggers re-declaring re_judge as VARCHAR(2) and adding the
            ' remarks and three etc columns together.
            If FieldExist(DbName, tbName, "re_sogyon") = False Then
                TbSchem = " ALTER TABLE " & DbName & "." & tbName & " "
                TbSchem = TbSchem & " MODIFY re_judge VARCHAR(2) DEFAULT '', "
                TbSchem = TbSchem & " ADD re_sogyon TEXT, "
                TbSchem = TbSchem & " ADD re_etc1 VARCHAR(255) DEFAULT '', "
                TbSchem = TbSchem & " ADD re_etc2 VARCHAR(255) DEFAULT '', "
                TbSchem = TbSchem & " ADD re_etc3 VARCHAR(255) DEFAULT '' "
                Call DB_EXECUTE(myCon, TbSchem, DbName)
            End If
            ' Only re_xraysoguen's type is checked, but the MODIFY converts all four soguen
            ' columns. A table where just one of the others is not TEXT is left unchanged.
            If FieldTypeExist(DbName, tbName, "re_xraysoguen", "TEXT") = False Then
                TbSchem = " ALTER TABLE " & DbName & "." & tbName & " "
                TbSchem = TbSchem & " MODIFY re_xraysoguen TEXT, "
                TbSchem = TbSchem & " MODIFY re_bloodsoguen TEXT, "
                TbSchem = TbSchem & " MODIFY re_serumsoguen TEXT, "
                TbSchem = TbSchem & " MODIFY re_toothsoguen TEXT "
                Call DB_EXECUTE(myCon, TbSchem, DbName)
            End If
            ' Adds re_enctype and makes re_jumin NOT NULL in one statement, using the unqualified
            ' table name like the other enctype upgrades in this class.
            If FieldExist(DbName, tbName, "re_enctype") = False Then
                TbSchem = " ALTER TABLE " & tbName & " "
                TbSchem = TbSchem & " ADD re_enctype VARCHAR(1) DEFAULT 'Y', "
                ' Freshly created tables declare re_jumin nullable with an empty-string default.
                ' Only tables upgraded through this branch end up NOT NULL, and any NULL already
                ' present blocks the change in strict mode.
                TbSchem = TbSchem & " MODIFY re_jumin VARCHAR(48) NOT NULL "
                Call DB_EXECUTE(myCon, TbSchem, DbName)
            End If
        End If
    End Sub


End Class
