' Creates or upgrades the MySQL tables for several record layouts, one method per layout, each
' given an open connection, a database name and a table name. Every method first checks
' _dataTable, a cached list of existing database and table pairs. With no cache it does nothing.
' With no matching row it sends a CREATE TABLE IF NOT EXISTS, and with a matching row it runs only
' those ALTER steps whose guard (FieldExist, FieldTypeExist, IndexExist or PrimaryKeyExist)
' reports the target shape as missing. DdCreate and hDdCreate share one layout and split the work
' by whether the table name starts with H, and when WSREC.DBEtc is "4" each CREATE text is also
' handed to _dbEngineService.AppendEngineQuery before it runs.
Option Strict Off
Option Explicit On

Imports MySql.Data.MySqlClient
Imports cspVarSetup.clsVarSetup

Partial Public Class clsConnection

    ''' <summary>
    ''' Builds the kj_ table in one of two forms. When Log is False it is a plain table keyed on
    ''' five columns. When Log is True it is a log variant with four extra leading log columns and a
    ''' non-unique index in place of a key, so it can hold many rows for the same record.
    ''' </summary>
    Private Sub KjCreate(myCon As MySqlConnection, DbName As String, tbName As String, Log As Boolean)

        Dim zSql As String = ""

        ' Without the cached table list there is no way to tell create from upgrade, so the method
        ' returns without sending any statement.
        If _dataTable Is Nothing Then Exit Sub

        ' An empty match means the table is not in the cache, and control falls through to the
        ' CREATE below. A match means the table exists, and only the upgrade branch runs.
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            ' kj_yanghan marks the upgrade. A table lacking it gets all eight new columns in one
            ' ALTER, and a table that has it gets nothing.
            If FieldExist(DbName, tbName, "kj_yanghan") = False Then
                zSql = " ALTER TABLE " & DbName & "." & tbName & " "
                ' The old key is dropped and the new one added in the same statement, so the table
                ' never lacks a key in between. Every existing row gets 'Y' for kj_yanghan, so the
                ' new key stays unique as long as the other four key columns were. The log variant
                ' has no primary key, so it gets neither step.
                If Log = False Then zSql &= " DROP PRIMARY KEY, "
                ' FIRST and the chained AFTER clauses below give an upgraded plain table the same
                ' column order as a freshly created one: kj_yanghan leads, and the seven audit
                ' columns follow kj_chamgo in sequence.
                zSql &= " ADD kj_yanghan VARCHAR(1) NOT NULL DEFAULT 'Y' FIRST, "
                zSql &= " ADD kj_dc VARCHAR(1) NOT NULL DEFAULT '0' AFTER kj_chamgo, "
                zSql &= " ADD kj_inuser VARCHAR(20) DEFAULT '' AFTER kj_dc, "
                zSql &= " ADD kj_upuser VARCHAR(20) DEFAULT '' AFTER kj_inuser, "
                zSql &= " ADD kj_dcuser VARCHAR(20) DEFAULT '' AFTER kj_upuser, "
                zSql &= " ADD kj_indate VARCHAR(20) DEFAULT '' AFTER kj_dcuser, "
                zSql &= " ADD kj_update VARCHAR(20) DEFAULT '' AFTER kj_indate, "
                zSql &= " ADD kj_dcdate VARCHAR(20) DEFAULT '' AFTER kj_update "
                If Log = False Then zSql &= ", ADD PRIMARY KEY ( kj_yanghan, kj_ymd, kj_num, kj_gmgubun, kj_gmcode ) "

                DB_EXECUTE(myCon, zSql, DbName)
            End If
            ' Whether or not an upgrade ran, an existing table never reaches the CREATE.
            Exit Sub
        End If

        ' IF NOT EXISTS keeps the statement from failing when the cache lacks a table that does
        ' exist on the server.
        zSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "

        ' The log columns go first. kj_logdatetime fills itself from CURRENT_TIMESTAMP, while the
        ' other three are NOT NULL with no default, so every insert must supply them.
        If Log = True Then
            zSql &= " kj_logdatetime DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP,"
            zSql &= " kj_loggubun VARCHAR(1) NOT NULL,"
            zSql &= " kj_loguser VARCHAR(20) NOT NULL,"
            zSql &= " kj_logcomputer VARCHAR(30) NOT NULL,"
        End If

        zSql &= " kj_yanghan VARCHAR(1) NOT NULL DEFAULT 'Y', "
        zSql &= " kj_ymd VARCHAR(8) NOT NULL, "
        zSql &= " kj_num VARCHAR(5) NOT NULL, "
        zSql &= " kj_gmgubun VARCHAR(1) NOT NULL, "
        zSql &= " kj_gmcode VARCHAR(4) NOT NULL, "
        zSql &= " kj_cardkumak DOUBLE, "
        zSql &= " kj_cashkumak DOUBLE, "
        zSql &= " kj_aumkumak DOUBLE, "
        zSql &= " kj_dckumak DOUBLE, "
        zSql &= " kj_mulnum VARCHAR(10) DEFAULT '', "
        zSql &= " kj_mulsu INTEGER, "
        zSql &= " kj_unim DOUBLE, "
        zSql &= " kj_chamgo VARCHAR(20) DEFAULT '', "
        zSql &= " kj_dc VARCHAR(1) NOT NULL DEFAULT '0', "
        zSql &= " kj_inuser VARCHAR(20) DEFAULT '', "
        zSql &= " kj_upuser VARCHAR(20) DEFAULT '', "
        zSql &= " kj_dcuser VARCHAR(20) DEFAULT '', "
        zSql &= " kj_indate VARCHAR(20) DEFAULT '', "
        zSql &= " kj_update VARCHAR(20) DEFAULT '', "
        zSql &= " kj_dcdate VARCHAR(20) DEFAULT '', "

        ' Each of these two strings also closes the column list, so exactly one branch must run
        ' for the statement to be complete.
        If Log = True Then
            zSql &= " INDEX cjindex1(kj_logdatetime, kj_loggubun, kj_loguser)) "
        Else
            zSql &= " PRIMARY KEY ( kj_yanghan, kj_ymd, kj_num, kj_gmgubun, kj_gmcode )) "
        End If

        ' Only CREATE statements are passed to AppendEngineQuery. The upgrade ALTERs in every
        ' method here are executed without it.
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(zSql)
        End If

        DB_EXECUTE(myCon, zSql, DbName)

    End Sub

    ''' <summary>
    ''' Creates the fcj_ table. Its key puts fcj_ymd before fcj_code, so a lookup by date alone can
    ''' use the key. For an existing table, the only upgrade is redefining fcj_code as VARCHAR(20)
    ''' NOT NULL.
    ''' </summary>
    Private Sub FCjCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim zSql As String = ""

        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            ' Runs only when FieldTypeExist does not report fcj_code as VARCHAR(20). MODIFY keeps
            ' the existing values while changing the column definition.
            If FieldTypeExist(DbName, tbName, "fcj_code", "VARCHAR(20)") = False Then
                zSql = " ALTER TABLE " & tbName & " "
                zSql &= " MODIFY fcj_code VARCHAR(20) NOT NULL "
                DB_EXECUTE(myCon, zSql, DbName)
            End If
            Exit Sub
        End If

        zSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "

        zSql &= " fcj_code VARCHAR(20) NOT NULL, "
        zSql &= " fcj_ymd VARCHAR(8) NOT NULL, "
        zSql &= " fcj_su INTEGER, "
        zSql &= " fcj_danga DOUBLE, "
        zSql &= " fcj_kumak DOUBLE, "
        zSql &= " PRIMARY KEY ( fcj_ymd, fcj_code )) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(zSql)
        End If

        DB_EXECUTE(myCon, zSql, DbName)

    End Sub

    ''' <summary>
    ''' Creates the fgm_ table only. An existing table gets no upgrade step, so a later column
    ''' change for this layout needs its own guarded branch here.
    ''' </summary>
    Private Sub FGmCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim zSql As String = ""

        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            Exit Sub
        End If

        zSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "

        zSql &= " fgm_gmgubun VARCHAR(1) NOT NULL, "
        zSql &= " fgm_gmcode VARCHAR(4) NOT NULL, "
        zSql &= " fgm_ymd VARCHAR(8) NOT NULL, "
        zSql &= " fgm_kumak DOUBLE, "
        ' The key leads with fgm_gmgubun and then fgm_ymd, so lookups by gubun alone, or by gubun
        ' and date, can use it.
        zSql &= " PRIMARY KEY ( fgm_gmgubun, fgm_ymd, fgm_gmcode )) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(zSql)
        End If

        DB_EXECUTE(myCon, zSql, DbName)


    End Sub

    ''' <summary>
    ''' Handles dd tables whose names do not start with H, compared case-insensitively through
    ''' ToUpper. hDdCreate handles the rest, so for any one name only one of the two does work. An
    ''' empty name passes this check because Left returns an empty string.
    ''' </summary>
    Public Sub DdCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        If Left(tbName, 1).ToUpper = "H" Then
            Exit Sub
        End If

        Dim zSql As String = ""

        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else

            ' dd_chamgo marks the first batch. If it is absent, all ten columns in this statement
            ' are added together. A table that has dd_chamgo but lacks another column of the batch
            ' is not repaired by this step.
            If FieldExist(DbName, tbName, "dd_chamgo") = False Then

                zSql = " ALTER TABLE " & DbName & "." & tbName & " "
                zSql &= " ADD dd_chamgo TEXT, "
                zSql &= " ADD dd_hcode VARCHAR(2) DEFAULT '', "
                zSql &= " ADD dd_mcode VARCHAR(2) DEFAULT '', "
                zSql &= " ADD dd_seq BIGINT DEFAULT 0, "
                zSql &= " ADD dd_mcseq BIGINT DEFAULT 0, "
                zSql &= " ADD dd_etc1 VARCHAR(255) DEFAULT '', "
                zSql &= " ADD dd_etc2 VARCHAR(255) DEFAULT '', "
                zSql &= " ADD dd_etc3 VARCHAR(255) DEFAULT '', "
                zSql &= " ADD dd_etc4 VARCHAR(255) DEFAULT '', "
                zSql &= " ADD dd_etc5 VARCHAR(255) DEFAULT '' "

                DB_EXECUTE(myCon, zSql, DbName)

            End If

            ' Each upgrade step below has its own guard, so a table left partly upgraded is
            ' completed step by step on later calls.
            If FieldTypeExist(DbName, tbName, "dd_code", "VARCHAR(20)") = False Then
                zSql = " ALTER TABLE " & tbName & " "
                zSql &= " MODIFY dd_code VARCHAR(20) NOT NULL "
                DB_EXECUTE(myCon, zSql, DbName)
            End If


            ' dd_ibymd and its index are added before the key step because the new primary key
            ' includes dd_ibymd and cannot be built on a table without it. Existing rows get an
            ' empty string in this NOT NULL column.
            If FieldExist(DbName, tbName, "dd_ibymd") = False Then

                zSql = " ALTER TABLE " & tbName & " "
                zSql &= " ADD dd_ibymd VARCHAR(8) NOT NULL AFTER dd_ymd, "
                zSql &= " ADD INDEX ddindex01(dd_ibymd) "
                DB_EXECUTE(myCon, zSql, DbName)

            End If


            ' PrimaryKeyExist is given the full eight-column key. When the current key differs, it
            ' is dropped and rebuilt in one ALTER, and that ALTER fails if existing rows are not
            ' unique on these eight columns.
            If PrimaryKeyExist(DbName, tbName, {"dd_saup", "dd_weibgu", "dd_chart", "dd_yuhyung", "dd_jinchal", "dd_ymd", "dd_ibymd", "dd_dup"}) = False Then

                zSql = " ALTER TABLE " & DbName & "." & tbName
                zSql &= " DROP PRIMARY KEY, "
                zSql &= " ADD PRIMARY KEY(dd_saup, dd_weibgu, dd_chart, dd_yuhyung, dd_jinchal, dd_ymd, dd_ibymd, dd_dup)"

                DB_EXECUTE(myCon, zSql, DbName)

            End If


            ' The three index checks are separate, so each missing index is added on its own and
            ' none that already exists is added twice.
            If IndexExist(DbName, tbName, "ddindex03 ") = False Then
                zSql = " ALTER TABLE " & tbName & " "
                zSql &= " ADD INDEX ddindex03 ( dd_chart, dd_code ) "
                DB_EXECUTE(myCon, zSql, DbName)
            End If

            If IndexExist(DbName, tbName, "ddindex_00 ") = False Then

                zSql = $" 
        ALTER TABLE {tbName} 
        ADD INDEX ddindex_00 ( dd_ymd, dd_chart ) "

                DB_EXECUTE(myCon, zSql, DbName)

            End If

            If IndexExist(DbName, tbName, "ddindex_01 ") = False Then

                zSql = $" 
        ALTER TABLE {tbName} 
        ADD INDEX ddindex_01 ( dd_chart, dd_gubun ) "

                DB_EXECUTE(myCon, zSql, DbName)

            End If

            Exit Sub
        End If

        ' A fresh table already has every column, the eight-column key and every index that the
        ' upgrade branch adds.
        zSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "

        zSql &= " dd_saup VARCHAR(2) NOT NULL, "
        zSql &= " dd_weibgu VARCHAR(2) NOT NULL, "
        zSql &= " dd_chart VARCHAR(8) NOT NULL, "
        zSql &= " dd_yuhyung VARCHAR(2) NOT NULL, "
        zSql &= " dd_jinchal VARCHAR(2) NOT NULL, "
        zSql &= " dd_ymd VARCHAR(8)  NOT NULL, "
        zSql &= " dd_ibymd VARCHAR(8)  NOT NULL, "
        zSql &= " dd_dup INTEGER NOT NULL, "
        zSql &= " dd_chojae VARCHAR(1) DEFAULT '', "
        zSql &= " dd_gubun VARCHAR(1) DEFAULT '', "
        zSql &= " dd_code VARCHAR(20) DEFAULT '',  "
        zSql &= " dd_myung TEXT, "
        zSql &= " dd_ilto  VARCHAR(8) DEFAULT '', "
        zSql &= " dd_haesu VARCHAR(3) DEFAULT '', "
        zSql &= " dd_chongto VARCHAR(3) DEFAULT '', "
        zSql &= " dd_yongbup VARCHAR(100) DEFAULT '', "
        zSql &= " dd_gupyeo VARCHAR(1) DEFAULT '', "
        zSql &= " dd_yewe VARCHAR(2) DEFAULT '', "
        zSql &= " dd_gyobu VARCHAR(3) DEFAULT '', "
        zSql &= " dd_username VARCHAR(20) DEFAULT '', "
        zSql &= " dd_chamgo TEXT, "
        zSql &= " dd_hcode VARCHAR(2) DEFAULT '', "
        zSql &= " dd_mcode VARCHAR(2) DEFAULT '', "
        zSql &= " dd_seq BIGINT DEFAULT 0, "
        zSql &= " dd_mcseq BIGINT DEFAULT 0, "
        zSql &= " dd_etc1 VARCHAR(255) DEFAULT '', "
        zSql &= " dd_etc2 VARCHAR(255) DEFAULT '', "
        zSql &= " dd_etc3 VARCHAR(255) DEFAULT '', "
        zSql &= " dd_etc4 VARCHAR(255) DEFAULT '', "
        zSql &= " dd_etc5 VARCHAR(255) DEFAULT '', "

        ' dd_dup is the last key column, so rows that match on the other seven key columns are
        ' told apart by it.
        zSql &= " PRIMARY KEY ( dd_saup, dd_weibgu, dd_chart, dd_yuhyung, dd_jinchal, dd_ymd, dd_ibymd, dd_dup ), "
        zSql &= " INDEX ddIndex ( dd_chart, dd_ymd, dd_weibgu ), "
        zSql &= " INDEX ddIndex2 ( dd_saup, dd_weibgu, dd_chart, dd_yuhyung, dd_ymd, dd_gubun ), "
        zSql &= " INDEX ddindex3 ( dd_chart, dd_gubun, dd_ymd, dd_weibgu, dd_yuhyung, dd_saup ), "
        zSql &= " INDEX ddindex01 ( dd_ibymd ), 
             INDEX ddindex02 ( dd_chart , dd_yuhyung, dd_gubun, dd_ymd, dd_weibgu ), 
             INDEX ddindex03 ( dd_chart, dd_code ), 
             INDEX ddindex_00 ( dd_ymd, dd_chart ),
             INDEX ddindex_01 ( dd_chart, dd_gubun )
             ) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(zSql)
        End If

        DB_EXECUTE(myCon, zSql, DbName)

    End Sub

    ''' <summary>
    ''' Counterpart of DdCreate for names starting with H. Its layout adds a dd_basis group of six
    ''' columns after dd_username and lacks the ddindex3 index, and its upgrade branch has no
    ''' primary key step.
    ''' </summary>
    Public Sub hDdCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        If Left(tbName, 1).ToUpper <> "H" Then
            Exit Sub
        End If

        Dim zSql As String = ""

        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else

            ' This batch adds seven columns rather than DdCreate's ten. dd_etc1 to dd_etc3 are not
            ' part of it, so an older H table missing those columns does not gain them here.
            If FieldExist(DbName, tbName, "dd_chamgo") = False Then

                zSql = " ALTER TABLE " & DbName & "." & tbName & " "
                zSql &= " ADD dd_chamgo TEXT, "
                zSql &= " ADD dd_hcode VARCHAR(2) DEFAULT '', "
                zSql &= " ADD dd_mcode VARCHAR(2) DEFAULT '', "
                zSql &= " ADD dd_seq BIGINT DEFAULT 0, "
                zSql &= " ADD dd_mcseq BIGINT DEFAULT 0, "
                zSql &= " ADD dd_etc4 VARCHAR(255) DEFAULT '', "
                zSql &= " ADD dd_etc5 VARCHAR(255) DEFAULT '' "
                DB_EXECUTE(myCon, zSql, DbName)

            End If

            ' dd_basis marks the second batch. Each AFTER chains onto the column added just before
            ' it, so the six columns land together directly after dd_username, in the order the
            ' CREATE below uses.
            If FieldExist(DbName, tbName, "dd_basis") = False Then

                zSql = " ALTER TABLE " & DbName & "." & tbName & " "
                zSql &= " ADD dd_basis VARCHAR(1) DEFAULT ''  AFTER dd_username, "
                zSql &= " ADD dd_secode VARCHAR(8) DEFAULT '' AFTER dd_basis, "
                zSql &= " ADD dd_chim VARCHAR(1) DEFAULT '' AFTER dd_secode, "
                zSql &= " ADD dd_hyul1 VARCHAR(9) DEFAULT '' AFTER dd_chim, "
                zSql &= " ADD dd_hyul2 VARCHAR(9) DEFAULT '' AFTER dd_hyul1, "
                zSql &= " ADD dd_hyul3 VARCHAR(9) DEFAULT '' AFTER dd_hyul2 "
                DB_EXECUTE(myCon, zSql, DbName)

            End If

            If FieldTypeExist(DbName, tbName, "dd_code", "VARCHAR(20)") = False Then
                zSql = " ALTER TABLE " & tbName & " "
                zSql &= " MODIFY dd_code VARCHAR(20) NOT NULL "
                DB_EXECUTE(myCon, zSql, DbName)
            End If


            ' Adds dd_ibymd with its index. No key rebuild follows in this method, so the existing
            ' primary key of an older H table is left as it was.
            If FieldExist(DbName, tbName, "dd_ibymd") = False Then

                zSql = " ALTER TABLE " & tbName & " "
                zSql &= " ADD dd_ibymd VARCHAR(8) NOT NULL AFTER dd_ymd, "
                zSql &= " ADD INDEX ddindex01(dd_ibymd) "
                DB_EXECUTE(myCon, zSql, DbName)

            End If


            If IndexExist(DbName, tbName, "ddindex03 ") = False Then
                zSql = " ALTER TABLE " & tbName & " "
                zSql &= " ADD INDEX ddindex03  ( dd_chart, dd_code ) "
                DB_EXECUTE(myCon, zSql, DbName)
            End If


            If IndexExist(DbName, tbName, "ddindex_00 ") = False Then

                zSql = $" 
        ALTER TABLE {tbName} 
        ADD INDEX ddindex_00 ( dd_ymd, dd_chart ) "
                DB_EXECUTE(myCon, zSql, DbName)

            End If

            If IndexExist(DbName, tbName, "ddindex_01 ") = False Then

                zSql = $" 
        ALTER TABLE {tbName} 
        ADD INDEX ddindex_01 ( dd_chart, dd_gubun ) "
                DB_EXECUTE(myCon, zSql, DbName)

            End If
            Exit Sub
        End If

        ' In this layout, the dd_basis group sits right after dd_username, where the upgrade step
        ' above also places it.
        zSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "

        zSql &= " dd_saup VARCHAR(2) NOT NULL, "
        zSql &= " dd_weibgu VARCHAR(2) NOT NULL, "
        zSql &= " dd_chart VARCHAR(8) NOT NULL, "
        zSql &= " dd_yuhyung VARCHAR(2) NOT NULL, "
        zSql &= " dd_jinchal VARCHAR(2) NOT NULL, "
        zSql &= " dd_ymd VARCHAR(8)  NOT NULL, "
        zSql &= " dd_ibymd VARCHAR(8)  NOT NULL, "
        zSql &= " dd_dup INTEGER NOT NULL, "
        zSql &= " dd_chojae VARCHAR(1) DEFAULT '', "
        zSql &= " dd_gubun VARCHAR(1) DEFAULT '', "
        zSql &= " dd_code VARCHAR(20) DEFAULT '',  "
        zSql &= " dd_myung TEXT, "
        zSql &= " dd_ilto  VARCHAR(8) DEFAULT '', "
        zSql &= " dd_haesu VARCHAR(3) DEFAULT '', "
        zSql &= " dd_chongto VARCHAR(3) DEFAULT '', "
        zSql &= " dd_yongbup VARCHAR(100) DEFAULT '', "
        zSql &= " dd_gupyeo VARCHAR(1) DEFAULT '', "
        zSql &= " dd_yewe VARCHAR(2) DEFAULT '', "
        zSql &= " dd_gyobu VARCHAR(3) DEFAULT '', "
        zSql &= " dd_username VARCHAR(20) DEFAULT '', "
        zSql &= " dd_basis VARCHAR(1) DEFAULT '', "
        zSql &= " dd_secode VARCHAR(8) DEFAULT '', "
        zSql &= " dd_chim VARCHAR(1) DEFAULT '', "
        zSql &= " dd_hyul1 VARCHAR(9) DEFAULT '', "
        zSql &= " dd_hyul2 VARCHAR(9) DEFAULT '', "
        zSql &= " dd_hyul3 VARCHAR(9) DEFAULT '', "
        zSql &= " dd_etc1 VARCHAR(255) DEFAULT '', "
        zSql &= " dd_etc2 VARCHAR(255) DEFAULT '', "
        zSql &= " dd_etc3 VARCHAR(255) DEFAULT '', "
        zSql &= " dd_chamgo TEXT, "
        zSql &= " dd_hcode VARCHAR(2) DEFAULT '', "
        zSql &= " dd_mcode VARCHAR(2) DEFAULT '', "
        zSql &= " dd_seq BIGINT DEFAULT 0, "
        zSql &= " dd_mcseq BIGINT DEFAULT 0, "
        zSql &= " dd_etc4 VARCHAR(255) DEFAULT '', "
        zSql &= " dd_etc5 VARCHAR(255) DEFAULT '', "

        zSql &= " PRIMARY KEY ( dd_saup, dd_weibgu, dd_chart, dd_yuhyung, dd_jinchal, dd_ymd, dd_ibymd, dd_dup ), "
        zSql &= " INDEX DdIndex ( dd_chart, dd_ymd, dd_weibgu ), "
        zSql &= " INDEX ddIndex2 ( dd_saup, dd_weibgu, dd_chart, dd_yuhyung, dd_ymd, dd_gubun ), "
        zSql &= " INDEX ddindex01 ( dd_ibymd ), 
             INDEX ddindex02 ( dd_chart, dd_yuhyung, dd_gubun, dd_ymd, dd_weibgu ), 
             INDEX ddindex03 ( dd_chart, dd_code ),
             INDEX ddindex_00 ( dd_ymd, dd_chart ),
             INDEX ddindex_01 ( dd_chart, dd_gubun )
             ) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(zSql)
        End If

        DB_EXECUTE(myCon, zSql, DbName)

    End Sub

    ''' <summary>
    ''' Creates the jn_ table keyed on five columns. For an existing table, the presence of
    ''' jn_enctype alone decides whether the upgrade runs.
    ''' </summary>
    Public Sub JnCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim zSql As String = ""

        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else

            ' The new jn_enctype column and the widened jn_jumin are applied by a single statement
            ' under one guard. Existing rows receive 'Y' in jn_enctype through the column default.
            If FieldExist(DbName, tbName, "jn_enctype") = False Then

                zSql = " ALTER TABLE " & tbName & " "
                zSql &= " ADD jn_enctype VARCHAR(1) DEFAULT 'Y', "
                zSql &= " MODIFY jn_jumin VARCHAR(48) NOT NULL "
                DB_EXECUTE(myCon, zSql, DbName)

            End If

            Exit Sub

        End If

        ' jn_jumin is created at 48 characters, the same width the upgrade sets, so new and
        ' upgraded tables hold values of the same length.
        zSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "

        zSql &= " jn_saup VARCHAR(2) NOT NULL, "
        zSql &= " jn_weibgu VARCHAR(1) NOT NULL, "
        zSql &= " jn_chart VARCHAR(8) NOT NULL, "
        zSql &= " jn_yuhyung VARCHAR(2) NOT NULL, "
        zSql &= " jn_jinchal VARCHAR(2) NOT NULL, "
        zSql &= " jn_saupkiho VARCHAR(11) DEFAULT '', "
        zSql &= " jn_suname VARCHAR(50) DEFAULT '', "
        zSql &= " jn_jumin VARCHAR(48) DEFAULT '', "
        zSql &= " jn_jungno VARCHAR(13) DEFAULT '', "
        zSql &= " jn_piboname VARCHAR(50) DEFAULT '', "
        zSql &= " jn_jongbl VARCHAR(1) DEFAULT '', "
        zSql &= " jn_username VARCHAR(20) DEFAULT '', "
        zSql &= " jn_enctype VARCHAR(1) DEFAULT 'Y', "
        zSql &= " PRIMARY KEY( jn_saup, jn_weibgu, jn_chart, jn_yuhyung, jn_jinchal )) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(zSql)
        End If

        DB_EXECUTE(myCon, zSql, DbName)

    End Sub


End Class
