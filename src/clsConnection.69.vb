' Creates MySQL tables or brings existing ones up to date. The table families covered are cl_,
' cla_, ca_, cai_, cf_, cfa_, cs_, cua_, cer_, sc_ and pro_. Every routine takes an open
' connection, a database name and a table name. It looks the pair up in the shared _dataTable,
' which it treats as the list of tables that already exist, and then either runs ALTER steps on
' the existing table or builds a CREATE TABLE statement. When WSREC.DBEtc is "4", each create
' statement also goes to _dbEngineService.AppendEngineQuery before DB_EXECUTE runs it. Every
' routine returns at once while _dataTable is Nothing, so _dataTable must be filled before any of
' them is called.
Option Strict Off
Option Explicit On

Imports MySql.Data.MySqlClient
Imports cspVarSetup.clsVarSetup

Partial Public Class clsConnection

    '2023.01.03 추가
    '수납 사고서 filed,attr,list 구조 변경 
    Private Sub CertificateListCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim sSql As String = ""

        ' Without _dataTable the routine cannot tell a missing table from an existing one, so it
        ' creates and changes nothing.
        If _dataTable Is Nothing Then Return
        ' The filter keeps rows whose 데이터베이스 and 테이블명 columns equal DbName and tbName; an empty
        ' result is taken to mean the table does not exist yet.
        Dim rows = _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'")

        If rows.Length = 0 Then
            ''테이블 생성문
        Else
            ' 테이블 존재할 때
            ' 인덱스 생성
            If IndexExist(DbName, tbName, "CLINDEX") Then
                ' An existing table that still has the CLINDEX index gets it replaced, in one
                ' ALTER, by the five single-column indexes clindex1 to clindex5 that the CREATE
                ' below also declares. Once CLINDEX is gone, IndexExist is false, so this step
                ' runs at most once per table.
                sSql = " ALTER TABLE " & DbName & "." & tbName & " "
                sSql &= " DROP INDEX CLINDEX, "
                sSql &= " ADD INDEX clindex1(cl_saup), "
                sSql &= " ADD INDEX clindex2(cl_form), "
                sSql &= " ADD INDEX clindex3(cl_version), "
                sSql &= " ADD INDEX clindex4(cl_num), "
                sSql &= " ADD INDEX clindex5(cl_chart) "
                DB_EXECUTE(myCon, sSql, DbName)
            End If
            ' Every existing table returns here, whether or not its index changed. The CREATE
            ' below therefore runs only for a table missing from _dataTable, which is why it has
            ' no IF NOT EXISTS.
            Return

        End If
        ' isLog is True only when DbName lowercased equals cs2002log; a Nothing DbName yields
        ' Nothing through ?. and compares unequal, so isLog is False.
        Dim isLog = DbName?.ToLower() = "cs2002log"
        ' Logs gets the column prefix cl and the isLog flag. Its GetField text is placed before
        ' the first cl_ column and its GetPrimary text just before the index list, so each piece,
        ' when not empty, has to end with a comma for the statement to parse.
        Dim logFields As New Logs("cl", isLog)

        ' Unlike the other CREATE statements in this file, the table name here is not qualified
        ' with DbName. The five indexes equal the set that the migration branch above adds to
        ' older tables.
        sSql = $" 
      CREATE TABLE {tbName} ( 
      {logFields.GetField}       
       cl_saup CHAR(2) NOT NULL DEFAULT '' , 
       cl_form VARCHAR(4) NOT NULL DEFAULT '' , 
       cl_version VARCHAR(8) NOT NULL DEFAULT '', 
       cl_formname VARCHAR(100) DEFAULT '' , 
       cl_num VARCHAR(16) NOT NULL DEFAULT '' , 
       cl_chart VARCHAR(8) DEFAULT '' , 
       cl_yuhyung CHAR(2) DEFAULT '' , 
       cl_suname VARCHAR(50) DEFAULT '' , 
       cl_jumin VARCHAR(32) DEFAULT '' , 
       cl_birth VARCHAR(8) DEFAULT '' , 
       cl_age VARCHAR(5) DEFAULT '' , 
       cl_sex VARCHAR(4) DEFAULT '' , 
       cl_tel VARCHAR(20) DEFAULT '' , 
       cl_post VARCHAR(6) DEFAULT '' , 
       cl_juso VARCHAR(255) DEFAULT '' , 
       cl_ymd VARCHAR(8) DEFAULT '' , 
       cl_balhang VARCHAR(8) DEFAULT '' , 
       cl_jinchal CHAR(2) DEFAULT '' , 
       cl_meonheo VARCHAR(10) DEFAULT '' , 
       cl_license VARCHAR(10) DEFAULT '' , 
       cl_doctorname VARCHAR(50) DEFAULT '' , 
       cl_kwamok CHAR(2) DEFAULT '' , 
       cl_kwamokname VARCHAR(50) DEFAULT '' , 
       cl_jinchal2 CHAR(2) DEFAULT '' , 
       cl_meonheo2 VARCHAR(10) DEFAULT '' , 
       cl_license2 VARCHAR(10) DEFAULT '' , 
       cl_doctorname2 VARCHAR(50) DEFAULT '' , 
       cl_kwamok2 CHAR(2) DEFAULT '' , 
       cl_kwamokname2 VARCHAR(50) DEFAULT '' , 
       cl_yoyangkiho VARCHAR(8) DEFAULT '' , 
       cl_saupno VARCHAR(12) DEFAULT '' , 
       cl_hosname VARCHAR(100) DEFAULT '' , 
       cl_daepyo VARCHAR(50) DEFAULT '' , 
       cl_hospost VARCHAR(7) DEFAULT '' , 
       cl_hosjuso VARCHAR(100) DEFAULT '' , 
       cl_hostel VARCHAR(15) DEFAULT '' , 
       cl_hosfax VARCHAR(15) DEFAULT '' , 
       cl_pagecnt INTEGER DEFAULT 0 , 
       cl_certyn CHAR(1) DEFAULT '0' , 
       cl_dc CHAR(1) DEFAULT '0' , 
       cl_inuser VARCHAR(20) DEFAULT '' , 
       cl_upuser VARCHAR(20) DEFAULT '' , 
       cl_dcuser VARCHAR(20) DEFAULT '' , 
       cl_indate VARCHAR(20) DEFAULT '' , 
       cl_update VARCHAR(20) DEFAULT '' , 
       cl_dcdate VARCHAR(20) DEFAULT '' , 
       cl_insign MEDIUMBLOB , 
       cl_upsign MEDIUMBLOB ,  
       cl_dcsign MEDIUMBLOB , 
       cl_incert TEXT , 
       cl_upcert TEXT , 
       cl_dccert TEXT , 
       cl_etc1 VARCHAR(255) DEFAULT '' , 
       cl_etc2 VARCHAR(255) DEFAULT '' , 
       cl_etc3 VARCHAR(255) DEFAULT '' , 
       cl_etc4 VARCHAR(255) DEFAULT '' , 
       cl_etc5 VARCHAR(255) DEFAULT '' , 
       cl_etc6 VARCHAR(255) DEFAULT '' , 
       cl_etc7 VARCHAR(255) DEFAULT '' , 
       cl_etc8 VARCHAR(255) DEFAULT '' , 
       cl_etc9 VARCHAR(255) DEFAULT '' , 
       cl_etc10 VARCHAR(255) DEFAULT '' , 
       cl_enctype CHAR(1) DEFAULT 'Y' ,        
      {logFields.GetPrimary}
       INDEX clindex1(cl_saup), 
       INDEX clindex2(cl_form), 
       INDEX clindex3(cl_version), 
       INDEX clindex4(cl_num), 
       INDEX clindex5(cl_chart)) "

        ' With DBEtc "4" the statement is also handed to _dbEngineService.AppendEngineQuery before
        ' it is executed; every routine below repeats this same check.
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(sSql)
        End If

        DB_EXECUTE(myCon, sSql, DbName)
    End Sub
    Private Sub CertificateListAttrCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim sSql As String = ""

        If _dataTable Is Nothing Then Return
        Dim rows = _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'")

        ' Neither branch changes an existing table, so control falls through to a CREATE with IF
        ' NOT EXISTS, which leaves a present table untouched.
        If rows.Length = 0 Then
        Else
            ' 칼럼 수정 
        End If

        Dim isLog = DbName?.ToLower() = "cs2002log"
        ' Same Logs helper as for the cl_ table, here with the prefix cla and the same isLog rule.
        Dim logFields As New Logs("cla", isLog)

        ' The key comes from GetPrimary. CLAINDEX orders cla_clauto, cla_row, cla_col, cla_seq, so
        ' it serves lookups on cla_clauto alone or on cla_clauto plus a leading run of the other
        ' three.
        sSql = $" CREATE TABLE IF NOT EXISTS {DbName} . {tbName} ( 
     {logFields.GetField}
     cla_clauto BIGINT NOT NULL DEFAULT 0 , 
     cla_row INTEGER NOT NULL DEFAULT 0 , 
     cla_col INTEGER NOT NULL DEFAULT 0 , 
     cla_seq INTEGER NOT NULL DEFAULT 0 , 
     cla_attrcode VARCHAR(100) DEFAULT '' , 
     cla_attrname VARCHAR(100) DEFAULT '' , 
     cla_attrseq VARCHAR(3) DEFAULT '' , 
     cla_value TEXT , 
     cla_certyn CHAR(1) DEFAULT '0' , 
     cla_dc CHAR(1) DEFAULT '0' , 
     cla_inuser VARCHAR(20) DEFAULT '' , 
     cla_upuser VARCHAR(20) DEFAULT '' , 
     cla_dcuser VARCHAR(20) DEFAULT '' , 
     cla_indate VARCHAR(20) DEFAULT '' , 
     cla_update VARCHAR(20) DEFAULT '' , 
     cla_dcdate VARCHAR(20) DEFAULT '' , 
     cla_insign MEDIUMBLOB , 
     cla_upsign MEDIUMBLOB ,  
     cla_dcsign MEDIUMBLOB , 
     cla_incert TEXT , 
     cla_upcert TEXT , 
     cla_dccert TEXT , 
     cla_etc1 VARCHAR(255) DEFAULT '' , 
     cla_etc2 VARCHAR(255) DEFAULT '' , 
     cla_etc3 VARCHAR(255) DEFAULT '' , 
     cla_etc4 VARCHAR(255) DEFAULT '' , 
     cla_etc5 VARCHAR(255) DEFAULT '' , 
     {logFields.GetPrimary}
     INDEX CLAINDEX (cla_clauto, cla_row, cla_col, cla_seq )) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(sSql)
        End If

        DB_EXECUTE(myCon, sSql, DbName)
    End Sub

    Private Sub CertificateAttrCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim sSql As String = ""

        If _dataTable Is Nothing Then Return
        Dim rows = _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'")

        ' Both branches are empty, so present and missing tables take the same path. Because IF
        ' NOT EXISTS skips a present table, columns later added to this definition reach only
        ' newly created databases unless an ALTER step is added here.
        If rows.Length = 0 Then
        Else
        End If

        sSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        sSql &= " ca_attrcode VARCHAR(100) NOT NULL DEFAULT '' , "
        sSql &= " ca_attrname VARCHAR(100) DEFAULT '' , "
        sSql &= " ca_type VARCHAR(20) DEFAULT '' , "
        sSql &= " ca_encoding CHAR(1) DEFAULT '0' , "
        sSql &= " ca_base CHAR(1) DEFAULT '0' , "
        sSql &= " ca_length INTEGER DEFAULT 0 , "
        sSql &= " ca_basetext TEXT , "
        sSql &= " ca_button CHAR(1) DEFAULT '0' , "
        sSql &= " ca_multiline CHAR(1) DEFAULT '' , "
        sSql &= " ca_negdigit INTEGER DEFAULT 0 , "
        sSql &= " ca_textinput CHAR(1) DEFAULT '0' , "
        sSql &= " ca_width INTEGER DEFAULT 0 , "
        sSql &= " ca_height INTEGER DEFAULT 0 , "
        sSql &= " ca_etc1 VARCHAR(255) DEFAULT '' , "
        sSql &= " ca_etc2 VARCHAR(255) DEFAULT '' , "
        sSql &= " ca_etc3 VARCHAR(255) DEFAULT '' , "
        sSql &= " ca_etc4 VARCHAR(255) DEFAULT '' , "
        sSql &= " ca_etc5 VARCHAR(255) DEFAULT '' , "
        ' ca_attrcode alone is the key, so each attribute code appears once; inserting a second
        ' row with the same code fails instead of adding a row.
        sSql &= " PRIMARY KEY (ca_attrcode )) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(sSql)
        End If

        DB_EXECUTE(myCon, sSql, DbName)
    End Sub

    Private Sub CertificateAttrsItemCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim sSql As String = ""

        If _dataTable Is Nothing Then Return
        Dim rows = _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'")

        If rows.Length = 0 Then

        Else
        End If


        sSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        sSql &= " cai_attrcode VARCHAR(100) NOT NULL DEFAULT '' , "
        sSql &= " cai_seq INTEGER NOT NULL DEFAULT 0 , "
        sSql &= " cai_item VARCHAR(100) DEFAULT '' , "
        sSql &= " cai_etc1 VARCHAR(255) DEFAULT '' , "
        sSql &= " cai_etc2 VARCHAR(255) DEFAULT '' , "
        sSql &= " cai_etc3 VARCHAR(255) DEFAULT '' , "
        sSql &= " cai_etc4 VARCHAR(255) DEFAULT '' , "
        sSql &= " cai_etc5 VARCHAR(255) DEFAULT '' , "
        ' The key (cai_attrcode, cai_seq) allows many items per attribute code, one per sequence
        ' number. For example, code X can hold seq 1, 2 and 3, but a second seq 2 for X is
        ' rejected.
        sSql &= " PRIMARY KEY (cai_attrcode, cai_seq )) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(sSql)
        End If

        DB_EXECUTE(myCon, sSql, DbName)

    End Sub

    Private Sub CertificateFormCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim sSql As String = ""

        If _dataTable Is Nothing Then Return
        Dim rows = _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'")

        If rows.Length = 0 Then

        Else
        End If


        sSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        sSql &= " cf_form VARCHAR(4) NOT NULL DEFAULT '' , "
        sSql &= " cf_version VARCHAR(8) NOT NULL DEFAULT '' , "
        sSql &= " cf_formname VARCHAR(100) DEFAULT '' , "
        sSql &= " cf_class CHAR(3) DEFAULT '' , "
        sSql &= " cf_file MEDIUMBLOB , "
        sSql &= " cf_jungji VARCHAR(8) DEFAULT '' , "
        sSql &= " cf_etc1 VARCHAR(255) DEFAULT '' , "
        sSql &= " cf_etc2 VARCHAR(255) DEFAULT '' , "
        sSql &= " cf_etc3 VARCHAR(255) DEFAULT '' , "
        sSql &= " cf_etc4 VARCHAR(255) DEFAULT '' , "
        sSql &= " cf_etc5 VARCHAR(255) DEFAULT '' , "
        ' Forms are keyed by form and version, so a new version of form 0001 is stored as a new
        ' row beside the old one. MAX_ROWS is a MySQL table option that gives the server an
        ' expected row count.
        sSql &= " PRIMARY KEY (cf_form, cf_version )) MAX_ROWS=999999999"

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(sSql)
        End If

        DB_EXECUTE(myCon, sSql, DbName)
    End Sub

    Private Sub CertificateFormAttrCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim sSql As String = ""

        If _dataTable Is Nothing Then Return
        Dim rows = _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'")

        If rows.Length = 0 Then

        Else
        End If


        sSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        sSql &= " cfa_form VARCHAR(4) NOT NULL DEFAULT '' , "
        sSql &= " cfa_version VARCHAR(8) NOT NULL DEFAULT '' , "
        sSql &= " cfa_seq INTEGER NOT NULL DEFAULT 0 , "
        sSql &= " cfa_formname VARCHAR(100) DEFAULT '' , "
        sSql &= " cfa_attrcode VARCHAR(100) DEFAULT '' , "
        sSql &= " cfa_index VARCHAR(3) NOT NULL DEFAULT '', "
        sSql &= " cfa_attrname VARCHAR(100) DEFAULT '' , "
        sSql &= " cfa_type VARCHAR(20) DEFAULT '' , "
        sSql &= " cfa_encoding CHAR(1) DEFAULT '0' , "
        sSql &= " cfa_row INTEGER DEFAULT 0 , "
        sSql &= " cfa_col INTEGER DEFAULT 0 , "
        sSql &= " cfa_size INTEGER DEFAULT 0 , "
        sSql &= " cfa_maxrows INTEGER DEFAULT 0 , "
        sSql &= " cfa_caltype CHAR(1) DEFAULT '' , "
        sSql &= " cfa_calculation VARCHAR(255) DEFAULT '' , "
        sSql &= " cfa_etc1 VARCHAR(255) DEFAULT '' , "
        sSql &= " cfa_etc2 VARCHAR(255) DEFAULT '' , "
        sSql &= " cfa_etc3 VARCHAR(255) DEFAULT '' , "
        sSql &= " cfa_etc4 VARCHAR(255) DEFAULT '' , "
        sSql &= " cfa_etc5 VARCHAR(255) DEFAULT '' , "
        ' Attributes are numbered per form version by cfa_seq. cfa_attrcode is not part of the
        ' key, so one attribute code may appear at several seq values of the same form version.
        sSql &= " PRIMARY KEY (cfa_form, cfa_version, cfa_seq )) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(sSql)
        End If

        DB_EXECUTE(myCon, sSql, DbName)
    End Sub

    Private Sub CertificateSoCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim sSql As String = ""

        If _dataTable Is Nothing Then Return
        Dim rows = _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'")

        If rows.Length = 0 Then

        Else
            ' The presence of cs_yanghan marks this migration as done; a table without it gets the
            ' column and a rebuilt key through three separate statements.
            If FieldExist(DbName, tbName, "cs_yanghan") = False Then

                ' The column is added NOT NULL DEFAULT '0' first, so every existing row holds '0'
                ' before any key that includes the column is built.
                sSql = " ALTER TABLE  " & tbName
                sSql &= " ADD cs_yanghan CHAR(1) NOT NULL DEFAULT '0' AFTER cs_formname "
                DB_EXECUTE(myCon, sSql, DbName)

                ' The old primary key has to be dropped before a new one can be added, since a
                ' table has at most one; between these two statements the table has no primary
                ' key.
                sSql = " ALTER TABLE " & DbName & "." & tbName & " "
                sSql &= " DROP PRIMARY KEY "
                DB_EXECUTE(myCon, sSql, DbName)

                ' Every migrated row has cs_yanghan '0', so rows that differ in cs_form,
                ' cs_attrcode, cs_cfaseq or cs_code remain distinct under the new five-column key.
                sSql = " ALTER TABLE " & DbName & "." & tbName & " "
                sSql &= " ADD CONSTRAINT PRIMARY KEY (cs_form, cs_yanghan, cs_attrcode, cs_cfaseq , cs_code ) "
                DB_EXECUTE(myCon, sSql, DbName)

            End If

        End If

        ' For an existing table this CREATE does nothing. In a new table, cs_yanghan becomes NOT
        ' NULL despite its declaration, because MySQL forces primary key columns to NOT NULL.
        sSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        sSql &= " cs_form VARCHAR(4) NOT NULL DEFAULT '' , "
        sSql &= " cs_formname VARCHAR(100) DEFAULT '' , "
        sSql &= " cs_yanghan CHAR(1) DEFAULT '0' , "
        sSql &= " cs_attrcode VARCHAR(100) NOT NULL DEFAULT '' , "
        sSql &= " cs_attrname VARCHAR(100) DEFAULT '' , "
        sSql &= " cs_cfaseq INTEGER NOT NULL DEFAULT 0 , "
        sSql &= " cs_code VARCHAR(20) NOT NULL DEFAULT '' , "
        sSql &= " cs_name VARCHAR(100) DEFAULT '' , "
        sSql &= " cs_so TEXT , "
        sSql &= " cs_etc1 VARCHAR(255) DEFAULT '' , "
        sSql &= " cs_etc2 VARCHAR(255) DEFAULT '' , "
        sSql &= " cs_etc3 VARCHAR(255) DEFAULT '' , "
        sSql &= " cs_etc4 VARCHAR(255) DEFAULT '' , "
        sSql &= " cs_etc5 VARCHAR(255) DEFAULT '' , "
        sSql &= " PRIMARY KEY (cs_form, cs_yanghan, cs_attrcode, cs_cfaseq , cs_code )) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(sSql)
        End If

        DB_EXECUTE(myCon, sSql, DbName)
    End Sub

    ''사용자별 권한에서 사고서 사용권한 
    Private Sub CerUserAuthCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim sSql As String = ""

        If _dataTable Is Nothing Then Return
        Dim rows = _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'")

        If rows.Length = 0 Then

        Else

            ' 칼럼 존재 체크
            If FieldExist(DbName, tbName, "cua_auth") = False Then
                ' cua_auth is added after cua_seq with default '0', so every existing row starts
                ' at '0' before the backfill below raises some rows.
                sSql = " ALTER TABLE " & tbName
                sSql &= " ADD cua_auth CHAR(1) DEFAULT '0' AFTER cua_seq "
                DB_EXECUTE(myCon, sSql, DbName)

                ' The backfill works on the fixed tables authnew and ceruserauth rather than
                ' tbName. Any exception inside is caught and discarded, which leaves the new
                ' column in place with its default and lets the CREATE step run.
                Try
                    Dim sSqlchk1 As String
                    ' Each user is taken once through GROUP BY, from authnew rows where
                    ' auth_promyung is '제증명' and auth_auth is '1'. The join keeps only users whose
                    ' id also appears as cua_id in ceruserauth.
                    sSqlchk1 = " SELECT auth_user, auth_auth FROM authnew INNER JOIN ceruserauth ON auth_user = cua_id
                                   WHERE auth_promyung = '제증명' 
                                   AND auth_auth = '1' 
                                   GROUP BY auth_user, auth_auth
                                   ORDER BY auth_user "
                    Dim drAuth As DataTable = DB_SELECT(myCon, sSqlchk1, DbName)
                    If drAuth.Rows.Count > 0 Then
                        For Each dr As DataRow In drAuth.Rows
                            Dim sAuth As String = dr("auth_auth")
                            Dim sUser As String = dr("auth_user")
                            ' Each selected user's rows with cua_read '1' and cua_dc other than
                            ' '1' get cua_auth set to the fetched auth_auth, which the filter
                            ' makes '1'; both values are escaped before being inlined. Example:
                            ' user A with one row at cua_dc '0' and one at cua_dc '1' ends with
                            ' cua_auth '1' and '0'.
                            Dim sSqlupd As String = $" UPDATE ceruserauth SET 
                                            cua_auth = '{MySqlHelper.EscapeString(sAuth)}'
                                            WHERE cua_id = '{MySqlHelper.EscapeString(sUser)}' AND cua_read = '1'
                                            AND cua_dc <> '1' "
                            DB_EXECUTE(myCon, sSqlupd, DbName)
                        Next
                    End If
                    drAuth.Dispose()
                Catch ex As Exception

                End Try

            End If

        End If


        ' The key (cua_id, cua_form) holds one permission row per user per form.
        sSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        sSql &= " cua_id VARCHAR(20) NOT NULL , "
        sSql &= " cua_form VARCHAR(4) NOT NULL , "
        sSql &= " cua_formname VARCHAR(100) NOT NULL , "
        sSql &= " cua_seq INTEGER NOT NULL DEFAULT 0 , "
        sSql &= " cua_auth CHAR(1) DEFAULT '' , "
        sSql &= " cua_read CHAR(1) DEFAULT '' , "
        sSql &= " cua_insert CHAR(1) DEFAULT '' , "
        sSql &= " cua_delete CHAR(1) DEFAULT '' , "
        sSql &= " cua_print CHAR(1) DEFAULT '' , "
        sSql &= " cua_certyn CHAR(1) DEFAULT '0' , "
        sSql &= " cua_dc CHAR(1) NOT NULL DEFAULT '0' , "
        sSql &= " cua_inuser VARCHAR(20) DEFAULT '' , "
        sSql &= " cua_upuser VARCHAR(20) DEFAULT '' , "
        sSql &= " cua_dcuser VARCHAR(20) DEFAULT '' , "
        sSql &= " cua_indate VARCHAR(20) NOT NULL DEFAULT '' , "
        sSql &= " cua_update VARCHAR(20) DEFAULT '' , "
        sSql &= " cua_dcdate VARCHAR(20) DEFAULT '' , "
        sSql &= " cua_insign MEDIUMBLOB , "
        sSql &= " cua_upsign MEDIUMBLOB ,  "
        sSql &= " cua_dcsign MEDIUMBLOB , "
        sSql &= " cua_incert TEXT , "
        sSql &= " cua_upcert TEXT , "
        sSql &= " cua_dccert TEXT , "
        sSql &= " cua_etc1 VARCHAR(255) DEFAULT '' , "
        sSql &= " cua_etc2 VARCHAR(255) DEFAULT '' , "
        sSql &= " cua_etc3 VARCHAR(255) DEFAULT '' , "
        sSql &= " cua_etc4 VARCHAR(255) DEFAULT '' , "
        sSql &= " cua_etc5 VARCHAR(255) DEFAULT '' , "
        sSql &= " PRIMARY KEY (cua_id, cua_form)) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(sSql)
        End If

        DB_EXECUTE(myCon, sSql, DbName)
    End Sub

    Private Sub CerListCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim sSql As String = ""

        If _dataTable Is Nothing Then Return
        Dim rows = _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'")

        If rows.Length = 0 Then
        Else
            ' Only cer_balhang is checked. When it is missing, it and cer_comname are added
            ' together in one ALTER, so the pair is handled as a single migration step.
            If FieldExist(DbName, tbName, "cer_balhang") = False Then

                sSql = " ALTER TABLE  " & tbName
                sSql &= " ADD cer_balhang VARCHAR(16) DEFAULT '' AFTER cer_ymd, "
                sSql &= " ADD cer_comname VARCHAR(50) DEFAULT '' AFTER cer_username "
                DB_EXECUTE(myCon, sSql, DbName)

            End If
        End If

        sSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        sSql &= " cer_form VARCHAR(4) NOT NULL DEFAULT '' , "
        sSql &= " cer_num VARCHAR(16) NOT NULL DEFAULT '' , "
        sSql &= " cer_ymd VARCHAR(14) NOT NULL DEFAULT '' , "
        sSql &= " cer_balhang VARCHAR(16) NOT NULL DEFAULT '' , "
        sSql &= " cer_chart VARCHAR(8) DEFAULT '' , "
        sSql &= " cer_suname VARCHAR(50) DEFAULT '' , "
        sSql &= " cer_maesu DOUBLE DEFAULT 0 , "
        sSql &= " cer_jinchal CHAR(10) DEFAULT '' , "
        sSql &= " cer_saup CHAR(2) NOT NULL DEFAULT '' , "
        sSql &= " cer_id VARCHAR(20) DEFAULT '' , "
        sSql &= " cer_username VARCHAR(50) DEFAULT '' , "
        sSql &= " cer_comname VARCHAR(50) DEFAULT '' , "
        sSql &= " cer_etc1 VARCHAR(255) DEFAULT '' , "
        sSql &= " cer_etc2 VARCHAR(255) DEFAULT '' , "
        sSql &= " cer_etc3 VARCHAR(255) DEFAULT '' , "
        sSql &= " cer_etc4 VARCHAR(255) DEFAULT '' , "
        sSql &= " cer_etc5 VARCHAR(255) DEFAULT '' , "
        ' Rows are keyed by form, number and cer_ymd, so the same cer_num may repeat under another
        ' form or another cer_ymd value.
        sSql &= " PRIMARY KEY (cer_form, cer_num, cer_ymd)) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(sSql)
        End If

        DB_EXECUTE(myCon, sSql, DbName)
    End Sub

    Private Sub MainScheduleCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim sSql As String = ""

        If _dataTable Is Nothing Then Return
        Dim rows = _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'")

        ' Existing tables take the Return below without any migration, so columns later added to
        ' this definition reach only new databases.
        If rows.Length = 0 Then

        Else

            Return

        End If

        sSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        ' sc_auto is AUTO_INCREMENT, which MySQL allows only on a key column; here it is the whole
        ' primary key, so the server assigns each row's id.
        sSql &= " sc_auto BIGINT NOT NULL AUTO_INCREMENT , "
        sSql &= " sc_user VARCHAR(50) NOT NULL DEFAULT '' , "
        sSql &= " sc_ymd VARCHAR(8) NOT NULL DEFAULT '' , "
        sSql &= " sc_title VARCHAR(255) DEFAULT '' , "
        sSql &= " sc_neayong TEXT  , "
        sSql &= " sc_sdate VARCHAR(8) DEFAULT '' , "
        sSql &= " sc_edate VARCHAR(8) DEFAULT '' , "
        sSql &= " sc_color VARCHAR(50) DEFAULT '' , "
        sSql &= " sc_chk CHAR(2) DEFAULT '' , "
        sSql &= " sc_etc1 VARCHAR(255) DEFAULT '' , "
        sSql &= " sc_etc2 VARCHAR(255) DEFAULT '' , "
        sSql &= " sc_etc3 VARCHAR(255) DEFAULT '' , "
        sSql &= " sc_etc4 VARCHAR(255) DEFAULT '' , "
        sSql &= " sc_etc5 VARCHAR(255) DEFAULT '' , "
        sSql &= " PRIMARY KEY (sc_auto), "
        ' By the leftmost-prefix rule, scidx serves lookups by sc_user, by sc_user and sc_ymd, or
        ' by all three columns; a lookup on sc_ymd alone cannot use it.
        sSql &= " INDEX scidx (sc_user, sc_ymd, sc_chk) ) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(sSql)
        End If

        DB_EXECUTE(myCon, sSql, DbName)
    End Sub

    Private Sub ProgramNewCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim sSql As String = ""

        If _dataTable Is Nothing Then Return

        Dim rows = _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'")

        If rows.Length = 0 Then
        Else
            ' A table without pro_code is migrated in one ALTER that adds the column after
            ' pro_index and swaps the key. Unlike the cs_ migration, the drop and the add happen
            ' in the same statement.
            If Not FieldExist(DbName, tbName, "pro_code") Then
                sSql = $" ALTER TABLE {DbName}.{tbName} "
                ' Existing rows all receive pro_code '', so rows already distinct on pro_index,
                ' pro_group and pro_subgroup stay distinct under the new four-column key.
                sSql &= " ADD COLUMN pro_code VARCHAR(15) NOT NULL DEFAULT '' AFTER pro_index,
               DROP PRIMARY KEY,
               ADD PRIMARY KEY(pro_index, pro_code, pro_group, pro_subgroup)"
                DB_EXECUTE(myCon, sSql, DbName)
            End If

            ' Existing tables return after this check, so the CREATE below runs only for a table
            ' missing from _dataTable.
            Return

        End If

        sSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        ' pro_index defaults to '2' rather than an empty string, so an insert that omits it stores
        ' '2' in that key column.
        sSql &= " pro_index CHAR(1) NOT NULL DEFAULT '2', "
        sSql &= " pro_code VARCHAR(15) NOT NULL DEFAULT '' , "
        sSql &= " pro_group VARCHAR(100) NOT NULL DEFAULT '' , "
        sSql &= " pro_subgroup VARCHAR(100) NOT NULL DEFAULT '' , "
        sSql &= " pro_myung VARCHAR(100) DEFAULT '' , "
        sSql &= " pro_seq INTEGER DEFAULT 0, "
        sSql &= " pro_groupseq INTEGER DEFAULT 0, "
        sSql &= " pro_subgroupseq INTEGER DEFAULT 0, "
        sSql &= " pro_remark VARCHAR(255) DEFAULT '' , "
        sSql &= " pro_hanbang CHAR(1) DEFAULT '0' , "
        sSql &= " pro_kind CHAR(1) DEFAULT '0' , "
        sSql &= " pro_dismenu CHAR(1) DEFAULT '0' , "
        sSql &= " pro_dislogin CHAR(1) DEFAULT '0' , "
        sSql &= " pro_etc1 VARCHAR(255) DEFAULT '' , "
        sSql &= " pro_etc2 VARCHAR(255) DEFAULT '' , "
        sSql &= " pro_etc3 VARCHAR(255) DEFAULT '' , "
        sSql &= " pro_etc4 VARCHAR(255) DEFAULT '' , "
        sSql &= " pro_etc5 VARCHAR(255) DEFAULT '' , "
        sSql &= " PRIMARY KEY (pro_index, pro_code, pro_group, pro_subgroup), "
        ' proIdx is separate from the primary key and lists pro_seq, pro_groupseq, pro_subgroupseq
        ' in that order, so it serves lookups or sorts that lead with pro_seq.
        sSql &= " INDEX proIdx (pro_seq, pro_groupseq, pro_subgroupseq) ) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(sSql)
        End If

        DB_EXECUTE(myCon, sSql, DbName)
    End Sub

End Class
