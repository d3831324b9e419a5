' Creates or upgrades MySQL tables, one private routine per table. Each routine looks up DbName
' and tbName in the class field _dataTable. When a row matches, it runs ALTER statements for any
' columns that FieldExist or FieldTypeExist report as missing, then returns. When no row matches,
' it issues CREATE TABLE, and that text is also handed to _dbEngineService when WSREC.DBEtc is
' "4". _dataTable must be loaded before any routine runs, because a Nothing snapshot makes every
' routine do nothing. The upgrade that adds sinfo_lastymd to the snbaseinfo table also calls
' snBaseConv, which fills in end dates across each history run of that table.
Option Strict Off
Option Explicit On

Imports MySql.Data.MySqlClient

Partial Public Class clsConnection

    ''' <summary>
    ''' Brings the slb_ table to its current layout. An existing table gets up to three upgrades,
    ''' each guarded by its own column check, so running this again changes nothing. A table absent
    ''' from the snapshot is created with every column already in place.
    ''' </summary>
    Private Sub slBatchCreate(myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim sQuery As String = ""
        Dim _rows() As DataRow = Nothing

        ' Without the snapshot there is no way to tell whether the table exists, so the routine
        ' returns rather than guess between ALTER and CREATE.
        If _dataTable Is Nothing Then Exit Sub

        ' DbName and tbName are placed inside single quotes in the DataTable.Select expression
        ' without escaping, so neither may contain a quote. They are matched against the snapshot
        ' columns "데이터베이스" and "테이블명".
        _rows = _dataTable.Select(String.Format("{0} = '{1}' AND {2} = '{3}'", "데이터베이스", DbName, "테이블명", tbName))

        ' The empty Then branch is the create path: with no matching row, control falls past End
        ' If into the CREATE TABLE below.
        If _rows.Length = 0 Then
        Else
            ' MODIFY replaces the whole column definition, so NOT NULL is restated here. Leaving
            ' it out would make slb_ysmyung nullable on upgraded tables.
            If Not Me.FieldTypeExist(DbName, tbName, "slb_ysmyung", "VARCHAR(200)") Then
                sQuery = " ALTER TABLE " & tbName & " "
                sQuery = sQuery & " MODIFY slb_ysmyung VARCHAR(200) NOT NULL "
                Me.DB_EXECUTE(myCon, sQuery, DbName)
            End If

            ' The DEFAULT '0' gives existing rows a value for this NOT NULL column at the moment
            ' it is added.
            If Not Me.FieldExist(DbName, tbName, "slb_addcode") Then
                sQuery = " ALTER TABLE " & tbName & " "
                sQuery = sQuery & " ADD slb_addcode VARCHAR(1) NOT NULL DEFAULT '0' "
                Me.DB_EXECUTE(myCon, sQuery, DbName)
            End If
            ' The fourteen columns from slb_bonkumak to slb_hanbang are added in a single ALTER,
            ' so the presence of slb_bonkumak alone is taken to mean the whole group exists.
            ' Adding any one of them by other means would make this check skip the rest.
            If Not Me.FieldExist(DbName, tbName, "slb_bonkumak") Then
                sQuery = " ALTER TABLE " & tbName & " "
                sQuery = sQuery & " ADD slb_bonkumak DOUBLE NOT NULL, "
                sQuery = sQuery & " ADD slb_chungkumak DOUBLE NOT NULL, "
                sQuery = sQuery & " ADD slb_allkumak DOUBLE NOT NULL, "
                sQuery = sQuery & " ADD slb_selectkumak DOUBLE NOT NULL, "
                sQuery = sQuery & " ADD slb_bigupkumak DOUBLE NOT NULL, "
                sQuery = sQuery & " ADD slb_fymd VARCHAR(8) NOT NULL, "
                sQuery = sQuery & " ADD slb_lymd VARCHAR(8) NOT NULL, "
                sQuery = sQuery & " ADD slb_dpgubun VARCHAR(2) NOT NULL, "
                sQuery = sQuery & " ADD slb_dpcode VARCHAR(5) NOT NULL, "
                sQuery = sQuery & " ADD slb_dpyoyangkiho VARCHAR(8) NOT NULL, "
                sQuery = sQuery & " ADD slb_ohcode VARCHAR(2) NOT NULL, "
                sQuery = sQuery & " ADD slb_omcode VARCHAR(2) NOT NULL, "
                sQuery = sQuery & " ADD slb_saup VARCHAR(2) NOT NULL, "
                sQuery = sQuery & " ADD slb_hanbang VARCHAR(1) NOT NULL "
                Me.DB_EXECUTE(myCon, sQuery, DbName)
            End If
            ' Returning here keeps an existing table from reaching the CREATE TABLE path.
            Exit Sub
        End If

        ' The create text already contains every column that the upgrade branches add, so a new
        ' table never needs them. This CREATE has no IF NOT EXISTS, so the snapshot must reflect
        ' the real tables.
        sQuery = " CREATE TABLE " & tbName & " ( "
        sQuery = sQuery & " slb_snbauto BIGINT NOT NULL, "
        sQuery = sQuery & " slb_seq INTEGER NOT NULL, "
        sQuery = sQuery & " slb_yscode VARCHAR(20) NOT NULL, "
        sQuery = sQuery & " slb_ycode VARCHAR(9) NOT NULL, "
        sQuery = sQuery & " slb_ysmyung VARCHAR(200) NOT NULL, "
        sQuery = sQuery & " slb_yakgu VARCHAR(1) NOT NULL, "
        sQuery = sQuery & " slb_hcode VARCHAR(2) NOT NULL, "
        sQuery = sQuery & " slb_mcode VARCHAR(2) NOT NULL, "
        sQuery = sQuery & " slb_gasan VARCHAR(1) NOT NULL, "
        sQuery = sQuery & " slb_ysgu VARCHAR(1) NOT NULL, "
        sQuery = sQuery & " slb_gu VARCHAR(1) NOT NULL, "
        sQuery = sQuery & " slb_wecode VARCHAR(2) NOT NULL, "
        sQuery = sQuery & " slb_ilto DOUBLE NOT NULL, "
        sQuery = sQuery & " slb_haesu INTEGER NOT NULL, "
        sQuery = sQuery & " slb_chongto INTEGER NOT NULL, "
        sQuery = sQuery & " slb_htoyak DOUBLE NOT NULL, "
        sQuery = sQuery & " slb_danga DOUBLE NOT NULL, "
        sQuery = sQuery & " slb_kumak DOUBLE NOT NULL, "
        sQuery = sQuery & " slb_mdanga DOUBLE NOT NULL, "
        sQuery = sQuery & " slb_cdanga DOUBLE NOT NULL, "
        sQuery = sQuery & " slb_drugmargin DOUBLE NOT NULL, "
        sQuery = sQuery & " slb_addcode VARCHAR(1) NOT NULL DEFAULT '0', "
        sQuery = sQuery & " slb_bonkumak DOUBLE NOT NULL, "
        sQuery = sQuery & " slb_chungkumak DOUBLE NOT NULL, "
        sQuery = sQuery & " slb_allkumak DOUBLE NOT NULL, "
        sQuery = sQuery & " slb_selectkumak DOUBLE NOT NULL, "
        sQuery = sQuery & " slb_bigupkumak DOUBLE NOT NULL, "
        sQuery = sQuery & " slb_fymd VARCHAR(8) NOT NULL, "
        sQuery = sQuery & " slb_lymd VARCHAR(8) NOT NULL, "
        sQuery = sQuery & " slb_dpgubun VARCHAR(2) NOT NULL, "
        sQuery = sQuery & " slb_dpcode VARCHAR(5) NOT NULL, "
        sQuery = sQuery & " slb_dpyoyangkiho VARCHAR(8) NOT NULL, "
        sQuery = sQuery & " slb_ohcode VARCHAR(2) NOT NULL, "
        sQuery = sQuery & " slb_omcode VARCHAR(2) NOT NULL, "
        sQuery = sQuery & " slb_saup VARCHAR(2) NOT NULL, "
        sQuery = sQuery & " slb_hanbang VARCHAR(1) NOT NULL, "
        ' Each slb_snbauto can own many rows numbered by slb_seq. slIndex serves lookups that
        ' start with slb_hcode, then slb_mcode, slb_yscode and slb_ysmyung, in that left-to-right
        ' order.
        sQuery = sQuery & " PRIMARY KEY ( slb_snbauto, slb_seq ), "
        sQuery = sQuery & " INDEX slIndex ( slb_hcode, slb_mcode, slb_yscode, slb_ysmyung ) )"
        ' Only CREATE statements are passed to AppendEngineQuery, and before they run here; none
        ' of the ALTER statements in these routines are passed.
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(sQuery)
        Me.DB_EXECUTE(myCon, sQuery, DbName)

    End Sub

    '기본정보 값이 잘못되어서.. ㅡ,.ㅡ
    '차트번호 + 고유번호 
    '최신값은 99991231 로 하고, 다른 값이 존재 할 경우 업데이트
    Private Sub snBaseConv(myCon As MySqlConnection)
        ' Works on snbaseinfo in cs2002 regardless of the DbName and tbName the caller received.
        ' In each run, every row except the newest gets a sinfo_lastymd equal to the day before
        ' the sinfo_ymd of the next newer row.
        Dim sQuery As String = ""
        Dim _dT As DataTable

        ' Holds sinfo_itauto as a Double; CStr writes it back unquoted into both the run key and
        ' the UPDATE's WHERE clause.
        Dim s_cdt3 As Double
        Dim s_cdt4 As String
        Dim s_cdt5 As String
        Dim s_cdt6 As String

        ' Key of the run being walked. Because itauto always contributes at least one digit, no
        ' row key is ever empty, so starting this empty makes the first row always open a new run.
        Dim s_cdt4_3 As String = ""

        ' Pending end date for the next row of the current run: the day before the previous, newer
        ' row's sinfo_ymd, or empty at the start of a run.
        Dim s_in1 As String = ""

        Dim s_in6 As String = ""

        ' The pass depends on this order: within a chart, itauto and ibymd, rows must come newest
        ' sinfo_ymd first. sinfo_ibymd is part of the key and of the ORDER BY. A key change
        ' starts a new run, even if it returns to a key seen earlier.
        sQuery = "SELECT * FROM snbaseinfo "
        sQuery = sQuery & " ORDER BY sinfo_chart, sinfo_itauto, sinfo_ibymd, sinfo_ymd DESC "

        ' Reads the whole table at once and then sends one UPDATE per row after the first of each
        ' run, so the cost grows with the row count.
        _dT = Me.DB_SELECT(myCon, sQuery, "cs2002")

        ' An empty table has nothing to fill in.
        If _dT.Rows.Count = 0 Then
            _dT = Nothing
            Exit Sub
        End If

        For Each _dr As DataRow In _dT.Rows
            s_cdt3 = CDbl(_dr.Item("sinfo_itauto"))
            s_cdt4 = Trim(_dr.Item("sinfo_chart") & "")
            s_cdt5 = Trim(_dr.Item("sinfo_ibymd") & "")
            s_cdt6 = Trim(_dr.Item("sinfo_ymd") & "")

            ' Run key built from the three leading ORDER BY columns; comparing it with the
            ' previous row's key detects where one run ends and the next begins.
            s_in6 = Trim(s_cdt4) & Trim(s_cdt5) & CStr(s_cdt3)

            ' Clearing s_in1 leaves the newest row of each run untouched, so it keeps the
            ' '99991231' default that the ALTER gave it.
            If Trim(s_cdt4_3) <> Trim(s_in6) Then
                s_in1 = ""
                s_cdt4_3 = Trim(s_in6)
            End If

            ' Every later row in the run is closed with the date derived from the row just before
            ' it. The WHERE names all four primary-key columns taken from the row itself, so the
            ' update targets that single row.
            If Trim(s_in1) <> "" Then
                sQuery = " UPDATE snbaseinfo SET "
                sQuery = sQuery & " sinfo_lastymd = '" & s_in1 & "' "
                sQuery = sQuery & " WHERE sinfo_itauto = " & CStr(s_cdt3) & " "
                ' Chart and date values are escaped with MySqlHelper.EscapeString before being
                ' quoted; itauto is numeric and stays bare.
                sQuery = sQuery & " AND sinfo_chart = '" & MySqlHelper.EscapeString(s_cdt4) & "' "
                sQuery = sQuery & " AND sinfo_ibymd = '" & MySqlHelper.EscapeString(s_cdt5) & "' "
                sQuery = sQuery & " AND sinfo_ymd = '" & MySqlHelper.EscapeString(s_cdt6) & "' "

                Me.DB_EXECUTE(myCon, sQuery, "cs2002")
            End If

            ' Val turns sinfo_ymd into a number, and the "0000-00-00" pattern inserts hyphens
            ' after the fourth and sixth digits. For example, 12345678 becomes 1234-56-78, which
            ' IsDate rejects. An empty or non-numeric value gives 0 and then 0000-00-00, which is
            ' also rejected. When rejected, s_in1 is left as it was and passes on to the next
            ' older row.
            If IsDate(Format(Val(s_cdt6), "0000-00-00")) Then

                ' DateAdd rolls over month and year ends, leap days included, so a start on the
                ' first of a month closes the older row on the last day of the previous month. The
                ' yyyyMMdd format fits the VARCHAR(8) column.
                s_in1 = Format(DateAdd(DateInterval.Day, -1, CDate(Format(Val(s_cdt6), "0000-00-00"))), "yyyyMMdd")
            End If
        Next
    End Sub
    ''' <summary>
    ''' Creates or upgrades the table that snBaseConv later works on. The sinfo_lastymd upgrade is
    ''' the only step in this routine that also rewrites data.
    ''' </summary>
    Private Sub snBaseInfoCreate(myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim sQuery As String = ""
        Dim _rows() As DataRow = Nothing

        If _dataTable Is Nothing Then Exit Sub

        _rows = _dataTable.Select(String.Format("{0} = '{1}' AND {2} = '{3}'", "데이터베이스", DbName, "테이블명", tbName))

        If _rows.Length = 0 Then
        Else
            ' Each AFTER names the column added by the clause before it, keeping the three in
            ' sequence after sinfo_dcbigupper. A single check on sinfo_dccareper therefore stands
            ' for all three.
            If Not Me.FieldExist(DbName, tbName, "sinfo_dccareper") Then
                sQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                sQuery = sQuery & " ADD sinfo_dccareper INTEGER NOT NULL AFTER sinfo_dcbigupper, "
                sQuery = sQuery & " ADD sinfo_dcdaiperper INTEGER NOT NULL AFTER sinfo_dccareper, "
                sQuery = sQuery & " ADD sinfo_dcetcper INTEGER NOT NULL AFTER sinfo_dcdaiperper "
                Me.DB_EXECUTE(myCon, sQuery, DbName)
            End If

            ' Adding the column gives every existing row '99991231', so snBaseConv must run right
            ' after to give older history rows real end dates. Because the call sits inside this
            ' check, the fill happens only on the run that adds the column.
            If Not Me.FieldExist(DbName, tbName, "sinfo_lastymd") Then
                sQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                sQuery = sQuery & " ADD sinfo_lastymd VARCHAR(8) NOT NULL DEFAULT '99991231' AFTER sinfo_ymd "
                Me.DB_EXECUTE(myCon, sQuery, DbName)
                snBaseConv(myCon)
            End If

            Exit Sub
        End If

        ' Fresh tables get the same '99991231' default, matching the state an upgraded table is in
        ' before conversion.
        sQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        sQuery = sQuery & " sinfo_itauto BIGINT NOT NULL, "
        sQuery = sQuery & " sinfo_chart VARCHAR(8) NOT NULL, "
        sQuery = sQuery & " sinfo_ibymd VARCHAR(8) NOT NULL, "
        sQuery = sQuery & " sinfo_ymd VARCHAR(8) NOT NULL, "
        sQuery = sQuery & " sinfo_lastymd VARCHAR(8) NOT NULL DEFAULT '99991231', "
        sQuery = sQuery & " sinfo_kind VARCHAR(1) NOT NULL DEFAULT '0', "
        sQuery = sQuery & " sinfo_engagekumak DOUBLE NOT NULL, "
        sQuery = sQuery & " sinfo_engagedaykumak DOUBLE NOT NULL, "
        sQuery = sQuery & " sinfo_calmethod VARCHAR(1) NOT NULL DEFAULT '1', "
        sQuery = sQuery & " sinfo_calday VARCHAR(2) NOT NULL DEFAULT '00', "
        sQuery = sQuery & " sinfo_snday VARCHAR(2) NOT NULL DEFAULT '00', "
        sQuery = sQuery & " sinfo_notcalculate VARCHAR(1) NOT NULL DEFAULT '0', "
        sQuery = sQuery & " sinfo_addbigup VARCHAR(1) NOT NULL DEFAULT '0', "
        sQuery = sQuery & " sinfo_carekumak DOUBLE NOT NULL, "
        sQuery = sQuery & " sinfo_caredaykumak DOUBLE NOT NULL, "
        sQuery = sQuery & " sinfo_daiperkumak DOUBLE NOT NULL, "
        sQuery = sQuery & " sinfo_daiperdaykumak DOUBLE NOT NULL, "
        sQuery = sQuery & " sinfo_etckumak DOUBLE NOT NULL, "
        sQuery = sQuery & " sinfo_etcdaykumak DOUBLE NOT NULL, "
        sQuery = sQuery & " sinfo_guardianname VARCHAR(50) NOT NULL, "
        sQuery = sQuery & " sinfo_guardiantel VARCHAR(30) NOT NULL, "
        sQuery = sQuery & " sinfo_guardianname2 VARCHAR(50) NOT NULL, "
        sQuery = sQuery & " sinfo_guardiantel2 VARCHAR(30) NOT NULL, "
        sQuery = sQuery & " sinfo_dcper INTEGER NOT NULL, "
        sQuery = sQuery & " sinfo_dcbigupper INTEGER NOT NULL, "
        sQuery = sQuery & " sinfo_dccareper INTEGER NOT NULL, "
        sQuery = sQuery & " sinfo_dcdaiperper INTEGER NOT NULL, "
        sQuery = sQuery & " sinfo_dcetcper INTEGER NOT NULL, "
        sQuery = sQuery & " sinfo_chamgo TEXT, "
        sQuery = sQuery & " sinfo_etc1 VARCHAR(255) NOT NULL, "
        sQuery = sQuery & " sinfo_etc2 VARCHAR(255) NOT NULL, "
        sQuery = sQuery & " sinfo_etc3 VARCHAR(255) NOT NULL, "
        sQuery = sQuery & " sinfo_etc4 VARCHAR(255) NOT NULL, "
        sQuery = sQuery & " sinfo_etc5 VARCHAR(255) NOT NULL, "
        ' The four-part key lets one combination of sinfo_itauto, sinfo_chart and sinfo_ibymd hold
        ' several rows that differ by sinfo_ymd. Those rows are the runs that snBaseConv orders
        ' and chains.
        sQuery = sQuery & " PRIMARY KEY ( sinfo_itauto, sinfo_chart, sinfo_ibymd, sinfo_ymd ))"
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(sQuery)
        Me.DB_EXECUTE(myCon, sQuery, DbName)

    End Sub
    ''' <summary>
    ''' Creates the ss_ table, or adds the six columns from ss_version to ss_deadgubun to an
    ''' existing one.
    ''' </summary>
    Private Sub SasanCreate(myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim sQuery As String = ""
        Dim _rows() As DataRow = Nothing

        If _dataTable Is Nothing Then Exit Sub

        _rows = _dataTable.Select(String.Format("{0} = '{1}' AND {2} = '{3}'", "데이터베이스", DbName, "테이블명", tbName))

        If _rows.Length = 0 Then
        Else
            ' All six columns are added in one statement and checked through ss_version alone.
            ' Their defaults ('2015', 0 and '0') fill existing rows, and none of them is declared
            ' NOT NULL.
            If Not Me.FieldExist(DbName, tbName, "ss_version") Then
                sQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                sQuery = sQuery & " ADD ss_version VARCHAR(8) DEFAULT '2015', "
                sQuery = sQuery & " ADD ss_babys INTEGER DEFAULT 0, "
                sQuery = sQuery & " ADD ss_males INTEGER DEFAULT 0, "
                sQuery = sQuery & " ADD ss_females INTEGER DEFAULT 0, "
                sQuery = sQuery & " ADD ss_deads INTEGER DEFAULT 0, "
                sQuery = sQuery & " ADD ss_deadgubun VARCHAR(1) DEFAULT '0' "
                Me.DB_EXECUTE(myCon, sQuery, DbName)
            End If
            Exit Sub
        End If

        ' Every column except ss_num and ss_chart is nullable with a default, so an insert may
        ' list only the columns it supplies.
        sQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        sQuery = sQuery & " ss_num VARCHAR(20)  NOT NULL , "
        sQuery = sQuery & " ss_chart VARCHAR(8) NOT NULL , "
        sQuery = sQuery & " ss_Yuhyung VARCHAR(8) DEFAULT '', "
        sQuery = sQuery & " ss_bname VARCHAR(50) DEFAULT '', "
        sQuery = sQuery & " ss_mname VARCHAR(50) DEFAULT '', "
        sQuery = sQuery & " ss_bymd VARCHAR(8) DEFAULT '', "
        sQuery = sQuery & " ss_mymd VARCHAR(8) DEFAULT '', "
        sQuery = sQuery & " ss_bage VARCHAR(3) DEFAULT '', "
        sQuery = sQuery & " ss_mage VARCHAR(3) DEFAULT '', "
        sQuery = sQuery & " ss_msksupost VARCHAR(10) DEFAULT '', "
        sQuery = sQuery & " ss_msksupost2 VARCHAR(10) DEFAULT '', "
        sQuery = sQuery & " ss_bmjuso VARCHAR(80) DEFAULT '', "
        sQuery = sQuery & " ss_sasanjuso VARCHAR(80) DEFAULT '', "
        sQuery = sQuery & " ss_sasanjusogunun VARCHAR(1) DEFAULT '', "
        sQuery = sQuery & " ss_sasanymd VARCHAR(8) DEFAULT '', "
        sQuery = sQuery & " ss_sasanhm VARCHAR(4) DEFAULT '', "
        sQuery = sQuery & " ss_sasansex VARCHAR(1) DEFAULT '', "
        sQuery = sQuery & " ss_imsin VARCHAR(3) DEFAULT '', "
        sQuery = sQuery & " ss_gumsa VARCHAR(1) DEFAULT '', "
        sQuery = sQuery & " ss_datea VARCHAR(1) DEFAULT '', "
        sQuery = sQuery & " ss_dateatext VARCHAR(8) DEFAULT'', "
        sQuery = sQuery & " ss_dateasubun VARCHAR(1) DEFAULT '', "
        sQuery = sQuery & " ss_chulsanin VARCHAR(1) DEFAULT '', "
        sQuery = sQuery & " ss_sasantea VARCHAR(1) DEFAULT '', "
        sQuery = sQuery & " ss_sasangubun VARCHAR(1) DEFAULT '', "
        sQuery = sQuery & " ss_sasancause VARCHAR(255) DEFAULT '', "
        sQuery = sQuery & " ss_ingong VARCHAR(1) DEFAULT '', "
        sQuery = sQuery & " ss_ingongskcode VARCHAR(255) DEFAULT '', "
        sQuery = sQuery & " ss_balhang VARCHAR(50) DEFAULT '', "
        sQuery = sQuery & " ss_jaguk VARCHAR(80) DEFAULT '', "
        sQuery = sQuery & " ss_meonheo VARCHAR(10) DEFAULT '', "
        sQuery = sQuery & " ss_chk1 VARCHAR(1) DEFAULT '', "
        sQuery = sQuery & " ss_doctorname VARCHAR(10) DEFAULT '', "
        sQuery = sQuery & " ss_Jinchal VARCHAR(2) DEFAULT '', "
        sQuery = sQuery & " ss_version VARCHAR(8) DEFAULT '2015', "
        sQuery = sQuery & " ss_babys INTEGER DEFAULT 0, "
        sQuery = sQuery & " ss_males INTEGER DEFAULT 0, "
        sQuery = sQuery & " ss_females INTEGER DEFAULT 0, "
        sQuery = sQuery & " ss_deads INTEGER DEFAULT 0, "
        sQuery = sQuery & " ss_deadgubun VARCHAR(1) DEFAULT '0', "
        ' ss_num alone is the key, so one ss_chart can appear under many ss_num values.
        sQuery = sQuery & " PRIMARY KEY (ss_num)) "
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(sQuery)
        Me.DB_EXECUTE(myCon, sQuery, DbName)

    End Sub
    ''' <summary>
    ''' Creates the jg_ table, or applies a single upgrade that adds jg_enctype and redefines
    ''' jg_jumin in the same statement.
    ''' </summary>
    Private Sub JgSogoenCreate(myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim sQuery As String = ""
        Dim _rows() As DataRow = Nothing

        If _dataTable Is Nothing Then Exit Sub

        _rows = _dataTable.Select(String.Format("{0} = '{1}' AND {2} = '{3}'", "데이터베이스", DbName, "테이블명", tbName))

        If _rows.Length = 0 Then
        Else
            ' Both changes share one ALTER, so they land together, and the absence of jg_enctype
            ' is their only trigger. Existing rows receive 'Y' from the default.
            If Not Me.FieldExist(DbName, tbName, "jg_enctype") Then
                sQuery = " ALTER TABLE " & tbName & " "
                sQuery = sQuery & " ADD jg_enctype VARCHAR(1) DEFAULT 'Y', "
                sQuery = sQuery & " MODIFY jg_jumin VARCHAR(80) NOT NULL "
                Me.DB_EXECUTE(myCon, sQuery, DbName)
            End If
            Exit Sub
        End If

        ' jg_enctype is part of the create text with default 'Y', matching what the upgrade gives
        ' older tables, and jg_num alone forms the key.
        sQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        sQuery = sQuery & " jg_num VARCHAR(10) NOT NULL,"
        sQuery = sQuery & " jg_chart VARCHAR(8) NOT NULL,"
        sQuery = sQuery & " jg_age VARCHAR(3) DEFAULT '', "
        sQuery = sQuery & " jg_juso VARCHAR(80) DEFAULT '', "
        sQuery = sQuery & " jg_tel VARCHAR(13) DEFAULT '', "
        sQuery = sQuery & " jg_suname VARCHAR(80) DEFAULT '', "
        sQuery = sQuery & " jg_jumin VARCHAR(80) DEFAULT '', "
        sQuery = sQuery & " jg_jinchal VARCHAR(3) DEFAULT '', "
        sQuery = sQuery & " jg_post VARCHAR(10) DEFAULT '', "
        sQuery = sQuery & " jg_1_chk VARCHAR(100) DEFAULT '', "
        sQuery = sQuery & " jg_2_a_txt1 VARCHAR(80) DEFAULT '', "
        sQuery = sQuery & " jg_2_a_txt2 VARCHAR(80) DEFAULT '', "
        sQuery = sQuery & " jg_2_a_txt3 VARCHAR(80) DEFAULT '', "
        sQuery = sQuery & " jg_2_a_ymd1 VARCHAR(8) DEFAULT '', "
        sQuery = sQuery & " jg_2_a_ymd2 VARCHAR(8) DEFAULT '', "
        sQuery = sQuery & " jg_2_a_ymd3 VARCHAR(8) DEFAULT '', "
        sQuery = sQuery & " jg_2_b_txt TEXT,"
        sQuery = sQuery & " jg_2_c_opt VARCHAR(1) DEFAULT '', "
        sQuery = sQuery & " jg_2_c_txt VARCHAR(80) DEFAULT '', "
        sQuery = sQuery & " jg_3_a_1_opt1 VARCHAR(1) DEFAULT '', "
        sQuery = sQuery & " jg_3_a_1_opt2 VARCHAR(1) DEFAULT '', "
        sQuery = sQuery & " jg_3_a_1_opt3 VARCHAR(1) DEFAULT '', "
        sQuery = sQuery & " jg_3_a_1_opt4 VARCHAR(1) DEFAULT '', "
        sQuery = sQuery & " jg_3_a_2_chk VARCHAR(50) DEFAULT '', "
        sQuery = sQuery & " jg_3_a_2_opt1 VARCHAR(1) DEFAULT '', "
        sQuery = sQuery & " jg_3_a_2_opt2 VARCHAR(1) DEFAULT '', "
        sQuery = sQuery & " jg_3_a_2_opt3 VARCHAR(1) DEFAULT '', "
        sQuery = sQuery & " jg_3_a_2_txt1 VARCHAR(80) DEFAULT '', "
        sQuery = sQuery & " jg_3_a_2_txt2 VARCHAR(80) DEFAULT '', "
        sQuery = sQuery & " jg_3_a_2_txt3 VARCHAR(80) DEFAULT '', "
        sQuery = sQuery & " jg_3_a_3_opt1 VARCHAR(1) DEFAULT '', "
        sQuery = sQuery & " jg_3_a_3_opt2 VARCHAR(1) DEFAULT '', "
        sQuery = sQuery & " jg_3_a_3_opt3 VARCHAR(1) DEFAULT '', "
        sQuery = sQuery & " jg_3_a_3_opt4 VARCHAR(1) DEFAULT '', "
        sQuery = sQuery & " jg_3_a_3_txt VARCHAR(80) DEFAULT '', "
        sQuery = sQuery & " jg_3_b_1_opt1 VARCHAR(1) DEFAULT '', "
        sQuery = sQuery & " jg_3_b_1_opt2 VARCHAR(1) DEFAULT '', "
        sQuery = sQuery & " jg_3_b_1_opt3 VARCHAR(1) DEFAULT '', "
        sQuery = sQuery & " jg_3_b_1_opt4 VARCHAR(1) DEFAULT '', "
        sQuery = sQuery & " jg_3_b_1_opt5 VARCHAR(1) DEFAULT '', "
        sQuery = sQuery & " jg_3_b_2_opt VARCHAR(1) DEFAULT '', "
        sQuery = sQuery & " jg_3_b_2_chk VARCHAR(80) DEFAULT '', "
        sQuery = sQuery & " jg_3_b_3_txt VARCHAR(80) DEFAULT '', "
        sQuery = sQuery & " jg_3_c_opt1 VARCHAR(1) DEFAULT '', "
        sQuery = sQuery & " jg_3_c_opt2 VARCHAR(1) DEFAULT '', "
        sQuery = sQuery & " jg_4_opt1 VARCHAR(1) DEFAULT '', "
        sQuery = sQuery & " jg_4_opt2 VARCHAR(1) DEFAULT '', "
        sQuery = sQuery & " jg_4_opt3 VARCHAR(1) DEFAULT '', "
        sQuery = sQuery & " jg_4_opt4 VARCHAR(1) DEFAULT '', "
        sQuery = sQuery & " jg_4_opt5 VARCHAR(1) DEFAULT '', "
        sQuery = sQuery & " jg_4_opt6 VARCHAR(1) DEFAULT '', "
        sQuery = sQuery & " jg_4_opt7 VARCHAR(1) DEFAULT '', "
        sQuery = sQuery & " jg_4_opt8 VARCHAR(1) DEFAULT '', "
        sQuery = sQuery & " jg_4_txt VARCHAR(80) DEFAULT '', "
        sQuery = sQuery & " jg_5_a_chk VARCHAR(80) DEFAULT '', "
        sQuery = sQuery & " jg_5_a_txt VARCHAR(80) DEFAULT '', "
        sQuery = sQuery & " jg_5_b_2_chk VARCHAR(80) DEFAULT '', "
        sQuery = sQuery & " jg_5_c_opt VARCHAR(1) DEFAULT '', "
        sQuery = sQuery & " jg_5_c_txt VARCHAR(100) DEFAULT '', "
        sQuery = sQuery & " jg_doctorname VARCHAR(10) DEFAULT '', "
        sQuery = sQuery & " jg_meonheo VARCHAR(10) DEFAULT '', "
        sQuery = sQuery & " jg_sangho VARCHAR(80) DEFAULT '', "
        sQuery = sQuery & " jg_rbunji VARCHAR(80) DEFAULT '', "
        sQuery = sQuery & " jg_rtel VARCHAR(30) DEFAULT '', "
        sQuery = sQuery & " jg_balhang VARCHAR(8) DEFAULT '', "
        sQuery = sQuery & " jg_USER VARCHAR(80) DEFAULT '', "
        sQuery = sQuery & " jg_userm VARCHAR(80) DEFAULT '', "
        sQuery = sQuery & " jg_6_txt TEXT, "
        sQuery = sQuery & " jg_enctype VARCHAR(1) DEFAULT 'Y', "
        sQuery = sQuery & " PRIMARY KEY (jg_num)) "
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(sQuery)
        Me.DB_EXECUTE(myCon, sQuery, DbName)

    End Sub
    ''' <summary>
    ''' This table has no upgrade path: an existing table is left as it is, and only a missing one
    ''' is created.
    ''' </summary>
    Private Sub programLicenseCreate(myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim sQuery As String = ""
        Dim _rows() As DataRow = Nothing

        If _dataTable Is Nothing Then Exit Sub

        _rows = _dataTable.Select(String.Format("{0} = '{1}' AND {2} = '{3}'", "데이터베이스", DbName, "테이블명", tbName))

        If _rows.Length = 0 Then
        Else
            ' Any matching row ends the routine without a column check.
            Exit Sub
        End If

        '로컬 또는 이예우원 / 분류코드 / Version / 라이센스코드
        sQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        sQuery = sQuery & " pl_yh VARCHAR(1) NOT NULL, "
        sQuery = sQuery & " pl_local VARCHAR(1) NOT NULL, "
        sQuery = sQuery & " pl_gubun VARCHAR(2) NOT NULL, "
        sQuery = sQuery & " pl_version VARCHAR(10) NOT NULL, "
        sQuery = sQuery & " pl_license VARCHAR(100) NOT NULL, "
        sQuery = sQuery & " pl_etc1 VARCHAR(255) NOT NULL, "
        sQuery = sQuery & " pl_etc2 VARCHAR(255) NOT NULL, "
        sQuery = sQuery & " pl_etc3 VARCHAR(255) NOT NULL, "
        ' Each combination of pl_yh, pl_local, pl_gubun and pl_version holds one row, so
        ' pl_license and the pl_etc columns sit outside the key.
        sQuery = sQuery & " PRIMARY KEY ( pl_yh, pl_local, pl_gubun, pl_version )) "
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(sQuery)
        Me.DB_EXECUTE(myCon, sQuery, DbName)

    End Sub
    ''' <summary>
    ''' Creates the li_ table, or applies two upgrades that are checked independently.
    ''' </summary>
    Private Sub laInterfaceCreate(myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim sQuery As String = ""
        Dim _rows() As DataRow = Nothing

        If _dataTable Is Nothing Then Exit Sub

        _rows = _dataTable.Select(String.Format("{0} = '{1}' AND {2} = '{3}'", "데이터베이스", DbName, "테이블명", tbName))

        If _rows.Length = 0 Then
        Else
            ' li_subname is placed after li_subcode, which the first clause of this same statement
            ' adds, so both clauses must stay in one ALTER.
            If Not Me.FieldExist(DbName, tbName, "li_subcode") Then
                sQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                sQuery = sQuery & " ADD li_subcode VARCHAR(8) NOT NULL AFTER li_testname, "
                sQuery = sQuery & " ADD li_subname VARCHAR(255) NOT NULL AFTER li_subcode "
                Me.DB_EXECUTE(myCon, sQuery, DbName)
            End If
            ' Checked separately from the sub-code pair, so a table missing only li_io gets just
            ' that column.
            If Not Me.FieldExist(DbName, tbName, "li_io") Then
                sQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                sQuery = sQuery & " ADD li_io VARCHAR(1) NOT NULL AFTER li_laauto "
                Me.DB_EXECUTE(myCon, sQuery, DbName)
            End If

            Exit Sub
        End If

        sQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        ' MySQL requires an AUTO_INCREMENT column to be indexed, which the PRIMARY KEY on li_auto
        ' provides.
        sQuery = sQuery & " li_auto BIGINT NOT NULL AUTO_INCREMENT, "
        sQuery = sQuery & " li_equipno INTEGER NOT NULL, "
        sQuery = sQuery & " li_laauto BIGINT NOT NULL, "
        sQuery = sQuery & " li_io VARCHAR(1) NOT NULL, "
        sQuery = sQuery & " li_date VARCHAR(8) NOT NULL, "
        sQuery = sQuery & " li_no INTEGER NOT NULL, "
        sQuery = sQuery & " li_barno VARCHAR(20) NOT NULL, "
        sQuery = sQuery & " li_linkno VARCHAR(20) NOT NULL, "
        sQuery = sQuery & " li_chart VARCHAR(8) NOT NULL, "
        sQuery = sQuery & " li_name VARCHAR(50) NOT NULL, "
        sQuery = sQuery & " li_sex VARCHAR(1) NOT NULL, "
        sQuery = sQuery & " li_age VARCHAR(3) NOT NULL, "
        sQuery = sQuery & " li_indate VARCHAR(20) NOT NULL, "
        sQuery = sQuery & " li_testcd VARCHAR(8) NOT NULL, "
        sQuery = sQuery & " li_testname VARCHAR(255) NOT NULL, "
        sQuery = sQuery & " li_subcode VARCHAR(8) NOT NULL, "
        sQuery = sQuery & " li_subname VARCHAR(255) NOT NULL, "
        sQuery = sQuery & " li_requestdate VARCHAR(20) NOT NULL, "

        sQuery = sQuery & " li_result TEXT, "
        sQuery = sQuery & " li_unit VARCHAR(100) NOT NULL, "
        sQuery = sQuery & " li_reference VARCHAR(8) NOT NULL, "

        sQuery = sQuery & " li_resultdate VARCHAR(20) NOT NULL, "

        '0: 대기 1: 결과 8: 확인 9: 제외
        sQuery = sQuery & " li_check VARCHAR(1) NOT NULL DEFAULT '1', "

        sQuery = sQuery & " PRIMARY KEY ( li_auto ), "
        ' laindex leads with li_equipno and then li_laauto, so searches filtering on those leading
        ' columns can use it, while li_auto remains the row identity.
        sQuery = sQuery & " INDEX laindex ( li_equipno, li_laauto, li_date, li_no, li_barno, li_testcd )) "
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(sQuery)
        Me.DB_EXECUTE(myCon, sQuery, DbName)

    End Sub

    ''' <summary>
    ''' Creates the lir_ table only; when the snapshot lists it, the table is left untouched.
    ''' </summary>
    Private Sub laIntfResultCreate(myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim sQuery As String = ""
        Dim _rows() As DataRow = Nothing

        If _dataTable Is Nothing Then Exit Sub

        _rows = _dataTable.Select(String.Format("{0} = '{1}' AND {2} = '{3}'", "데이터베이스", DbName, "테이블명", tbName))

        If _rows.Length = 0 Then
        Else
            Exit Sub
        End If

        sQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        ' lir_auto numbers each row automatically and is the primary key. The twenty TEXT slots
        ' lir_result1 to lir_result20 may be NULL, while lir_resultdate is required.
        sQuery = sQuery & " lir_auto BIGINT NOT NULL AUTO_INCREMENT, "
        sQuery = sQuery & " lir_liauto BIGINT NOT NULL, "
        sQuery = sQuery & " lir_seq INTEGER NOT NULL, "
        sQuery = sQuery & " lir_part VARCHAR(1) NOT NULL, "
        sQuery = sQuery & " lir_result1 TEXT, "
        sQuery = sQuery & " lir_result2 TEXT, "
        sQuery = sQuery & " lir_result3 TEXT, "
        sQuery = sQuery & " lir_result4 TEXT, "
        sQuery = sQuery & " lir_result5 TEXT, "
        sQuery = sQuery & " lir_result6 TEXT, "
        sQuery = sQuery & " lir_result7 TEXT, "
        sQuery = sQuery & " lir_result8 TEXT, "
        sQuery = sQuery & " lir_result9 TEXT, "
        sQuery = sQuery & " lir_result10 TEXT, "
        sQuery = sQuery & " lir_result11 TEXT, "
        sQuery = sQuery & " lir_result12 TEXT, "
        sQuery = sQuery & " lir_result13 TEXT, "
        sQuery = sQuery & " lir_result14 TEXT, "
        sQuery = sQuery & " lir_result15 TEXT, "
        sQuery = sQuery & " lir_result16 TEXT, "
        sQuery = sQuery & " lir_result17 TEXT, "
        sQuery = sQuery & " lir_result18 TEXT, "
        sQuery = sQuery & " lir_result19 TEXT, "
        sQuery = sQuery & " lir_result20 TEXT, "
        sQuery = sQuery & " lir_resultdate VARCHAR(20) NOT NULL, "


        sQuery = sQuery & " PRIMARY KEY ( lir_auto ), "
        ' This index reuses the name laindex from laInterfaceCreate; MySQL scopes index names to
        ' their table, so the two do not clash.
        sQuery = sQuery & " INDEX laindex ( lir_liauto, lir_seq, lir_part )) "
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(sQuery)
        Me.DB_EXECUTE(myCon, sQuery, DbName)
    End Sub

End Class
