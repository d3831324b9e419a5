' Provisions MySQL tables on demand. Each private routine here takes an open connection, a
' database name and a table name. It then looks in the class-level _dataTable for a row whose
' 데이터베이스 and 테이블명 columns match that pair, and sends DDL through DB_EXECUTE only when that lookup
' calls for it. With no matching row the routine issues CREATE TABLE IF NOT EXISTS. With a match,
' most routines return at once, while sjReqListCreate and sjReqCodeListCreate instead add any
' columns that FieldExist reports absent. Every routine does nothing while _dataTable is Nothing,
' and each CREATE statement is handed to _dbEngineService.AppendEngineQuery just before it runs
' whenever WSREC.DBEtc equals "4".
Imports MySql.Data.MySqlClient
Imports cspVarSetup

Partial Public Class clsConnection
    ''' <summary>
    ''' Keeps the srl_ table in step with the expected layout. With a matching _dataTable row it
    ''' only adds columns and exits before the CREATE. Without one it creates the table with the
    ''' full column list, which already holds every column the upgrade branch would add, so a
    ''' freshly created table needs no ALTER.
    ''' </summary>
    Private Sub sjReqListCreate(myCon As MySqlConnection, dbName As String, tbName As String)
        Dim sql As String = ""

        ' Without _dataTable there is no way to tell whether the table is already listed, so
        ' nothing is created or altered.
        If _dataTable Is Nothing Then Exit Sub

        ' DataTable.Select filter on both names. For dbName "db1" and tbName "t1" the expression
        ' becomes 데이터베이스 = 'db1' AND 테이블명 = 't1'. Only the number of matches is used afterwards.
        Dim dr As DataRow() = _dataTable.Select($"데이터베이스 = '{dbName}' AND 테이블명 = '{tbName}'")
        ' No match falls through to the CREATE TABLE below. Any match, including duplicate rows,
        ' takes the upgrade branch instead.
        If dr.Length = 0 Then
        Else
            ' Only srl_yuhyung is tested, so the pair is added together or not at all. srl_jongbl
            ' can be placed AFTER srl_yuhyung in the same statement because MySQL applies the ADD
            ' clauses in order. Both columns land right behind srl_chart, which must already
            ' exist.
            If Not FieldExist(dbName, tbName, "srl_yuhyung") Then
                ' Existing rows receive the VARCHAR implicit default, an empty string, for these
                ' NOT NULL columns, because no DEFAULT is given.
                sql = $" ALTER TABLE {tbName}
               ADD srl_yuhyung VARCHAR(2) NOT NULL AFTER srl_chart,
               ADD srl_jongbl VARCHAR(2) NOT NULL AFTER srl_yuhyung "
                DB_EXECUTE(myCon, sql, dbName)
            End If

            ' srl_sndnumber stands for the whole group of seven columns. With no AFTER clause they
            ' are appended at the end of the table in the listed order, which matches their
            ' position at the end of the CREATE list below.
            If Not FieldExist(dbName, tbName, "srl_sndnumber") Then
                sql = " ALTER TABLE " & tbName & " "
                sql &= " ADD srl_sndnumber VARCHAR(20) NOT NULL, "
                sql &= " ADD srl_snduser VARCHAR(20) NOT NULL,"
                sql &= " ADD srl_snddate VARCHAR(20) NOT NULL, "
                sql &= " ADD srl_acnumber VARCHAR(20) NOT NULL, "
                sql &= " ADD srl_acuser VARCHAR(20) NOT NULL,"
                sql &= " ADD srl_acdate VARCHAR(20) NOT NULL, "
                sql &= " ADD srl_api VARCHAR(1) NOT NULL "
                DB_EXECUTE(myCon, sql, dbName)
            End If

            ' Without this exit the CREATE below would still run, although IF NOT EXISTS would
            ' make it a no-op on an existing table.
            Exit Sub
        End If

        ' Fresh-table path. IF NOT EXISTS keeps it harmless when the table is present in MySQL but
        ' was not listed in _dataTable.
        sql = " CREATE TABLE IF NOT EXISTS " & tbName & " ( "
        ' srl_auto is the AUTO_INCREMENT primary key, so inserts leave it out and MySQL numbers
        ' the rows. It is declared DOUBLE rather than an integer type.
        sql &= " srl_auto DOUBLE NOT NULL AUTO_INCREMENT,"      'PRIMARY KEY
        sql &= " srl_number VARCHAR(20) NOT NULL,"
        sql &= " srl_saup VARCHAR(2) NOT NULL,"
        sql &= " srl_weibgu VARCHAR(1) NOT NULL,"
        sql &= " srl_chart VARCHAR(8) NOT NULL,"
        sql &= " srl_yuhyung VARCHAR(2) NOT NULL,"
        sql &= " srl_jongbl VARCHAR(2) NOT NULL,"
        sql &= " srl_symd VARCHAR(8) NOT NULL,"
        sql &= " srl_eymd VARCHAR(8) NOT NULL,"
        sql &= " srl_gubun VARCHAR(1) NOT NULL,"
        sql &= " srl_suname VARCHAR(50) NOT NULL,"
        sql &= " srl_birthday VARCHAR(8) NOT NULL,"
        sql &= " srl_sex VARCHAR(1) NOT NULL,"
        sql &= " srl_sjyuhyung VARCHAR(2) NOT NULL,"
        sql &= " srl_kwamok VARCHAR(2) NOT NULL,"
        ' srl_dc is the only column here with a DEFAULT ('0'). Under strict SQL mode every other
        ' NOT NULL column except srl_auto must be supplied on insert.
        sql &= " srl_dc VARCHAR(1) NOT NULL DEFAULT '0',"
        sql &= " srl_inuser VARCHAR(20) NOT NULL,"
        sql &= " srl_dcuser VARCHAR(20) NOT NULL,"
        sql &= " srl_indate VARCHAR(20) NOT NULL,"
        sql &= " srl_dcdate VARCHAR(20) NOT NULL,"
        sql &= " srl_etc1 VARCHAR(60) NOT NULL,"
        sql &= " srl_etc2 VARCHAR(60) NOT NULL,"
        sql &= " srl_etc3 VARCHAR(60) NOT NULL,"
        sql &= " srl_etc4 VARCHAR(60) NOT NULL,"
        sql &= " srl_etc5 VARCHAR(60) NOT NULL,"
        sql &= " srl_sndnumber VARCHAR(20) NOT NULL, "
        sql &= " srl_snduser VARCHAR(20) NOT NULL,"
        sql &= " srl_snddate VARCHAR(20) NOT NULL, "
        sql &= " srl_acnumber VARCHAR(20) NOT NULL, "
        sql &= " srl_acuser VARCHAR(20) NOT NULL,"
        sql &= " srl_acdate VARCHAR(20) NOT NULL, "
        sql &= " srl_api VARCHAR(1) NOT NULL, "
        sql &= " PRIMARY KEY ( srl_auto ), "
        ' Composite index. By MySQL's leftmost-prefix rule it serves lookups that filter on
        ' srl_chart, or on srl_chart plus srl_gubun and so on in this order. It does not serve
        ' lookups that skip srl_chart.
        sql &= " INDEX srl_index_01 ( srl_chart, srl_gubun, srl_symd, srl_eymd, srl_saup, srl_weibgu )) "
        ' In this method only the CREATE statement is passed to _dbEngineService.AppendEngineQuery
        ' when WSREC.DBEtc is "4"; the ALTER statements above are not.
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(sql)
        DB_EXECUTE(myCon, sql, dbName)
    End Sub

    ''' <summary>
    ''' Same check-then-create scheme for the srcl_ table, with one difference in flow. The upgrade
    ''' branch has no Exit Sub, so the CREATE at the end runs in both cases. IF NOT EXISTS turns it
    ''' into a no-op when the table is already there.
    ''' </summary>
    Private Sub sjReqCodeListCreate(myCon As MySqlConnection, dbName As String, tbName As String)
        Dim sql As String = ""

        If _dataTable Is Nothing Then Exit Sub

        Dim dr As DataRow() = _dataTable.Select($"데이터베이스 = '{dbName}' AND 테이블명 = '{tbName}'")
        If dr.Length = 0 Then
        Else
            ' srcl_symd stands for both date columns. srcl_eymd is placed AFTER srcl_symd in the
            ' same statement, so the pair follows srcl_ysname, which must already exist.
            If Not FieldExist(dbName, tbName, "srcl_symd") Then
                sql = $" ALTER TABLE {tbName}
               ADD srcl_symd VARCHAR(8) NOT NULL AFTER srcl_ysname,
               ADD srcl_eymd VARCHAR(8) NOT NULL AFTER srcl_symd "
                DB_EXECUTE(myCon, sql, dbName)
            End If

            ' This is a separate test, so a table that already has the date pair but lacks
            ' srcl_hanbang still gets it, positioned after srcl_bontotal.
            If Not FieldExist(dbName, tbName, "srcl_hanbang") Then
                sql = $" ALTER TABLE {tbName}
               ADD srcl_hanbang VARCHAR(1) NOT NULL AFTER srcl_bontotal "
                DB_EXECUTE(myCon, sql, dbName)
            End If
        End If

        sql = " CREATE TABLE IF NOT EXISTS " & tbName & " ( "
        ' srcl_srlauto has no AUTO_INCREMENT, so inserts must supply it; it is typed DOUBLE like
        ' srl_auto in sjReqListCreate. Together with srcl_seq it forms the primary key. One
        ' srcl_srlauto value can therefore own many rows, such as seq 1, 2 and 3, while a repeated
        ' pair is rejected.
        sql &= " srcl_srlauto DOUBLE NOT NULL,"      'PRIMARY KEY
        sql &= " srcl_seq INTEGER NOT NULL,"
        sql &= " srcl_hmcode VARCHAR(4) NOT NULL,"
        sql &= " srcl_yscode VARCHAR(20) NOT NULL,"
        sql &= " srcl_ycode VARCHAR(9) NOT NULL,"
        sql &= " srcl_ysname VARCHAR(255) NOT NULL,"
        sql &= " srcl_symd VARCHAR(8) NOT NULL,"
        sql &= " srcl_eymd VARCHAR(8) NOT NULL,"
        sql &= " srcl_gu VARCHAR(1) NOT NULL,"
        sql &= " srcl_danga DOUBLE NOT NULL,"
        sql &= " srcl_ilto DOUBLE NOT NULL,"
        sql &= " srcl_haesu INTEGER NOT NULL,"
        sql &= " srcl_chongto INTEGER NOT NULL,"
        sql &= " srcl_kumak DOUBLE NOT NULL,"
        sql &= " srcl_bonkumak DOUBLE NOT NULL,"
        sql &= " srcl_chungkumak DOUBLE NOT NULL,"
        sql &= " srcl_allkumak DOUBLE NOT NULL,"
        sql &= " srcl_bigupkumak DOUBLE NOT NULL,"
        sql &= " srcl_bontotal DOUBLE NOT NULL,"
        sql &= " srcl_hanbang VARCHAR(1) NOT NULL,"
        ' srcl_dc is the only column given a DEFAULT. Amount columns such as srcl_danga and
        ' srcl_kumak are DOUBLE, so they hold binary floating-point values.
        sql &= " srcl_dc VARCHAR(1) NOT NULL DEFAULT '0',"
        sql &= " srcl_inuser VARCHAR(20) NOT NULL,"
        sql &= " srcl_dcuser VARCHAR(20) NOT NULL,"
        sql &= " srcl_indate VARCHAR(20) NOT NULL,"
        sql &= " srcl_dcdate VARCHAR(20) NOT NULL,"
        sql &= " srcl_etc1 VARCHAR(60) NOT NULL,"
        sql &= " srcl_etc2 VARCHAR(60) NOT NULL,"
        sql &= " srcl_etc3 VARCHAR(60) NOT NULL,"
        sql &= " srcl_etc4 VARCHAR(60) NOT NULL,"
        sql &= " srcl_etc5 VARCHAR(60) NOT NULL,"
        sql &= " PRIMARY KEY ( srcl_srlauto, srcl_seq )) "
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(sql)
        DB_EXECUTE(myCon, sql, dbName)
    End Sub

    ''' <summary>
    ''' Creates the cml_ table once. A matching _dataTable row returns immediately, with no column
    ''' upgrade step.
    ''' </summary>
    Private Sub chartMovingLogCreate(myCon As MySqlConnection, dbName As String, tbName As String)
        Dim sql As String = ""
        If _dataTable Is Nothing Then Exit Sub
        Dim dr As DataRow() = _dataTable.Select($"데이터베이스 = '{dbName}' AND 테이블명 = '{tbName}'")
        ' The Then branch is empty and the Else branch exits, so a match returns and no match goes
        ' on to the CREATE. Every routine below uses this same shape.
        If dr.Length = 0 Then
        Else
            Exit Sub
        End If

        sql = " CREATE TABLE IF NOT EXISTS " & tbName & " ( "
        sql &= " cml_auto DOUBLE NOT NULL AUTO_INCREMENT,"
        sql &= " cml_logdate VARCHAR(20) NOT NULL,"
        sql &= " cml_loguser VARCHAR(20) NOT NULL,"
        sql &= " cml_logcomputer VARCHAR(60) NOT NULL,"
        sql &= " cml_ochart VARCHAR(8) NOT NULL,"
        sql &= " cml_oname VARCHAR(50) NOT NULL,"
        sql &= " cml_nchart VARCHAR(8) NOT NULL,"
        sql &= " cml_nname VARCHAR(50) NOT NULL,"
        ' cml_loginfo is TEXT and is the only column here without NOT NULL. An insert may leave it
        ' out, and it is then stored as NULL.
        sql &= " cml_loginfo TEXT,"
        sql &= " cml_etc1 VARCHAR(60) NOT NULL,"
        sql &= " cml_etc2 VARCHAR(60) NOT NULL,"
        sql &= " cml_etc3 VARCHAR(60) NOT NULL,"
        sql &= " cml_etc4 VARCHAR(60) NOT NULL,"
        sql &= " cml_etc5 VARCHAR(60) NOT NULL,"
        sql &= " PRIMARY KEY ( cml_auto )) "
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(sql)
        DB_EXECUTE(myCon, sql, dbName)
    End Sub

    ''' <summary>
    ''' Builds the ir_ table from one multi-line literal joined to tbName. The line breaks inside
    ''' the literal are ordinary whitespace to MySQL.
    ''' </summary>
    Private Sub intfResultCreate(myCon As MySqlConnection, dbName As String, tbName As String)
        Dim sql As String = ""
        If _dataTable Is Nothing Then Exit Sub
        Dim dr As DataRow() = _dataTable.Select($"데이터베이스 = '{dbName}' AND 테이블명 = '{tbName}'")
        If dr.Length = 0 Then
        Else
            Exit Sub
        End If

        ' Nearly every column carries a DEFAULT, so an insert only has to give ir_chart, ir_index
        ' and ir_indate. ir_auto is a BIGINT counter rather than DOUBLE, and brindex01 supports
        ' lookups by ir_chart.
        sql = " CREATE TABLE IF NOT EXISTS " & tbName & " (
        ir_auto bigint(20) NOT NULL AUTO_INCREMENT,
        ir_chart VARCHAR(8) NOT NULL, 
        ir_index VARCHAR(10) NOT NULL, 
        ir_status VARCHAR(1) NOT NULL DEFAULT '0', 
        ir_value1 VARCHAR(100) NOT NULL DEFAULT '', 
        ir_value2 VARCHAR(100) NOT NULL DEFAULT '', 
        ir_value3 VARCHAR(100) NOT NULL DEFAULT '', 	
        ir_value4 VARCHAR(100) NOT NULL DEFAULT '', 	
        ir_value5 VARCHAR(100) NOT NULL DEFAULT '', 	
        ir_value6 VARCHAR(100) NOT NULL DEFAULT '', 
        ir_value7 VARCHAR(100) NOT NULL DEFAULT '', 
        ir_value8 VARCHAR(100) NOT NULL DEFAULT '', 	
        ir_value9 VARCHAR(100) NOT NULL DEFAULT '', 	
        ir_value10 VARCHAR(100) NOT NULL DEFAULT '', 	
        ir_devicenum VARCHAR(100) NOT NULL DEFAULT '', 	
        ir_indate VARCHAR(50) NOT NULL,
        ir_etc1 varchar(120) NOT NULL DEFAULT '',
        ir_etc2 varchar(120) NOT NULL DEFAULT '',
        ir_etc3 varchar(120) NOT NULL DEFAULT '',
        ir_etc4 varchar(120) NOT NULL DEFAULT '',
        ir_etc5 varchar(120) NOT NULL DEFAULT '',
        PRIMARY KEY ( ir_auto ),
        INDEX brindex01 ( ir_chart )) "
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(sql)
        DB_EXECUTE(myCon, sql, dbName)
    End Sub

    ''' <summary>
    ''' Code table keyed by hcc_code, so each code appears once. There is no AUTO_INCREMENT, so
    ''' inserts supply the key.
    ''' </summary>
    Private Sub hCheopCarCreate(myCon As MySqlConnection, dbName As String, tbName As String)
        Dim sql As String = ""
        If _dataTable Is Nothing Then Exit Sub
        Dim dr As DataRow() = _dataTable.Select($"데이터베이스 = '{dbName}' AND 테이블명 = '{tbName}'")
        If dr.Length = 0 Then
        Else
            Exit Sub
        End If

        sql = " CREATE TABLE IF NOT EXISTS " & tbName & " ( "
        sql &= " hcc_code VARCHAR(20) NOT NULL,"
        sql &= " hcc_lclass VARCHAR(10) NOT NULL,"
        sql &= " hcc_lname VARCHAR(100) NOT NULL,"
        sql &= " hcc_mclass VARCHAR(10) NOT NULL,"
        sql &= " hcc_mname VARCHAR(100) NOT NULL,"
        sql &= " hcc_etc1 VARCHAR(60) NOT NULL,"
        sql &= " hcc_etc2 VARCHAR(60) NOT NULL,"
        sql &= " hcc_etc3 VARCHAR(60) NOT NULL,"
        sql &= " hcc_etc4 VARCHAR(60) NOT NULL,"
        sql &= " hcc_etc5 VARCHAR(60) NOT NULL,"
        sql &= " PRIMARY KEY ( hcc_code )) "
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(sql)
        DB_EXECUTE(myCon, sql, dbName)
    End Sub
    ''' <summary>
    ''' Same create-once shape as hCheopCarCreate, with hcsc_code as the only key column and no
    ''' column defaults.
    ''' </summary>
    Private Sub hCheopSymptomCarCreate(myCon As MySqlConnection, dbName As String, tbName As String)
        Dim sql As String = ""
        If _dataTable Is Nothing Then Exit Sub
        Dim dr As DataRow() = _dataTable.Select($"데이터베이스 = '{dbName}' AND 테이블명 = '{tbName}'")
        If dr.Length = 0 Then
        Else
            Exit Sub
        End If

        sql = " CREATE TABLE IF NOT EXISTS " & tbName & " ( "
        sql &= " hcsc_code VARCHAR(20) NOT NULL,"
        sql &= " hcsc_name VARCHAR(100) NOT NULL,"
        sql &= " hcsc_mname VARCHAR(100) NOT NULL,"
        sql &= " hcsc_sname VARCHAR(100) NOT NULL,"
        sql &= " hcsc_etc1 VARCHAR(60) NOT NULL,"
        sql &= " hcsc_etc2 VARCHAR(60) NOT NULL,"
        sql &= " hcsc_etc3 VARCHAR(60) NOT NULL,"
        sql &= " hcsc_etc4 VARCHAR(60) NOT NULL,"
        sql &= " hcsc_etc5 VARCHAR(60) NOT NULL,"
        sql &= " PRIMARY KEY ( hcsc_code )) "
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(sql)
        DB_EXECUTE(myCon, sql, dbName)
    End Sub
    ''' <summary>
    ''' Create-once table keyed by hycc_code alone. As with the two code tables above, no column has
    ''' a DEFAULT, so under strict mode inserts give all ten columns.
    ''' </summary>
    Private Sub hyChimCarCreate(myCon As MySqlConnection, dbName As String, tbName As String)
        Dim sql As String = ""
        If _dataTable Is Nothing Then Exit Sub
        Dim dr As DataRow() = _dataTable.Select($"데이터베이스 = '{dbName}' AND 테이블명 = '{tbName}'")
        If dr.Length = 0 Then
        Else
            Exit Sub
        End If

        sql = " CREATE TABLE IF NOT EXISTS " & tbName & " ( "
        sql &= " hycc_code VARCHAR(20) NOT NULL,"
        sql &= " hycc_name VARCHAR(100) NOT NULL,"
        sql &= " hycc_ykiho VARCHAR(8) NOT NULL,"
        sql &= " hycc_yname VARCHAR(100) NOT NULL,"
        sql &= " hycc_endymd VARCHAR(8) NOT NULL,"
        sql &= " hycc_etc1 VARCHAR(60) NOT NULL,"
        sql &= " hycc_etc2 VARCHAR(60) NOT NULL,"
        sql &= " hycc_etc3 VARCHAR(60) NOT NULL,"
        sql &= " hycc_etc4 VARCHAR(60) NOT NULL,"
        sql &= " hycc_etc5 VARCHAR(60) NOT NULL,"
        sql &= " PRIMARY KEY ( hycc_code )) "
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(sql)
        DB_EXECUTE(myCon, sql, dbName)
    End Sub

    ''' <summary>
    ''' Shares the hcc_ prefix with hCheopCarCreate but builds a different table. Here the key is
    ''' the AUTO_INCREMENT hcc_auto, not hcc_code, and hcc_chart may repeat across rows.
    ''' </summary>
    Private Sub herbsCarConsentCreate(myCon As MySqlConnection, dbName As String, tbName As String)
        Dim sql As String = ""
        If _dataTable Is Nothing Then Exit Sub
        Dim dr As DataRow() = _dataTable.Select($"데이터베이스 = '{dbName}' AND 테이블명 = '{tbName}'")
        If dr.Length = 0 Then
        Else
            Exit Sub
        End If

        sql = " CREATE TABLE IF NOT EXISTS " & tbName & " ( "
        sql &= " hcc_auto DOUBLE NOT NULL AUTO_INCREMENT,"
        sql &= " hcc_ymd VARCHAR(8) NOT NULL,"
        sql &= " hcc_chart VARCHAR(8) NOT NULL,"
        sql &= " hcc_suname VARCHAR(50) NOT NULL,"
        sql &= " hcc_birthday VARCHAR(8) NOT NULL,"
        sql &= " hcc_tel VARCHAR(40) NOT NULL,"
        ' The Hangul column names are accepted by MySQL as unquoted identifiers. Flag columns like
        ' this one start at '0' unless an insert sets them.
        sql &= " hcc_개인정보동의 VARCHAR(1) NOT NULL DEFAULT '0',"
        sql &= " hcc_민감정보동의 VARCHAR(1) NOT NULL DEFAULT '0',"
        sql &= " hcc_개인정보제3자제공동의 VARCHAR(1) NOT NULL DEFAULT '0',"
        sql &= " hcc_민감정보제3자제공동의 VARCHAR(1) NOT NULL DEFAULT '0',"
        sql &= " hcc_under14 VARCHAR(1) NOT NULL DEFAULT '0',"
        sql &= " hcc_guardname VARCHAR(50) NOT NULL,"
        sql &= " hcc_guardtel VARCHAR(40) NOT NULL,"
        sql &= " hcc_법정대리인동의 VARCHAR(1) NOT NULL DEFAULT '0',"
        sql &= " hcc_relation VARCHAR(20) NOT NULL,"
        sql &= " hcc_name VARCHAR(50) NOT NULL,"
        sql &= " hcc_status VARCHAR(1) NOT NULL DEFAULT '0',"
        sql &= " hcc_signtype VARCHAR(1) NOT NULL DEFAULT '0',"
        sql &= " hcc_dc VARCHAR(1) NOT NULL DEFAULT '0',"
        sql &= " hcc_indate VARCHAR(20) NOT NULL,"
        sql &= " hcc_update VARCHAR(20) NOT NULL,"
        sql &= " hcc_dcdate VARCHAR(20) NOT NULL,"
        sql &= " hcc_inuser VARCHAR(20) NOT NULL,"
        sql &= " hcc_upuser VARCHAR(20) NOT NULL,"
        sql &= " hcc_dcuser VARCHAR(20) NOT NULL,"
        sql &= " hcc_etc1 VARCHAR(60) NOT NULL,"
        sql &= " hcc_etc2 VARCHAR(60) NOT NULL,"
        sql &= " hcc_etc3 VARCHAR(60) NOT NULL,"
        sql &= " hcc_etc4 VARCHAR(60) NOT NULL,"
        sql &= " hcc_etc5 VARCHAR(60) NOT NULL,"
        sql &= " PRIMARY KEY ( hcc_auto ), "
        ' hccindex01 leads with hcc_chart and then hcc_ymd, so it covers lookups by chart alone or
        ' by chart and date together.
        sql &= " INDEX hccindex01 ( hcc_chart, hcc_ymd ) ) "
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(sql)
        DB_EXECUTE(myCon, sql, dbName)
    End Sub
    ''' <summary>
    ''' Companion table holding two images per row. It is keyed by hccs_hccauto alone, typed DOUBLE
    ''' like hcc_auto in herbsCarConsentCreate, so each such value has at most one row.
    ''' </summary>
    Private Sub herbsCarConsentSignCreate(myCon As MySqlConnection, dbName As String, tbName As String)
        Dim sql As String = ""
        If _dataTable Is Nothing Then Exit Sub
        Dim dr As DataRow() = _dataTable.Select($"데이터베이스 = '{dbName}' AND 테이블명 = '{tbName}'")
        If dr.Length = 0 Then
        Else
            Exit Sub
        End If

        sql = " CREATE TABLE IF NOT EXISTS " & tbName & " ( "
        sql &= " hccs_hccauto DOUBLE NOT NULL,"
        ' MEDIUMBLOB holds up to 16,777,215 bytes. Both blob columns allow NULL, so a row can
        ' exist with either image absent.
        sql &= " hccs_guardsign MEDIUMBLOB,"
        sql &= " hccs_sign MEDIUMBLOB,"
        sql &= " PRIMARY KEY ( hccs_hccauto ) ) "
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(sql)
        DB_EXECUTE(myCon, sql, dbName)
    End Sub
    ''' <summary>
    ''' Create-once table keyed by drc_edicd, giving one row per code. drc_productnm is TEXT NOT
    ''' NULL with no default, so inserts must provide it.
    ''' </summary>
    Private Sub DrugRequiredCheckCreate(myCon As MySqlConnection, dbName As String, tbName As String)
        Dim sql As String = ""
        If _dataTable Is Nothing Then Exit Sub
        Dim dr As DataRow() = _dataTable.Select($"데이터베이스 = '{dbName}' AND 테이블명 = '{tbName}'")
        If dr.Length = 0 Then
        Else
            Exit Sub
        End If

        sql = $" CREATE TABLE IF NOT EXISTS {tbName} (
             drc_edicd VARCHAR(10) NOT NULL,
             drc_productcd VARCHAR(15) NOT NULL,
             drc_productnm TEXT NOT NULL,
             drc_etc1 VARCHAR(250) NOT NULL,
             drc_etc2 VARCHAR(250) NOT NULL,
             drc_etc3 VARCHAR(250) NOT NULL,
             PRIMARY KEY (drc_edicd) ) "
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(sql)
        DB_EXECUTE(myCon, sql, dbName)
    End Sub

    ''' <summary>
    ''' Same layout as DrugRequiredCheckCreate, using dsp_ columns and dsp_edicd as the key.
    ''' </summary>
    Private Sub DrugSelfProhibitCreate(myCon As MySqlConnection, dbName As String, tbName As String)
        Dim sql As String = ""
        If _dataTable Is Nothing Then Exit Sub
        Dim dr As DataRow() = _dataTable.Select($"데이터베이스 = '{dbName}' AND 테이블명 = '{tbName}'")
        If dr.Length = 0 Then
        Else
            Exit Sub
        End If

        ' &= appends to the empty string declared above, so the statement ends up the same as if =
        ' were used.
        sql &= $" CREATE TABLE IF NOT EXISTS {tbName} (
              dsp_edicd VARCHAR(10) NOT NULL,
              dsp_productcd VARCHAR(15) NOT NULL,
              dsp_productnm TEXT NOT NULL,
              dsp_etc1 VARCHAR(250) NOT NULL,
              dsp_etc2 VARCHAR(250) NOT NULL,
              dsp_etc3 VARCHAR(250) NOT NULL,
              PRIMARY KEY (dsp_edicd)) "
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(sql)
        DB_EXECUTE(myCon, sql, dbName)
    End Sub

    ''' <summary>
    ''' Create-once status table; whether a row already exists is decided only by _dataTable, not by
    ''' querying MySQL.
    ''' </summary>
    Private Sub PdsStatusCreate(myCon As MySqlConnection, dbName As String, tbName As String)
        Dim sql As String = ""
        If _dataTable Is Nothing Then Exit Sub
        Dim dr As DataRow() = _dataTable.Select($"데이터베이스 = '{dbName}' AND 테이블명 = '{tbName}'")
        If dr.Length = 0 Then
        Else
            Exit Sub
        End If

        ' Composite key: each (pds_yoyangkiho, pds_computer) pair may appear once, so two
        ' computers under one pds_yoyangkiho get separate rows. The CHAR columns are fixed width;
        ' MySQL pads them on storage and strips trailing spaces on read.
        sql = $" CREATE TABLE IF NOT EXISTS {tbName} (
             pds_yoyangkiho VARCHAR(8) NOT NULL,
             pds_computer VARCHAR(100) NOT NULL,
             pds_sangho VARCHAR(100) NOT NULL,
             pds_saup CHAR(2) NOT NULL,
             pds_install CHAR(1) NOT NULL,
             pds_status CHAR(1) NOT NULL,
             pds_chkdatetime VARCHAR(14) NOT NULL,
             pds_etc1 VARCHAR (100) NOT NULL,
             pds_etc2 VARCHAR (100) NOT NULL,
             pds_etc3 VARCHAR (100) NOT NULL,
             PRIMARY KEY (pds_yoyangkiho, pds_computer)) "
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(sql)
        DB_EXECUTE(myCon, sql, dbName)
    End Sub

    ''' <summary>
    ''' Log table with an AUTO_INCREMENT key. pfl_memo is TEXT NOT NULL without a default.
    ''' </summary>
    Private Sub PdsFailLogCreate(myCon As MySqlConnection, dbName As String, tbName As String)
        Dim sql As String = ""
        If _dataTable Is Nothing Then Exit Sub
        Dim dr As DataRow() = _dataTable.Select($"데이터베이스 = '{dbName}' AND 테이블명 = '{tbName}'")
        If dr.Length = 0 Then
        Else
            Exit Sub
        End If

        ' pfl_datetime is the only column here with a DEFAULT. It is a DATETIME defaulting to
        ' CURRENT_TIMESTAMP, so an insert that omits it gets the server's time at the moment of
        ' insert.
        sql = $" CREATE TABLE IF NOT EXISTS {tbName} ( 
             pfl_auto DOUBLE NOT NULL AUTO_INCREMENT,
             pfl_gubun VARCHAR(2) NOT NULL,
             pfl_edicode VARCHAR(20) NOT NULL,
             pfl_memo TEXT NOT NULL,
             pfl_saup VARCHAR(2) NOT NULL,
             pfl_chart VARCHAR(8) NOT NULL,
             pfl_jinchal VARCHAR(2) NOT NULL,
             pfl_user VARCHAR(20) NOT NULL,
             pfl_computer VARCHAR(20) NOT NULL,
             pfl_datetime DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP,
             pfl_etc1 VARCHAR(255) NOT NULL,
             pfl_etc2 VARCHAR(255) NOT NULL,
             pfl_etc3 VARCHAR(255) NOT NULL,
             PRIMARY KEY (pfl_auto)) "
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(sql)
        DB_EXECUTE(myCon, sql, dbName)
    End Sub

    ''' <summary>
    ''' Create-once pcl_ table with an AUTO_INCREMENT key; pcl_dc is its only defaulted column.
    ''' </summary>
    Private Sub patientCheckListCreate(myCon As MySqlConnection, dbName As String, tbName As String)
        Dim sql As String = ""
        If _dataTable Is Nothing Then Exit Sub
        Dim dr As DataRow() = _dataTable.Select($"데이터베이스 = '{dbName}' AND 테이블명 = '{tbName}'")
        If dr.Length = 0 Then
        Else
            Exit Sub
        End If

        ' emrpcl_index01 is ordered pcl_ymd, then pcl_jumin. Queries filtering on pcl_ymd, or on
        ' both columns, can use it, but those filtering on pcl_jumin alone cannot.
        sql = $" CREATE TABLE IF NOT EXISTS {tbName} (
             pcl_auto DOUBLE NOT NULL AUTO_INCREMENT,
             pcl_ymd VARCHAR(8) NOT NULL,
             pcl_jumin VARCHAR(48) NOT NULL,
             pcl_suname VARCHAR(50) NOT NULL,
             pcl_eymd VARCHAR(8) NOT NULL,
             pcl_excheck VARCHAR(1) NOT NULL,
             pcl_exception VARCHAR(20) NOT NULL,
             pcl_enctype VARCHAR(1) NOT NULL,
             pcl_dc VARCHAR(1) NOT NULL DEFAULT '0',
             pcl_indate VARCHAR(20) NOT NULL,
             pcl_update VARCHAR(20) NOT NULL,
             pcl_dcdate VARCHAR(20) NOT NULL,
             pcl_inuser VARCHAR(20) NOT NULL,
             pcl_upuser VARCHAR(20) NOT NULL,
             pcl_dcuser VARCHAR(20) NOT NULL,
             pcl_etc1 VARCHAR(60) NOT NULL,
             pcl_etc2 VARCHAR(60) NOT NULL,
             pcl_etc3 VARCHAR(60) NOT NULL,
             pcl_etc4 VARCHAR(60) NOT NULL,
             pcl_etc5 VARCHAR(60) NOT NULL,
             PRIMARY KEY (pcl_auto), 
             INDEX emrpcl_index01 ( pcl_ymd, pcl_jumin ) ) "
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(sql)
        DB_EXECUTE(myCon, sql, dbName)
    End Sub

    ''' <summary>
    ''' Create-once bil_ table following the same _dataTable check as the routines above.
    ''' </summary>
    Private Sub birthInfoListCreate(myCon As MySqlConnection, dbName As String, tbName As String)
        Dim sql As String = ""
        If _dataTable Is Nothing Then Exit Sub
        Dim dr As DataRow() = _dataTable.Select($"데이터베이스 = '{dbName}' AND 테이블명 = '{tbName}'")
        If dr.Length = 0 Then
        Else
            Exit Sub
        End If

        ' bil_babygubun, bil_babyseq, bil_status and bil_dc default to '0'. emrbil_index01 leads
        ' with bil_motherjumin, so a lookup by bil_babyjumin alone cannot use it.
        sql = $" CREATE TABLE IF NOT EXISTS {tbName} (
             bil_auto DOUBLE NOT NULL AUTO_INCREMENT,
             bil_saup VARCHAR(2) NOT NULL,
             bil_yoyangkiho VARCHAR(8) NOT NULL,
             bil_motherjumin VARCHAR(48) NOT NULL,
             bil_mothername VARCHAR(50) NOT NULL,
             bil_babyjumin VARCHAR(48) NOT NULL,
             bil_babyname VARCHAR(50) NOT NULL,
             bil_babybirthday VARCHAR(8) NOT NULL, 
             bil_babysex VARCHAR(1) NOT NULL,
             bil_babygubun VARCHAR(1) NOT NULL DEFAULT '0',    
             bil_babyseq VARCHAR(1) NOT NULL DEFAULT '0', 
             bil_birthtime VARCHAR(6) NOT NULL, 
             bil_status VARCHAR(1) NOT NULL DEFAULT '0',
             bil_enctype VARCHAR(1) NOT NULL,
             bil_cancelreason VARCHAR(255) NOT NULL,
             bil_dc VARCHAR(1) NOT NULL DEFAULT '0',
             bil_indate VARCHAR(20) NOT NULL,
             bil_update VARCHAR(20) NOT NULL,
             bil_dcdate VARCHAR(20) NOT NULL,
             bil_inuser VARCHAR(20) NOT NULL,
             bil_upuser VARCHAR(20) NOT NULL,
             bil_dcuser VARCHAR(20) NOT NULL,
             bil_etc1 VARCHAR(60) NOT NULL,
             bil_etc2 VARCHAR(60) NOT NULL,
             bil_etc3 VARCHAR(60) NOT NULL,
             bil_etc4 VARCHAR(60) NOT NULL,
             bil_etc5 VARCHAR(60) NOT NULL,
             PRIMARY KEY (bil_auto), 
             INDEX emrbil_index01 ( bil_motherjumin, bil_babyjumin ) ) "
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(sql)
        DB_EXECUTE(myCon, sql, dbName)
    End Sub
End Class
