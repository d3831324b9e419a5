' Creates or upgrades MySQL tables inside a named database, one public method per table layout.
' Each method takes an open connection, a database name and a table name, and looks for that pair
' in the database and table-name columns of _dataTable; a missing row is treated as a missing
' table. With no row, a CREATE TABLE with the full current layout is built, handed to
' _dbEngineService when WSREC.DBEtc is "4", and run through DB_EXECUTE. With a row, a chain of
' steps each asks FieldExist, FieldTypeExist or IndexExist and issues an ALTER only when the
' change is still missing, so repeated calls settle on the same layout. _dataTable must be filled
' before any call, and BhLogCreate needs the bh table to exist because it seeds a new log from it.
Imports MySql.Data.MySqlClient
Imports pelnodexVarSetup
Imports ConvenientLib

Partial Public Class clsConnection

#Region "WjCreate"
    ''' <summary>
    ''' Brings the wj table to its current layout. The CREATE text and the upgrade chain describe
    ''' the same end state, so a column added to one must also be added to the other, or new and
    ''' upgraded tables will differ.
    ''' </summary>
    Public Sub WjCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim QuerySet As String = ""

        ' With no lookup table there is no way to choose between create and upgrade, so nothing is
        ' created or altered and the call returns quietly.
        If _dataTable Is Nothing Then Exit Sub

        ' Zero matching rows selects the CREATE branch and any match selects the upgrade branch;
        ' the filter compares exact strings, so the names must be spelled as stored in _dataTable.
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
            ' IF NOT EXISTS makes this harmless when the table exists but _dataTable has no row
            ' for it; that table is then left unchanged and none of the upgrade steps run on this
            ' call. wjsunameindex is needed besides emrwjindex because emrwjindex leads with
            ' wj_chart and cannot serve lookups on wj_suname alone.
            QuerySet = $"
                CREATE TABLE IF NOT EXISTS {DbName}.{tbName} (
                wj_auto BIGINT NOT NULL AUTO_INCREMENT,
                wj_chart VARCHAR(8) NOT NULL,
                wj_suname VARCHAR(50) DEFAULT '',
                wj_csuname VARCHAR(50) DEFAULT '',
                wj_jumin VARCHAR(48) DEFAULT '',
                wj_tel VARCHAR(15) DEFAULT '',
                wj_post VARCHAR(6) DEFAULT '',
                wj_bunji VARCHAR(255) DEFAULT '',
                wj_gongje VARCHAR(15) DEFAULT '',
                wj_fymd VARCHAR(8) DEFAULT '',
                wj_lymd VARCHAR(8) DEFAULT '',
                wj_chamgo TEXT,
                wj_kwamok VARCHAR(2) DEFAULT '',
                wj_jinchal VARCHAR(2) DEFAULT '',
                wj_pdoctor VARCHAR(2) DEFAULT '',
                wj_xray VARCHAR(15) DEFAULT '',
                wj_ibdc VARCHAR(3) DEFAULT '',
                wj_wedc VARCHAR(3) DEFAULT '',
                wj_mansung VARCHAR(1) DEFAULT '',
                wj_username VARCHAR(20) DEFAULT '',
                wj_hptel VARCHAR(15) DEFAULT '',
                wj_email VARCHAR(50) DEFAULT '',
                wj_famnum  VARCHAR(5) DEFAULT '',
                wj_hanbang VARCHAR(1) DEFAULT '',
                wj_etc1 VARCHAR(60) DEFAULT '',
                wj_etc2 VARCHAR(60) DEFAULT '',
                wj_etc3 VARCHAR(60) DEFAULT '',
                wj_um CHAR(1) DEFAULT '',
                wj_black CHAR(1) DEFAULT '',
                wj_memo TEXT,
                wj_wekuk CHAR(1) DEFAULT '',
                wj_birthday VARCHAR(8) DEFAULT '',
                wj_etc4 VARCHAR(60) DEFAULT '',
                wj_etc5 VARCHAR(60) DEFAULT '',
                wj_etc6 VARCHAR(60) DEFAULT '',
                wj_etc7 VARCHAR(60) DEFAULT '',
                wj_etc8 VARCHAR(60) DEFAULT '',
                wj_ptseq INT DEFAULT 0,
                wj_juso VARCHAR(255) DEFAULT '',
                wj_etc9 VARCHAR(255) DEFAULT '',
                wj_etc10 VARCHAR(255) DEFAULT '',
                wj_etc11 VARCHAR(255) DEFAULT '',
                wj_etc12 VARCHAR(255) DEFAULT '',
                wj_etc13 VARCHAR(255) DEFAULT '',
                wj_etc14 VARCHAR(255) DEFAULT '',
                wj_etc15 VARCHAR(255) DEFAULT '',
                wj_enctype VARCHAR(1) DEFAULT 'Y',
                wj_sex VARCHAR(1) DEFAULT '',
                wj_rtf TEXT,
                wj_memoRtf TEXT,
                wj_etc16 VARCHAR(255) DEFAULT '',
                wj_etc17 VARCHAR(255) DEFAULT '',
                wj_etc18 VARCHAR(255) DEFAULT '',
                wj_etc19 VARCHAR(255) DEFAULT '',
                wj_etc20 VARCHAR(255) DEFAULT '',
                wj_etc21 VARCHAR(255) DEFAULT '',
                wj_etc22 VARCHAR(255) DEFAULT '',
                wj_etc23 VARCHAR(255) DEFAULT '',
                wj_etc24 VARCHAR(255) DEFAULT '',
                wj_etc25 VARCHAR(255) DEFAULT '',
                PRIMARY KEY (wj_auto),  
                INDEX emrwjindex ( wj_chart , wj_suname, wj_jumin, wj_birthday, wj_um ), 
                INDEX wjsunameindex(wj_suname))"


            ' Only the CREATE text is handed over here; none of the ALTER statements in the
            ' upgrade branch are passed to _dbEngineService.
            If WSREC.DBEtc = "4" Then
                _dbEngineService.AppendEngineQuery(QuerySet)
            End If

            ' The statement already names DbName.tbName, and DbName is also passed to DB_EXECUTE.
            DB_EXECUTE(myCon, QuerySet, DbName)
        Else
            ' wj_ptseq is the marker for nine columns added together; if it is missing, wj_juso
            ' and wj_etc9 to wj_etc15 are taken as missing too, and a table holding only some of
            ' them would make this combined ALTER fail on a duplicate column.
            If FieldExist(DbName, tbName, "wj_ptseq") = False Then
                ' Every piece begins with a space and each ADD but the last ends with a comma, so
                ' the concatenation reads as one comma-separated ALTER TABLE.
                QuerySet = " ALTER TABLE " & DbName & "." & tbName & " "
                ' Added as TINYINT here; on an old table the next step then sees a type other than
                ' INT(11) and widens it to INT, so both steps run one after the other on the same
                ' call.
                QuerySet = QuerySet & " ADD wj_ptseq TINYINT DEFAULT 0, "
                QuerySet = QuerySet & " ADD wj_juso VARCHAR(255) DEFAULT '', "
                QuerySet = QuerySet & " ADD wj_etc9 VARCHAR(255) DEFAULT '', "
                QuerySet = QuerySet & " ADD wj_etc10 VARCHAR(255) DEFAULT '', "
                QuerySet = QuerySet & " ADD wj_etc11 VARCHAR(255) DEFAULT '', "
                QuerySet = QuerySet & " ADD wj_etc12 VARCHAR(255) DEFAULT '', "
                QuerySet = QuerySet & " ADD wj_etc13 VARCHAR(255) DEFAULT '', "
                QuerySet = QuerySet & " ADD wj_etc14 VARCHAR(255) DEFAULT '', "
                QuerySet = QuerySet & " ADD wj_etc15 VARCHAR(255) DEFAULT '' "

                DB_EXECUTE(myCon, QuerySet, DbName)
            End If

            ' The comparison is against the literal "INT(11)"; any other reported type, such as
            ' the TINYINT just added, leads to the MODIFY.
            If FieldTypeExist(DbName, tbName, "wj_ptseq", "INT(11)") = False Then
                QuerySet = " ALTER TABLE " & DbName & "." & tbName & " "
                QuerySet = QuerySet & " MODIFY wj_ptseq  INT "

                DB_EXECUTE(myCon, QuerySet, DbName)
            End If

            ' Same check-then-MODIFY pattern: the ALTER runs only while wj_memo reports a type
            ' other than TEXT, so later calls skip it.
            If FieldTypeExist(DbName, tbName, "wj_memo", "TEXT") = False Then
                QuerySet = " ALTER TABLE " & DbName & "." & tbName & " "
                QuerySet = QuerySet & " MODIFY wj_memo TEXT "
                DB_EXECUTE(myCon, QuerySet, DbName)
            End If


            ' The empty Then branch means the index is already present; only its absence builds
            ' the ADD INDEX with the same five columns as the CREATE layout.
            If IndexExist(DbName, tbName, "emrwjindex") Then
            Else
                QuerySet = " ALTER TABLE " & DbName & "." & tbName & " "
                QuerySet = QuerySet & " ADD INDEX emrwjindex ( wj_chart , wj_suname, wj_jumin, wj_birthday, wj_um ) "
                DB_EXECUTE(myCon, QuerySet, DbName)
            End If


            ' Brings wj_bunji to the VARCHAR(255) DEFAULT '' of the CREATE layout whenever its
            ' reported type differs.
            If FieldTypeExist(DbName, tbName, "wj_bunji", "VARCHAR(255)") = False Then
                QuerySet = " ALTER TABLE " & DbName & "." & tbName & " "
                QuerySet = QuerySet & " MODIFY wj_bunji VARCHAR(255) DEFAULT '' "

                DB_EXECUTE(myCon, QuerySet, DbName)
            End If

            ' Adding wj_enctype and redefining wj_jumin as VARCHAR(48) NOT NULL are sent as one
            ' statement. From here on the statements name tbName without DbName, so the table is
            ' resolved in the connection's current database.
            If FieldExist(DbName, tbName, "wj_enctype") = False Then
                QuerySet = " ALTER TABLE " & tbName & " "
                QuerySet = QuerySet & " ADD wj_enctype VARCHAR(1) DEFAULT 'Y', "
                QuerySet = QuerySet & " MODIFY wj_jumin VARCHAR(48) NOT NULL "
                DB_EXECUTE(myCon, QuerySet, DbName)
            End If

            ' Single-column steps follow; each checks and adds only its own column, so they do not
            ' depend on one another.
            If FieldExist(DbName, tbName, "wj_sex") = False Then
                QuerySet = " ALTER TABLE " & tbName & " "
                QuerySet = QuerySet & " ADD wj_sex VARCHAR(1) DEFAULT '' "
                DB_EXECUTE(myCon, QuerySet, DbName)
            End If

            If FieldExist(DbName, tbName, "wj_rtf") = False Then
                QuerySet = " ALTER TABLE " & tbName & " "
                QuerySet = QuerySet & " ADD wj_rtf TEXT "
                DB_EXECUTE(myCon, QuerySet, DbName)
            End If

            ' AFTER wj_suname puts wj_csuname where the CREATE layout has it, keeping column order
            ' the same as in a fresh table.
            If FieldExist(DbName, tbName, "wj_csuname") = False Then
                QuerySet = " ALTER TABLE " & tbName & " "
                QuerySet = QuerySet & " ADD wj_csuname  VARCHAR(50) DEFAULT '' AFTER wj_suname "
                DB_EXECUTE(myCon, QuerySet, DbName)
            End If

            ' wj_memoRtf marks a group of six columns, wj_etc16 to wj_etc20 included, which are
            ' added together on the same all-or-none assumption as the wj_ptseq group.
            If FieldExist(DbName, tbName, "wj_memoRtf") = False Then
                QuerySet = " ALTER TABLE " & tbName & " "
                QuerySet = QuerySet & " ADD wj_memoRtf TEXT, "
                QuerySet = QuerySet & " ADD wj_etc16 VARCHAR(255) DEFAULT '', "
                QuerySet = QuerySet & " ADD wj_etc17 VARCHAR(255) DEFAULT '', "
                QuerySet = QuerySet & " ADD wj_etc18 VARCHAR(255) DEFAULT '', "
                QuerySet = QuerySet & " ADD wj_etc19 VARCHAR(255) DEFAULT '', "
                QuerySet = QuerySet & " ADD wj_etc20 VARCHAR(255) DEFAULT '' "

                DB_EXECUTE(myCon, QuerySet, DbName)
            End If


            ' AFTER wj_email matches the position wj_famnum has in the CREATE layout.
            If FieldExist(DbName, tbName, "wj_famnum") = False Then
                QuerySet = " ALTER TABLE " & tbName & " "
                QuerySet = QuerySet & " ADD wj_famnum VARCHAR(5) DEFAULT '' AFTER wj_email "
                DB_EXECUTE(myCon, QuerySet, DbName)
            End If

            ' AFTER wj_jinchal needs wj_jinchal to exist already; it places wj_pdoctor as in the
            ' CREATE layout.
            If FieldExist(DbName, tbName, "wj_pdoctor") = False Then
                QuerySet = $" ALTER TABLE {tbName}
               ADD wj_pdoctor VARCHAR(2) DEFAULT '' AFTER wj_jinchal "
                DB_EXECUTE(myCon, QuerySet, DbName)
            End If

            ' wj_etc21 marks the group wj_etc21 to wj_etc25, built as one multi-line interpolated
            ' string with commas between the ADD clauses.
            If FieldExist(DbName, tbName, "wj_etc21") = False Then
                QuerySet = $" ALTER TABLE {tbName} 
               ADD wj_etc21 VARCHAR(255) DEFAULT '',
               ADD wj_etc22 VARCHAR(255) DEFAULT '',
               ADD wj_etc23 VARCHAR(255) DEFAULT '',
               ADD wj_etc24 VARCHAR(255) DEFAULT '',
               ADD wj_etc25 VARCHAR(255) DEFAULT '' "
                DB_EXECUTE(myCon, QuerySet, DbName)


            End If

            ' Runs last, so any earlier column work is done before this index is added on
            ' wj_suname.
            If IndexExist(DbName, tbName, "wjsunameindex") = False Then
                QuerySet = $"
                ALTER TABLE {tbName} 
                ADD INDEX wjsunameindex(wj_suname)"

                DB_EXECUTE(myCon, QuerySet, DbName)
            End If

        End If

    End Sub
#End Region


#Region "WjLogCreate"

    ''' <summary>
    ''' Keeps the wj log table in step with the wj table: the same columns plus wj_logauto as its
    ''' own auto-increment key, wj_logtime, wj_chk and wj_comname. wj_auto is a plain BIGINT here,
    ''' so one wj_auto value may appear in many log rows.
    ''' </summary>
    Public Sub WjLogCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim QuerySet As String = ""
        Dim bExist As Boolean = False


        ' Same guard and lookup as in WjCreate: no lookup table means no action, no matching row
        ' means CREATE, and a match means upgrade.
        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
            ' emrwjlogindex leads with wj_chart and wj_chk, and emrwjlogindex02 pairs wj_chart
            ' with wj_logauto, so the rows of one chart can be read in the order they were logged.
            QuerySet = $" 
CREATE TABLE IF NOT EXISTS {DbName}.{tbName} ( 
wj_logauto BIGINT NOT NULL AUTO_INCREMENT,
wj_logtime VARCHAR(20) NOT NULL, 
wj_auto BIGINT NOT NULL, 
wj_chk TINYINT NOT NULL,
wj_chart VARCHAR(8) NOT NULL, 
wj_suname VARCHAR(50) DEFAULT '',
wj_csuname VARCHAR(50) DEFAULT '', 
wj_jumin VARCHAR(48) DEFAULT '', 
wj_tel VARCHAR(15) DEFAULT '', 
wj_post VARCHAR(6) DEFAULT '', 
wj_bunji VARCHAR(255) DEFAULT '', 
wj_gongje VARCHAR(15) DEFAULT '', 
wj_fymd VARCHAR(8) DEFAULT '', 
wj_lymd VARCHAR(8) DEFAULT '', 
wj_chamgo TEXT, 
wj_kwamok VARCHAR(2) DEFAULT '', 
wj_jinchal VARCHAR(2) DEFAULT '',
wj_pdoctor VARCHAR(2) DEFAULT '', 
wj_xray VARCHAR(15) DEFAULT '', 
wj_ibdc VARCHAR(3) DEFAULT '', 
wj_wedc VARCHAR(3) DEFAULT '', 
wj_mansung VARCHAR(1) DEFAULT '', 
wj_username VARCHAR(20) DEFAULT '', 
wj_hptel VARCHAR(15) DEFAULT '', 
wj_email VARCHAR(50) DEFAULT '', 
wj_famnum  VARCHAR(5) DEFAULT '', 
wj_hanbang VARCHAR(1) DEFAULT '', 
wj_etc1 VARCHAR(60) DEFAULT '', 
wj_etc2 VARCHAR(60) DEFAULT '', 
wj_etc3 VARCHAR(60) DEFAULT '', 
wj_um CHAR(1) DEFAULT '', 
wj_black CHAR(1) DEFAULT '', 
wj_memo TEXT, 
wj_wekuk CHAR(1) DEFAULT '', 
wj_birthday VARCHAR(8) DEFAULT '', 
wj_etc4 VARCHAR(60) DEFAULT '', 
wj_etc5 VARCHAR(60) DEFAULT '', 
wj_etc6 VARCHAR(60) DEFAULT '', 
wj_etc7 VARCHAR(60) DEFAULT '', 
wj_etc8 VARCHAR(60) DEFAULT '', 
wj_ptseq INT DEFAULT 0, 
wj_juso VARCHAR(255) DEFAULT '', 
wj_etc9 VARCHAR(255) DEFAULT '', 
wj_etc10 VARCHAR(255) DEFAULT '', 
wj_etc11 VARCHAR(255) DEFAULT '', 
wj_etc12 VARCHAR(255) DEFAULT '', 
wj_etc13 VARCHAR(255) DEFAULT '', 
wj_etc14 VARCHAR(255) DEFAULT '', 
wj_etc15 VARCHAR(255) DEFAULT '', 
wj_comname VARCHAR(50) DEFAULT '', 
wj_enctype VARCHAR(1) DEFAULT 'Y', 
wj_sex VARCHAR(1) DEFAULT '', 
wj_rtf TEXT, 
wj_memoRtf TEXT, 
wj_etc16 VARCHAR(255) DEFAULT '', 
wj_etc17 VARCHAR(255) DEFAULT '', 
wj_etc18 VARCHAR(255) DEFAULT '', 
wj_etc19 VARCHAR(255) DEFAULT '', 
wj_etc20 VARCHAR(255) DEFAULT '',
wj_etc21 VARCHAR(255) DEFAULT '', 
wj_etc22 VARCHAR(255) DEFAULT '',
wj_etc23 VARCHAR(255) DEFAULT '',
wj_etc24 VARCHAR(255) DEFAULT '',
wj_etc25 VARCHAR(255) DEFAULT '', 
PRIMARY KEY (wj_logauto), 
INDEX emrwjlogindex ( wj_chart, wj_chk, wj_suname, wj_jumin, wj_birthday, wj_um ),
INDEX emrwjlogindex02 ( wj_chart, wj_logauto )
)"

            ' Single-line If form of the same hand-over to _dbEngineService as in WjCreate.
            If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(QuerySet)

            DB_EXECUTE(myCon, QuerySet, DbName)


        Else
            ' The upgrade chain matches WjCreate's from the wj_memo step on, in the same order;
            ' the log table has no step for wj_ptseq, wj_juso or wj_etc9 to wj_etc15, so those
            ' columns are left as they are.
            If FieldTypeExist(DbName, tbName, "wj_memo", "TEXT") = False Then
                QuerySet = " ALTER TABLE " & DbName & "." & tbName & " "
                QuerySet = QuerySet & " MODIFY wj_memo  TEXT "

                DB_EXECUTE(myCon, QuerySet, DbName)
            End If

            If FieldTypeExist(DbName, tbName, "wj_bunji", "VARCHAR(255)") = False Then
                QuerySet = " ALTER TABLE " & DbName & "." & tbName & " "
                QuerySet = QuerySet & " MODIFY wj_bunji VARCHAR(255) DEFAULT '' "

                DB_EXECUTE(myCon, QuerySet, DbName)
            End If


            ' As in WjCreate, wj_enctype is added and wj_jumin becomes VARCHAR(48) NOT NULL in one
            ' statement against the unqualified tbName.
            If FieldExist(DbName, tbName, "wj_enctype") = False Then
                QuerySet = " ALTER TABLE " & tbName & " "
                QuerySet = QuerySet & " ADD wj_enctype VARCHAR(1) DEFAULT 'Y', "
                QuerySet = QuerySet & " MODIFY wj_jumin VARCHAR(48) NOT NULL "
                DB_EXECUTE(myCon, QuerySet, DbName)
            End If


            If FieldExist(DbName, tbName, "wj_sex") = False Then
                QuerySet = " ALTER TABLE " & tbName & " "
                QuerySet = QuerySet & " ADD wj_sex VARCHAR(1) DEFAULT '' "
                DB_EXECUTE(myCon, QuerySet, DbName)
            End If

            If FieldExist(DbName, tbName, "wj_rtf") = False Then
                QuerySet = " ALTER TABLE " & tbName & " "
                QuerySet = QuerySet & " ADD wj_rtf TEXT "
                DB_EXECUTE(myCon, QuerySet, DbName)
            End If

            ' AFTER wj_suname keeps the log's column order the same as a freshly created log.
            If FieldExist(DbName, tbName, "wj_csuname") = False Then
                QuerySet = " ALTER TABLE " & tbName & " "
                QuerySet = QuerySet & " ADD wj_csuname VARCHAR(50) DEFAULT '' AFTER wj_suname "
                DB_EXECUTE(myCon, QuerySet, DbName)
            End If

            ' Six columns added together, keyed on wj_memoRtf alone.
            If FieldExist(DbName, tbName, "wj_memoRtf") = False Then
                QuerySet = " ALTER TABLE " & tbName & " "
                QuerySet = QuerySet & " ADD wj_memoRtf TEXT, "
                QuerySet = QuerySet & " ADD wj_etc16 VARCHAR(255) DEFAULT '', "
                QuerySet = QuerySet & " ADD wj_etc17 VARCHAR(255) DEFAULT '', "
                QuerySet = QuerySet & " ADD wj_etc18 VARCHAR(255) DEFAULT '', "
                QuerySet = QuerySet & " ADD wj_etc19 VARCHAR(255) DEFAULT '', "
                QuerySet = QuerySet & " ADD wj_etc20 VARCHAR(255) DEFAULT '' "

                DB_EXECUTE(myCon, QuerySet, DbName)
            End If


            If FieldExist(DbName, tbName, "wj_famnum") = False Then
                QuerySet = " ALTER TABLE " & tbName & " "
                QuerySet = QuerySet & " ADD wj_famnum VARCHAR(5) DEFAULT '' AFTER wj_email "
                DB_EXECUTE(myCon, QuerySet, DbName)
            End If

            If FieldExist(DbName, tbName, "wj_pdoctor") = False Then
                QuerySet = $" ALTER TABLE {tbName}
               ADD wj_pdoctor VARCHAR(2) DEFAULT '' AFTER wj_jinchal "
                DB_EXECUTE(myCon, QuerySet, DbName)
            End If

            If FieldExist(DbName, tbName, "wj_etc21") = False Then
                QuerySet = $" ALTER TABLE {tbName} 
               ADD wj_etc21 VARCHAR(255) DEFAULT '',
               ADD wj_etc22 VARCHAR(255) DEFAULT '',
               ADD wj_etc23 VARCHAR(255) DEFAULT '',
               ADD wj_etc24 VARCHAR(255) DEFAULT '',
               ADD wj_etc25 VARCHAR(255) DEFAULT '' "
                DB_EXECUTE(myCon, QuerySet, DbName)

            End If
            ' emrwjlogindex02 is added when absent, with the table qualified by DbName;
            ' emrwjlogindex has no upgrade step of its own.
            If IndexExist(DbName, tbName, "emrwjlogindex02") = False Then
                QuerySet = $"
    ALTER TABLE {DbName}.{tbName}
    ADD INDEX emrwjlogindex02 ( wj_chart, wj_logauto ) "
                DB_EXECUTE(myCon, QuerySet, DbName)
            End If

        End If


    End Sub
#End Region
#Region "BhCreate"
    ''' <summary>
    ''' Creates or upgrades the bh table. bh_wjauto defaults to 0 when an insert leaves it out, and
    ''' three indexes serve lookups by chart, type and date together, by bh_wjauto, and by bh_chart
    ''' alone.
    ''' </summary>
    Public Sub BhCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim QuerySet As String = ""

        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
            ' Each concatenated piece starts and ends with spaces so the joined text stays valid,
            ' and only the last index line before the closing parenthesis has no trailing comma.
            QuerySet = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            QuerySet = QuerySet & " bh_auto BIGINT NOT NULL AUTO_INCREMENT , "
            QuerySet = QuerySet & " bh_wjauto BIGINT DEFAULT 0 , "
            QuerySet = QuerySet & " bh_chart VARCHAR(8) NOT NULL , "
            QuerySet = QuerySet & " bh_chymd VARCHAR(8) NOT NULL  , "
            QuerySet = QuerySet & " bh_yuhyung VARCHAR(2) NOT NULL , "
            QuerySet = QuerySet & " bh_saupkiho VARCHAR(11) DEFAULT '', "
            QuerySet = QuerySet & " bh_kwange VARCHAR(2) DEFAULT '', "
            QuerySet = QuerySet & " bh_piboname VARCHAR(50) DEFAULT '', "
            QuerySet = QuerySet & " bh_pibojumin VARCHAR(48) DEFAULT '', "
            QuerySet = QuerySet & " bh_jungno VARCHAR(16) DEFAULT '', "
            QuerySet = QuerySet & " bh_jongbl VARCHAR(2) DEFAULT '', "
            QuerySet = QuerySet & " bh_upchemyung VARCHAR(50) DEFAULT '', "
            QuerySet = QuerySet & " bh_sungkiho VARCHAR(30) DEFAULT '', "
            QuerySet = QuerySet & " bh_sagoymd  VARCHAR(20) DEFAULT '', "
            QuerySet = QuerySet & " bh_okymd  VARCHAR(20) DEFAULT '', "
            QuerySet = QuerySet & " bh_username VARCHAR(20) DEFAULT '', "
            QuerySet = QuerySet & " bh_acceptno VARCHAR(30) DEFAULT '', "
            QuerySet = QuerySet & " bh_vouchno VARCHAR(17) DEFAULT '', "
            QuerySet = QuerySet & " bh_etc1 VARCHAR(255) DEFAULT '', "
            QuerySet = QuerySet & " bh_etc2 VARCHAR(255) DEFAULT '', "
            QuerySet = QuerySet & " bh_etc3 VARCHAR(255) DEFAULT '', "
            QuerySet = QuerySet & " bh_etc4 VARCHAR(255) DEFAULT '', "
            QuerySet = QuerySet & " bh_etc5 VARCHAR(255) DEFAULT '', "
            QuerySet = QuerySet & " bh_enctype VARCHAR(1) DEFAULT 'Y', "
            QuerySet = QuerySet & " PRIMARY KEY ( bh_auto ), "
            QuerySet = QuerySet & " INDEX emrbhIndex ( bh_chart, bh_yuhyung, bh_chymd ), "
            QuerySet = QuerySet & " INDEX bhautoIndex ( bh_wjauto), "
            QuerySet = QuerySet & " INDEX bhindex01(bh_chart) "
            QuerySet = QuerySet & " ) "

            ' The CREATE text goes to _dbEngineService only when WSREC.DBEtc is "4"; it is
            ' executed through DB_EXECUTE in every case.
            If WSREC.DBEtc = "4" Then
                _dbEngineService.AppendEngineQuery(QuerySet)
            End If

            DB_EXECUTE(myCon, QuerySet, DbName)
        Else

            ' bh_acceptno marks a combined step that widens bh_upchemyung to 50 and bh_sungkiho to
            ' 30 and adds seven columns in one ALTER; a table holding bh_vouchno or any of bh_etc1
            ' to bh_etc5 without bh_acceptno would make it fail on a duplicate column.
            If FieldExist(DbName, tbName, "bh_acceptno") = False Then
                QuerySet = " ALTER TABLE " & DbName & "." & tbName & " "
                QuerySet = QuerySet & " MODIFY bh_upchemyung VARCHAR(50) DEFAULT '', "
                QuerySet = QuerySet & " MODIFY bh_sungkiho VARCHAR(30) DEFAULT '', "
                QuerySet = QuerySet & " ADD bh_acceptno VARCHAR(30) DEFAULT '', "
                QuerySet = QuerySet & " ADD bh_vouchno VARCHAR(17) DEFAULT '', "
                QuerySet = QuerySet & " ADD bh_etc1 VARCHAR(255) DEFAULT '', "
                QuerySet = QuerySet & " ADD bh_etc2 VARCHAR(255) DEFAULT '', "
                QuerySet = QuerySet & " ADD bh_etc3 VARCHAR(255) DEFAULT '', "
                QuerySet = QuerySet & " ADD bh_etc4 VARCHAR(255) DEFAULT '', "
                QuerySet = QuerySet & " ADD bh_etc5 VARCHAR(255) DEFAULT '' "
                DB_EXECUTE(myCon, QuerySet, DbName)
            End If

            ' This upgrade path widens bh_pibojumin to 48 NOT NULL. A table made by the
            ' CREATE above already has bh_enctype and a 48-character bh_pibojumin.
            If FieldExist(DbName, tbName, "bh_enctype") = False Then
                QuerySet = " ALTER TABLE " & tbName & " "
                QuerySet = QuerySet & " ADD bh_enctype VARCHAR(1) DEFAULT 'Y', "
                QuerySet = QuerySet & " MODIFY bh_pibojumin VARCHAR(48) NOT NULL "
                DB_EXECUTE(myCon, QuerySet, DbName)
            End If

            ' Qualified with DbName, unlike the unqualified enctype step just before it.
            If IndexExist(DbName, tbName, "bhautoIndex") = False Then
                QuerySet = " ALTER TABLE " & DbName & "." & tbName & " "
                QuerySet = QuerySet & " ADD INDEX bhautoIndex  (bh_wjauto)  "
                DB_EXECUTE(myCon, QuerySet, DbName)
            End If

            ' Only bh_sagoymd's type is checked, but both date columns are changed to VARCHAR(20)
            ' NOT NULL together. The first piece has no trailing space after tbName, but the next
            ' piece starts with one, so the text still joins correctly.
            If FieldTypeExist(DbName, tbName, "bh_sagoymd", "VARCHAR(20)") = False Then
                QuerySet = " ALTER TABLE " & tbName
                QuerySet = QuerySet & " MODIFY COLUMN bh_sagoymd VARCHAR(20) NOT NULL, "
                QuerySet = QuerySet & " MODIFY COLUMN bh_okymd VARCHAR(20) NOT NULL "

                DB_EXECUTE(myCon, QuerySet, DbName)
            End If

            ' Runs only while bhindex01 is missing. When an index named bhautoInde is also
            ' present, its DROP clause ends with a comma and chains to the ADD, for example ALTER
            ' TABLE, then tbName, then DROP INDEX bhautoInde, ADD INDEX bhindex01(bh_chart);
            ' otherwise only the ADD INDEX is sent. bhautoIndex is not touched here.
            If IndexExist(DbName, tbName, "bhindex01") = False Then
                QuerySet = " ALTER TABLE " & tbName
                If IndexExist(DbName, tbName, "bhautoInde") Then
                    QuerySet = QuerySet & " DROP INDEX bhautoInde, "
                End If
                QuerySet = QuerySet & " ADD INDEX bhindex01(bh_chart)"

                DB_EXECUTE(myCon, QuerySet, DbName)
            End If
        End If


    End Sub

    ''' <summary>
    ''' Creates or upgrades the bh log table: the bh columns plus bh_logauto as auto-increment key,
    ''' bh_logtime, bh_chk and bh_comname. A new log is seeded from bh, which is named without a
    ''' database and so must exist in the connection's current database.
    ''' </summary>
    Public Sub BhLogCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim QuerySet As String = ""

        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
            ' The log's emrbhIndex adds bh_chk after chart, type and date, unlike the index of the
            ' same name on bh.
            QuerySet = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            QuerySet = QuerySet & " bh_logauto BIGINT NOT NULL AUTO_INCREMENT , "
            QuerySet = QuerySet & " bh_logtime  VARCHAR(20) NOT NULL , "
            QuerySet = QuerySet & " bh_auto BIGINT NOT NULL , "
            QuerySet = QuerySet & " bh_wjauto BIGINT NOT NULL , "
            QuerySet = QuerySet & " bh_chart VARCHAR(8) NOT NULL , "
            QuerySet = QuerySet & " bh_chymd VARCHAR(8) NOT NULL  , "
            QuerySet = QuerySet & " bh_yuhyung VARCHAR(2) NOT NULL , "
            QuerySet = QuerySet & " bh_chk TINYINT NOT NULL, "
            QuerySet = QuerySet & " bh_saupkiho VARCHAR(11) DEFAULT '', "
            QuerySet = QuerySet & " bh_kwange VARCHAR(2) DEFAULT '', "
            QuerySet = QuerySet & " bh_piboname VARCHAR(50) DEFAULT '', "
            QuerySet = QuerySet & " bh_pibojumin VARCHAR(48) DEFAULT '', "
            QuerySet = QuerySet & " bh_jungno VARCHAR(16) DEFAULT '', "
            QuerySet = QuerySet & " bh_jongbl VARCHAR(2) DEFAULT '', "
            QuerySet = QuerySet & " bh_upchemyung VARCHAR(50) DEFAULT '', "
            QuerySet = QuerySet & " bh_sungkiho VARCHAR(30) DEFAULT '', "
            QuerySet = QuerySet & " bh_sagoymd  VARCHAR(8) DEFAULT '', "
            QuerySet = QuerySet & " bh_okymd  VARCHAR(8) DEFAULT '', "
            QuerySet = QuerySet & " bh_username VARCHAR(20) DEFAULT '', "
            QuerySet = QuerySet & " bh_acceptno VARCHAR(30) DEFAULT '', "
            QuerySet = QuerySet & " bh_vouchno VARCHAR(17) DEFAULT '', "
            QuerySet = QuerySet & " bh_etc1 VARCHAR(255) DEFAULT '', "
            QuerySet = QuerySet & " bh_etc2 VARCHAR(255) DEFAULT '', "
            QuerySet = QuerySet & " bh_etc3 VARCHAR(255) DEFAULT '', "
            QuerySet = QuerySet & " bh_etc4 VARCHAR(255) DEFAULT '', "
            QuerySet = QuerySet & " bh_etc5 VARCHAR(255) DEFAULT '', "
            QuerySet = QuerySet & " bh_comname VARCHAR(50) DEFAULT '', "
            QuerySet = QuerySet & " bh_enctype VARCHAR(1) DEFAULT 'Y', "
            QuerySet = QuerySet & " PRIMARY KEY ( bh_logauto ), "
            QuerySet = QuerySet & " INDEX emrbhIndex ( bh_chart, bh_yuhyung, bh_chymd, bh_chk )) "

            ' The CREATE text goes to _dbEngineService when WSREC.DBEtc is "4"; the seeding
            ' statement below is never handed over.
            If WSREC.DBEtc = "4" Then
                _dbEngineService.AppendEngineQuery(QuerySet)
            End If

            DB_EXECUTE(myCon, QuerySet, DbName)

            ' Copies every bh row into the new log with bh_chk fixed at 1. bh_logauto is not
            ' listed, so each copied row gets a fresh key; with no other unique key, REPLACE never
            ' finds a row to overwrite and acts as a plain insert.
            QuerySet = " REPLACE INTO " & DbName & "." & tbName & "( bh_auto, bh_chk, bh_wjauto, bh_chart, bh_chymd, bh_yuhyung, bh_saupkiho, bh_kwange, bh_piboname, bh_pibojumin, bh_jungno,  "
            QuerySet = QuerySet & " bh_jongbl, bh_upchemyung, bh_sungkiho, bh_sagoymd, bh_okymd, bh_username, bh_acceptno, bh_vouchno, bh_etc1, bh_etc2, bh_etc3, bh_etc4, bh_etc5) "
            QuerySet = QuerySet & " SELECT bh_auto, 1, bh_wjauto, bh_chart, bh_chymd, bh_yuhyung, bh_saupkiho, bh_kwange, bh_piboname, bh_pibojumin, bh_jungno, bh_jongbl, bh_upchemyung, "
            QuerySet = QuerySet & "       bh_sungkiho, bh_sagoymd, bh_okymd, bh_username, bh_acceptno, bh_vouchno, bh_etc1, bh_etc2, bh_etc3, bh_etc4, bh_etc5  FROM bh"

            ' Must follow the CREATE because the target table has to exist. If bh is empty the log
            ' starts empty, and a log that already exists is never seeded again, since this runs
            ' only in the create branch.
            DB_EXECUTE(myCon, QuerySet, DbName)
        Else

            ' The only upgrade for an existing log adds bh_enctype and redefines bh_pibojumin as
            ' VARCHAR(48) NOT NULL in one statement, as for bh.
            If FieldExist(DbName, tbName, "bh_enctype") = False Then
                QuerySet = " ALTER TABLE " & tbName & " "
                QuerySet = QuerySet & " ADD bh_enctype VARCHAR(1) DEFAULT 'Y', "
                QuerySet = QuerySet & " MODIFY bh_pibojumin VARCHAR(48) NOT NULL "
                DB_EXECUTE(myCon, QuerySet, DbName)
            End If
        End If

    End Sub
#End Region

#Region "SwCreate"
    ''' <summary>
    ''' Creates or upgrades a table that holds both wj and bh columns. It is keyed on wj_auto
    ''' without AUTO_INCREMENT, so every insert must supply wj_auto, and the primary key allows only
    ''' one row per wj_auto value.
    ''' </summary>
    Public Sub SwCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim QuerySet As String = ""

        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
            ' The leading double space is harmless. emrswIndex leads with wj_chart, then covers
            ' type, both names, jumin and phone.
            QuerySet = "  CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            QuerySet = QuerySet & " wj_auto BIGINT NOT NULL, "
            QuerySet = QuerySet & " wj_chart  VARCHAR(8) NOT NULL, "
            QuerySet = QuerySet & " bh_yuhyung  VARCHAR(2) DEFAULT '', "
            QuerySet = QuerySet & " wj_suname VARCHAR(50) DEFAULT '', "
            QuerySet = QuerySet & " bh_piboname VARCHAR(50) DEFAULT '', "
            QuerySet = QuerySet & " wj_jumin VARCHAR(48) DEFAULT '', "
            QuerySet = QuerySet & " wj_tel VARCHAR(15) DEFAULT '', "
            QuerySet = QuerySet & " wj_fymd VARCHAR(8) DEFAULT '', "
            QuerySet = QuerySet & " wj_lymd  VARCHAR(8) DEFAULT '', "
            QuerySet = QuerySet & " bh_jongbl VARCHAR(2) DEFAULT '', "
            QuerySet = QuerySet & " wj_jinchal VARCHAR(2) DEFAULT '', "
            QuerySet = QuerySet & " wj_etc1 VARCHAR(255) DEFAULT '', "
            QuerySet = QuerySet & " wj_etc2 VARCHAR(255) DEFAULT '', "
            QuerySet = QuerySet & " wj_enctype VARCHAR(1) DEFAULT 'Y', "
            QuerySet = QuerySet & " wj_birthday VARCHAR(8) DEFAULT '', "
            QuerySet = QuerySet & " wj_sex VARCHAR(1) DEFAULT '', "
            QuerySet = QuerySet & " PRIMARY KEY (wj_auto), "
            QuerySet = QuerySet & " INDEX emrswIndex (wj_chart, bh_yuhyung, wj_suname, wj_jumin, bh_piboname, wj_tel ))  "

            ' As in the other methods, only the CREATE text is passed to _dbEngineService, and
            ' only when WSREC.DBEtc is "4".
            If WSREC.DBEtc = "4" Then
                _dbEngineService.AppendEngineQuery(QuerySet)
            End If

            DB_EXECUTE(myCon, QuerySet, DbName)

        Else
            ' Same wj_enctype and wj_jumin change as on the wj table, sent against the unqualified
            ' tbName.
            If FieldExist(DbName, tbName, "wj_enctype") = False Then
                QuerySet = " ALTER TABLE " & tbName & " "
                QuerySet = QuerySet & " ADD wj_enctype VARCHAR(1) DEFAULT 'Y', "
                QuerySet = QuerySet & " MODIFY wj_jumin VARCHAR(48) NOT NULL "
                DB_EXECUTE(myCon, QuerySet, DbName)
            End If

            ' wj_birthday and wj_sex each have their own check, so a table missing only one of
            ' them gets only that column, added at the end of the table.
            If FieldExist(DbName, tbName, "wj_birthday") = False Then
                QuerySet = " ALTER TABLE " & tbName & " "
                QuerySet = QuerySet & " ADD wj_birthday VARCHAR(8) DEFAULT '' "
                DB_EXECUTE(myCon, QuerySet, DbName)
            End If

            If FieldExist(DbName, tbName, "wj_sex") = False Then
                QuerySet = " ALTER TABLE " & tbName & " "
                QuerySet = QuerySet & " ADD wj_sex VARCHAR(1) DEFAULT '' "
                DB_EXECUTE(myCon, QuerySet, DbName)
            End If

        End If


    End Sub
#End Region

End Class
