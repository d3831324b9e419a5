' Creates or upgrades MySQL tables with DDL built by string concatenation. There are five methods:
' the md table, its log table, the nu table, the ns table and its log table. Each method first
' looks up DbName and tbName in the shared _dataTable catalog. No matching row means the table is
' treated as missing and gets a CREATE statement. A matching row means the table exists, and it is
' either left alone or altered in steps. Each step is guarded by FieldExist, IndexExist or
' FieldTypeExist, so a repeated run applies only what is still missing. When WSREC.DBEtc is "4",
' each CREATE statement is also passed to _dbEngineService.AppendEngineQuery before DB_EXECUTE
' runs it.
Option Strict Off
Option Explicit On

Imports MySql.Data.MySqlClient
Imports ConvenientLib
Imports syviRex.clsConnection
Imports syviRex.ExecuteResult
Imports cspVarSetup.clsVarSetup

Partial Public Class clsConnection

    ''' <summary>
    ''' Creates the md table, or upgrades an existing one. The upgrade moves it from its old primary
    ''' key to an md_auto surrogate key, then adds the later indexes and the md_yscode type change
    ''' one guarded step at a time.
    ''' </summary>
    Private Sub MdCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SQL As String = ""

        ' The comparison is an exact, case-sensitive string match under the default binary
        ' compare, so "CS2002LOG" gives False. The flag is used only to construct the Logs helper
        ' below.
        Dim IsLog As Boolean = (DbName = "cs2002log")

        ' If the catalog has not been loaded, nothing is created or altered and the caller gets no
        ' signal. _dataTable must therefore be filled before any of these methods is called.
        If _dataTable Is Nothing Then Exit Sub
        ' The names are placed inside single quotes in a DataTable filter expression. With DbName
        ' "db1" and tbName "t1" the filter reads "... = 'db1' AND ... = 't1'". A name that
        ' contains a quote would break the expression.
        Dim DR() As DataRow = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))
        ' An empty result sends control past the If to the CREATE statement. Any match, even a
        ' duplicate row, takes the upgrade branch instead.
        If DR.Length = 0 Then
            ''NOT OK
        Else
            ' Only md_dc is tested as the marker for this whole block. If a table already has
            ' md_dc, none of the other columns added here are checked or added again.
            If FieldExist(DbName, tbName, "md_dc") = False Then
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                ' The key is dropped, md_auto is added and the new primary key is set in a single
                ' ALTER. MySQL requires an AUTO_INCREMENT column to be a key, and only one primary
                ' key may exist, so splitting these clauses into separate statements would be
                ' rejected.
                SQL = SQL & " DROP PRIMARY KEY,"
                ' FIRST puts md_auto at the head of the column order, and MySQL numbers the
                ' existing rows as the column is filled.
                SQL = SQL & " ADD md_auto BIGINT NOT NULL AUTO_INCREMENT FIRST, "
                SQL = SQL & " ADD md_dc VARCHAR(1) NOT NULL DEFAULT '0', "

                SQL = SQL & " ADD md_sign1 MEDIUMBLOB, "
                SQL = SQL & " ADD md_sign2 MEDIUMBLOB, "
                SQL = SQL & " ADD md_sign3 MEDIUMBLOB, "
                SQL = SQL & " ADD md_sign4 MEDIUMBLOB, "
                SQL = SQL & " ADD md_sign5 MEDIUMBLOB, "
                SQL = SQL & " ADD md_sign6 MEDIUMBLOB, "
                SQL = SQL & " ADD md_cert1 TEXT, "
                SQL = SQL & " ADD md_cert2 TEXT, "
                SQL = SQL & " ADD md_cert3 TEXT, "
                SQL = SQL & " ADD md_cert4 TEXT, "
                SQL = SQL & " ADD md_cert5 TEXT, "
                SQL = SQL & " ADD md_cert6 TEXT, "

                SQL = SQL & " ADD md_etc6 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD md_etc7 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD md_etc8 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD md_etc9 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD md_etc10 VARCHAR(255) DEFAULT '', "

                SQL = SQL & " ADD PRIMARY KEY ( md_auto ), "
                ' This index takes the old lookup columns plus md_dc. Under the leftmost-prefix
                ' rule, queries must filter on md_saup first to use it.
                SQL = SQL & " ADD INDEX emrmdindex ( md_saup, md_chart, md_ibymd, md_ymd, md_dup, md_dc ) "
                DB_EXECUTE(myCon, SQL, DbName)
            End If

            ' Each later index has its own guard. A table upgraded earlier, which already has
            ' md_dc, still receives emrmdindex2 and emrmdindex3 if they are absent.
            If IndexExist(DbName, tbName, "emrmdindex2") = False Then
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                SQL = SQL & " ADD INDEX emrmdindex2 ( md_chart, md_ibymd, md_ymd, md_jyauto, md_yscode, md_dc ) "
                DB_EXECUTE(myCon, SQL, DbName)
            End If

            If IndexExist(DbName, tbName, "emrmdindex3") = False Then
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                SQL = SQL & " ADD INDEX emrmdindex3 ( md_saup, md_chart, md_ymd, md_jyauto, md_dc ) "
                DB_EXECUTE(myCon, SQL, DbName)
            End If

            ' FieldTypeExist compares the declared type text against "VARCHAR(20)". This ALTER
            ' names the table without the DbName prefix, so it resolves against the current
            ' database of the statement's connection.
            If FieldTypeExist(DbName, tbName, "md_yscode", "VARCHAR(20)") = False Then
                SQL = " ALTER TABLE " & tbName & " "
                SQL = SQL & " MODIFY md_yscode VARCHAR(20) NOT NULL "
                DB_EXECUTE(myCon, SQL, DbName)
            End If

            ' Leaving here keeps an existing table out of the CREATE path below.
            Exit Sub
        End If

        ' The Logs helper provides two text fragments for the CREATE: GetField and GetPrimary.
        Dim info As New Logs("md", IsLog)
        ' {2} is inserted before md_saup, and {3} after the md_etc10 column and before the first
        ' INDEX clause. Each fragment must therefore be empty or end with a comma. IF NOT EXISTS
        ' leaves alone a table that exists on the server but is absent from the catalog.
        SQL = String.Format(" CREATE TABLE IF NOT EXISTS {0}.{1} ( " & vbCrLf &
                          "{2}" & vbCrLf &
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
                          "md_dc VARCHAR(1) NOT NULL DEFAULT '0',  " & vbCrLf &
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
                          "{3}" & vbCrLf &
                          "INDEX emrmdindex ( md_saup, md_chart, md_ibymd, md_ymd, md_dup, md_dc ), " & vbCrLf &
                          "INDEX emrmdindex2 ( md_chart, md_ibymd, md_ymd, md_jyauto, md_yscode, md_dc )," & vbCrLf &
                          "INDEX emrmdindex3 ( md_saup, md_chart, md_ymd, md_jyauto, md_dc )) ", DbName, tbName, info.GetField, info.GetPrimary)


        '************************************
        'json BEGIN
        '************************************
        If WSREC.DBEtc = "4" Then
            ' Only this CREATE statement is passed on. The ALTER statements in the upgrade branch
            ' above are never appended.
            _dbEngineService.AppendEngineQuery(SQL)
        End If
        '************************************
        'json END
        '************************************

        DB_EXECUTE(myCon, SQL, DbName)

    End Sub

    ''' <summary>
    ''' Creates the md log table only when the catalog lacks it. An existing log table is never
    ''' altered.
    ''' </summary>
    Private Sub MdLogsCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SQL As String = ""


        If _dataTable Is Nothing Then Exit Sub
        Dim DR() As DataRow = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))
        If DR.Length = 0 Then
            ''NOT OK
        Else
            ' A catalog match ends the method at once, with no column or index checks.
            Exit Sub
        End If

        ' Unlike the other methods, this CREATE has no IF NOT EXISTS and no DbName prefix. A table
        ' present on the server but not in the catalog makes the server reject the statement, and
        ' the name resolves against the connection's current database.
        SQL = " CREATE TABLE " & tbName & " ( "
        SQL = SQL & " md_logauto BIGINT NOT NULL AUTO_INCREMENT, "
        SQL = SQL & " md_logdate VARCHAR(20) NOT NULL, "
        SQL = SQL & " md_logindex VARCHAR(10) NOT NULL, "
        ' md_auto is a plain BIGINT here, not auto-incremented or unique. Many log rows can carry
        ' the same md_auto, and emrmdlogindex3 lets them be found by it.
        SQL = SQL & " md_auto BIGINT NOT NULL, "
        SQL = SQL & " md_saup VARCHAR(2) NOT NULL, "
        SQL = SQL & " md_chart VARCHAR(8) NOT NULL, "
        SQL = SQL & " md_ibymd VARCHAR(8) NOT NULL, "
        SQL = SQL & " md_ymd VARCHAR(8) NOT NULL, "
        SQL = SQL & " md_dup INTEGER NOT NULL, "
        SQL = SQL & " md_teymd VARCHAR(8) DEFAULT '', "
        SQL = SQL & " md_yuhyung VARCHAR(2) DEFAULT '', "
        SQL = SQL & " md_bscode VARCHAR(9) DEFAULT '', "
        SQL = SQL & " md_jinchal VARCHAR(2) DEFAULT '', "
        SQL = SQL & " md_suname VARCHAR(50) DEFAULT '', "
        ' md_jumin is 13 characters wide in the log table and 48 in the md table. Any value copied
        ' between the two tables must respect the narrower width.
        SQL = SQL & " md_jumin VARCHAR(13) DEFAULT '', "
        SQL = SQL & " md_nurse VARCHAR(10) DEFAULT '', "
        SQL = SQL & " md_weymd VARCHAR(8) DEFAULT '', "
        SQL = SQL & " md_ilto VARCHAR(8) DEFAULT '', "
        SQL = SQL & " md_haesu INTEGER DEFAULT 0, "
        SQL = SQL & " md_hcode VARCHAR(2) DEFAULT '', "
        SQL = SQL & " md_mcode VARCHAR(2) DEFAULT '', "
        SQL = SQL & " md_yongbup VARCHAR(100) DEFAULT '', "
        SQL = SQL & " md_chamgo VARCHAR(255) DEFAULT '', "
        SQL = SQL & " md_yscode VARCHAR(20) DEFAULT '', "
        SQL = SQL & " md_chk1 VARCHAR(1) DEFAULT '', "
        SQL = SQL & " md_user1 VARCHAR(10) DEFAULT '', "
        SQL = SQL & " md_time1 VARCHAR(8) DEFAULT '', "
        SQL = SQL & " md_chk2 VARCHAR(1) DEFAULT '', "
        SQL = SQL & " md_user2 VARCHAR(10) DEFAULT '', "
        SQL = SQL & " md_time2 VARCHAR(8) DEFAULT '', "
        SQL = SQL & " md_chk3  VARCHAR(1) DEFAULT '', "
        SQL = SQL & " md_user3 VARCHAR(10) DEFAULT '', "
        SQL = SQL & " md_time3 VARCHAR(8) DEFAULT '', "
        SQL = SQL & " md_chk4 VARCHAR(1) DEFAULT '', "
        SQL = SQL & " md_user4 VARCHAR(10) DEFAULT '', "
        SQL = SQL & " md_time4 VARCHAR(8) DEFAULT '', "
        SQL = SQL & " md_chk5 VARCHAR(1) DEFAULT '', "
        SQL = SQL & " md_user5 VARCHAR(10) DEFAULT '', "
        SQL = SQL & " md_time5 VARCHAR(8) DEFAULT '', "
        SQL = SQL & " md_chk6 VARCHAR(1) DEFAULT '', "
        SQL = SQL & " md_user6 VARCHAR(10) DEFAULT '', "
        SQL = SQL & " md_time6 VARCHAR(6) DEFAULT '', "
        SQL = SQL & " md_username VARCHAR(20) DEFAULT '', "
        SQL = SQL & " md_jyauto BIGINT DEFAULT 0, "
        SQL = SQL & " md_etc1 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " md_etc2 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " md_etc3 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " md_etc4 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " md_etc5 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " md_dc VARCHAR(1) NOT NULL DEFAULT '0', "
        SQL = SQL & " md_sign1 MEDIUMBLOB, "
        SQL = SQL & " md_sign2 MEDIUMBLOB, "
        SQL = SQL & " md_sign3 MEDIUMBLOB, "
        SQL = SQL & " md_sign4 MEDIUMBLOB, "
        SQL = SQL & " md_sign5 MEDIUMBLOB, "
        SQL = SQL & " md_sign6 MEDIUMBLOB, "
        SQL = SQL & " md_cert1 TEXT, "
        SQL = SQL & " md_cert2 TEXT, "
        SQL = SQL & " md_cert3 TEXT, "
        SQL = SQL & " md_cert4 TEXT, "
        SQL = SQL & " md_cert5 TEXT, "
        SQL = SQL & " md_cert6 TEXT, "
        SQL = SQL & " md_etc6 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " md_etc7 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " md_etc8 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " md_etc9 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " md_etc10 VARCHAR(255) DEFAULT '', "
        ' The log table has its own counter as primary key, so each log row is distinct even when
        ' every md_ column repeats.
        SQL = SQL & " PRIMARY KEY ( md_logauto ), "
        SQL = SQL & " INDEX emrmdlogindex ( md_logdate ), "
        SQL = SQL & " INDEX emrmdlogindex2 ( md_logindex ),"
        SQL = SQL & " INDEX emrmdlogindex3 ( md_auto )) "

        '************************************
        'json BEGIN
        '************************************
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(SQL)
        End If
        '************************************
        'json END
        '************************************

        DB_EXECUTE(myCon, SQL, DbName)

    End Sub

    ''' <summary>
    ''' Creates the nu table only when the catalog lacks it. An existing nu table is returned from
    ''' untouched.
    ''' </summary>
    Private Sub NuCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SQL As String = ""

        If _dataTable Is Nothing Then Exit Sub
        Dim DR() As DataRow = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))
        If DR.Length = 0 Then
            ''NOT OK
        Else
            Exit Sub
        End If

        SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        SQL = SQL & " nu_saup VARCHAR(2) NOT NULL, "
        SQL = SQL & " nu_chart VARCHAR(8) NOT NULL, "
        SQL = SQL & " nu_ibymd VARCHAR(8) NOT NULL, "
        SQL = SQL & " nu_ymd VARCHAR(8) NOT NULL, "
        SQL = SQL & " nu_teymd VARCHAR(8) DEFAULT '', "
        SQL = SQL & " nu_yuhyung VARCHAR(2) DEFAULT '', "
        SQL = SQL & " nu_bscode VARCHAR(9) DEFAULT '', "
        SQL = SQL & " nu_jinchal VARCHAR(2) DEFAULT '', "
        SQL = SQL & " nu_suname VARCHAR(50) DEFAULT '', "
        SQL = SQL & " nu_jumin VARCHAR(48) DEFAULT '', "
        SQL = SQL & " nu_nurse VARCHAR(10) DEFAULT '', "
        SQL = SQL & " nu_weymd VARCHAR(8) DEFAULT '', "
        SQL = SQL & " nu_ibjindan VARCHAR(40) DEFAULT '', "
        SQL = SQL & " nu_tejindan VARCHAR(40) DEFAULT '', "
        SQL = SQL & " nu_susul VARCHAR(40) DEFAULT '', "
        SQL = SQL & " nu_susulymd VARCHAR(8) DEFAULT '', "
        SQL = SQL & " nu_ibstate VARCHAR(180) DEFAULT '', "
        SQL = SQL & " nu_testate VARCHAR(180) DEFAULT '', "
        SQL = SQL & " nu_noproblum VARCHAR(180) DEFAULT '', "
        SQL = SQL & " nu_toyak VARCHAR(160) DEFAULT '', "
        SQL = SQL & " nu_sigi VARCHAR(160) DEFAULT '', "
        SQL = SQL & " nu_sports VARCHAR(160) DEFAULT '', "
        SQL = SQL & " nu_kita VARCHAR(160) DEFAULT '', "
        SQL = SQL & " nu_todaesang VARCHAR(10) DEFAULT '', "
        SQL = SQL & " nu_toboho VARCHAR(10) DEFAULT '', "
        SQL = SQL & " nu_sidaesang VARCHAR(10) DEFAULT '', "
        SQL = SQL & " nu_siboho VARCHAR(10) DEFAULT '', "
        SQL = SQL & " nu_spdaesang VARCHAR(10) DEFAULT '', "
        SQL = SQL & " nu_spboho VARCHAR(10) DEFAULT '', "
        SQL = SQL & " nu_kitadaesang VARCHAR(10) DEFAULT '', "
        SQL = SQL & " nu_kitaboho VARCHAR(10) DEFAULT '', "
        SQL = SQL & " nu_username VARCHAR(20) DEFAULT '', "
        ' The composite key allows one row per nu_saup, nu_chart, nu_ibymd and nu_ymd combination.
        ' A second insert of ('01','A1','X','Y') fails as a duplicate key, while changing any one
        ' of the four values is allowed.
        SQL = SQL & " PRIMARY KEY ( nu_saup, nu_chart, nu_ibymd, nu_ymd ))  "

        '************************************
        'json BEGIN
        '************************************
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(SQL)
        End If
        '************************************
        'json END
        '************************************

        DB_EXECUTE(myCon, SQL, DbName)

    End Sub

    ''' <summary>
    ''' Creates the ns table, or upgrades an existing one in the same pattern as MdCreate. The
    ''' upgrade swaps in an ns_auto surrogate key, then adds ns_shift, the etc column widths and two
    ''' indexes under separate guards.
    ''' </summary>
    Private Sub nsCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SQL As String = ""

        If _dataTable Is Nothing Then Exit Sub
        Dim DR() As DataRow = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))
        If DR.Length = 0 Then
            ''NOT OK
        Else
            ' ns_dc is the only marker checked for this block. A table that already has it skips
            ' every column listed here, including the RTF, sign and cert columns.
            If FieldExist(DbName, tbName, "ns_dc") = False Then
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                ' DROP PRIMARY KEY, the AUTO_INCREMENT column and ADD PRIMARY KEY share one
                ' statement for the same MySQL key rule described in MdCreate.
                SQL = SQL & " DROP PRIMARY KEY,"
                SQL = SQL & " ADD ns_auto BIGINT NOT NULL AUTO_INCREMENT FIRST, "
                SQL = SQL & " ADD ns_dc VARCHAR(1) NOT NULL DEFAULT '0', "

                SQL = SQL & " ADD ns_neyong1rtf TEXT, "
                SQL = SQL & " ADD ns_neyong2rtf TEXT, "
                SQL = SQL & " ADD ns_indate VARCHAR(20) DEFAULT '', "
                SQL = SQL & " ADD ns_update VARCHAR(20) DEFAULT '', "
                SQL = SQL & " ADD ns_dcdate VARCHAR(20) DEFAULT '', "
                SQL = SQL & " ADD ns_upuser VARCHAR(20) DEFAULT '', "
                SQL = SQL & " ADD ns_dcuser VARCHAR(20) DEFAULT '', "
                SQL = SQL & " ADD ns_insign MEDIUMBLOB, "
                SQL = SQL & " ADD ns_upsign MEDIUMBLOB, "
                SQL = SQL & " ADD ns_dcsign MEDIUMBLOB, "
                SQL = SQL & " ADD ns_incert TEXT, "
                SQL = SQL & " ADD ns_upcert TEXT, "
                SQL = SQL & " ADD ns_dccert TEXT, "

                SQL = SQL & " ADD ns_etc6 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD ns_etc7 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD ns_etc8 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD ns_etc9 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD ns_etc10 VARCHAR(255) DEFAULT '', "

                ' Existing rows take 'D' as their ns_shift value when the column is added.
                SQL = SQL & " ADD ns_shift VARCHAR(1) DEFAULT 'D', "

                SQL = SQL & " ADD PRIMARY KEY ( ns_auto ), "
                SQL = SQL & " ADD INDEX emrnsindex ( ns_saup, ns_chart, ns_ibymd, ns_ymd, ns_time, ns_dup, ns_dc ) "
                DB_EXECUTE(myCon, SQL, DbName)
            End If

            ' This guard covers tables that gained ns_dc before ns_shift was part of the first
            ' block. Without it those tables would never receive the column.
            If FieldExist(DbName, tbName, "ns_shift") = False Then
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                SQL = SQL & " ADD ns_shift VARCHAR(1) DEFAULT 'D' "
                DB_EXECUTE(myCon, SQL, DbName)
            End If

            ' A missing emrnsindex3 triggers three MODIFYs that resize ns_etc1 to 10, ns_etc2 to
            ' 20 and ns_etc3 to 5, together with two new indexes in one statement. Existing values
            ' longer than the new widths are handled according to the server's SQL mode. If any
            ' clause fails, the whole ALTER fails.
            If IndexExist(DbName, tbName, "emrnsindex3") = False Then
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                SQL = SQL & " MODIFY ns_etc1 VARCHAR(10) DEFAULT '', "
                SQL = SQL & " MODIFY ns_etc2 VARCHAR(20) DEFAULT '', "
                SQL = SQL & " MODIFY ns_etc3 VARCHAR(5) DEFAULT '0', "
                SQL = SQL & " ADD INDEX emrnsindex3 ( ns_chart, ns_ymd, ns_etc2, ns_etc3, ns_time, ns_dup, ns_dc ), "
                SQL = SQL & " ADD INDEX emrnsIndex4 ( ns_ymd, ns_bscode, ns_time, ns_etc1, ns_dc ) "
                DB_EXECUTE(myCon, SQL, DbName)
            End If
            ' This covers tables that already have emrnsindex3 but lack emrnsIndex4. The
            ' String.Format call fills only {0}, with tbName unqualified by DbName.
            If IndexExist(DbName, tbName, "emrnsIndex4") = False Then
                SQL = String.Format(vbCrLf &
"ALTER TABLE {0}" & vbCrLf &
"ADD INDEX emrnsIndex4 ( ns_ymd, ns_bscode, ns_time, ns_etc1, ns_dc ) ", tbName)

                DB_EXECUTE(myCon, SQL, DbName)
            End If

            ' Leaving here keeps an existing table out of the CREATE path below.
            Exit Sub
        End If



        ' The column list matches the upgraded shape that the branch above produces, so new and
        ' migrated tables end up with the same columns and key.
        SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        SQL = SQL & " ns_auto BIGINT NOT NULL AUTO_INCREMENT, "
        SQL = SQL & " ns_saup VARCHAR(2) NOT NULL, "
        SQL = SQL & " ns_chart VARCHAR(8) NOT NULL, "
        SQL = SQL & " ns_ibymd VARCHAR(8) NOT NULL, "
        SQL = SQL & " ns_ymd VARCHAR(8) NOT NULL, "
        SQL = SQL & " ns_dup INTEGER NOT NULL, "
        SQL = SQL & " ns_time VARCHAR(8) NOT NULL, "
        SQL = SQL & " ns_teymd VARCHAR(8) DEFAULT '', "
        SQL = SQL & " ns_yuhyung VARCHAR(2) DEFAULT '', "
        SQL = SQL & " ns_bscode VARCHAR(9) DEFAULT '', "
        SQL = SQL & " ns_jinchal VARCHAR(2) DEFAULT '', "
        SQL = SQL & " ns_suname VARCHAR(50) DEFAULT '', "
        SQL = SQL & " ns_jumin VARCHAR(48) DEFAULT '', "
        SQL = SQL & " ns_nurse VARCHAR(10) DEFAULT '', "
        SQL = SQL & " ns_weymd VARCHAR(8) DEFAULT '', "
        SQL = SQL & " ns_neyong1 TEXT, "
        SQL = SQL & " ns_neyong2 TEXT, "
        SQL = SQL & " ns_username VARCHAR(20) DEFAULT '', "
        SQL = SQL & " ns_ntpsauto BIGINT DEFAULT 0, "
        SQL = SQL & " ns_etc1 VARCHAR(10) DEFAULT '', "
        SQL = SQL & " ns_etc2 VARCHAR(20) DEFAULT '', "
        SQL = SQL & " ns_etc3 VARCHAR(5) DEFAULT '0', "
        SQL = SQL & " ns_etc4 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " ns_etc5 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " ns_dc VARCHAR(1) NOT NULL DEFAULT '0', "
        SQL = SQL & " ns_neyong1rtf TEXT, "
        SQL = SQL & " ns_neyong2rtf TEXT, "
        SQL = SQL & " ns_indate VARCHAR(20) DEFAULT '', "
        SQL = SQL & " ns_update VARCHAR(20) DEFAULT '', "
        SQL = SQL & " ns_dcdate VARCHAR(20) DEFAULT '', "
        SQL = SQL & " ns_upuser VARCHAR(20) DEFAULT '', "
        SQL = SQL & " ns_dcuser VARCHAR(20) DEFAULT '', "
        SQL = SQL & " ns_insign MEDIUMBLOB, "
        SQL = SQL & " ns_upsign MEDIUMBLOB, "
        SQL = SQL & " ns_dcsign MEDIUMBLOB, "
        SQL = SQL & " ns_incert TEXT, "
        SQL = SQL & " ns_upcert TEXT, "
        SQL = SQL & " ns_dccert TEXT, "
        SQL = SQL & " ns_etc6 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " ns_etc7 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " ns_etc8 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " ns_etc9 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " ns_etc10 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " ns_shift VARCHAR(1) DEFAULT 'D', "
        SQL = SQL & " PRIMARY KEY ( ns_auto ), "
        SQL = SQL & " INDEX emrnsindex ( ns_saup, ns_chart, ns_ibymd, ns_ymd, ns_time, ns_dup, ns_dc ), "
        ' emrnsindex2 exists only in newly created tables. The upgrade branch never adds it to an
        ' older table.
        SQL = SQL & " INDEX emrnsindex2 ( ns_chart, ns_ibymd, ns_ymd, ns_etc1 ), "
        SQL = SQL & " INDEX emrnsindex3 ( ns_chart, ns_ymd, ns_etc2, ns_etc3, ns_time, ns_dup, ns_dc ), "
        SQL = SQL & " INDEX emrnsIndex4 ( ns_ymd, ns_bscode, ns_time, ns_etc1, ns_dc )) "

        '************************************
        'json BEGIN
        '************************************
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(SQL)
        End If
        '************************************
        'json END
        '************************************

        DB_EXECUTE(myCon, SQL, DbName)

    End Sub


    ''' <summary>
    ''' Creates the ns log table, or on an existing one only ensures that ns_jumin is VARCHAR(48).
    ''' </summary>
    Private Sub nsLogsCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SQL As String = ""


        If _dataTable Is Nothing Then Exit Sub
        Dim DR() As DataRow = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))
        If DR.Length = 0 Then
            ''NOT OK
        Else
            ' The column is widened only when its declared type text differs from "VARCHAR(48)".
            ' Then the MODIFY runs, and the method exits whether or not it changed anything.
            If Not FieldTypeExist(DbName, tbName, "ns_jumin", "VARCHAR(48)") Then
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                SQL = SQL & " MODIFY ns_jumin VARCHAR(48) DEFAULT '' "
                DB_EXECUTE(myCon, SQL, DbName)
            End If
            Exit Sub
        End If

        ' The columns mirror the ns table, with ns_logauto, ns_logdate and ns_logindex added in
        ' front.
        SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        SQL = SQL & " ns_logauto BIGINT NOT NULL AUTO_INCREMENT, "
        SQL = SQL & " ns_logdate VARCHAR(20) NOT NULL, "
        SQL = SQL & " ns_logindex VARCHAR(10) NOT NULL, "
        ' ns_auto is a plain BIGINT here, so many log rows may refer to the same ns row.
        SQL = SQL & " ns_auto BIGINT NOT NULL, "
        SQL = SQL & " ns_saup VARCHAR(2) NOT NULL, "
        SQL = SQL & " ns_chart VARCHAR(8) NOT NULL, "
        SQL = SQL & " ns_ibymd VARCHAR(8) NOT NULL, "
        SQL = SQL & " ns_ymd VARCHAR(8) NOT NULL, "
        SQL = SQL & " ns_dup INTEGER NOT NULL, "
        SQL = SQL & " ns_time VARCHAR(8) NOT NULL, "
        SQL = SQL & " ns_teymd VARCHAR(8) DEFAULT '', "
        SQL = SQL & " ns_yuhyung VARCHAR(2) DEFAULT '', "
        SQL = SQL & " ns_bscode VARCHAR(9) DEFAULT '', "
        SQL = SQL & " ns_jinchal VARCHAR(2) DEFAULT '', "
        SQL = SQL & " ns_suname VARCHAR(50) DEFAULT '', "
        ' As in the note table, this is 48 characters.
        SQL = SQL & " ns_jumin VARCHAR(48) DEFAULT '', "
        SQL = SQL & " ns_nurse VARCHAR(10) DEFAULT '', "
        SQL = SQL & " ns_weymd VARCHAR(8) DEFAULT '', "
        SQL = SQL & " ns_neyong1 TEXT, "
        SQL = SQL & " ns_neyong2 TEXT, "
        SQL = SQL & " ns_username VARCHAR(20) DEFAULT '', "
        SQL = SQL & " ns_ntpsauto BIGINT DEFAULT 0, "
        SQL = SQL & " ns_etc1 VARCHAR(10) DEFAULT '', "
        SQL = SQL & " ns_etc2 VARCHAR(20) DEFAULT '', "
        SQL = SQL & " ns_etc3 VARCHAR(5) DEFAULT '0', "
        SQL = SQL & " ns_etc4 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " ns_etc5 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " ns_dc VARCHAR(1) NOT NULL DEFAULT '0', "
        SQL = SQL & " ns_neyong1rtf TEXT, "
        SQL = SQL & " ns_neyong2rtf TEXT, "
        SQL = SQL & " ns_indate VARCHAR(20) DEFAULT '', "
        SQL = SQL & " ns_update VARCHAR(20) DEFAULT '', "
        SQL = SQL & " ns_dcdate VARCHAR(20) DEFAULT '', "
        SQL = SQL & " ns_upuser VARCHAR(20) DEFAULT '', "
        SQL = SQL & " ns_dcuser VARCHAR(20) DEFAULT '', "
        SQL = SQL & " ns_insign MEDIUMBLOB, "
        SQL = SQL & " ns_upsign MEDIUMBLOB, "
        SQL = SQL & " ns_dcsign MEDIUMBLOB, "
        SQL = SQL & " ns_incert TEXT, "
        SQL = SQL & " ns_upcert TEXT, "
        SQL = SQL & " ns_dccert TEXT, "
        SQL = SQL & " ns_etc6 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " ns_etc7 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " ns_etc8 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " ns_etc9 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " ns_etc10 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " ns_shift VARCHAR(1) DEFAULT 'D', "
        ' ns_logauto is the key, so the copied indexes below are non-unique and accept repeated
        ' ns_ column values.
        SQL = SQL & " PRIMARY KEY ( ns_logauto ), "
        SQL = SQL & " INDEX emrnsindex ( ns_saup, ns_chart, ns_ibymd, ns_ymd, ns_time, ns_dup, ns_dc ), "
        SQL = SQL & " INDEX emrnsindex2 ( ns_chart, ns_ibymd, ns_ymd, ns_etc1 ), "
        SQL = SQL & " INDEX emrnsindex3 ( ns_chart, ns_ymd, ns_etc2, ns_etc3, ns_time, ns_dup, ns_dc ), "
        SQL = SQL & " INDEX emrnsIndex4 ( ns_ymd, ns_bscode, ns_time, ns_etc1, ns_dc )) "

        '************************************
        'json BEGIN
        '************************************
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(SQL)
        End If
        '************************************
        'json END
        '************************************

        DB_EXECUTE(myCon, SQL, DbName)

    End Sub

End Class
