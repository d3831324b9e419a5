' Creates or upgrades four MySQL tables, one per method: one with ch_ columns, one with pl_
' columns, one with bang_ columns and one with la_ columns. Each method first looks up the
' database and table pair in the class's _dataTable. With no matching row it issues one CREATE
' TABLE IF NOT EXISTS that carries the full current schema; otherwise it runs a chain of guarded
' ALTER statements that bring an older layout up to that schema. FieldExist, IndexExist and
' FieldTypeExist supply the guards, and every statement goes through DB_EXECUTE with the caller's
' connection and database name. _dataTable must be filled before any of these methods is called,
' since a Nothing value makes them return without doing anything.
Option Strict Off
Option Explicit On

Imports MySql.Data.MySqlClient

Imports cspVarSetup

Partial Public Class clsConnection

    ''' <summary>
    ''' Brings the ch_ table to its current layout. The else branch is a series of independent
    ''' upgrade steps, each guarded by a presence or type check. A table left at any older stage
    ''' therefore gets only the steps it still lacks. Running the method again on an up-to-date
    ''' table issues no DDL.
    ''' </summary>
    Private Sub ChCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim MCODE As String = ""
        ' Without the table catalog there is no way to choose between create and upgrade, so the
        ' method does nothing at all.
        If _dataTable Is Nothing Then Return
        ' Zero matching rows means the table is treated as absent. Because the statement uses IF
        ' NOT EXISTS, a table that exists on the server but is missing from _dataTable is left
        ' untouched, and none of the upgrade steps run for it in this call.
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
            ' Builds the full schema in one string. The columns here must stay in step with the
            ' ALTER steps in the else branch, so both paths end in the same layout.
            MCODE = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            MCODE = MCODE & " ch_auto BIGINT NOT NULL AUTO_INCREMENT, "
            MCODE = MCODE & " ch_gdauto BIGINT DEFAULT 0, "
            MCODE = MCODE & " ch_jrauto BIGINT DEFAULT 0, "
            MCODE = MCODE & " ch_jyauto BIGINT DEFAULT 0, "
            MCODE = MCODE & " ch_saup VARCHAR(2) NOT NULL, "
            MCODE = MCODE & " ch_weibgu VARCHAR(1) NOT NULL, "
            MCODE = MCODE & " ch_chart VARCHAR(8) NOT NULL, "
            MCODE = MCODE & " ch_yuhyung VARCHAR(2) NOT NULL, "
            MCODE = MCODE & " ch_jinchal VARCHAR(2) NOT NULL, "
            MCODE = MCODE & " ch_ymd VARCHAR(8) NOT NULL, "
            MCODE = MCODE & " ch_gubun VARCHAR(2) NOT NULL, "
            MCODE = MCODE & " ch_sebugubun VARCHAR(2) NOT NULL, "
            MCODE = MCODE & " ch_jupymd VARCHAR(8) DEFAULT '', "
            MCODE = MCODE & " ch_dup1 INTEGER NOT NULL, "
            MCODE = MCODE & " ch_dup INTEGER NOT NULL, "
            MCODE = MCODE & " ch_yscode VARCHAR(20) DEFAULT '', "
            MCODE = MCODE & " ch_chk VARCHAR(1) DEFAULT '0', "
            MCODE = MCODE & " ch_myung VARCHAR(255) DEFAULT '', "
            MCODE = MCODE & " ch_ilto VARCHAR(8) DEFAULT '', "
            MCODE = MCODE & " ch_chongto VARCHAR(3) DEFAULT '', "
            MCODE = MCODE & " ch_haesu VARCHAR(3) DEFAULT '', "
            MCODE = MCODE & " ch_gumymd VARCHAR(8) DEFAULT '', "
            MCODE = MCODE & " ch_subcode VARCHAR(8) DEFAULT '', "
            MCODE = MCODE & " ch_submyung VARCHAR(255) DEFAULT '', "
            MCODE = MCODE & " ch_sutakchk VARCHAR(1) DEFAULT '', "
            MCODE = MCODE & " ch_jungsang TEXT, "
            MCODE = MCODE & " ch_values TEXT, "
            MCODE = MCODE & " ch_mcodegubun VARCHAR(1) DEFAULT '', "
            MCODE = MCODE & " ch_savechk VARCHAR(1) DEFAULT '', "
            MCODE = MCODE & " ch_yongbup VARCHAR(100) DEFAULT '', "
            MCODE = MCODE & " ch_chamgo VARCHAR(255) DEFAULT '', "
            MCODE = MCODE & " ch_username VARCHAR(20) DEFAULT '', "
            MCODE = MCODE & " ch_dc VARCHAR(1) NOT NULL DEFAULT '0', "
            MCODE = MCODE & " ch_orderday VARCHAR(20) DEFAULT '', "
            MCODE = MCODE & " ch_orderchongto INTEGER DEFAULT 0, "
            MCODE = MCODE & " ch_oilto DOUBLE DEFAULT 0, "
            MCODE = MCODE & " ch_ohaesu INTEGER DEFAULT 0, "
            MCODE = MCODE & " ch_ochongto INTEGER DEFAULT 0, "
            MCODE = MCODE & " ch_oyongbup VARCHAR(255) DEFAULT '', "
            MCODE = MCODE & " ch_osutak VARCHAR(1) DEFAULT '0', "
            MCODE = MCODE & " ch_progress TEXT, "
            MCODE = MCODE & " ch_progressrtf TEXT, "
            MCODE = MCODE & " ch_indate VARCHAR(20) DEFAULT '', "
            MCODE = MCODE & " ch_acdate VARCHAR(20) DEFAULT '', "
            MCODE = MCODE & " ch_opdate VARCHAR(20) DEFAULT '', "
            MCODE = MCODE & " ch_acuser VARCHAR(20) DEFAULT '', "
            MCODE = MCODE & " ch_opuser VARCHAR(20) DEFAULT '', "
            MCODE = MCODE & " ch_acsign MEDIUMBLOB, "
            MCODE = MCODE & " ch_opsign MEDIUMBLOB, "
            MCODE = MCODE & " ch_accert TEXT, "
            MCODE = MCODE & " ch_opcert TEXT, "
            MCODE = MCODE & " ch_etc1 VARCHAR(255) DEFAULT '', "
            MCODE = MCODE & " ch_etc2 VARCHAR(255) DEFAULT '', "
            MCODE = MCODE & " ch_etc3 VARCHAR(255) DEFAULT '', "
            MCODE = MCODE & " ch_etc4 VARCHAR(255) DEFAULT '', "
            MCODE = MCODE & " ch_etc5 VARCHAR(255) DEFAULT '', "
            MCODE = MCODE & " ch_etc6 VARCHAR(255) DEFAULT '', "
            MCODE = MCODE & " ch_etc7 VARCHAR(255) DEFAULT '', "
            MCODE = MCODE & " ch_etc8 VARCHAR(255) DEFAULT '', "
            MCODE = MCODE & " ch_etc9 VARCHAR(255) DEFAULT '', "
            MCODE = MCODE & " ch_etc10 VARCHAR(255) DEFAULT '', "
            MCODE = MCODE & " ch_ordernumber VARCHAR(30) DEFAULT '', "
            MCODE = MCODE & " ch_durnumber VARCHAR(20) DEFAULT '', "
            MCODE = MCODE & " ch_psymedi VARCHAR(1) DEFAULT '0', "
            MCODE = MCODE & " ch_dursend VARCHAR(1) DEFAULT '0', "
            MCODE = MCODE & " ch_etc11 VARCHAR(255) DEFAULT '', "
            MCODE = MCODE & " ch_etc12 VARCHAR(255) DEFAULT '', "
            MCODE = MCODE & " ch_etc13 VARCHAR(255) DEFAULT '', "
            MCODE = MCODE & " ch_etc14 VARCHAR(255) DEFAULT '', "
            MCODE = MCODE & " ch_etc15 VARCHAR(255) DEFAULT '', "
            MCODE = MCODE & " ch_addorder CHAR(1) NOT NULL DEFAULT '', "
            MCODE = MCODE & " ch_hcode VARCHAR(2) NOT NULL DEFAULT '', "
            MCODE = MCODE & " ch_outage INT(1) NOT NULL DEFAULT 0, "
            ' This literal spans several source lines. The embedded line breaks are only
            ' whitespace inside the SQL, so the column list continues normally.
            MCODE = MCODE & " ch_joje INT(1) NOT NULL DEFAULT 0, 
                                 ch_bubcode VARCHAR(2) NOT NULL,
                                 ch_buchk VARCHAR(1) NOT NULL DEFAULT '0',
                                 ch_buuser VARCHAR(20) NOT NULL,
                                 ch_budate VARCHAR(14) NOT NULL,
                                 ch_etc16 VARCHAR(50) NOT NULL,
                                 ch_etc17 VARCHAR(50) NOT NULL,
                                 ch_etc18 VARCHAR(50) NOT NULL,
                                 ch_etc19 VARCHAR(50) NOT NULL,
                                 ch_etc20 VARCHAR(50) NOT NULL,
                                 ch_jgubun VARCHAR(10) NOT NULL, "
            MCODE = MCODE & " ch_ordercount TINYINT NOT NULL, "
            ' ch_auto is AUTO_INCREMENT, which MySQL accepts only on a key column, so it must
            ' remain the primary key.
            MCODE = MCODE & " PRIMARY KEY ( ch_auto ), "
            MCODE = MCODE & " INDEX emrchindex ( ch_gdauto, ch_jrauto, ch_jyauto ), "
            MCODE = MCODE & " INDEX emrchindex1 ( ch_saup, ch_weibgu, ch_chart, ch_yuhyung, ch_jinchal, ch_ymd, ch_gubun, ch_sebugubun, ch_dup1, ch_dup, ch_dc ),"
            MCODE = MCODE & " INDEX emrchindex2 ( ch_jrauto, ch_jyauto, ch_gubun ), "
            MCODE = MCODE & " INDEX emrchindex3 ( ch_jyauto, ch_saup, ch_ymd ), "
            MCODE = MCODE & " INDEX emrchindex4 ( ch_gubun, ch_ymd, ch_chart, ch_weibgu, ch_saup ), "
            MCODE = MCODE & " INDEX emrchindex5 (ch_saup, ch_gubun, ch_yscode, ch_ymd, ch_dc, ch_chk), "
            MCODE = MCODE & " INDEX chindex1(ch_indate)) "

            ' When WSREC.DBEtc is "4", the DDL text is also handed to
            ' _dbEngineService.AppendEngineQuery before it is executed. For any other value, the
            ' statement is only executed.
            If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(MCODE)

            Call DB_EXECUTE(myCon, MCODE, DbName)
        Else
            ' ch_dc is the marker for the oldest upgrade step. If it is missing, the table
            ' predates the audit, signature and etc1 to etc10 columns, and all of them are added
            ' together below.
            If FieldExist(DbName, tbName, "ch_dc") = False Then

                ' emrchindex1 through emrchindex3 are dropped before they are re-added in the
                ' ALTER below. Re-adding an index under a name that still exists is rejected by
                ' MySQL, and emrchindex1 now has to include the new ch_dc column.
                If IndexExist(DbName, tbName, "emrchindex1") Then
                    MCODE = " ALTER TABLE " & DbName & "." & tbName & " "
                    MCODE = MCODE & " DROP INDEX emrchindex1 "
                    Call DB_EXECUTE(myCon, MCODE, DbName)
                End If

                If IndexExist(DbName, tbName, "emrchindex2") Then
                    MCODE = " ALTER TABLE " & DbName & "." & tbName & " "
                    MCODE = MCODE & " DROP INDEX emrchindex2 "
                    Call DB_EXECUTE(myCon, MCODE, DbName)
                End If

                If IndexExist(DbName, tbName, "emrchindex3") Then
                    MCODE = " ALTER TABLE " & DbName & "." & tbName & " "
                    MCODE = MCODE & " DROP INDEX emrchindex3 "
                    Call DB_EXECUTE(myCon, MCODE, DbName)
                End If

                ' Adding ch_dc and building emrchindex1 over it in the same statement works
                ' because MySQL applies the column additions before it builds the index.
                MCODE = " ALTER TABLE " & DbName & "." & tbName & " "
                MCODE = MCODE & " ADD ch_dc VARCHAR(1) NOT NULL DEFAULT '0', "
                MCODE = MCODE & " ADD ch_orderday VARCHAR(20) DEFAULT '', "
                MCODE = MCODE & " ADD ch_orderchongto INTEGER DEFAULT 0, "
                MCODE = MCODE & " ADD ch_oilto DOUBLE DEFAULT 0, "
                MCODE = MCODE & " ADD ch_ohaesu INTEGER DEFAULT 0, "
                MCODE = MCODE & " ADD ch_ochongto INTEGER DEFAULT 0, "
                MCODE = MCODE & " ADD ch_oyongbup VARCHAR(255) DEFAULT '', "
                MCODE = MCODE & " ADD ch_osutak VARCHAR(1) DEFAULT '0', "
                MCODE = MCODE & " ADD ch_progress TEXT, "
                MCODE = MCODE & " ADD ch_progressrtf TEXT, "
                MCODE = MCODE & " ADD ch_indate VARCHAR(20) DEFAULT '', "
                MCODE = MCODE & " ADD ch_acdate VARCHAR(20) DEFAULT '', "
                MCODE = MCODE & " ADD ch_opdate VARCHAR(20) DEFAULT '', "
                MCODE = MCODE & " ADD ch_acuser VARCHAR(20) DEFAULT '', "
                MCODE = MCODE & " ADD ch_opuser VARCHAR(20) DEFAULT '', "
                MCODE = MCODE & " ADD ch_acsign MEDIUMBLOB, "
                MCODE = MCODE & " ADD ch_opsign MEDIUMBLOB, "
                MCODE = MCODE & " ADD ch_accert TEXT, "
                MCODE = MCODE & " ADD ch_opcert TEXT, "
                MCODE = MCODE & " ADD ch_etc1 VARCHAR(255) DEFAULT '', "
                MCODE = MCODE & " ADD ch_etc2 VARCHAR(255) DEFAULT '', "
                MCODE = MCODE & " ADD ch_etc3 VARCHAR(255) DEFAULT '', "
                MCODE = MCODE & " ADD ch_etc4 VARCHAR(255) DEFAULT '', "
                MCODE = MCODE & " ADD ch_etc5 VARCHAR(255) DEFAULT '', "
                MCODE = MCODE & " ADD ch_etc6 VARCHAR(255) DEFAULT '', "
                MCODE = MCODE & " ADD ch_etc7 VARCHAR(255) DEFAULT '', "
                MCODE = MCODE & " ADD ch_etc8 VARCHAR(255) DEFAULT '', "
                MCODE = MCODE & " ADD ch_etc9 VARCHAR(255) DEFAULT '', "
                MCODE = MCODE & " ADD ch_etc10 VARCHAR(255) DEFAULT '', "
                MCODE = MCODE & " ADD INDEX emrchindex1 ( ch_saup, ch_weibgu, ch_chart, ch_yuhyung, ch_jinchal, ch_ymd, ch_gubun, ch_sebugubun, ch_dup1, ch_dup, ch_dc ), "
                MCODE = MCODE & " ADD INDEX emrchindex2 ( ch_jrauto, ch_jyauto, ch_gubun ), "
                MCODE = MCODE & " ADD INDEX emrchindex3 ( ch_jyauto, ch_saup, ch_ymd ) "
                Call DB_EXECUTE(myCon, MCODE, DbName)
            End If

            ' This step adds the order number, DUR and etc11 to etc15 columns. The table name is
            ' not qualified here, so it resolves against the current database of the connection
            ' that DB_EXECUTE uses.
            If FieldExist(DbName, tbName, "ch_ordernumber") = False Then
                MCODE = " ALTER TABLE " & tbName & " "
                MCODE = MCODE & " ADD ch_ordernumber VARCHAR(30) DEFAULT '', "
                MCODE = MCODE & " ADD ch_durnumber VARCHAR(20) DEFAULT '', "
                MCODE = MCODE & " ADD ch_psymedi VARCHAR(1) DEFAULT '0', "
                MCODE = MCODE & " ADD ch_dursend VARCHAR(1) DEFAULT '0', "
                MCODE = MCODE & " ADD ch_etc11 VARCHAR(255) DEFAULT '', "
                MCODE = MCODE & " ADD ch_etc12 VARCHAR(255) DEFAULT '', "
                MCODE = MCODE & " ADD ch_etc13 VARCHAR(255) DEFAULT '', "
                MCODE = MCODE & " ADD ch_etc14 VARCHAR(255) DEFAULT '', "
                MCODE = MCODE & " ADD ch_etc15 VARCHAR(255) DEFAULT '' "
                Call DB_EXECUTE(myCon, MCODE, DbName)
            End If

            ' emrchindex4 is dropped first so the ALTER below can recreate it under the same name
            ' together with the new columns.
            If FieldExist(DbName, tbName, "ch_addorder") = False Then
                If IndexExist(DbName, tbName, "emrchindex4") Then
                    MCODE = " ALTER TABLE " & DbName & "." & tbName & " "
                    MCODE = MCODE & " DROP INDEX emrchindex4 "
                    Call DB_EXECUTE(myCon, MCODE, DbName)
                End If
                MCODE = " ALTER TABLE " & tbName & " "
                MCODE = MCODE & " ADD ch_addorder CHAR(1) NOT NULL DEFAULT '', "
                MCODE = MCODE & " ADD ch_hcode VARCHAR(2) NOT NULL DEFAULT '', "
                MCODE = MCODE & " ADD ch_outage INT(1) NOT NULL DEFAULT 0, "
                MCODE = MCODE & " ADD ch_joje INT(1) NOT NULL DEFAULT 0, "
                MCODE = MCODE & " ADD INDEX emrchindex4 ( ch_gubun, ch_ymd, ch_chart, ch_weibgu, ch_saup  ) "
                Call DB_EXECUTE(myCon, MCODE, DbName)

                ' Backfills ch_joje for rows that existed before the column was added. For
                ' example, a row with ch_gubun '01', ch_dc '0' and ch_chk '2' becomes 1. A row
                ' with ch_dc '1', or with ch_chk '0', keeps the default of 0. This runs only in
                ' the same pass that adds the column, so it never overwrites later values.
                MCODE = " UPDATE " & tbName & " SET ch_joje = 1 "
                MCODE = MCODE & " WHERE ch_gubun = '01' "
                MCODE = MCODE & " AND ch_dc <> '1' "
                MCODE = MCODE & " AND ch_chk IN ('1', '2') "
                Call DB_EXECUTE(myCon, MCODE, DbName)
            End If

            ' This index step has no column change tied to it, so it is checked on its own. A
            ' table that already has every column can still gain the index.
            If IndexExist(DbName, tbName, "emrchindex5") = False Then
                MCODE = " ALTER TABLE " & tbName
                MCODE = MCODE & " ADD INDEX emrchindex5(ch_saup, ch_gubun, ch_yscode, ch_ymd, ch_dc, ch_chk) "
                Call DB_EXECUTE(myCon, MCODE, DbName)
            End If

            ' If ch_yscode is not reported as VARCHAR(20), it is widened. MODIFY replaces the
            ' whole definition, so the column also becomes NOT NULL and loses the DEFAULT '' from
            ' the create path.
            If FieldTypeExist(DbName, tbName, "ch_yscode", "VARCHAR(20)") = False Then
                MCODE = " ALTER TABLE " & tbName & " "
                MCODE = MCODE & " MODIFY ch_yscode VARCHAR(20) NOT NULL "
                Call DB_EXECUTE(myCon, MCODE, DbName)
            End If

            ' Same pattern for ch_haesu. Any other reported type is rewritten to VARCHAR(3) NOT
            ' NULL.
            If FieldTypeExist(DbName, tbName, "ch_haesu", "VARCHAR(3)") = False Then
                MCODE = " ALTER TABLE " & tbName & " "
                MCODE = MCODE & " MODIFY ch_haesu VARCHAR(3) NOT NULL "
                Call DB_EXECUTE(myCon, MCODE, DbName)
            End If

            ' chindex1 supports lookups by ch_indate. It is added only when missing, so repeated
            ' runs do not fail on a duplicate index name.
            If IndexExist(DbName, tbName, "chindex1") = False Then
                MCODE = " ALTER TABLE " & tbName
                MCODE = MCODE & " ADD INDEX chindex1(ch_indate) "
                Call DB_EXECUTE(myCon, MCODE, DbName)
            End If

            ' Adds nine columns in one statement. All of them are NOT NULL, and all but ch_buchk
            ' have no default, so MySQL fills the rows that already exist with the type's implicit
            ' value: an empty string for VARCHAR.
            If FieldExist(DbName, tbName, "ch_bubcode") = False Then
                MCODE = String.Format("
                            ALTER TABLE {0}
                            ADD COLUMN ch_bubcode VARCHAR(2) NOT NULL,
                            ADD COLUMN ch_buchk VARCHAR(1) NOT NULL DEFAULT '0',
                            ADD COLUMN ch_buuser VARCHAR(20) NOT NULL,
                            ADD COLUMN ch_budate VARCHAR(14) NOT NULL,
                            ADD COLUMN ch_etc16 VARCHAR(50) NOT NULL,
                            ADD COLUMN ch_etc17 VARCHAR(50) NOT NULL,
                            ADD COLUMN ch_etc18 VARCHAR(50) NOT NULL,
                            ADD COLUMN ch_etc19 VARCHAR(50) NOT NULL,
                            ADD COLUMN ch_etc20 VARCHAR(50) NOT NULL", tbName)
                Call DB_EXECUTE(myCon, MCODE, DbName)
            End If

            ' ch_jgubun is added NOT NULL without a default, so existing rows receive an empty
            ' string.
            If FieldExist(DbName, tbName, "ch_jgubun") = False Then
                MCODE = String.Format("ALTER TABLE {0}
        ADD COLUMN ch_jgubun VARCHAR(10) NOT NULL", tbName)
                Call DB_EXECUTE(myCon, MCODE, DbName)
            End If

            ' ch_ordercount is a NOT NULL TINYINT without a default, so existing rows receive 0.
            If FieldExist(DbName, tbName, "ch_ordercount") = False Then
                MCODE = String.Format("ALTER TABLE {0}
        ADD COLUMN ch_ordercount TINYINT NOT NULL", tbName)
                Call DB_EXECUTE(myCon, MCODE, DbName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Brings the pl_ table to its current layout. It follows the same create-or-upgrade pattern as
    ''' the ch_ table, and pl_chauto and pl_psauto hold BIGINT references stored alongside each row.
    ''' </summary>
    Private Sub PTListCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim MCODE As String = ""
        If _dataTable Is Nothing Then Return
        ' A missing catalog row leads to CREATE TABLE IF NOT EXISTS, so an existing table that is
        ' absent from _dataTable gets no upgrades in this call.
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
            MCODE = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            MCODE = MCODE & " pl_auto BIGINT NOT NULL AUTO_INCREMENT, "
            MCODE = MCODE & " pl_ymd VARCHAR(8) NOT NULL, "
            MCODE = MCODE & " pl_chauto BIGINT NOT NULL, "
            MCODE = MCODE & " pl_psauto BIGINT NOT NULL, "
            MCODE = MCODE & " pl_dup INTEGER NOT NULL, "
            MCODE = MCODE & " pl_dc VARCHAR(1) NOT NULL DEFAULT '0', "
            MCODE = MCODE & " pl_chk VARCHAR(1) DEFAULT '0', "
            MCODE = MCODE & " pl_yscode VARCHAR(20) DEFAULT '', "
            MCODE = MCODE & " pl_myung VARCHAR(255) DEFAULT '', "
            MCODE = MCODE & " pl_stime VARCHAR(20) DEFAULT '', "
            MCODE = MCODE & " pl_etime VARCHAR(20) DEFAULT '', "
            MCODE = MCODE & " pl_pchk VARCHAR(1) NOT NULL DEFAULT '0', "
            MCODE = MCODE & " pl_progress TEXT, "
            MCODE = MCODE & " pl_progressrtf TEXT, "
            MCODE = MCODE & " pl_opdate VARCHAR(20) DEFAULT '', "
            MCODE = MCODE & " pl_opuser VARCHAR(20) DEFAULT '', "
            MCODE = MCODE & " pl_opsign MEDIUMBLOB, "
            MCODE = MCODE & " pl_opcert TEXT, "
            MCODE = MCODE & " pl_etc1 VARCHAR(255) DEFAULT '', "
            MCODE = MCODE & " pl_etc2 VARCHAR(255) DEFAULT '', "
            MCODE = MCODE & " pl_etc3 VARCHAR(255) DEFAULT '', "
            MCODE = MCODE & " pl_etc4 VARCHAR(255) DEFAULT '', "
            MCODE = MCODE & " pl_etc5 VARCHAR(255) DEFAULT '', "
            MCODE = MCODE & " PRIMARY KEY ( pl_auto ), "
            MCODE = MCODE & " INDEX emrplindex ( pl_chauto, pl_ymd, pl_dup, pl_chk, pl_dc ), "
            MCODE = MCODE & " INDEX emrplindex2 ( pl_ymd, pl_chauto, pl_psauto, pl_dup, pl_chk, pl_pchk, pl_dc )) "

            ' As with the other tables, DBEtc "4" also routes the DDL text through
            ' _dbEngineService.AppendEngineQuery.
            If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(MCODE)

            Call DB_EXECUTE(myCon, MCODE, DbName)
        Else
            ' The statement drops emrmuindex and adds emrplindex in one step. MySQL rejects the
            ' whole ALTER unless an index named emrmuindex is present.
            If IndexExist(DbName, tbName, "emrplindex") = False Then
                MCODE = " ALTER TABLE " & DbName & "." & tbName & " "
                MCODE = MCODE & " DROP INDEX emrmuindex, "
                MCODE = MCODE & " ADD INDEX emrplindex ( pl_chauto, pl_ymd, pl_dup, pl_chk, pl_dc ) "
                Call DB_EXECUTE(myCon, MCODE, DbName)
            End If

            ' A missing pl_auto marks the layout without a surrogate key. In that layout the
            ' primary key is replaced by the new auto-increment column.
            If FieldExist(DbName, tbName, "pl_auto") = False Then
                MCODE = " ALTER TABLE " & DbName & "." & tbName & " "
                ' Dropping the old primary key and adding the new one in the same statement is
                ' required. pl_auto is AUTO_INCREMENT and must be a key the moment it is created,
                ' and a table cannot hold two primary keys. Existing rows are numbered by MySQL as
                ' the column is added.
                MCODE = MCODE & " DROP PRIMARY KEY, "
                MCODE = MCODE & " ADD pl_auto BIGINT NOT NULL AUTO_INCREMENT FIRST, "
                MCODE = MCODE & " ADD pl_psauto BIGINT NOT NULL AFTER pl_chauto, "
                MCODE = MCODE & " ADD pl_pchk VARCHAR(1) NOT NULL DEFAULT '0' AFTER pl_etime, "
                ' The AFTER clauses place the new columns next to pl_chauto, pl_etime and
                ' pl_progressrtf, so those three columns must already exist for the statement to
                ' succeed.
                MCODE = MCODE & " ADD pl_opdate VARCHAR(20) NOT NULL AFTER pl_progressrtf, "
                MCODE = MCODE & " ADD PRIMARY KEY ( pl_auto ), "
                MCODE = MCODE & " ADD INDEX emrplindex2 ( pl_ymd, pl_chauto, pl_psauto, pl_dup, pl_chk, pl_pchk, pl_dc ) "
                Call DB_EXECUTE(myCon, MCODE, DbName)
            End If

            ' Any type other than VARCHAR(20) for pl_yscode is rewritten, and the column becomes
            ' NOT NULL.
            If FieldTypeExist(DbName, tbName, "pl_yscode", "VARCHAR(20)") = False Then
                MCODE = " ALTER TABLE " & tbName & " "
                MCODE = MCODE & " MODIFY pl_yscode VARCHAR(20) NOT NULL "
                Call DB_EXECUTE(myCon, MCODE, DbName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Brings the bang_ table to its current layout. Unlike the other tables it has no surrogate
    ''' key, and its only upgrade step is the width of bang_yscode.
    ''' </summary>
    Private Sub BANGCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim MCODE As String = ""
        If _dataTable Is Nothing Then Return
        ' The same catalog check decides between create and upgrade. Here the upgrade branch holds
        ' just one guarded MODIFY.
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
            MCODE = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            MCODE = MCODE & " bang_saup VARCHAR(2) NOT NULL, "
            MCODE = MCODE & " bang_weibgu VARCHAR(1) NOT NULL, "
            MCODE = MCODE & " bang_chart VARCHAR(8) NOT NULL, "
            MCODE = MCODE & " bang_yuhyung VARCHAR(2) NOT NULL, "
            MCODE = MCODE & " bang_jinchal VARCHAR(2) NOT NULL, "
            MCODE = MCODE & " bang_ymd VARCHAR(8) NOT NULL, "
            MCODE = MCODE & " bang_sebugubun VARCHAR(2) NOT NULL, "
            MCODE = MCODE & " bang_dup1 INTEGER NOT NULL, "
            MCODE = MCODE & " bang_dup INTEGER NOT NULL, "
            MCODE = MCODE & " bang_yscode VARCHAR(20) DEFAULT '', "
            MCODE = MCODE & " bang_chk VARCHAR(1) DEFAULT '', "
            MCODE = MCODE & " bang_myung VARCHAR(60) DEFAULT '', "
            MCODE = MCODE & " bang_ilto VARCHAR(8) DEFAULT '', "
            MCODE = MCODE & " bang_chongto VARCHAR(3) DEFAULT '', "
            MCODE = MCODE & " bang_haesu VARCHAR(1) DEFAULT '', "
            MCODE = MCODE & " bang_suname VARCHAR(50) DEFAULT '', "
            MCODE = MCODE & " bang_sex VARCHAR(2) DEFAULT '', "
            MCODE = MCODE & " bang_nai VARCHAR(5) DEFAULT '', "
            MCODE = MCODE & " bang_bscode VARCHAR(9) DEFAULT '', "
            MCODE = MCODE & " bang_mcodegubun VARCHAR(1) DEFAULT '', "
            MCODE = MCODE & " bang_buwi VARCHAR(2) DEFAULT '', "
            MCODE = MCODE & " bang_jangbi VARCHAR(4) DEFAULT '', "
            MCODE = MCODE & " bang_etc1 VARCHAR(100) DEFAULT '', "
            MCODE = MCODE & " bang_etc2 VARCHAR(100) DEFAULT '', "
            MCODE = MCODE & " bang_etc3 VARCHAR(100) DEFAULT '', "
            ' The primary key spans nine columns, so rows that agree on all nine are rejected as
            ' duplicates. The order here (bang_dup before bang_sebugubun and bang_dup1) also sets
            ' the key's sort order.
            MCODE = MCODE & " PRIMARY KEY ( bang_saup, bang_weibgu, bang_chart, bang_yuhyung, bang_jinchal, bang_ymd, bang_dup, bang_sebugubun, bang_dup1 ), "
            MCODE = MCODE & " INDEX ChIndex ( bang_chart, bang_ymd, bang_sebugubun, bang_weibgu )) "

            If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(MCODE)

            Call DB_EXECUTE(myCon, MCODE, DbName)
        Else
            ' bang_yscode is rewritten to VARCHAR(20) NOT NULL whenever FieldTypeExist does not
            ' report that exact type.
            If FieldTypeExist(DbName, tbName, "bang_yscode", "VARCHAR(20)") = False Then
                MCODE = " ALTER TABLE " & tbName & " "
                MCODE = MCODE & " MODIFY bang_yscode VARCHAR(20) NOT NULL "
                Call DB_EXECUTE(myCon, MCODE, DbName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Brings the la_ table to its current layout. Each row links to other records through
    ''' la_gdauto, la_chauto and la_jyauto, and carries result values, reference ranges and
    ''' equipment fields.
    ''' </summary>
    Private Sub LaCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim MCODE As String = ""
        If _dataTable Is Nothing Then Return
        ' A missing catalog row triggers the full CREATE. Otherwise, the la_dc, la_yscode and
        ' la_subcode checks run in turn.
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then

            MCODE = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            MCODE = MCODE & " la_auto BIGINT NOT NULL AUTO_INCREMENT, "
            MCODE = MCODE & " la_gdauto BIGINT DEFAULT 0, "
            MCODE = MCODE & " la_chauto BIGINT DEFAULT 0, "
            MCODE = MCODE & " la_jyauto BIGINT DEFAULT 0, "
            MCODE = MCODE & " la_key VARCHAR(40) NOT NULL, "
            MCODE = MCODE & " la_dup INTEGER NOT NULL, "
            MCODE = MCODE & " la_barno VARCHAR(15) DEFAULT '', "
            MCODE = MCODE & " la_yscode VARCHAR(20) DEFAULT '', "
            MCODE = MCODE & " la_subcode VARCHAR(20) DEFAULT '',  "
            MCODE = MCODE & " la_submyung  VARCHAR(255) DEFAULT '', "
            MCODE = MCODE & " la_chk VARCHAR(1) DEFAULT '0', "
            MCODE = MCODE & " la_beginymd VARCHAR(8) DEFAULT '', "
            MCODE = MCODE & " la_finishymd VARCHAR(8) DEFAULT '', "
            MCODE = MCODE & " la_values TEXT, "
            MCODE = MCODE & " la_jungsang TEXT, "
            MCODE = MCODE & " la_chamgo VARCHAR(255) DEFAULT '', "
            MCODE = MCODE & " la_abnormal VARCHAR(1) DEFAULT '0', "
            MCODE = MCODE & " la_danwi VARCHAR(20) DEFAULT '', "
            MCODE = MCODE & " la_equipno INTEGER DEFAULT 0, "
            MCODE = MCODE & " la_equipcomputer VARCHAR(30) DEFAULT '', "
            MCODE = MCODE & " la_equiplink INTEGER DEFAULT 0, "
            MCODE = MCODE & " la_midcode VARCHAR(3) DEFAULT '', "
            MCODE = MCODE & " la_sampletype VARCHAR(8) DEFAULT '', "
            MCODE = MCODE & " la_labs VARCHAR(20) DEFAULT '', "
            ' The numeric default 0 on this VARCHAR column is stored by MySQL as the string '0'.
            MCODE = MCODE & " la_linkno VARCHAR(15) DEFAULT 0, "
            MCODE = MCODE & " la_bartype VARCHAR(20) DEFAULT '', "
            MCODE = MCODE & " la_username VARCHAR(20) DEFAULT '', "
            MCODE = MCODE & " la_etc1 VARCHAR(80) DEFAULT '', "
            MCODE = MCODE & " la_etc2 VARCHAR(80) DEFAULT '', "
            MCODE = MCODE & " la_etc3 VARCHAR(80) DEFAULT '', "
            MCODE = MCODE & " la_etc4 VARCHAR(80) DEFAULT '', "
            MCODE = MCODE & " la_etc5 VARCHAR(80) DEFAULT '', "
            MCODE = MCODE & " la_dc VARCHAR(1) NOT NULL DEFAULT '0', "
            MCODE = MCODE & " la_indate VARCHAR(20) DEFAULT '', "
            MCODE = MCODE & " la_acdate VARCHAR(20) DEFAULT '', "
            MCODE = MCODE & " la_opdate VARCHAR(20) DEFAULT '', "
            MCODE = MCODE & " la_acuser VARCHAR(20) DEFAULT '', "
            MCODE = MCODE & " la_opuser VARCHAR(20) DEFAULT '', "
            MCODE = MCODE & " la_acsign MEDIUMBLOB, "
            MCODE = MCODE & " la_opsign MEDIUMBLOB, "
            MCODE = MCODE & " la_accert TEXT, "
            MCODE = MCODE & " la_opcert TEXT, "
            MCODE = MCODE & " la_etc6 VARCHAR(255) DEFAULT '', "
            MCODE = MCODE & " la_etc7 VARCHAR(255) DEFAULT '', "
            MCODE = MCODE & " la_etc8 VARCHAR(255) DEFAULT '', "
            MCODE = MCODE & " la_etc9 VARCHAR(255) DEFAULT '', "
            MCODE = MCODE & " la_etc10 VARCHAR(255) DEFAULT '', "
            MCODE = MCODE & " PRIMARY KEY ( la_auto ), "
            MCODE = MCODE & " INDEX laIndex ( la_subcode, la_dup, la_beginymd, la_finishymd, la_abnormal ), "
            MCODE = MCODE & " INDEX emrlaindex ( la_gdauto, la_chauto, la_jyauto ), "
            ' emrlaindex1 ends with la_dc. The upgrade path must rebuild this index whenever la_dc
            ' is added to an older table.
            MCODE = MCODE & " INDEX emrlaindex1 ( la_key, la_dup, la_dc )) "

            If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(MCODE)

            Call DB_EXECUTE(myCon, MCODE, DbName)
        Else

            ' A missing la_dc marks the layout before the audit, signature and etc6 to etc10
            ' columns, and all of them are added in this single ALTER.
            If FieldExist(DbName, tbName, "la_dc") = False Then
                MCODE = " ALTER TABLE " & DbName & "." & tbName & " "
                MCODE = MCODE & " ADD la_dc VARCHAR(1) NOT NULL DEFAULT '0', "
                MCODE = MCODE & " ADD la_indate VARCHAR(20) DEFAULT '', "
                MCODE = MCODE & " ADD la_acdate VARCHAR(20) DEFAULT '', "
                MCODE = MCODE & " ADD la_opdate VARCHAR(20) DEFAULT '', "
                MCODE = MCODE & " ADD la_acuser VARCHAR(20) DEFAULT '', "
                MCODE = MCODE & " ADD la_opuser VARCHAR(20) DEFAULT '', "
                MCODE = MCODE & " ADD la_acsign MEDIUMBLOB, "
                MCODE = MCODE & " ADD la_opsign MEDIUMBLOB, "
                MCODE = MCODE & " ADD la_accert TEXT, "
                MCODE = MCODE & " ADD la_opcert TEXT, "
                MCODE = MCODE & " ADD la_etc6 VARCHAR(255) DEFAULT '', "
                MCODE = MCODE & " ADD la_etc7 VARCHAR(255) DEFAULT '', "
                MCODE = MCODE & " ADD la_etc8 VARCHAR(255) DEFAULT '', "
                MCODE = MCODE & " ADD la_etc9 VARCHAR(255) DEFAULT '', "
                MCODE = MCODE & " ADD la_etc10 VARCHAR(255) DEFAULT '', "
                ' Dropping and re-adding emrlaindex1 in the same statement rebuilds it to include
                ' la_dc. MySQL rejects the whole ALTER if no index by that name exists yet.
                MCODE = MCODE & " DROP INDEX emrlaindex1, "
                MCODE = MCODE & " ADD INDEX emrlaindex1 ( la_key, la_dup, la_dc ) "
                Call DB_EXECUTE(myCon, MCODE, DbName)
            End If

            ' la_yscode gets the same VARCHAR(20) NOT NULL treatment as the yscode columns of the
            ' other tables.
            If FieldTypeExist(DbName, tbName, "la_yscode", "VARCHAR(20)") = False Then
                MCODE = " ALTER TABLE " & tbName & " "
                MCODE = MCODE & " MODIFY la_yscode VARCHAR(20) NOT NULL "
                Call DB_EXECUTE(myCon, MCODE, DbName)
            End If

            ' la_subcode is also widened to VARCHAR(20), but it keeps DEFAULT '' and stays
            ' nullable, because MODIFY writes exactly the definition given.
            If FieldTypeExist(DbName, tbName, "la_subcode", "VARCHAR(20)") = False Then
                MCODE = " ALTER TABLE " & tbName & " "
                MCODE = MCODE & " MODIFY la_subcode VARCHAR(20) DEFAULT '' "
                Call DB_EXECUTE(myCon, MCODE, DbName)
            End If
        End If
    End Sub

End Class
