' Creates MySQL tables, and upgrades some of them when they already exist, for the tables named
' ns-style notes, their log copy, nsd rows, bs wards and a bsbase table. Each method first checks
' _dataTable, a catalog of existing tables filtered by database and table name. If the table is
' missing, the method runs CREATE TABLE IF NOT EXISTS. Otherwise it applies column changes or just
' returns. When WSREC.DBEtc is "4", each CREATE statement is also handed to _dbEngineService
' before DB_EXECUTE. After bsBaseCreate creates its table, it fills it through bsConv, which reads
' bs and kt and also rewrites member and computer rows. _dataTable must be loaded before these
' calls, because while it is Nothing every method returns without doing anything.
Option Strict Off
Option Explicit On

Imports MySql.Data.MySqlClient
Imports pelnodexVarSetup
Imports ConvenientLib

Partial Public Class clsConnection


    ''' <summary>
    ''' Only creates the table: once the catalog lists it, no column checks or upgrades are made
    ''' here.
    ''' </summary>
    Private Sub nsoCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim strSql As String = ""

        If _dataTable Is Nothing Then Exit Sub
        ' A zero-length match means the catalog has no such table, so the empty Then branch falls
        ' through to the CREATE below. A match exits.
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then

        Else
            Exit Sub

        End If

        ns_Create:
        ' DbName and tbName are concatenated into the statement, so the table is created under
        ' DbName as a qualified name.
        strSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        strSql = strSql & " ns_auto BIGINT NOT NULL AUTO_INCREMENT, "
        strSql = strSql & " ns_saup VARCHAR(2) NOT NULL, "
        strSql = strSql & " ns_chart VARCHAR(8) NOT NULL, "
        strSql = strSql & " ns_ibymd VARCHAR(8) NOT NULL, "
        strSql = strSql & " ns_ymd VARCHAR(8) NOT NULL, "
        strSql = strSql & " ns_dup INTEGER NOT NULL, "
        strSql = strSql & " ns_time VARCHAR(8) NOT NULL, "
        strSql = strSql & " ns_teymd VARCHAR(8) DEFAULT '', "
        strSql = strSql & " ns_yuhyung VARCHAR(2) DEFAULT '', "
        strSql = strSql & " ns_bscode VARCHAR(9) DEFAULT '', "
        strSql = strSql & " ns_jinchal VARCHAR(2) DEFAULT '', "
        strSql = strSql & " ns_suname VARCHAR(50) DEFAULT '', "
        strSql = strSql & " ns_jumin VARCHAR(48) DEFAULT '', "
        strSql = strSql & " ns_nurse VARCHAR(10) DEFAULT '', "
        strSql = strSql & " ns_weymd VARCHAR(8) DEFAULT '', "
        strSql = strSql & " ns_neyong1 TEXT, "
        strSql = strSql & " ns_neyong2 TEXT, "
        strSql = strSql & " ns_username VARCHAR(20) DEFAULT '', "
        strSql = strSql & " ns_ntpsauto BIGINT DEFAULT 0, "
        strSql = strSql & " ns_etc1 VARCHAR(10) DEFAULT '', "
        strSql = strSql & " ns_etc2 VARCHAR(20) DEFAULT '', "
        strSql = strSql & " ns_etc3 VARCHAR(5) DEFAULT '0', "
        strSql = strSql & " ns_etc4 VARCHAR(255) DEFAULT '', "
        strSql = strSql & " ns_etc5 VARCHAR(255) DEFAULT '', "
        strSql = strSql & " ns_dc VARCHAR(1) NOT NULL DEFAULT '0', "
        strSql = strSql & " ns_neyong1rtf TEXT, "
        strSql = strSql & " ns_neyong2rtf TEXT, "
        strSql = strSql & " ns_indate VARCHAR(20) DEFAULT '', "
        strSql = strSql & " ns_update VARCHAR(20) DEFAULT '', "
        strSql = strSql & " ns_dcdate VARCHAR(20) DEFAULT '', "
        strSql = strSql & " ns_upuser VARCHAR(20) DEFAULT '', "
        strSql = strSql & " ns_dcuser VARCHAR(20) DEFAULT '', "
        strSql = strSql & " ns_insign MEDIUMBLOB, "
        strSql = strSql & " ns_upsign MEDIUMBLOB, "
        strSql = strSql & " ns_dcsign MEDIUMBLOB, "
        strSql = strSql & " ns_incert TEXT, "
        strSql = strSql & " ns_upcert TEXT, "
        strSql = strSql & " ns_dccert TEXT, "
        strSql = strSql & " ns_etc6 VARCHAR(255) DEFAULT '', "
        strSql = strSql & " ns_etc7 VARCHAR(255) DEFAULT '', "
        strSql = strSql & " ns_etc8 VARCHAR(255) DEFAULT '', "
        strSql = strSql & " ns_etc9 VARCHAR(255) DEFAULT '', "
        strSql = strSql & " ns_etc10 VARCHAR(255) DEFAULT '', "
        strSql = strSql & " ns_shift VARCHAR(1) DEFAULT 'D', "
        ' Only ns_auto is the primary key. The eight secondary indexes cover the columns used as
        ' filters, and index names are per table in MySQL, so the log table can reuse the same
        ' names.
        strSql = strSql & " PRIMARY KEY ( ns_auto ), "
        strSql = strSql & " INDEX emrnsindex1 ( ns_saup ), "
        strSql = strSql & " INDEX emrnsindex2 ( ns_chart ), "
        strSql = strSql & " INDEX emrnsindex3 ( ns_ymd ), "
        strSql = strSql & " INDEX emrnsindex4 ( ns_time ), "
        strSql = strSql & " INDEX emrnsindex5 ( ns_dc ), "
        strSql = strSql & " INDEX emrnsindex6 ( ns_etc1 ), "
        strSql = strSql & " INDEX emrnsindex7 ( ns_etc2 ), "
        strSql = strSql & " INDEX emrnsindex8 ( ns_etc3 )) "
        ' The same statement text goes to _dbEngineService first. It is then executed in every
        ' case, whatever the DBEtc value.
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(strSql)
        End If
        DB_EXECUTE(myCon, strSql, DbName)

    End Sub
    ''' <summary>
    ''' Builds the log copy of the notes table: the same note columns plus ns_logauto, ns_logdate
    ''' and ns_logindex. On an existing table, the only change made is to the ns_jumin column type.
    ''' </summary>
    Private Sub nsoLogsCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim strSql As String = ""

        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then

        Else
            ' When FieldTypeExist reports that ns_jumin is not VARCHAR(48), the column is widened.
            ' Once the type matches, later calls skip this step.
            If Not FieldTypeExist(DbName, tbName, "ns_jumin", "VARCHAR(48)") Then
                strSql = " ALTER TABLE " & DbName & "." & tbName & " "
                strSql = strSql & " MODIFY ns_jumin VARCHAR(48) DEFAULT '' "
                DB_EXECUTE(myCon, strSql, DbName)
            End If
            Exit Sub

        End If

        ns_LogsCreate:
        strSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        strSql = strSql & " ns_logauto BIGINT NOT NULL AUTO_INCREMENT, "
        strSql = strSql & " ns_logdate VARCHAR(20) NOT NULL, "
        strSql = strSql & " ns_logindex VARCHAR(10) NOT NULL, "
        ' ns_auto here is a plain indexed BIGINT, not a key, so many log rows can refer to the
        ' same note row.
        strSql = strSql & " ns_auto BIGINT NOT NULL, "
        strSql = strSql & " ns_saup VARCHAR(2) NOT NULL, "
        strSql = strSql & " ns_chart VARCHAR(8) NOT NULL, "
        strSql = strSql & " ns_ibymd VARCHAR(8) NOT NULL, "
        strSql = strSql & " ns_ymd VARCHAR(8) NOT NULL, "
        strSql = strSql & " ns_dup INTEGER NOT NULL, "
        strSql = strSql & " ns_time VARCHAR(8) NOT NULL, "
        strSql = strSql & " ns_teymd VARCHAR(8) DEFAULT '', "
        strSql = strSql & " ns_yuhyung VARCHAR(2) DEFAULT '', "
        strSql = strSql & " ns_bscode VARCHAR(9) DEFAULT '', "
        strSql = strSql & " ns_jinchal VARCHAR(2) DEFAULT '', "
        strSql = strSql & " ns_suname VARCHAR(50) DEFAULT '', "
        ' As in the notes table, ns_jumin holds 48 characters.
        strSql = strSql & " ns_jumin VARCHAR(48) DEFAULT '', "
        strSql = strSql & " ns_nurse VARCHAR(10) DEFAULT '', "
        strSql = strSql & " ns_weymd VARCHAR(8) DEFAULT '', "
        strSql = strSql & " ns_neyong1 TEXT, "
        strSql = strSql & " ns_neyong2 TEXT, "
        strSql = strSql & " ns_username VARCHAR(20) DEFAULT '', "
        strSql = strSql & " ns_ntpsauto BIGINT DEFAULT 0, "
        strSql = strSql & " ns_etc1 VARCHAR(10) DEFAULT '', "
        strSql = strSql & " ns_etc2 VARCHAR(20) DEFAULT '', "
        strSql = strSql & " ns_etc3 VARCHAR(5) DEFAULT '0', "
        strSql = strSql & " ns_etc4 VARCHAR(255) DEFAULT '', "
        strSql = strSql & " ns_etc5 VARCHAR(255) DEFAULT '', "
        strSql = strSql & " ns_dc VARCHAR(1) NOT NULL DEFAULT '0', "
        strSql = strSql & " ns_neyong1rtf TEXT, "
        strSql = strSql & " ns_neyong2rtf TEXT, "
        strSql = strSql & " ns_indate VARCHAR(20) DEFAULT '', "
        strSql = strSql & " ns_update VARCHAR(20) DEFAULT '', "
        strSql = strSql & " ns_dcdate VARCHAR(20) DEFAULT '', "
        strSql = strSql & " ns_upuser VARCHAR(20) DEFAULT '', "
        strSql = strSql & " ns_dcuser VARCHAR(20) DEFAULT '', "
        strSql = strSql & " ns_insign MEDIUMBLOB, "
        strSql = strSql & " ns_upsign MEDIUMBLOB, "
        strSql = strSql & " ns_dcsign MEDIUMBLOB, "
        strSql = strSql & " ns_incert TEXT, "
        strSql = strSql & " ns_upcert TEXT, "
        strSql = strSql & " ns_dccert TEXT, "
        strSql = strSql & " ns_etc6 VARCHAR(255) DEFAULT '', "
        strSql = strSql & " ns_etc7 VARCHAR(255) DEFAULT '', "
        strSql = strSql & " ns_etc8 VARCHAR(255) DEFAULT '', "
        strSql = strSql & " ns_etc9 VARCHAR(255) DEFAULT '', "
        strSql = strSql & " ns_etc10 VARCHAR(255) DEFAULT '', "
        strSql = strSql & " ns_shift VARCHAR(1) DEFAULT 'D', "
        ' Each log row gets its own auto-increment key, independent of ns_auto.
        strSql = strSql & " PRIMARY KEY ( ns_logauto ), "
        strSql = strSql & " INDEX emrnsindex0 ( ns_auto ), "
        strSql = strSql & " INDEX emrnsindex1 ( ns_saup ), "
        strSql = strSql & " INDEX emrnsindex2 ( ns_chart ), "
        strSql = strSql & " INDEX emrnsindex3 ( ns_ymd ), "
        strSql = strSql & " INDEX emrnsindex4 ( ns_time ), "
        strSql = strSql & " INDEX emrnsindex5 ( ns_dc ), "
        strSql = strSql & " INDEX emrnsindex6 ( ns_etc1 ), "
        strSql = strSql & " INDEX emrnsindex7 ( ns_etc2 ), "
        strSql = strSql & " INDEX emrnsindex8 ( ns_etc3 )) "
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(strSql)
        End If
        DB_EXECUTE(myCon, strSql, DbName)

    End Sub
    ''' <summary>
    ''' Unlike the note tables, an existing table here is upgraded (the &gt; 0 test takes the
    ''' existing-table branch first) instead of being left alone.
    ''' </summary>
    Private Sub NsDrgCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim strSql As String = ""

        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length > 0 Then

            ' AFTER nsd_chk puts the added column where the CREATE below puts it, so upgraded and
            ' newly created tables have the same column order.
            If Not FieldExist(DbName, tbName, "nsd_value") Then
                strSql = " ALTER TABLE " & DbName & "." & tbName & " "
                strSql = strSql & " ADD nsd_value VARCHAR(255) DEFAULT '' AFTER nsd_chk "
                DB_EXECUTE(myCon, strSql, DbName)
            End If
            Exit Sub

        End If

        nsd_Create:
        strSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        strSql = strSql & " nsd_auto BIGINT NOT NULL AUTO_INCREMENT, "
        strSql = strSql & " nsd_nsauto BIGINT NOT NULL, "
        strSql = strSql & " nsd_ymd VARCHAR(8) NOT NULL, "
        strSql = strSql & " nsd_chart VARCHAR(8) NOT NULL, "
        strSql = strSql & " nsd_suname VARCHAR(20) DEFAULT '', "
        strSql = strSql & " nsd_sex VARCHAR(1) DEFAULT '', "
        strSql = strSql & " nsd_nai VARCHAR(3) DEFAULT '', "
        strSql = strSql & " nsd_bscode VARCHAR(9) DEFAULT '', "
        strSql = strSql & " nsd_code VARCHAR(20) NOT NULL, "
        strSql = strSql & " nsd_neyong VARCHAR(100) DEFAULT '', "
        strSql = strSql & " nsd_chk CHAR(1) DEFAULT '', "
        strSql = strSql & " nsd_value VARCHAR(255) DEFAULT '', "
        strSql = strSql & " nsd_bigo VARCHAR(100)DEFAULT '', "
        strSql = strSql & " nsd_dc VARCHAR(1) NOT NULL DEFAULT '0', "
        strSql = strSql & " nsd_indate VARCHAR(20) DEFAULT '', "
        strSql = strSql & " nsd_update VARCHAR(20) DEFAULT '', "
        strSql = strSql & " nsd_dcdate VARCHAR(20) DEFAULT '', "
        strSql = strSql & " nsd_inuser VARCHAR(20) DEFAULT '', "
        strSql = strSql & " nsd_upuser VARCHAR(20) DEFAULT '', "
        strSql = strSql & " nsd_dcuser VARCHAR(20) DEFAULT '', "
        strSql = strSql & " nsd_insign MEDIUMBLOB, "
        strSql = strSql & " nsd_upsign MEDIUMBLOB, "
        strSql = strSql & " nsd_dcsign MEDIUMBLOB, "
        strSql = strSql & " nsd_incert TEXT, "
        strSql = strSql & " nsd_upcert TEXT, "
        strSql = strSql & " nsd_dccert TEXT, "
        strSql = strSql & " nsd_comname  VARCHAR(255), "
        strSql = strSql & " nsd_etc1 VARCHAR(255) DEFAULT '', "
        strSql = strSql & " nsd_etc2 VARCHAR(255) DEFAULT '', "
        strSql = strSql & " nsd_etc3 VARCHAR(255) DEFAULT '', "
        strSql = strSql & " nsd_etc4 VARCHAR(255) DEFAULT '', "
        strSql = strSql & " nsd_etc5 VARCHAR(255) DEFAULT '', "
        ' nsd_auto leads the composite key, which satisfies MySQL's rule that an auto-increment
        ' column must be the first column of an index. Because nsd_auto is already unique on its
        ' own, the other key columns do not further restrict duplicates.
        strSql = strSql & " PRIMARY KEY ( nsd_auto, nsd_nsauto, nsd_chart, nsd_ymd, nsd_code ), "
        ' Secondary index on the lookup columns, including nsd_chk and nsd_dc, which the primary
        ' key does not hold.
        strSql = strSql & " INDEX nsdindex ( nsd_nsauto, nsd_chart, nsd_ymd, nsd_code, nsd_chk, nsd_dc )) "
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(strSql)
        End If
        DB_EXECUTE(myCon, strSql, DbName)

    End Sub


    ''' <summary>
    ''' For an existing table, the upgrade steps run in a fixed order on every call. Each step is
    ''' guarded by a column check, so a fully upgraded table only pays for the checks.
    ''' </summary>
    Public Sub bsCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim strSql As String = ""

        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length > 0 Then

            ' A missing bs_symd marks the oldest layout, and one ALTER moves it to a date-ranged
            ' key. The two ADDs both go AFTER bs_sil and are applied in order, so the result is
            ' bs_sil, bs_symd, bs_eymd, as in the CREATE. Existing rows get the range 19950101 to
            ' 99991231.
            If Not FieldExist(DbName, tbName, "bs_symd") Then
                strSql = " ALTER TABLE " & DbName & "." & tbName & " "
                strSql = strSql & " DROP PRIMARY KEY, "
                strSql = strSql & " ADD bs_eymd VARCHAR(8) NOT NULL DEFAULT '99991231' AFTER bs_sil, "
                strSql = strSql & " ADD bs_symd VARCHAR(8) NOT NULL DEFAULT '19950101' AFTER bs_sil, "
                strSql = strSql & " MODIFY bs_bed VARCHAR(3) NOT NULL, "
                strSql = strSql & " MODIFY bs_chamgo VARCHAR(255) NOT NULL, "
                strSql = strSql & " MODIFY bs_username VARCHAR(20) NOT NULL, "
                ' The new key (bs_dong, bs_sil, bs_symd) lets the same room appear more than once
                ' with different start dates.
                strSql = strSql & " ADD PRIMARY KEY ( bs_dong, bs_sil, bs_symd ) "
                DB_EXECUTE(myCon, strSql, DbName)
            End If

            ' Widens bs_yscode to VARCHAR(20) whenever its current type differs.
            If Not FieldTypeExist(DbName, tbName, "bs_yscode", "VARCHAR(20)") Then
                strSql = " ALTER TABLE " & tbName & " "
                strSql = strSql & " MODIFY bs_yscode VARCHAR(20) NOT NULL DEFAULT '' "
                DB_EXECUTE(myCon, strSql, DbName)
            End If

            ' The code remapping sits inside the type-change branch, so it runs only on the call
            ' that widens bs_gubun; later calls see VARCHAR(2) and skip it. Example: a row with
            ' bs_gubun '6' and bs_bed '2' becomes 'S', while a row whose bs_bed is also '6' keeps
            ' '6'.
            If Not FieldTypeExist(DbName, tbName, "bs_gubun", "VARCHAR(2)") Then
                strSql = " ALTER TABLE " & tbName & " "
                strSql = strSql & " MODIFY bs_gubun VARCHAR(2) NOT NULL DEFAULT '' "
                DB_EXECUTE(myCon, strSql, DbName)

                strSql = " UPDATE " & tbName & " SET "
                strSql = strSql & " bs_gubun = 'S' "
                strSql = strSql & " WHERE bs_gubun = '6' "
                strSql = strSql & " AND bs_bed <> '6' "
                DB_EXECUTE(myCon, strSql, DbName)

                strSql = " UPDATE " & tbName & " SET "
                strSql = strSql & " bs_gubun = 'E' "
                strSql = strSql & " WHERE bs_gubun = '7' "
                strSql = strSql & " AND bs_bed <> '7' "
                DB_EXECUTE(myCon, strSql, DbName)
            End If
            ' bs_type stands for all eight columns added with it: if it exists, none of them are
            ' added again.
            If Not FieldExist(DbName, tbName, "bs_type") Then
                strSql = $"
ALTER TABLE {tbName} 
ADD bs_type VARCHAR(2) NOT NULL, 
ADD bs_etc4 VARCHAR(60) NOT NULL, 
ADD bs_etc5 VARCHAR(60) NOT NULL, 
ADD bs_etc6 VARCHAR(60) NOT NULL, 
ADD bs_etc7 VARCHAR(60) NOT NULL, 
ADD bs_etc8 VARCHAR(60) NOT NULL, 
ADD bs_etc9 VARCHAR(60) NOT NULL, 
ADD bs_etc10 VARCHAR(60) NOT NULL "
                DB_EXECUTE(myCon, strSql, DbName)
            End If
            ' Returning here keeps the CREATE below from running on an existing table.
            Exit Sub

        End If

        bs_Create:
        ' A new table gets the final layout directly, including bs_symd, bs_type and the widened
        ' types, so the upgrade checks above all pass on later calls.
        strSql = $" 
CREATE TABLE IF NOT EXISTS {DbName}.{tbName} ( 
bs_dong VARCHAR(3) NOT NULL, 
bs_sil VARCHAR(4) NOT NULL, 
bs_symd VARCHAR(8) NOT NULL, 
bs_eymd VARCHAR(8) NOT NULL DEFAULT '99991231', 
bs_bed VARCHAR(3) NOT NULL, 
bs_sex VARCHAR(1) NOT NULL, 
bs_chamgo VARCHAR(255) NOT NULL, 
bs_username VARCHAR(20) NOT NULL, 
bs_gubun VARCHAR(2) NOT NULL, 
bs_yewe VARCHAR(1) NOT NULL, 
bs_yscode VARCHAR(20) NOT NULL, 
bs_etc1 VARCHAR(10) NOT NULL, 
bs_etc2 VARCHAR(10) NOT NULL, 
bs_etc3 VARCHAR(10) NOT NULL, 
bs_type VARCHAR(2) NOT NULL, 
bs_etc4 VARCHAR(60) NOT NULL, 
bs_etc5 VARCHAR(60) NOT NULL, 
bs_etc6 VARCHAR(60) NOT NULL, 
bs_etc7 VARCHAR(60) NOT NULL, 
bs_etc8 VARCHAR(60) NOT NULL, 
bs_etc9 VARCHAR(60) NOT NULL, 
bs_etc10 VARCHAR(60) NOT NULL,
PRIMARY KEY ( bs_dong, bs_sil, bs_symd )) "
        ' Same engine hand-off rule as the other CREATE statements.
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(strSql)
        End If
        DB_EXECUTE(myCon, strSql, DbName)

    End Sub
    ''' <summary>
    ''' One-time conversion, called only from bsBaseCreate right after bsbase is created. The table
    ''' names member, bs, bsbase and computer are fixed in the SQL rather than passed in.
    ''' </summary>
    Private Sub bsConv(myCon As MySqlConnection, DbName As String)

        Dim strSql As String = ""

        Dim dT As DataTable

        Dim WRec As String
        Dim WRec2 As String
        Dim OldStation As String
        Dim Dup As Integer
        Dim WNew As String
        Dim WCme As String

        Dim etcstr(), bgstr(), etc2str(), bg2str() As String

        ReDim etcstr(2)
        ReDim bgstr(2)
        ReDim etc2str(2)
        ReDim bg2str(2)

        '응급, Observation
        strSql = " UPDATE member SET "
        ' Keeps the second character and puts '0' in front, only for two-character values with
        ' user_bu '11'. Example: '35' becomes '05'.
        strSql = strSql & " user_jinchal = CONCAT('0', MID(user_jinchal, 2, 1)) "
        strSql = strSql & " WHERE user_bu = '11' "
        strSql = strSql & " AND LENGTH(user_jinchal) = 2 "
        DB_EXECUTE(myCon, strSql, DbName)

        'BS 병동코드 순서대로 읽어서 전환
        strSql = "SELECT DISTINCT bs_dong FROM bs "
        strSql = strSql & " ORDER BY bs_dong ASC "
        ' Wards are read sorted, so wards with the same first character come one after another in
        ' the loop.
        dT = DB_SELECT(myCon, strSql, DbName)
        If dT.Rows.Count > 0 Then

            OldStation = ""
            For Each Row As DataRow In dT.Rows
                WRec = Trim(Row("bs_dong") & "")
                ' The station code is the ward code's first character as a two-digit number.
                ' Example: bs_dong '3A' gives Left '3', then Val 3, then '03'. A non-digit first
                ' character gives Val 0, so '00'.
                WRec2 = Strings.Format(Val(Strings.Left(WRec, 1)), "00")
                ' The name is looked up again for every ward, even when the station repeats.
                WNew = StationNameSeek(myCon, WRec2)

                ' Index '0' rows: one per ward, keyed by the full ward code with dup 0. REPLACE
                ' overwrites a row with the same key, so a rerun does not add duplicates.
                strSql = " REPLACE INTO bsbase "
                strSql = strSql & " ( bsb_index, bsb_station, bsb_dup, bsb_ward, bsb_stationname, bsb_wardname, bsb_etc1, bsb_etc2, bsb_etc3 ) "
                strSql = strSql & " VALUES ( "
                strSql = strSql & " '0', '" & MySqlHelper.EscapeString(WRec) & "', 0, '', '" & MySqlHelper.EscapeString(WNew) & "', '', '', '', '' ) "
                DB_EXECUTE(myCon, strSql, DbName)

                ' On a station change, writes the station's single index '1' row and restarts the
                ' counter. On the first row OldStation is "" and WRec2 is never empty, so a header
                ' is always written and Dup starts from 0.
                If Trim(OldStation) <> Trim(WRec2) Then

                    strSql = " REPLACE INTO bsbase "
                    strSql = strSql & " ( bsb_index, bsb_station, bsb_dup, bsb_ward, bsb_stationname, bsb_wardname, bsb_etc1, bsb_etc2, bsb_etc3 ) "
                    strSql = strSql & " VALUES ( "
                    strSql = strSql & " '1', '" & WRec2 & "', 0, '', '" & MySqlHelper.EscapeString(WNew) & "', '', '', '', '' ) "
                    DB_EXECUTE(myCon, strSql, DbName)

                    Dup = 0
                    OldStation = Trim(WRec2)

                End If

                ' Dup numbers the wards within a station. Example: '3A' and '3B' become dup 1 and
                ' 2 under '03', then '4A' becomes dup 1 under '04'. The ward name column gets the
                ' station name as well.
                Dup = Dup + 1
                strSql = " REPLACE INTO bsbase "
                strSql = strSql & " ( bsb_index, bsb_station, bsb_dup, bsb_ward, bsb_stationname, bsb_wardname, bsb_etc1, bsb_etc2, bsb_etc3 ) "
                strSql = strSql & " VALUES ( "
                strSql = strSql & " '2', '" & WRec2 & "', " & Dup & ", '" & MySqlHelper.EscapeString(WRec) & "', '" & MySqlHelper.EscapeString(WNew) & "', '" & MySqlHelper.EscapeString(WNew) & "', '', '', '' ) "
                DB_EXECUTE(myCon, strSql, DbName)

            Next

        End If

        strSql = "SELECT * FROM computer "
        strSql = strSql & " WHERE LEFT(computer_bigo, 2) = '11' "
        strSql = strSql & " ORDER BY computer_name ASC "
        ' Reads computer rows whose computer_bigo starts with '11', passing an empty database
        ' name.
        dT = DB_SELECT(myCon, strSql, "")
        If dT.Rows.Count > 0 Then

            ' Each matching row's computer_bigo is written back in trimmed form, matched by
            ' computer_name.
            For Each Row As DataRow In dT.Rows
                WRec = Trim(Row("computer_name") & "")
                WCme = Trim(Row("computer_bigo") & "")

                strSql = " UPDATE computer SET "
                strSql = strSql & " computer_bigo = '" & MySqlHelper.EscapeString(WCme) & "' "
                strSql = strSql & " WHERE computer_name = '" & MySqlHelper.EscapeString(WRec) & "' "
                DB_EXECUTE(myCon, strSql, DbName)

            Next

        End If

    End Sub
    ''' <summary>
    ''' Returns the kt_myung of the first kt row whose kt_code starts with '19' and has the station
    ''' number as its fourth character, with kt_kita '11'. It returns an empty string when no row
    ''' matches. Station is passed ByRef but is never changed.
    ''' </summary>
    Private Function StationNameSeek(myCon As MySqlConnection, ByRef Station As String) As String

        Dim strSql As String = ""
        Dim rtn As String = ""

        Dim dT As DataTable

        Dim WRec As String

        'Code 19 => KT19
        'KT19 => 응급1
        'KT19 => 응급2

        StationNameSeek:
        rtn = ""

        strSql = "SELECT kt_myung FROM kt "
        strSql = strSql & " WHERE LEFT(kt_code, 2) = '19' "
        ' Val drops the leading zero, so station '03' compares MID(kt_code, 4, 1) with '3'.
        strSql = strSql & " AND MID(kt_code, 4, 1) = '" & Val(Station) & "' "
        strSql = strSql & " AND kt_kita = '11' "
        dT = DB_SELECT(myCon, strSql, "")
        If dT.Rows.Count = 0 Then Return rtn

        WRec = Trim(dT.Rows(0)("kt_myung") & "")
        ' Only the first row is used, and with no ORDER BY, which row comes first is not fixed
        ' when several match. The name is passed through GetStr with 0 before it is returned.
        rtn = GetStr(WRec, 0)

        Return rtn

    End Function
    ''' <summary>
    ''' Create-only, like nsoCreate. Because bsConv is called only on this path, the conversion runs
    ''' only on calls where the catalog does not yet list bsbase.
    ''' </summary>
    Private Sub bsBaseCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim strSql As String = ""

        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then

        Else
            Exit Sub

        End If

        bsbase_Create:
        strSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        strSql = strSql & " bsb_index VARCHAR(1) NOT NULL, "
        strSql = strSql & " bsb_station VARCHAR(8) NOT NULL, "
        strSql = strSql & " bsb_dup INTEGER NOT NULL, "
        strSql = strSql & " bsb_ward VARCHAR(8) NOT NULL, "
        strSql = strSql & " bsb_stationname VARCHAR(255) NOT NULL, "
        strSql = strSql & " bsb_wardname VARCHAR(255) NOT NULL, "
        strSql = strSql & " bsb_etc1 VARCHAR(255) NOT NULL, "
        strSql = strSql & " bsb_etc2 VARCHAR(255) NOT NULL, "
        strSql = strSql & " bsb_etc3 VARCHAR(255) NOT NULL, "
        strSql = strSql & " PRIMARY KEY ( bsb_index, bsb_station, bsb_dup )) "
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(strSql)
        End If
        DB_EXECUTE(myCon, strSql, DbName)

        ' Runs after the CREATE even though IF NOT EXISTS may have skipped it. In that case the
        ' REPLACE statements overwrite any rows with matching keys.
        bsConv(myCon, DbName)

    End Sub

End Class
