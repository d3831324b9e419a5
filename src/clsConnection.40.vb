' Creates or upgrades MySQL tables for five table layouts, one method per layout, with table names
' supplied by the caller. Each method looks up the database and table pair in the shared
' _dataTable. No match means the table is new, so a single CREATE TABLE IF NOT EXISTS with the
' full current layout is built. A match means the table exists, so only the ALTER steps whose
' column, column-type or index check fails are run, and the method then returns. Every statement
' is run through DB_EXECUTE with DbName, and when WSREC.DBEtc is "4" the CREATE text is first
' passed to _dbEngineService.AppendEngineQuery.
Imports MySql.Data.MySqlClient
Imports cspVarSetup.clsVarSetup
Imports ConvenientLib.clsConvenientLib

Partial Public Class clsConnection
    ''' <summary>
    ''' Builds or upgrades a sy_ table. An existing table gets its upgrade steps in a fixed order,
    ''' and each step is guarded by a check. A new table gets a CREATE whose column list already
    ''' contains everything those steps would add.
    ''' </summary>
    Public Sub SyCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim sSql As String = ""
        ' The existing-or-new decision depends entirely on _dataTable, so when it has not been
        ' loaded the method does nothing instead of guessing.
        If _dataTable Is Nothing Then Exit Sub
        ' DbName and tbName are placed inside single quotes in the filter expression. Any matching
        ' row means the table already exists, and the rows themselves are never read.
        Dim dRs As DataRow() = _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'")
        ' The empty branch is intentional: a table with no catalog row falls past the whole
        ' upgrade block to the CREATE statement below.
        If dRs.Length = 0 Then
        Else
            ' An existing sy_docccert column is renamed to sy_doccert, keeping its TEXT type. This
            ' check runs before the sy_insign batch below, which also adds sy_doccert.
            If FieldExist(DbName, tbName, "sy_docccert") Then
                sSql = " ALTER TABLE " + DbName + "." + tbName + " "
                sSql = sSql + " CHANGE sy_docccert sy_doccert TEXT "
                DB_EXECUTE(myCon, sSql, DbName)
            End If

            ' sy_insign acts as the marker for the whole batch below. All of those columns are
            ' added in one ALTER statement, so if sy_insign is present the rest were added with
            ' it.
            If Not FieldExist(DbName, tbName, "sy_insign") Then
                sSql = " ALTER TABLE " + DbName + "." + tbName + " "
                ' The primary key is dropped and re-added within the same statement, and the new
                ' index is built over sy_dc, which this same statement adds. Splitting the
                ' statement would leave the index pointing at a missing column.
                sSql = sSql + " DROP PRIMARY KEY,"
                sSql = sSql + " ADD sy_dc VARCHAR(1) NOT NULL DEFAULT '0', "
                sSql = sSql + " ADD sy_ogu VARCHAR(1) DEFAULT '', "
                sSql = sSql + " ADD sy_owecode VARCHAR(2) DEFAULT '', "
                sSql = sSql + " ADD sy_oilto DOUBLE DEFAULT 0, "
                sSql = sSql + " ADD sy_ohaesu INTEGER DEFAULT 0, "
                sSql = sSql + " ADD sy_ochongto INTEGER DEFAULT 0, "
                sSql = sSql + " ADD sy_oyongbup VARCHAR(100) DEFAULT '', "
                sSql = sSql + " ADD sy_osimya VARCHAR(1) DEFAULT '', "
                sSql = sSql + " ADD sy_ogonghyu VARCHAR(1) DEFAULT '', "
                sSql = sSql + " ADD sy_ostat VARCHAR(1) DEFAULT '', "
                sSql = sSql + " ADD sy_ogschk VARCHAR(1) DEFAULT '', "
                sSql = sSql + " ADD sy_oextendcode VARCHAR(150) DEFAULT '', "
                sSql = sSql + " ADD sy_ochamgo VARCHAR(255) DEFAULT '', "
                sSql = sSql + " ADD sy_ogiwang VARCHAR(1) DEFAULT '0', "
                sSql = sSql + " ADD sy_odpgubun VARCHAR(2) DEFAULT '', "
                sSql = sSql + " ADD sy_odpcode VARCHAR(2) DEFAULT '', "
                sSql = sSql + " ADD sy_osend VARCHAR(1) DEFAULT '', "
                sSql = sSql + " ADD sy_docdate VARCHAR(20) DEFAULT '', "
                sSql = sSql + " ADD sy_dcdate VARCHAR(20) DEFAULT '', "
                sSql = sSql + " ADD sy_docuser VARCHAR(20) DEFAULT '', "
                sSql = sSql + " ADD sy_dcuser VARCHAR(20) DEFAULT '', "
                sSql = sSql + " ADD sy_insign MEDIUMBLOB, "
                sSql = sSql + " ADD sy_docsign MEDIUMBLOB, "
                sSql = sSql + " ADD sy_upsign MEDIUMBLOB, "
                sSql = sSql + " ADD sy_dcsign MEDIUMBLOB, "
                sSql = sSql + " ADD sy_incert TEXT, "
                sSql = sSql + " ADD sy_doccert TEXT, "
                sSql = sSql + " ADD sy_upcert TEXT, "
                sSql = sSql + " ADD sy_dccert TEXT, "
                sSql = sSql + " ADD sy_etc6 VARCHAR(255) DEFAULT '', "
                sSql = sSql + " ADD sy_etc7 VARCHAR(255) DEFAULT '', "
                sSql = sSql + " ADD sy_etc8 VARCHAR(255) DEFAULT '', "
                sSql = sSql + " ADD sy_etc9 VARCHAR(255) DEFAULT '', "
                sSql = sSql + " ADD sy_etc10 VARCHAR(255) DEFAULT '', "
                ' The key columns are the same ones used in the CREATE below, so an upgraded table
                ' and a newly created one end up with the same key and index.
                sSql = sSql + " ADD PRIMARY KEY ( sy_jyauto, sy_gubun, sy_time ), "
                sSql = sSql + " ADD INDEX emrsyindex1 ( sy_saup, sy_weibgu, sy_chart, sy_yuhyung, sy_jinchal, sy_ymd, sy_gubun, sy_time, sy_dup, sy_dc ) "
                DB_EXECUTE(myCon, sSql, DbName)
            End If

            ' The batch above adds sy_odpcode as VARCHAR(2), while the CREATE uses VARCHAR(5).
            ' Because this step runs after the batch, a table upgraded in a single pass still ends
            ' up with VARCHAR(5).
            If Not FieldTypeExist(DbName, tbName, "sy_odpcode", "VARCHAR(5)") Then
                ' Unlike the steps above, the table name is not qualified with DbName here. MySQL
                ' therefore resolves it in whichever database is current on the connection during
                ' DB_EXECUTE.
                sSql = " ALTER TABLE " + tbName
                sSql = sSql + " CHANGE sy_odpcode sy_odpcode VARCHAR(5) DEFAULT '' "
                DB_EXECUTE(myCon, sSql, DbName)
            End If

            ' MODIFY replaces the whole column definition. After this step sy_yscode is
            ' VARCHAR(20) NOT NULL and carries no DEFAULT clause.
            If Not FieldTypeExist(DbName, tbName, "sy_yscode", "VARCHAR(20)") Then
                sSql = " ALTER TABLE " + tbName + " "
                sSql = sSql + " MODIFY sy_yscode VARCHAR(20) NOT NULL "
                DB_EXECUTE(myCon, sSql, DbName)
            End If

            ' sy_bubcode is the marker for this second batch. AFTER sy_jcode places it at the same
            ' position it has in the CREATE list, and sy_etc11 to sy_etc30 are appended at the
            ' end.
            If Not FieldExist(DbName, tbName, "sy_bubcode") Then
                ' This is an interpolated multi-line string, so the line breaks and indentation
                ' become part of the SQL text, which MySQL treats as whitespace.
                sSql = $"
                            ALTER TABLE {tbName}
                            ADD COLUMN sy_bubcode VARCHAR(2) NOT NULL AFTER sy_jcode,
                            ADD COLUMN sy_etc11 VARCHAR(255) NOT NULL,
                            ADD COLUMN sy_etc12 VARCHAR(255) NOT NULL,
                            ADD COLUMN sy_etc13 VARCHAR(255) NOT NULL,
                            ADD COLUMN sy_etc14 VARCHAR(255) NOT NULL,
                            ADD COLUMN sy_etc15 VARCHAR(255) NOT NULL,
                            ADD COLUMN sy_etc16 VARCHAR(255) NOT NULL,
                            ADD COLUMN sy_etc17 VARCHAR(255) NOT NULL,
                            ADD COLUMN sy_etc18 VARCHAR(255) NOT NULL,            
                            ADD COLUMN sy_etc19 VARCHAR(255) NOT NULL,
                            ADD COLUMN sy_etc20 VARCHAR(255) NOT NULL,
                            ADD COLUMN sy_etc21 VARCHAR(255) NOT NULL,
                            ADD COLUMN sy_etc22 VARCHAR(255) NOT NULL,
                            ADD COLUMN sy_etc23 VARCHAR(255) NOT NULL,
                            ADD COLUMN sy_etc24 VARCHAR(255) NOT NULL,
                            ADD COLUMN sy_etc25 VARCHAR(255) NOT NULL,
                            ADD COLUMN sy_etc26 VARCHAR(50) NOT NULL,
                            ADD COLUMN sy_etc27 VARCHAR(50) NOT NULL,
                            ADD COLUMN sy_etc28 VARCHAR(50) NOT NULL,
                            ADD COLUMN sy_etc29 VARCHAR(50) NOT NULL,
                            ADD COLUMN sy_etc30 VARCHAR(50) NOT NULL"
                DB_EXECUTE(myCon, sSql, DbName)
            End If
            ' sy_jgubun is the newest column and is checked on its own, so tables that already
            ' have sy_bubcode still receive it.
            If Not FieldExist(DbName, tbName, "sy_jgubun") Then
                sSql = $"
                            ALTER TABLE {tbName}
                            ADD COLUMN sy_jgubun VARCHAR(10) NOT NULL"
                DB_EXECUTE(myCon, sSql, DbName)
            End If
            ' Returning here means an existing table never reaches the CREATE statement, even
            ' after every upgrade step has been skipped.
            Exit Sub
        End If
        ' The column list here is the final shape, including every column the upgrade branch can
        ' add. A new table therefore needs no ALTER afterwards.
        sSql = " CREATE TABLE IF NOT EXISTS " + DbName + "." + tbName + " ( "
        sSql = sSql & " sy_jyauto BIGINT NOT NULL, "
        sSql = sSql & " sy_saup VARCHAR(2) NOT NULL, "
        sSql = sSql & " sy_weibgu VARCHAR(1) NOT NULL, "
        sSql = sSql & " sy_chart VARCHAR(8) NOT NULL, "
        sSql = sSql & " sy_yuhyung  VARCHAR(2) NOT NULL, "
        sSql = sSql & " sy_jinchal VARCHAR(2) NOT NULL, "
        sSql = sSql & " sy_dd VARCHAR(2) NOT NULL, "
        sSql = sSql & " sy_ymd VARCHAR(8) NOT NULL, "
        sSql = sSql & " sy_gubun VARCHAR(1) NOT NULL, "
        sSql = sSql & " sy_time VARCHAR(14) NOT NULL, "
        sSql = sSql & " sy_dup INTEGER NOT NULL, "
        sSql = sSql & " sy_yscode VARCHAR(20) DEFAULT '', "
        sSql = sSql & " sy_myung VARCHAR(255) DEFAULT '', "
        sSql = sSql & " sy_gu VARCHAR(1) DEFAULT '', "
        sSql = sSql & " sy_wecode VARCHAR(2) DEFAULT '', "
        sSql = sSql & " sy_hcode VARCHAR(2) DEFAULT '', "
        sSql = sSql & " sy_mcode VARCHAR(2) DEFAULT '', "
        sSql = sSql & " sy_danga DOUBLE DEFAULT 0, "
        sSql = sSql & " sy_jumsu DOUBLE DEFAULT 0, "
        sSql = sSql & " sy_ilto DOUBLE DEFAULT 0, "
        sSql = sSql & " sy_haesu INTEGER DEFAULT 0, "
        sSql = sSql & " sy_chongto INTEGER DEFAULT 0, "
        sSql = sSql & " sy_htoyak DOUBLE DEFAULT 0, "
        sSql = sSql & " sy_yongbup VARCHAR(100) DEFAULT '', "
        sSql = sSql & " sy_simya VARCHAR(1) DEFAULT '', "
        sSql = sSql & " sy_extendcode VARCHAR(23) DEFAULT '', "
        sSql = sSql & " sy_gyobu INTEGER DEFAULT 0, "
        sSql = sSql & " sy_kumak DOUBLE DEFAULT 0, "
        sSql = sSql & " sy_gumymd VARCHAR(8) DEFAULT '', "
        sSql = sSql & " sy_changeymd VARCHAR(8) DEFAULT '', "
        sSql = sSql & " sy_gschk VARCHAR(1) DEFAULT '', "
        sSql = sSql & " sy_username VARCHAR(20) DEFAULT '', "
        sSql = sSql & " sy_deletetime VARCHAR(14) DEFAULT '', "
        sSql = sSql & " sy_deleteuser VARCHAR(10) DEFAULT '', "
        sSql = sSql & " sy_etc1 VARCHAR(255) DEFAULT '', "
        sSql = sSql & " sy_etc2 VARCHAR(255) DEFAULT '', "
        sSql = sSql & " sy_etc3 VARCHAR(255) DEFAULT '', "
        sSql = sSql & " sy_giwang VARCHAR(1) DEFAULT '0', "
        sSql = sSql & " sy_dpgubun VARCHAR(2) DEFAULT '', "
        sSql = sSql & " sy_sutakgu VARCHAR(2) DEFAULT '', "
        sSql = sSql & " sy_sutakkiho VARCHAR(8) DEFAULT '', "
        sSql = sSql & " sy_send VARCHAR(1) DEFAULT '', "
        sSql = sSql & " sy_bcode VARCHAR(2) DEFAULT '', "
        sSql = sSql & " sy_jcode VARCHAR(2) DEFAULT '', "
        sSql = sSql & " sy_bubcode VARCHAR(2) NOT NULL, "
        sSql = sSql & " sy_chamgo VARCHAR(255) DEFAULT '', "
        sSql = sSql & " sy_bs VARCHAR(1) DEFAULT '0', "
        sSql = sSql & " sy_rilto DOUBLE DEFAULT 0, "
        sSql = sSql & " sy_milto DOUBLE DEFAULT 0, "
        sSql = sSql & " sy_lilto DOUBLE DEFAULT 0, "
        sSql = sSql & " sy_dilto DOUBLE DEFAULT 0, "
        sSql = sSql & " sy_bilto DOUBLE DEFAULT 0, "
        sSql = sSql & " sy_ybchasu VARCHAR(10) DEFAULT '', "
        sSql = sSql & " sy_etc4 VARCHAR(255) DEFAULT '', "
        sSql = sSql & " sy_etc5 VARCHAR(255) DEFAULT '', "
        ' sy_dc defaults to '0' and is the last column of emrsyindex1.
        sSql = sSql & " sy_dc VARCHAR(1) NOT NULL DEFAULT '0', "
        sSql = sSql & " sy_ogu VARCHAR(1) DEFAULT '', "
        sSql = sSql & " sy_owecode VARCHAR(2) DEFAULT '', "
        sSql = sSql & " sy_oilto DOUBLE DEFAULT 0, "
        sSql = sSql & " sy_ohaesu INTEGER DEFAULT 0, "
        sSql = sSql & " sy_ochongto INTEGER DEFAULT 0, "
        sSql = sSql & " sy_oyongbup VARCHAR(100) DEFAULT '', "
        sSql = sSql & " sy_osimya VARCHAR(1) DEFAULT '', "
        sSql = sSql & " sy_ogonghyu VARCHAR(1) DEFAULT '', "
        sSql = sSql & " sy_ostat VARCHAR(1) DEFAULT '', "
        sSql = sSql & " sy_ogschk VARCHAR(1) DEFAULT '', "
        sSql = sSql & " sy_oextendcode VARCHAR(150) DEFAULT '', "
        sSql = sSql & " sy_ochamgo VARCHAR(255) DEFAULT '', "
        sSql = sSql & " sy_ogiwang VARCHAR(1) DEFAULT '0', "
        sSql = sSql & " sy_odpgubun VARCHAR(2) DEFAULT '', "
        sSql = sSql & " sy_odpcode VARCHAR(5) DEFAULT '', "
        sSql = sSql & " sy_osend VARCHAR(1) DEFAULT '', "
        sSql = sSql & " sy_docdate VARCHAR(20) DEFAULT '', "
        sSql = sSql & " sy_dcdate VARCHAR(20) DEFAULT '', "
        sSql = sSql & " sy_docuser VARCHAR(20) DEFAULT '', "
        sSql = sSql & " sy_dcuser VARCHAR(20) DEFAULT '', "
        sSql = sSql & " sy_insign MEDIUMBLOB, "
        sSql = sSql & " sy_docsign MEDIUMBLOB, "
        sSql = sSql & " sy_upsign MEDIUMBLOB, "
        sSql = sSql & " sy_dcsign MEDIUMBLOB, "
        sSql = sSql & " sy_incert TEXT, "
        sSql = sSql & " sy_doccert TEXT, "
        sSql = sSql & " sy_upcert TEXT, "
        sSql = sSql & " sy_dccert TEXT, "
        sSql = sSql & " sy_etc6 VARCHAR(255) DEFAULT '', "
        sSql = sSql & " sy_etc7 VARCHAR(255) DEFAULT '', "
        sSql = sSql & " sy_etc8 VARCHAR(255) DEFAULT '', "
        sSql = sSql & " sy_etc9 VARCHAR(255) DEFAULT '', "
        ' This literal continues across several source lines and ends in a comma. That comma is
        ' what lets the PRIMARY KEY clause appended next follow sy_jgubun.
        sSql = sSql & " sy_etc10 VARCHAR(255) DEFAULT '', 
                                 sy_etc11 VARCHAR(255) NOT NULL,
                                 sy_etc12 VARCHAR(255) NOT NULL,
                                 sy_etc13 VARCHAR(255) NOT NULL,
                                 sy_etc14 VARCHAR(255) NOT NULL,
                                 sy_etc15 VARCHAR(255) NOT NULL,
                                 sy_etc16 VARCHAR(255) NOT NULL,
                                 sy_etc17 VARCHAR(255) NOT NULL,
                                 sy_etc18 VARCHAR(255) NOT NULL,            
                                 sy_etc19 VARCHAR(255) NOT NULL,
                                 sy_etc20 VARCHAR(255) NOT NULL,
                                 sy_etc21 VARCHAR(255) NOT NULL,
                                 sy_etc22 VARCHAR(255) NOT NULL,
                                 sy_etc23 VARCHAR(255) NOT NULL,
                                 sy_etc24 VARCHAR(255) NOT NULL,
                                 sy_etc25 VARCHAR(255) NOT NULL,
                                 sy_etc26 VARCHAR(50) NOT NULL,
                                 sy_etc27 VARCHAR(50) NOT NULL,
                                 sy_etc28 VARCHAR(50) NOT NULL,
                                 sy_etc29 VARCHAR(50) NOT NULL,
                                 sy_etc30 VARCHAR(50) NOT NULL,
                                 sy_jgubun VARCHAR(10) NOT NULL,"
        sSql = sSql & " PRIMARY KEY ( sy_jyauto, sy_gubun, sy_time ), "
        ' The doubled closing parenthesis ends both the index column list and the CREATE column
        ' list.
        sSql = sSql & " INDEX emrsyindex1 ( sy_saup, sy_weibgu, sy_chart, sy_yuhyung, sy_jinchal, sy_ymd, sy_gubun, sy_time, sy_dup, sy_dc )) "
        ' The statement is passed to _dbEngineService.AppendEngineQuery before it is run, and only
        ' when WSREC.DBEtc equals "4"; otherwise only DB_EXECUTE sees it.
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(sSql)
        DB_EXECUTE(myCon, sSql, DbName)
    End Sub
    ''' <summary>
    ''' Builds or upgrades an ad_ table. The upgrade branch changes the key from the old columns to
    ''' a surrogate AUTO_INCREMENT column, fills the new ad_index from ad_bscode, and adds three
    ''' secondary indexes, each guarded by its own IndexExist check.
    ''' </summary>
    Public Sub AddOrderCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim sSql As String = ""
        If _dataTable Is Nothing Then Exit Sub
        Dim dRs As DataRow() = _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'")
        If dRs.Length = 0 Then
        Else
            ' ad_dc is the marker for the key conversion. All the columns in this statement arrive
            ' together, so if ad_dc is present the conversion already happened.
            If Not FieldExist(DbName, tbName, "ad_dc") Then
                sSql = " ALTER TABLE " + DbName + "." + tbName + " "
                sSql = sSql + " DROP PRIMARY KEY, "
                ' Both columns are added with FIRST, applied in order: ad_index goes first, and
                ' then ad_auto is placed in front of it. The result matches the CREATE order, with
                ' ad_auto first and ad_index second.
                sSql = sSql + " ADD ad_index VARCHAR(2) NOT NULL DEFAULT '00' FIRST, "
                ' MySQL requires an AUTO_INCREMENT column to be a key. The ADD PRIMARY KEY (
                ' ad_auto ) in this same statement satisfies that, and existing rows are numbered
                ' as the column is added.
                sSql = sSql + " ADD ad_auto BIGINT NOT NULL AUTO_INCREMENT FIRST, "
                sSql = sSql + " ADD ad_message TEXT, "
                sSql = sSql + " ADD ad_dc VARCHAR(1) NOT NULL DEFAULT '0', "
                sSql = sSql + " ADD ad_indate VARCHAR(20) NOT NULL, "
                sSql = sSql + " ADD ad_dcdate VARCHAR(20) NOT NULL, "
                sSql = sSql + " ADD ad_dcuser VARCHAR(20) NOT NULL, "
                sSql = sSql + " ADD ad_etc1 VARCHAR(255) NOT NULL, "
                sSql = sSql + " ADD ad_etc2 VARCHAR(255) NOT NULL, "
                sSql = sSql + " ADD ad_etc3 VARCHAR(255) NOT NULL, "
                sSql = sSql + " ADD ad_etc4 VARCHAR(255) NOT NULL, "
                sSql = sSql + " ADD ad_etc5 VARCHAR(255) NOT NULL, "
                sSql = sSql + " ADD PRIMARY KEY ( ad_auto ), "
                sSql = sSql + " ADD INDEX emradkey ( ad_index, ad_chart, ad_ymd ) "
                DB_EXECUTE(myCon, sSql, DbName)
                ' This runs only after the ALTER, because ad_index does not exist until then. Rows
                ' whose ad_bscode is two characters long copy it into ad_index, so 'AB' becomes
                ' 'AB'. A three-character code such as 'ABC' fails the LENGTH test and keeps the
                ' default '00'.
                sSql = " UPDATE " + DbName + "." + tbName + " SET "
                sSql = sSql + " ad_index = ad_bscode "
                sSql = sSql + " WHERE LENGTH(ad_bscode) = 2 "
                DB_EXECUTE(myCon, sSql, DbName)
            End If

            ' Only adindex01 is checked, but this statement adds both adindex01 and adindex02, so
            ' the two are treated as a pair.
            If Not IndexExist(DbName, tbName, "adindex01") Then
                ' The table name is unqualified, so it resolves against the connection's current
                ' database rather than DbName.
                sSql = $"
                ALTER table {tbName}
                ADD INDEX adindex01(ad_ymd, ad_chart, ad_index),
                ADD INDEX adindex02(ad_indate, ad_chart, ad_index)"
                DB_EXECUTE(myCon, sSql, DbName)
            End If
            ' emradindex_00 has its own check so it can be added to tables that already have the
            ' adindex pair.
            If Not IndexExist(DbName, tbName, "emradindex_00") Then
                sSql = $"
        ALTER TABLE {tbName} 
        ADD INDEX emradindex_00 ( ad_index, ad_chk, ad_bscode, ad_ymd ) "
                DB_EXECUTE(myCon, sSql, DbName)
            End If
            Exit Sub
        End If
        ' A new table gets ad_auto as its primary key from the start, so the conversion and
        ' ad_index backfill above never apply to it.
        sSql = " CREATE TABLE IF NOT EXISTS " + DbName + "." + tbName + " ( "
        sSql = sSql + " ad_auto BIGINT NOT NULL AUTO_INCREMENT, "
        sSql = sSql + " ad_index VARCHAR(2) NOT NULL DEFAULT '00', "
        sSql = sSql + " ad_chart VARCHAR(8) NOT NULL, "
        sSql = sSql + " ad_ymd VARCHAR(8) NOT NULL, "
        sSql = sSql + " ad_bscode VARCHAR(9) NOT NULL, "
        sSql = sSql + " ad_jinchal VARCHAR(2) DEFAULT '', "
        sSql = sSql + " ad_chk VARCHAR(1) DEFAULT '', "
        sSql = sSql + " ad_time VARCHAR(4) DEFAULT '', "
        sSql = sSql + " ad_suname VARCHAR(50) DEFAULT '', "
        sSql = sSql + " ad_username VARCHAR(20) DEFAULT '', "
        sSql = sSql + " ad_message TEXT, "
        sSql = sSql + " ad_dc VARCHAR(1) NOT NULL DEFAULT '0', "
        sSql = sSql + " ad_indate VARCHAR(20) NOT NULL, "
        sSql = sSql + " ad_dcdate VARCHAR(20) NOT NULL, "
        sSql = sSql + " ad_dcuser VARCHAR(20) NOT NULL, "
        sSql = sSql + " ad_etc1 VARCHAR(255) NOT NULL, "
        sSql = sSql + " ad_etc2 VARCHAR(255) NOT NULL, "
        sSql = sSql + " ad_etc3 VARCHAR(255) NOT NULL, "
        sSql = sSql + " ad_etc4 VARCHAR(255) NOT NULL, "
        sSql = sSql + " ad_etc5 VARCHAR(255) NOT NULL, "
        sSql = sSql + " PRIMARY KEY ( ad_auto ), "
        ' All four secondary indexes from the upgrade branch are declared here, so a new table
        ' passes every IndexExist check in the upgrade branch.
        sSql = sSql + " 
                INDEX emradkey ( ad_index, ad_chart, ad_ymd ),
                INDEX adindex01(ad_ymd, ad_chart, ad_index),
                INDEX adindex02(ad_indate, ad_chart, ad_index),
                INDEX emradindex_00 ( ad_index, ad_chk, ad_bscode, ad_ymd )
                ) "
        ' The CREATE text is passed to _dbEngineService.AppendEngineQuery only when WSREC.DBEtc
        ' equals "4", and it is executed through DB_EXECUTE in every case.
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(sSql)
        DB_EXECUTE(myCon, sSql, DbName)
    End Sub
    ''' <summary>
    ''' Builds a jy_ table keyed on the day column jy_dd. The only upgrade for an existing table is
    ''' widening jy_yscode.
    ''' </summary>
    Private Sub ReJyCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim sSql As String = ""
        If _dataTable Is Nothing Then Exit Sub
        Dim dRs As DataRow() = _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'")
        If dRs.Length = 0 Then
        Else
            ' The type check compares against "VARCHAR(20)". Once the MODIFY has run, later calls
            ' skip this step.
            If Not FieldTypeExist(DbName, tbName, "jy_yscode", "VARCHAR(20)") Then
                ' The table name is unqualified, so MySQL resolves it in the connection's current
                ' database.
                sSql = " ALTER TABLE " + tbName + " "
                sSql = sSql + " MODIFY jy_yscode VARCHAR(20) NOT NULL "
                DB_EXECUTE(myCon, sSql, DbName)
            End If
            Exit Sub
        End If
        ' The numeric columns jy_ilto, jy_haesu and jy_chongto are DOUBLE with no default, unlike
        ' the INTEGER counterparts in the sy_ layout, and so they stay NULL unless a value is
        ' written.
        sSql = " CREATE TABLE IF NOT EXISTS " + DbName + "." + tbName + " ( "
        sSql = sSql & " jy_saup VARCHAR(2) NOT NULL, "
        sSql = sSql & " jy_weibgu VARCHAR(1) NOT NULL, "
        sSql = sSql & " jy_chart VARCHAR(8) NOT NULL, "
        sSql = sSql & " jy_yuhyung VARCHAR(2) NOT NULL, "
        sSql = sSql & " jy_jinchal VARCHAR(2) NOT NULL, "
        sSql = sSql & " jy_dd VARCHAR(2) NOT NULL, "
        sSql = sSql & " jy_dup INTEGER NOT NULL, "
        sSql = sSql & " jy_yscode VARCHAR(20) DEFAULT '', "
        sSql = sSql & " jy_myung VARCHAR(255) DEFAULT '', "
        sSql = sSql & " jy_yongbup VARCHAR(100) DEFAULT '', "
        sSql = sSql & " jy_ilto DOUBLE, "
        sSql = sSql & " jy_haesu DOUBLE, "
        sSql = sSql & " jy_chongto DOUBLE, "
        sSql = sSql & " jy_extendcode VARCHAR(23) DEFAULT '', "
        sSql = sSql & " jy_hcode VARCHAR(2) DEFAULT '', "
        sSql = sSql & " jy_mcode VARCHAR(2) DEFAULT '', "
        sSql = sSql & " jy_dup1 INTEGER, "
        ' jy_dd is part of the key, so rows for the same chart, visit and sequence number can
        ' coexist when their jy_dd values differ.
        sSql = sSql & " PRIMARY KEY ( jy_saup, jy_weibgu, jy_chart, jy_yuhyung, jy_jinchal, jy_dd, jy_dup ), "
        sSql = sSql & " INDEX JyIndex ( jy_chart, jy_dd, jy_hcode, jy_mcode )) "
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(sSql)
        DB_EXECUTE(myCon, sSql, DbName)
    End Sub
    ''' <summary>
    ''' Has the same layout and upgrade as ReJyCreate but without jy_dd, so every key and index
    ''' lookup here works without the day column.
    ''' </summary>
    Private Sub ReJy1Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim sSql As String = ""
        If _dataTable Is Nothing Then Exit Sub
        Dim dRs As DataRow() = _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'")
        If dRs.Length = 0 Then
        Else
            If Not FieldTypeExist(DbName, tbName, "jy_yscode", "VARCHAR(20)") Then
                sSql = " ALTER TABLE " + tbName + " "
                sSql = sSql + " MODIFY jy_yscode VARCHAR(20) NOT NULL "
                DB_EXECUTE(myCon, sSql, DbName)
            End If
            Exit Sub
        End If
        sSql = " CREATE TABLE IF NOT EXISTS " + DbName + "." + tbName + " ( "
        sSql = sSql & " jy_saup VARCHAR(2) NOT NULL, "
        sSql = sSql & " jy_weibgu VARCHAR(1) NOT NULL, "
        sSql = sSql & " jy_chart VARCHAR(8) NOT NULL, "
        sSql = sSql & " jy_yuhyung VARCHAR(2) NOT NULL, "
        sSql = sSql & " jy_jinchal VARCHAR(2) NOT NULL, "
        sSql = sSql & " jy_dup INTEGER NOT NULL, "
        sSql = sSql & " jy_yscode VARCHAR(20) DEFAULT '', "
        sSql = sSql & " jy_myung VARCHAR(255) DEFAULT '', "
        sSql = sSql & " jy_yongbup VARCHAR(100) DEFAULT '', "
        sSql = sSql & " jy_ilto DOUBLE, "
        sSql = sSql & " jy_haesu DOUBLE, "
        sSql = sSql & " jy_chongto DOUBLE, "
        sSql = sSql & " jy_extendcode VARCHAR(23) DEFAULT '', "
        sSql = sSql & " jy_hcode VARCHAR(2) DEFAULT '', "
        sSql = sSql & " jy_mcode VARCHAR(2) DEFAULT '', "
        sSql = sSql & " jy_dup1 INTEGER, "
        ' Without jy_dd the key is one column shorter. Two rows with the same chart, visit fields
        ' and jy_dup cannot coexist here, although they could in the ReJyCreate layout.
        sSql = sSql & " PRIMARY KEY ( jy_saup, jy_weibgu, jy_chart, jy_yuhyung, jy_jinchal, jy_dup ), "
        ' JyIndex leaves out jy_dd here as well and covers only chart, jy_hcode and jy_mcode.
        sSql = sSql & " INDEX JyIndex ( jy_chart, jy_hcode, jy_mcode )) "
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(sSql)
        DB_EXECUTE(myCon, sSql, DbName)
    End Sub
    ''' <summary>
    ''' Builds a jc_ table holding one TEXT note per keyed date and sequence. There are no upgrade
    ''' steps, so an existing table is never altered.
    ''' </summary>
    Private Sub ReJcCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim sSql As String = ""
        If _dataTable Is Nothing Then Exit Sub
        Dim dRs As DataRow() = _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'")
        ' Any catalog row for this pair ends the method immediately. Only a pair missing from
        ' _dataTable reaches the CREATE below.
        If dRs.Length = 0 Then
        Else
            Exit Sub
        End If
        sSql = " CREATE TABLE IF NOT EXISTS " + DbName + "." + tbName + " ( "
        sSql = sSql & " jc_saup VARCHAR(2) NOT NULL, "
        sSql = sSql & " jc_weibgu VARCHAR(1) NOT NULL, "
        sSql = sSql & " jc_chart VARCHAR(8) NOT NULL, "
        sSql = sSql & " jc_yuhyung VARCHAR(2) NOT NULL , "
        sSql = sSql & " jc_jinchal VARCHAR(2) NOT NULL, "
        sSql = sSql & " jc_ymd VARCHAR(8) NOT NULL, "
        sSql = sSql & " jc_dup INTEGER NOT NULL, "
        sSql = sSql & " jc_chamgo TEXT, "
        ' jc_ymd and jc_dup complete the key, so the same chart and visit can hold several notes
        ' for each date.
        sSql = sSql & " PRIMARY KEY ( jc_saup, jc_weibgu, jc_chart, jc_yuhyung, jc_jinchal,  jc_ymd , jc_dup )) "
        ' The CREATE text is passed to _dbEngineService.AppendEngineQuery only when WSREC.DBEtc
        ' equals "4", and DB_EXECUTE runs it in every case.
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(sSql)
        DB_EXECUTE(myCon, sSql, DbName)
    End Sub

End Class
