' Creates or upgrades a set of MySQL tables for the partial clsConnection class, with one private
' routine per table, each taking an open connection, a database name and a table name. Every
' routine first looks the database/table pair up in the shared _dataTable. When no row matches, it
' builds a full CREATE TABLE IF NOT EXISTS statement. When a row matches, it either returns at
' once or, in the two routines with an upgrade branch, runs guarded ALTER TABLE statements for
' whatever FieldExist, IndexExist or FieldTypeExist report missing. All SQL runs through
' DB_EXECUTE, and when WSREC.DBEtc is "4" each CREATE text is also handed to
' _dbEngineService.AppendEngineQuery first. _dataTable must be filled before any routine is
' called, because a Nothing table makes them all return without touching the database.
Option Strict Off
Option Explicit On

Imports MySql.Data.MySqlClient
Imports ConvenientLib
Imports System.Reflection
Imports pelnodexVarSetup.clsVarSetup

Partial Public Class clsConnection

    ''' <summary>
    ''' A fresh table gets every column and all three indexes in one CREATE. An existing table gets
    ''' only the pieces it lacks, through separate ALTER statements, each guarded so that once the
    ''' checks report a piece present, rerunning issues no SQL for it. The CREATE layout already
    ''' lists every column and index the ALTER branch can add, so a new table never needs the
    ''' upgrade branch.
    ''' </summary>
    Private Sub PhamSubCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Query As String = ""

        ' With no table metadata loaded there is nothing to compare against, so the routine
        ' neither creates nor alters anything.
        If _dataTable Is Nothing Then Exit Sub
        ' For DbName "db1" and tbName "phamsub" the filter is 데이터베이스 = 'db1' AND 테이블명 = 'phamsub'.
        ' Zero matching rows falls through the empty Then branch to the CREATE below, while any
        ' match takes the upgrade branch.
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            '테이블 있음
            If Me.FieldExist(DbName, tbName, "pl_dcgubun") = False Then
                Query = " ALTER TABLE " & DbName & "." & tbName & " "
                Query = Query & " ADD pl_dcgubun CHAR(1) DEFAULT 0 AFTER pl_Jegogubun, "
                Query = Query & " ADD pl_chetc6 VARCHAR(10) DEFAULT ''  "
                DB_EXECUTE(myCon, Query, DbName)
            End If

            ' MySQL uses a composite index from its leftmost columns, so the order pl_saup,
            ' pl_weibgu, pl_chart and so on decides which lookups it can serve. The same
            ' definition appears in the CREATE, so both paths end with identical indexes.
            If Me.IndexExist(DbName, tbName, "phamsubIndex") = False Then
                Query = " ALTER TABLE " & DbName & "." & tbName & ""
                Query = Query & " ADD INDEX phamsubIndex ( pl_saup, pl_weibgu, pl_chart, pl_yuhyung, pl_jinchal, pl_ymd, pl_dc )  "
                DB_EXECUTE(myCon, Query, DbName)
            End If

            ' This index includes pl_dcgubun, which the first step of this branch guarantees
            ' exists before the index is built.
            If Me.IndexExist(DbName, tbName, "phamsubIndex1") = False Then
                Query = " ALTER TABLE " & DbName & "." & tbName & ""
                Query = Query & " ADD INDEX phamsubIndex1 ( pl_gdauto, pl_chart, pl_ymd, pl_chauto, pl_dc, pl_dcgubun )  "
                DB_EXECUTE(myCon, Query, DbName)
            End If
            ' pl_chk is positioned after pl_dc, the same place it occupies in the CREATE layout.
            If Me.FieldExist(DbName, tbName, "pl_chk") = False Then
                Query = " ALTER TABLE " & DbName & "." & tbName & " "
                Query = Query & " ADD pl_chk CHAR(1) DEFAULT '' AFTER pl_dc "
                DB_EXECUTE(myCon, Query, DbName)
            End If

            ' Renames pl_chetc6 to pl_chetc7 whenever pl_chetc7 is absent, which relies on
            ' pl_chetc6 being present. The pl_dcgubun step above can supply it, so that step must
            ' stay ahead of this one. After the rename the pl_dcgubun guard keeps pl_chetc6 from
            ' being added again.
            If Me.FieldExist(DbName, tbName, "pl_chetc7") = False Then
                Query = " ALTER TABLE " & DbName & "." & tbName & " "
                Query = Query & " CHANGE pl_chetc6  pl_chetc7 VARCHAR(10) DEFAULT ' ' "
                DB_EXECUTE(myCon, Query, DbName)
            End If
            ' Placed after pl_dcdate, matching its position in the CREATE layout.
            If Me.FieldExist(DbName, tbName, "pl_dcjojeymd") = False Then
                Query = " ALTER TABLE " & DbName & "." & tbName & " "
                Query = Query & " ADD pl_dcjojeymd  VARCHAR(8) DEFAULT ' ' AFTER pl_dcdate "
                DB_EXECUTE(myCon, Query, DbName)
            End If
            ' With no AFTER clause, MySQL appends pl_del as the last column of an upgraded table.
            If Me.FieldExist(DbName, tbName, "pl_del") = False Then
                Query = " ALTER TABLE " & DbName & "." & tbName & " "
                Query = Query & " ADD pl_del  CHAR(1) DEFAULT ' '"
                DB_EXECUTE(myCon, Query, DbName)
            End If
            ' NOT NULL DEFAULT 0 lets MySQL fill every existing row with 0 as the column is added.
            If Me.FieldExist(DbName, tbName, "pl_outage") = False Then
                Query = " ALTER TABLE " & tbName
                Query = Query & " ADD pl_outage INT(1) NOT NULL DEFAULT 0"
                DB_EXECUTE(myCon, Query, DbName)
            End If
            ' Unlike the other checks, this one tests the column's declared type rather than its
            ' presence. If FieldTypeExist does not report VARCHAR(20), MODIFY retypes pl_yscode to
            ' VARCHAR(20) and makes it NOT NULL.
            If Me.FieldTypeExist(DbName, tbName, "pl_yscode", "VARCHAR(20)") = False Then
                Query = " ALTER TABLE " & tbName & " "
                Query = Query & " MODIFY pl_yscode VARCHAR(20) NOT NULL "
                DB_EXECUTE(myCon, Query, DbName)
            End If
            ' Only pl_oilto is tested, so the three columns act as a unit: one statement adds all
            ' three, and a table that has pl_oilto is taken to have the other two. Each AFTER
            ' names the column added just before it, giving pl_chongto, pl_oilto, pl_ohaesu,
            ' pl_ochongto as in the CREATE layout.
            If Me.FieldExist(DbName, tbName, "pl_oilto") = False Then
                Query = " ALTER TABLE " & tbName & " "
                Query = Query & " ADD COLUMN pl_oilto DOUBLE NOT NULL AFTER pl_chongto, "
                Query = Query & " ADD COLUMN pl_ohaesu DOUBLE NOT NULL AFTER pl_oilto, "
                Query = Query & " ADD COLUMN pl_ochongto DOUBLE NOT NULL AFTER pl_ohaesu "
                DB_EXECUTE(myCon, Query, DbName)
            End If
            ' yscodeIndex is added after the pl_yscode type step has run, so the index is built
            ' over the column in its VARCHAR(20) form.
            If Me.IndexExist(DbName, tbName, "yscodeIndex") = False Then
                Query = " ALTER TABLE " & DbName & "." & tbName & ""
                Query = Query & " ADD KEY yscodeIndex(pl_yscode, pl_chart)"
                DB_EXECUTE(myCon, Query, DbName)
            End If
            ' Leaves before the CREATE, so an existing table is only altered and never redefined.
            Exit Sub
        End If

        ' IF NOT EXISTS makes this a no-op in MySQL when the table exists even though _dataTable
        ' has no row for it, so an out-of-date lookup does not replace an existing table.
        Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        ' MySQL requires an AUTO_INCREMENT column to be indexed; the PRIMARY KEY clause near the
        ' end of this statement satisfies that for pl_auto.
        Query = Query & " pl_auto BIGINT NOT NULL AUTO_INCREMENT,  "
        Query = Query & " pl_phamauto BIGINT(20) NOT NULL, "
        Query = Query & " pl_gdauto BIGINT(20) NOT NULL, "
        Query = Query & " pl_chauto BIGINT(20) NOT NULL, "
        Query = Query & " pl_saup VARCHAR(2) DEFAULT '', "
        Query = Query & " pl_ymd VARCHAR(8) NOT NULL, "
        Query = Query & " pl_weibgu VARCHAR(1) NOT NULL, "
        Query = Query & " pl_chart VARCHAR(8) NOT NULL, "
        Query = Query & " pl_suname VARCHAR(50) DEFAULT '', "
        Query = Query & " pl_yuhyung VARCHAR(2) NOT NULL, "
        Query = Query & " pl_jinchal VARCHAR(2) DEFAULT '', "
        Query = Query & " pl_bscode VARCHAR(9) DEFAULT '', "
        Query = Query & " pl_yscode VARCHAR(20) DEFAULT '', "
        Query = Query & " pl_ysmyung VARCHAR(255) DEFAULT '', "
        Query = Query & " pl_ilto DOUBLE DEFAULT 0, "
        Query = Query & " pl_haesu FLOAT DEFAULT 0, "
        Query = Query & " pl_chongto INTEGER DEFAULT 0, "
        Query = Query & " pl_oilto DOUBLE NOT NULL, "
        Query = Query & " pl_ohaesu DOUBLE NOT NULL, "
        Query = Query & " pl_ochongto DOUBLE NOT NULL, "
        Query = Query & " pl_danga INTEGER DEFAULT 0, "
        Query = Query & " pl_yongbup VARCHAR(100) DEFAULT '', "
        Query = Query & " pl_hcode VARCHAR(2) DEFAULT '', "
        Query = Query & " pl_dc CHAR(1) DEFAULT '0', "
        Query = Query & " pl_chk CHAR(1) DEFAULT '', "
        Query = Query & " pl_tewon CHAR(1) DEFAULT '', "
        Query = Query & " pl_amp CHAR(1) DEFAULT '', "
        Query = Query & " pl_somo DOUBLE DEFAULT 0, "
        Query = Query & " pl_geasan VARCHAR(100) DEFAULT '', "
        Query = Query & " pl_gubun CHAR(1) DEFAULT 0, "
        Query = Query & " pl_Jegogubun CHAR(1) DEFAULT 0, "
        Query = Query & " pl_dcgubun CHAR(1) DEFAULT 0, "
        Query = Query & " pl_dcuser VARCHAR(20) DEFAULT '', "
        Query = Query & " pl_dcsayucode VARCHAR(2) DEFAULT '', "
        Query = Query & " pl_dcsayu VARCHAR(100) DEFAULT '', "
        Query = Query & " pl_dcdate VARCHAR(14) DEFAULT '', "
        Query = Query & " pl_dcjojeymd VARCHAR(8) DEFAULT '', "
        ' pl_dcsign and pl_dccert carry no DEFAULT and no NOT NULL, so they stay NULL until a
        ' value is written.
        Query = Query & " pl_dcsign MEDIUMBLOB , "
        Query = Query & " pl_dccert TEXT , "
        Query = Query & " pl_gmcode VARCHAR(4) DEFAULT '', "
        Query = Query & " pl_gmmyung VARCHAR(60) DEFAULT '', "
        Query = Query & " pl_jegonum VARCHAR(5) DEFAULT '', "
        Query = Query & " pl_jegotrandte VARCHAR(14) DEFAULT '', "
        Query = Query & " pl_jegodcnum VARCHAR(8) DEFAULT '', "
        Query = Query & " pl_jegodctrandte VARCHAR(14) DEFAULT '', "
        Query = Query & " pl_chetc7 VARCHAR(10) DEFAULT '', "
        Query = Query & " pl_del CHAR(1) DEFAULT '', "
        Query = Query & " pl_outage INT(1) NOT NULL DEFAULT 0, "
        Query = Query & " PRIMARY KEY ( pl_auto ), "
        Query = Query & " INDEX phamsubIndex ( pl_saup, pl_weibgu, pl_chart, pl_yuhyung, pl_jinchal, pl_ymd, pl_dc ), "
        Query = Query & " INDEX phamsubIndex1 ( pl_gdauto, pl_chart, pl_ymd, pl_chauto, pl_dc, pl_dcgubun ), "
        ' The trailing parenthesis after yscodeIndex closes the column list opened in the CREATE
        ' line.
        Query = Query & " INDEX yscodeIndex(pl_yscode, pl_chart)) "

        ' Only when WSREC.DBEtc equals "4" is the finished statement also passed to
        ' AppendEngineQuery. That happens before DB_EXECUTE, and the execution below runs in every
        ' case.
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(Query)
        End If


        DB_EXECUTE(myCon, Query, DbName)

    End Sub
    ''' <summary>
    ''' Creates the patient-group table only when it is absent. There is no upgrade branch, so an
    ''' existing table is left exactly as it is.
    ''' </summary>
    Private Sub PatientGroupCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Query As String = ""

        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            '테이블 있음
            Exit Sub
        End If

        Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        Query = Query & " pg_itauto DOUBLE NOT NULL, "
        Query = Query & " pg_chart VARCHAR(8) NOT NULL, "
        Query = Query & " pg_ibymd VARCHAR(8) NOT NULL, "
        Query = Query & " pg_psygubun VARCHAR(10) NOT NULL, "
        Query = Query & " pg_ymd VARCHAR(8) NOT NULL, "
        Query = Query & " pg_group VARCHAR(10) NOT NULL, "
        Query = Query & " pg_groupname VARCHAR(255) NOT NULL, "
        Query = Query & " pg_suname VARCHAR(50) NOT NULL, "
        Query = Query & " pg_sex VARCHAR(1) NOT NULL, "
        Query = Query & " pg_age INTEGER DEFAULT 0, "
        Query = Query & " pg_bscode VARCHAR(12) DEFAULT '', "
        Query = Query & " pg_dc VARCHAR(1) NOT NULL DEFAULT '0', "
        Query = Query & " pg_indate VARCHAR(20) NOT NULL, "
        Query = Query & " pg_update VARCHAR(20) NOT NULL, "
        Query = Query & " pg_dcdate VARCHAR(20) NOT NULL, "
        Query = Query & " pg_inuser VARCHAR(20) NOT NULL, "
        Query = Query & " pg_upuser VARCHAR(20) NOT NULL, "
        Query = Query & " pg_dcuser VARCHAR(20) NOT NULL, "
        Query = Query & " pg_etc1 VARCHAR(255) NOT NULL, "
        Query = Query & " pg_etc2 VARCHAR(255) NOT NULL, "
        Query = Query & " pg_etc3 VARCHAR(255) NOT NULL, "
        Query = Query & " pg_etc4 VARCHAR(255) NOT NULL, "
        Query = Query & " pg_etc5 VARCHAR(255) NOT NULL, "
        ' A five-column composite primary key allows one row per combination of pg_itauto,
        ' pg_chart, pg_ibymd, pg_psygubun and pg_ymd, and an insert repeating a combination fails.
        Query = Query & " PRIMARY KEY ( pg_itauto, pg_chart, pg_ibymd, pg_psygubun, pg_ymd ), "
        ' emrpgindex repeats the five key columns in the same order and extends them with pg_group
        ' and pg_dc.
        Query = Query & " INDEX emrpgindex ( pg_itauto, pg_chart, pg_ibymd, pg_psygubun, pg_ymd, pg_group, pg_dc )) "


        ' The engine query receives the text without the table comment appended just below.
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(Query)
        End If

        ' The COMMENT table option follows the closing parenthesis, and only the statement run by
        ' DB_EXECUTE carries it.
        Query = Query & " COMMENT = '정신과기록지 환자그룹' "
        DB_EXECUTE(myCon, Query, DbName)

    End Sub

    ''' <summary>
    ''' This is a create-only routine: when _dataTable lists the table, it returns without checking
    ''' any columns.
    ''' </summary>
    Private Sub hisTabCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Query As String = ""

        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            '테이블 있음
            Exit Sub
        End If

        ' Every column is NOT NULL with no default, so under MySQL strict SQL mode an insert that
        ' omits any of them is rejected.
        Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        Query = Query & " HisKey VARCHAR(17) NOT NULL, "
        Query = Query & " HisClass VARCHAR(3) NOT NULL, "
        Query = Query & " PatID VARCHAR(64) NOT NULL, "
        Query = Query & " PatKName VARCHAR(64) NOT NULL, "
        Query = Query & " PatEName VARCHAR(64) NOT NULL, "
        Query = Query & " AccessNO VARCHAR(16) NOT NULL, "
        Query = Query & " BirthDate VARCHAR(8) NOT NULL,   "
        Query = Query & " PatSex VARCHAR(1) NOT NULL, "
        Query = Query & " PatKind VARCHAR(1) NOT NULL, "
        Query = Query & " Modality VARCHAR(16) NOT NULL, "
        Query = Query & " ModalityCode VARCHAR(16) NOT NULL, "
        Query = Query & " ExamCode VARCHAR(16) NOT NULL, "
        Query = Query & " ExamDescription VARCHAR(200) NOT NULL, "
        Query = Query & " StationAE VARCHAR(16) NOT NULL, "
        Query = Query & " ReqPhysicianID VARCHAR(32) NOT NULL, "
        Query = Query & " ReqPhysicianName VARCHAR(32) NOT NULL, "
        Query = Query & " PhysicianID VARCHAR(32) NOT NULL, "
        Query = Query & " PhysicianName VARCHAR(32) NOT NULL, "
        Query = Query & " Department VARCHAR(16) NOT NULL, "
        Query = Query & " Ward VARCHAR(16) NOT NULL, "
        Query = Query & " InsertDate VARCHAR(14) NOT NULL, "
        Query = Query & " OrderDate VARCHAR(14) NOT NULL, "
        Query = Query & " StudyDate VARCHAR(14) NOT NULL, "
        Query = Query & " AdmitDate VARCHAR(14) NOT NULL, "
        Query = Query & " DisChargeDate VARCHAR(14) NOT NULL, "
        Query = Query & " DiseaseName VARCHAR(200) NOT NULL, "
        Query = Query & " DiseaseCode VARCHAR(16) NOT NULL, "
        Query = Query & " DoctorComment VARCHAR(200) NOT NULL, "
        Query = Query & " ReasonInspect VARCHAR(200) NOT NULL, "
        Query = Query & " ProcedureDesc VARCHAR(64) NOT NULL, "
        Query = Query & " ReadingDate VARCHAR(14) NOT NULL, "
        Query = Query & " HisStatusFlag VARCHAR(1) NOT NULL, "
        Query = Query & " HisPollingFlag VARCHAR(1) NOT NULL, "
        Query = Query & " ReadingFlag TINYINT NOT NULL, "
        ' HisKey alone is the primary key, so each HisKey value identifies exactly one row.
        Query = Query & " PRIMARY KEY ( HisKey )) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(Query)
        End If


        DB_EXECUTE(myCon, Query, DbName)

    End Sub
    ''' <summary>
    ''' This is a create-only routine like hisTabCreate, keyed on HisKey and sharing the patient and
    ''' exam columns, with fields for reading results added.
    ''' </summary>
    Private Sub hisReadingTabCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Query As String = ""

        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            '테이블 있음
            Exit Sub
        End If

        Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        Query = Query & " HisKey VARCHAR(17) NOT NULL, "
        Query = Query & " PatID VARCHAR(64) NOT NULL, "
        Query = Query & " AccessNO VARCHAR(16) NOT NULL, "
        Query = Query & " PatKName VARCHAR(64) NOT NULL, "
        Query = Query & " PatEName VARCHAR(64) NOT NULL, "
        Query = Query & " BirthDate VARCHAR(8) NOT NULL,   "
        Query = Query & " PatSex VARCHAR(1) NOT NULL, "
        Query = Query & " PatKind VARCHAR(1) NOT NULL, "
        Query = Query & " Modality VARCHAR(16) NOT NULL, "
        Query = Query & " ModalityCode VARCHAR(16) NOT NULL, "
        Query = Query & " ExamCode VARCHAR(16) NOT NULL, "
        Query = Query & " ExamDescription VARCHAR(200) NOT NULL, "
        Query = Query & " ReqPhysicianID VARCHAR(32) NOT NULL, "
        Query = Query & " ReqPhysicianName VARCHAR(32) NOT NULL, "
        Query = Query & " PhysicianID VARCHAR(32) NOT NULL, "
        Query = Query & " PhysicianName VARCHAR(32) NOT NULL, "
        Query = Query & " Department VARCHAR(16) NOT NULL, "
        Query = Query & " Ward VARCHAR(16) NOT NULL, "
        Query = Query & " InsertDate VARCHAR(14) NOT NULL, "
        Query = Query & " OrderDate VARCHAR(14) NOT NULL, "
        Query = Query & " StudyDate VARCHAR(14) NOT NULL, "
        Query = Query & " AdmitDate VARCHAR(14) NOT NULL, "
        Query = Query & " DisChargeDate VARCHAR(14) NOT NULL, "
        Query = Query & " ResultSatus VARCHAR(8) NOT NULL, "
        Query = Query & " ReadingDate VARCHAR(14) NOT NULL, "
        Query = Query & " ReadingDrID VARCHAR(32) NOT NULL, "
        Query = Query & " ReadingDrName VARCHAR(64) NOT NULL, "
        Query = Query & " ConfirmDate VARCHAR(14) NOT NULL, "
        ' The four TEXT columns are the only ones declared without NOT NULL, so they may hold NULL
        ' while every other column must be given a value.
        Query = Query & " Reading1 TEXT, "
        Query = Query & " Reading2 TEXT, "
        Query = Query & " Reading3 TEXT, "
        Query = Query & " Reading4 TEXT, "
        Query = Query & " ReadStatus VARCHAR(1) NOT NULL, "
        Query = Query & " ReadStatusPolling VARCHAR(1) NOT NULL, "
        Query = Query & " PRIMARY KEY ( HisKey )) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(Query)
        End If


        DB_EXECUTE(myCon, Query, DbName)

    End Sub
    ''' <summary>
    ''' The leading fields and the primary key come from a Logs object rather than literal text. The
    ''' same routine serves the batch table and its log table, told apart only by the table name.
    ''' </summary>
    Private Sub snBatchCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        ' Lower-casing makes the match case-insensitive, so "snBatchLog" and "SNBATCHLOG" both set
        ' checkLogTable to True. A Nothing tbName gives Nothing from the null-conditional, which
        ' compares unequal and leaves the flag False.
        Dim checkLogTable As Boolean = tbName?.ToLower = "snbatchlog"

        Dim Query As String = ""

        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            '테이블 있음
            If Me.FieldExist(DbName, tbName, "snb_exceptionkumak") = False Then
                Query = " ALTER TABLE " & DbName & "." & tbName & " "
                Query = Query & " ADD snb_exceptionkumak DOUBLE NOT NULL AFTER snb_baseetcdaykumak "
                DB_EXECUTE(myCon, Query, DbName)
            End If
            ' The DEFAULT '0' fills existing rows, and the position after snb_initial matches the
            ' CREATE order.
            If Me.FieldExist(DbName, tbName, "snb_calculated") = False Then
                Query = " ALTER TABLE " & DbName & "." & tbName & " "
                Query = Query & " ADD snb_calculated VARCHAR(1) NOT NULL DEFAULT '0' AFTER snb_initial "
                DB_EXECUTE(myCon, Query, DbName)
            End If
            ' Placing snb_jabo after snb_ibymd matches the CREATE layout, and existing rows
            ' receive '0'.
            If Me.FieldExist(DbName, tbName, "snb_jabo") = False Then
                Query = " ALTER TABLE " & DbName & "." & tbName & " "
                Query = Query & " ADD snb_jabo VARCHAR(1) NOT NULL DEFAULT '0' AFTER snb_ibymd "
                DB_EXECUTE(myCon, Query, DbName)
            End If
            ' Only snb_lastymd is tested; snb_carelast is added in the same statement directly
            ' after it, so the pair is treated as a unit.
            If Me.FieldExist(DbName, tbName, "snb_lastymd") = False Then
                Query = " ALTER TABLE " & DbName & "." & tbName & " "
                Query = Query & " ADD snb_lastymd VARCHAR(8) NOT NULL AFTER snb_exceptionkumak, "
                Query = Query & " ADD snb_carelast VARCHAR(8) NOT NULL AFTER snb_lastymd "
                DB_EXECUTE(myCon, Query, DbName)
            End If

            ' Six amount columns are guarded by snb_notpaykumak alone and added without AFTER, so
            ' they land at the end of an upgraded table. Being DOUBLE NOT NULL with no default,
            ' they are filled with 0 in existing rows by MySQL.
            If Me.FieldExist(DbName, tbName, "snb_notpaykumak") = False Then
                Query = " ALTER TABLE " & tbName & " "
                Query = Query & " ADD snb_notpaykumak DOUBLE NOT NULL, "
                Query = Query & " ADD snb_etckumak1 DOUBLE NOT NULL, "
                Query = Query & " ADD snb_etckumak2 DOUBLE NOT NULL, "
                Query = Query & " ADD snb_etckumak3 DOUBLE NOT NULL, "
                Query = Query & " ADD snb_etckumak4 DOUBLE NOT NULL, "
                Query = Query & " ADD snb_etckumak5 DOUBLE NOT NULL "
                DB_EXECUTE(myCon, Query, DbName)
            End If


            ' Existing tables stop here and never reach the CREATE below.
            Exit Sub
        End If

        Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        ' The Logs object is built with the "snb" prefix and the log-table flag. Its GetField text
        ' is inserted right after the opening parenthesis, so whatever it returns becomes the
        ' first part of the column list.
        Dim logs = New Logs("snb", checkLogTable)
        Query &= logs.GetField

        Query = Query & " snb_itauto BIGINT NOT NULL, "
        Query = Query & " snb_initial VARCHAR(1) NOT NULL DEFAULT '0', "
        Query = Query & " snb_calculated VARCHAR(1) NOT NULL DEFAULT '0', "
        Query = Query & " snb_check VARCHAR(1) NOT NULL DEFAULT '0', "
        Query = Query & " snb_carecheck VARCHAR(1) NOT NULL DEFAULT '0', "
        Query = Query & " snb_index VARCHAR(1) NOT NULL DEFAULT '0', "
        Query = Query & " snb_saup VARCHAR(2) NOT NULL, "
        Query = Query & " snb_weibgu VARCHAR(2) NOT NULL, "
        Query = Query & " snb_chart VARCHAR(8) NOT NULL, "
        Query = Query & " snb_yuhyung VARCHAR(2) NOT NULL, "
        Query = Query & " snb_jinchal VARCHAR(2) NOT NULL, "
        Query = Query & " snb_ymd VARCHAR(8) NOT NULL, "
        Query = Query & " snb_ibymd VARCHAR(8) NOT NULL, "
        Query = Query & " snb_jabo VARCHAR(1) NOT NULL DEFAULT '0', "
        Query = Query & " snb_ym VARCHAR(6) NOT NULL, "
        Query = Query & " snb_fymd VARCHAR(8) NOT NULL, "
        Query = Query & " snb_lymd VARCHAR(8) NOT NULL, "
        Query = Query & " snb_suname VARCHAR(50) NOT NULL, "
        Query = Query & " snb_sex VARCHAR(1) NOT NULL, "
        Query = Query & " snb_age VARCHAR(3) NOT NULL DEFAULT '0', "
        Query = Query & " snb_bscode VARCHAR(13) NOT NULL, "
        Query = Query & " snb_gonghyu VARCHAR(1) NOT NULL DEFAULT '0', "
        Query = Query & " snb_kwamok VARCHAR(30) NOT NULL, "
        Query = Query & " snb_drgcode VARCHAR(6) NOT NULL, "
        Query = Query & " snb_jongbl VARCHAR(1) NOT NULL, "
        Query = Query & " snb_ilsu INT NOT NULL, "
        Query = Query & " snb_chongkumak DOUBLE NOT NULL, "
        Query = Query & " snb_chungkumak DOUBLE NOT NULL, "
        Query = Query & " snb_bonkumak DOUBLE NOT NULL, "
        Query = Query & " snb_bigupkumak DOUBLE NOT NULL, "
        Query = Query & " snb_jangkumak DOUBLE NOT NULL, "
        Query = Query & " snb_jiwonkumak DOUBLE NOT NULL, "
        Query = Query & " snb_pregkumak DOUBLE NOT NULL, "
        Query = Query & " snb_pregbigup DOUBLE NOT NULL, "
        Query = Query & " snb_daebulkumak DOUBLE NOT NULL, "
        Query = Query & " snb_sangkumak DOUBLE NOT NULL, "
        Query = Query & " snb_all100 DOUBLE NOT NULL, "
        Query = Query & " snb_chong DOUBLE NOT NULL, "
        Query = Query & " snb_bchung DOUBLE NOT NULL, "
        Query = Query & " snb_achong DOUBLE NOT NULL, "
        Query = Query & " snb_bchong DOUBLE NOT NULL, "
        Query = Query & " snb_drugmargin DOUBLE NOT NULL, "
        Query = Query & " snb_schong DOUBLE NOT NULL, "
        Query = Query & " snb_bbonkumak DOUBLE NOT NULL, "
        Query = Query & " snb_duty VARCHAR(1) NOT NULL DEFAULT '0', "
        Query = Query & " snb_chamgo TEXT, "
        Query = Query & " snb_dc VARCHAR(1) NOT NULL DEFAULT '0', "
        Query = Query & " snb_inuser VARCHAR(20) NOT NULL, "
        Query = Query & " snb_dcuser VARCHAR(20) NOT NULL, "
        Query = Query & " snb_indate VARCHAR(20) NOT NULL, "
        Query = Query & " snb_dcdate VARCHAR(20) NOT NULL, "
        Query = Query & " snb_kind VARCHAR(1) NOT NULL DEFAULT '0', "
        Query = Query & " snb_engagekumak DOUBLE NOT NULL, "
        Query = Query & " snb_addkumak DOUBLE NOT NULL, "
        Query = Query & " snb_calmethod VARCHAR(1) NOT NULL DEFAULT '2', "
        Query = Query & " snb_calday VARCHAR(2) NOT NULL DEFAULT '00', "
        Query = Query & " snb_snday VARCHAR(2) NOT NULL DEFAULT '00', "
        Query = Query & " snb_notcalculate VARCHAR(1) NOT NULL DEFAULT '0', "
        Query = Query & " snb_addbigup VARCHAR(1) NOT NULL DEFAULT '0', "
        Query = Query & " snb_carekumak DOUBLE NOT NULL, "
        Query = Query & " snb_daiperkumak DOUBLE NOT NULL, "
        Query = Query & " snb_etckumak DOUBLE NOT NULL, "
        Query = Query & " snb_snkumak DOUBLE NOT NULL, "
        Query = Query & " snb_restkumak DOUBLE NOT NULL, "
        Query = Query & " snb_caretotal DOUBLE NOT NULL, "
        Query = Query & " snb_carerest DOUBLE NOT NULL, "
        Query = Query & " snb_daiperrest DOUBLE NOT NULL, "
        Query = Query & " snb_etcrest DOUBLE NOT NULL, "
        Query = Query & " snb_guardianname VARCHAR(50) NOT NULL, "
        Query = Query & " snb_guardiantel VARCHAR(30) NOT NULL, "
        Query = Query & " snb_guardianname2 VARCHAR(50) NOT NULL, "
        Query = Query & " snb_guardiantel2 VARCHAR(30) NOT NULL, "
        Query = Query & " snb_dcper INTEGER NOT NULL, "
        Query = Query & " snb_dcbigupper INTEGER NOT NULL, "
        Query = Query & " snb_dckumak DOUBLE NOT NULL, "
        Query = Query & " snb_dccareper INTEGER NOT NULL, "
        Query = Query & " snb_dcdaiperper INTEGER NOT NULL, "
        Query = Query & " snb_dcetcper INTEGER NOT NULL, "
        Query = Query & " snb_dccarekumak DOUBLE NOT NULL, "
        Query = Query & " snb_dcdaiperkumak DOUBLE NOT NULL, "
        Query = Query & " snb_dcetckumak DOUBLE NOT NULL, "
        Query = Query & " snb_baseengagekumak DOUBLE NOT NULL, "
        Query = Query & " snb_baseengagedaykumak DOUBLE NOT NULL, "
        Query = Query & " snb_basecarekumak DOUBLE NOT NULL, "
        Query = Query & " snb_basecaredaykumak DOUBLE NOT NULL, "
        Query = Query & " snb_basedaiperkumak DOUBLE NOT NULL, "
        Query = Query & " snb_basedaiperdaykumak DOUBLE NOT NULL, "
        Query = Query & " snb_baseetckumak DOUBLE NOT NULL, "
        Query = Query & " snb_baseetcdaykumak DOUBLE NOT NULL, "
        Query = Query & " snb_exceptionkumak DOUBLE NOT NULL, "
        Query = Query & " snb_lastymd VARCHAR(8) NOT NULL, "
        Query = Query & " snb_carelast VARCHAR(8) NOT NULL, "
        Query = Query & " snb_etc1 VARCHAR(255) NOT NULL, "
        Query = Query & " snb_etc2 VARCHAR(255) NOT NULL, "
        Query = Query & " snb_etc3 VARCHAR(255) NOT NULL, "
        Query = Query & " snb_etc4 VARCHAR(255) NOT NULL, "
        Query = Query & " snb_etc5 VARCHAR(255) NOT NULL, "

        ' These six columns mirror the ones the upgrade branch adds to older tables, so new and
        ' upgraded tables hold the same amount fields.
        Query = Query & " snb_notpaykumak DOUBLE NOT NULL, "
        Query = Query & " snb_etckumak1 DOUBLE NOT NULL, "
        Query = Query & " snb_etckumak2 DOUBLE NOT NULL, "
        Query = Query & " snb_etckumak3 DOUBLE NOT NULL, "
        Query = Query & " snb_etckumak4 DOUBLE NOT NULL, "
        Query = Query & " snb_etckumak5 DOUBLE NOT NULL, "
        ' The primary key clause comes from Logs and checkLogTable rather than being written here.
        ' The INDEX clause is appended directly after whatever text it returns.
        Query &= logs.GetPrimary
        ' siIndex leads with snb_snday and snb_calday, so MySQL can use it for lookups that
        ' constrain those leading columns. The final parenthesis closes the column list.
        Query = Query & " INDEX siIndex ( snb_snday, snb_calday, snb_saup, snb_weibgu, snb_chart, snb_yuhyung, snb_jinchal, snb_ymd, snb_ibymd, snb_fymd, snb_lymd, snb_dc )) "

        ' As in the other routines, the engine query is fed only when WSREC.DBEtc is "4", while
        ' DB_EXECUTE below runs regardless.
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(Query)
        End If


        DB_EXECUTE(myCon, Query, DbName)
    End Sub

End Class
