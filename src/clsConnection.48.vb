' Builds MySQL table definitions for three kinds of table and runs them through DB_EXECUTE on the
' given connection, either creating a table or bringing an existing one up to the current column
' and index set. Each method first needs the shared _dataTable to be loaded and looks in it for a
' row matching DbName and tbName, which it takes to mean the table already exists. When a row is
' found, ProgressNoteCreate and nsTPRCreate run one-time ALTER statements, each guarded by
' FieldExist or IndexExist so it is skipped on later runs, while InsCreate does nothing. When no
' row is found, a full CREATE TABLE is built; if WSREC.DBEtc is "4", that CREATE text is also
' handed to _dbEngineService.AppendEngineQuery before it is executed. The upgrade statements are
' never handed to AppendEngineQuery.
Imports MySql.Data.MySqlClient

Partial Public Class clsConnection

    ''' <summary>
    ''' Creates or upgrades a progress-note table; Log selects a variant keyed on its own
    ''' auto-increment column, in which prog_auto becomes a plain column. The column list built for
    ''' new tables matches what the upgrade steps add, so both paths end with the same columns.
    ''' </summary>
    Public Sub ProgressNoteCreate(ByVal myCon As MySqlConnection, DbName As String, tbName As String, ByVal Log As Boolean)
        Dim sQuery As String = ""

        ' With no table list loaded, nothing is created or altered and the caller gets no sign of
        ' it.
        If _dataTable Is Nothing Then
            Return
        End If

        ' A matching row sends the method into the upgrade steps only; it returns at the end of
        ' this block and never reaches CREATE TABLE.
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length <> 0 Then
            '생성 : 1회 사용
            If Not FieldExist(DbName, tbName, "prog_dc") Then
                ' One ALTER drops progindex and re-adds it with prog_dc as its last column, in the
                ' same statement that adds prog_dc. Because the whole statement depends on
                ' progindex already existing, a table without that index makes the statement fail.
                ' Once prog_dc exists, FieldExist keeps this block from running again.
                sQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                sQuery += " DROP INDEX progindex, "
                sQuery += " ADD prog_dc VARCHAR(1) NOT NULL DEFAULT '0', "
                sQuery += " ADD prog_indate VARCHAR(20) DEFAULT '', "
                sQuery += " ADD prog_update VARCHAR(255) DEFAULT '', "
                sQuery += " ADD prog_dcdate VARCHAR(255) DEFAULT '', "
                sQuery += " ADD prog_inuser VARCHAR(20) DEFAULT '', "
                sQuery += " ADD prog_upuser VARCHAR(20) DEFAULT '', "
                sQuery += " ADD prog_dcuser VARCHAR(20) DEFAULT '', "
                sQuery += " ADD prog_insign MEDIUMBLOB, "
                sQuery += " ADD prog_upsign MEDIUMBLOB, "
                sQuery += " ADD prog_dcsign MEDIUMBLOB, "
                sQuery += " ADD prog_incert TEXT, "
                sQuery += " ADD prog_upcert TEXT, "
                sQuery += " ADD prog_dccert TEXT, "
                sQuery += " ADD prog_etc6 VARCHAR(255) DEFAULT '', "
                sQuery += " ADD prog_etc7 VARCHAR(255) DEFAULT '', "
                sQuery += " ADD prog_etc8 VARCHAR(255) DEFAULT '', "
                sQuery += " ADD prog_etc9 VARCHAR(255) DEFAULT '', "
                sQuery += " ADD prog_etc10 VARCHAR(255) DEFAULT '', "
                sQuery += " ADD INDEX progindex ( prog_gubun, prog_saup, prog_weibgu, prog_chart, prog_yuhyung, prog_jinchal, prog_ymd, prog_dup, prog_dc ) "

                DB_EXECUTE(myCon, sQuery, DbName)
            End If

            ' Checked separately from the block above and placed after it, because emrprogindex1
            ' covers prog_dc, which that block adds; prog_time must already be present too.
            If Not IndexExist(DbName, tbName, "emrprogindex1") Then
                sQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                sQuery += " ADD INDEX emrprogindex1 ( prog_gubun, prog_chart, prog_ymd, prog_time, prog_weibgu, prog_yuhyung, prog_dup, prog_dc ) "

                DB_EXECUTE(myCon, sQuery, DbName)
            End If

            '1일1차사용
            If Not FieldExist(DbName, tbName, "prog_ibymd") Then
                ' prog_ibymd goes directly after prog_ymd, the same place it has in the CREATE
                ' list. Because it is NOT NULL with no default, MySQL fills existing rows with its
                ' implicit empty string. progindex01 is added in the same statement, so the column
                ' check covers the index as well.
                sQuery = " ALTER TABLE " & tbName & " "
                sQuery += " ADD prog_ibymd VARCHAR(8) NOT NULL AFTER prog_ymd, "
                sQuery += " ADD INDEX progindex01(prog_ibymd) "

                DB_EXECUTE(myCon, sQuery, DbName)
            End If

            ' The line breaks inside the interpolated string are only whitespace to MySQL; this
            ' index is given the same name and columns as in the non-log CREATE, so new tables
            ' skip this step.
            If Not IndexExist(DbName, tbName, "prog_chart_index") Then
                sQuery = $" 
ALTER TABLE {tbName} 
ADD INDEX prog_chart_index(prog_chart, prog_gubun) "

                DB_EXECUTE(myCon, sQuery, DbName)
            End If

            Return
        End If

        ' IF NOT EXISTS makes this a no-op when the table exists but _dataTable has no row for it.
        sQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "

        ' In a log table prog_logauto is the auto-increment key and prog_auto is plain and not
        ' unique, so many log rows can share one prog_auto value.
        If Log Then '로그테이블일경우
            sQuery += "prog_logauto int(11) NOT NULL AUTO_INCREMENT,"
            sQuery += "prog_logdatetime DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP,"
            sQuery += "prog_loggubun VARCHAR(1) NOT NULL,"
            sQuery += "prog_loguser VARCHAR(20) NOT NULL,"
            sQuery += "prog_logcomputer VARCHAR(30) NOT NULL,"
            sQuery += "prog_logsign VARCHAR(20) NOT NULL DEFAULT '',"
            sQuery += "prog_auto int(11) NOT NULL ,"
        Else
            ' Only the non-log variant makes prog_auto auto-increment; it becomes the primary key
            ' below.
            sQuery += " prog_auto BIGINT NOT NULL AUTO_INCREMENT, "
        End If

        ' From here to prog_etc10 the columns are shared by both variants; prog_dc through
        ' prog_etc10 are the same columns the upgrade branch adds.
        sQuery += " prog_gubun CHAR(2) NOT NULL, "
        sQuery += " prog_saup VARCHAR(2) NOT NULL, "
        sQuery += " prog_weibgu VARCHAR(1) NOT NULL, "
        sQuery += " prog_chart VARCHAR(8) NOT NULL, "
        sQuery += " prog_yuhyung VARCHAR(2) NOT NULL, "
        sQuery += " prog_jinchal VARCHAR(2) NOT NULL, "
        sQuery += " prog_ymd VARCHAR(8) NOT NULL, "
        sQuery += " prog_ibymd VARCHAR(8) NOT NULL, "
        sQuery += " prog_dup INTEGER NOT NULL, "
        sQuery += " prog_time VARCHAR(6) DEFAULT '', "
        sQuery += " prog_progress TEXT, "
        sQuery += " prog_rtf TEXT, "
        sQuery += " prog_username VARCHAR(20) DEFAULT '', "
        sQuery += " prog_etc1 VARCHAR(255) DEFAULT '', "
        sQuery += " prog_etc2 VARCHAR(255) DEFAULT '', "
        sQuery += " prog_etc3 VARCHAR(255) DEFAULT '', "
        sQuery += " prog_etc4 VARCHAR(255) DEFAULT '', "
        sQuery += " prog_etc5 VARCHAR(255) DEFAULT '', "
        sQuery += " prog_dc VARCHAR(1) NOT NULL DEFAULT '0', "
        sQuery += " prog_indate VARCHAR(20) DEFAULT '', "
        sQuery += " prog_update VARCHAR(255) DEFAULT '', "
        sQuery += " prog_dcdate VARCHAR(255) DEFAULT '', "
        sQuery += " prog_inuser VARCHAR(20) DEFAULT '', "
        sQuery += " prog_upuser VARCHAR(20) DEFAULT '', "
        sQuery += " prog_dcuser VARCHAR(20) DEFAULT '', "
        sQuery += " prog_insign MEDIUMBLOB, "
        sQuery += " prog_upsign MEDIUMBLOB, "
        sQuery += " prog_dcsign MEDIUMBLOB, "
        sQuery += " prog_incert TEXT, "
        sQuery += " prog_upcert TEXT, "
        sQuery += " prog_dccert TEXT, "
        sQuery += " prog_etc6 VARCHAR(255) DEFAULT '', "
        sQuery += " prog_etc7 VARCHAR(255) DEFAULT '', "
        sQuery += " prog_etc8 VARCHAR(255) DEFAULT '', "
        sQuery += " prog_etc9 VARCHAR(255) DEFAULT '', "
        ' The trailing comma is needed because the key and index clauses are appended next.
        sQuery += " prog_etc10 VARCHAR(255) DEFAULT '', "

        ' Log tables get only single-column indexes and the closing parenthesis of the column
        ' list, so they never receive emrprogindex1 or prog_chart_index.
        If Log = True Then
            sQuery += " PRIMARY KEY ( prog_logauto ), "
            sQuery += " INDEX progindex1(prog_gubun), "
            sQuery += " INDEX progindex2(prog_saup), "
            sQuery += " INDEX progindex3(prog_weibgu), "
            sQuery += " INDEX progindex4(prog_chart), "
            sQuery += " INDEX progindex5(prog_yuhyung), "
            sQuery += " INDEX progindex6(prog_jinchal), "
            sQuery += " INDEX progindex7(prog_ymd), "
            sQuery += " INDEX progindex8(prog_time), "
            sQuery += " INDEX progindex9(prog_dc), "
            sQuery += " INDEX progindex01(prog_ibymd)) "
        Else
            ' These index names match the ones the upgrade branch checks with IndexExist, so a
            ' table created here is left unchanged by later upgrade runs.
            sQuery += $" 
PRIMARY KEY ( prog_auto ), 
INDEX progindex ( prog_gubun, prog_saup, prog_weibgu, prog_chart, prog_yuhyung, prog_jinchal, prog_ymd, prog_dup, prog_dc ), 
INDEX emrprogindex1 ( prog_gubun, prog_chart, prog_ymd, prog_time, prog_weibgu, prog_yuhyung, prog_dup, prog_dc ), 
INDEX progindex01(prog_ibymd), 
INDEX prog_chart_index(prog_chart, prog_gubun)) "
        End If

        ' Only this CREATE text is appended, and it is appended before execution. The ALTER
        ' statements above are never passed to AppendEngineQuery.
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(sQuery)

        DB_EXECUTE(myCon, sQuery, DbName)
    End Sub

    ''' <summary>
    ''' Creates a table of ins_ columns only when _dataTable has no row for it. There is no upgrade
    ''' path, so a column added to this list reaches only tables created afterwards.
    ''' </summary>
    Public Sub InsCreate(ByVal myCon As MySqlConnection, DbName As String, tbName As String)
        Dim sQuery As String = ""

        If _dataTable Is Nothing Then
            Return
        End If

        ' The empty Then branch means a missing row falls through to CREATE TABLE, and a found row
        ' leaves the method at once.
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
        Else
            Exit Sub
        End If

        ' IF NOT EXISTS turns this into a no-op for a table that exists but is absent from
        ' _dataTable.
        sQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        sQuery += " ins_auto BIGINT NOT NULL AUTO_INCREMENT, "
        sQuery += " ins_itauto BIGINT NOT NULL, "
        sQuery += " ins_ymd VARCHAR(8) NOT NULL, "
        sQuery += " ins_chart VARCHAR(8) NOT NULL, "
        sQuery += " ins_yuhyung CHAR(2) NOT NULL, "
        sQuery += " ins_suname VARCHAR(50) NOT NULL, "
        sQuery += " ins_check CHAR(1) DEFAULT '', "
        sQuery += " ins_nai VARCHAR(3) DEFAULT '', "
        sQuery += " ins_sex VARCHAR(1) DEFAULT '', "
        sQuery += " ins_jumin VARCHAR(48) DEFAULT '', "
        sQuery += " ins_jinchal VARCHAR(2) DEFAULT '', "
        sQuery += " ins_tel VARCHAR(13) DEFAULT '', "
        sQuery += " ins_bs VARCHAR(13) DEFAULT '', "
        sQuery += " ins_juso VARCHAR(100) DEFAULT '', "
        sQuery += " ins_ibymd VARCHAR(13) DEFAULT '', "
        sQuery += " ins_marry CHAR(1) DEFAULT '', "
        sQuery += " ins_edu CHAR(1) DEFAULT '', "
        sQuery += " ins_ibkyung CHAR(1) DEFAULT '', "
        sQuery += " ins_ibtahos VARCHAR(50) DEFAULT '', "
        sQuery += " ins_webufilm CHAR(1) DEFAULT '', "
        sQuery += " ins_ibbang CHAR(1) DEFAULT '', "
        sQuery += " ins_balymd VARCHAR(8) DEFAULT '', "
        sQuery += " ins_jujung TEXT, "
        sQuery += " ins_tuyak CHAR(1) DEFAULT '', "
        sQuery += " ins_tuyakjong VARCHAR(50) DEFAULT '', "
        sQuery += " ins_kwa VARCHAR(7) DEFAULT '', "
        sQuery += " ins_family CHAR(1) DEFAULT '', "
        sQuery += " ins_familykwa VARCHAR(50) DEFAULT '', "
        sQuery += " ins_allergy CHAR(1) DEFAULT '', "
        sQuery += " ins_besul VARCHAR(4) DEFAULT '', "
        sQuery += " ins_besulbojo VARCHAR(50) DEFAULT '', "
        sQuery += " ins_lastbesul VARCHAR(8) DEFAULT '', "
        sQuery += " ins_benyo VARCHAR(6) DEFAULT '', "
        sQuery += " ins_benyofr VARCHAR(50) DEFAULT '', "
        sQuery += " ins_sleep CHAR(1) DEFAULT '', "
        sQuery += " ins_sleepbojo VARCHAR(50) DEFAULT '', "
        sQuery += " ins_sikdan CHAR(1) DEFAULT '', "
        sQuery += " ins_sikdanymd VARCHAR(8) DEFAULT '', "
        sQuery += " ins_drink CHAR(1) DEFAULT '', "
        sQuery += " ins_drinksu VARCHAR(20) DEFAULT '', "
        sQuery += " ins_smoke CHAR(1) DEFAULT '', "
        sQuery += " ins_smokesu VARCHAR(20) DEFAULT '', "
        sQuery += " ins_hyulab VARCHAR(10) DEFAULT '', "
        sQuery += " ins_mekbak VARCHAR(10) DEFAULT '', "
        sQuery += " ins_hohb VARCHAR(10) DEFAULT '', "
        sQuery += " ins_cheon VARCHAR(10) DEFAULT '', "
        sQuery += " ins_height VARCHAR(10) DEFAULT '', "
        sQuery += " ins_weight VARCHAR(10) DEFAULT '', "
        sQuery += " ins_youngyang CHAR(1) DEFAULT '', "
        sQuery += " ins_usik VARCHAR(4) DEFAULT '', "
        sQuery += " ins_sojang VARCHAR(9) DEFAULT '', "
        sQuery += " ins_sojangkita VARCHAR(50) DEFAULT '', "
        sQuery += " ins_hojang VARCHAR(6) DEFAULT '', "
        sQuery += " ins_hojangkita VARCHAR(50) DEFAULT '', "
        sQuery += " ins_mabi VARCHAR(7) DEFAULT '', "
        sQuery += " ins_hbumwi TEXT, "
        sQuery += " ins_bogigu VARCHAR(5) DEFAULT '', "
        sQuery += " ins_bogigukita VARCHAR(50) DEFAULT '', "
        sQuery += " ins_yokchang CHAR(1) DEFAULT '', "
        sQuery += " ins_yokchangbu VARCHAR(50) DEFAULT '', "
        sQuery += " ins_yokchangc VARCHAR(50) DEFAULT '', "
        sQuery += " ins_anjun VARCHAR(6) DEFAULT '', "
        sQuery += " ins_anjunkita VARCHAR(50) DEFAULT '', "
        sQuery += " ins_username VARCHAR(20) DEFAULT '', "
        sQuery += " ins_etc1 VARCHAR(255) DEFAULT '', "
        sQuery += " ins_etc2 VARCHAR(255) DEFAULT '', "
        sQuery += " ins_etc3 VARCHAR(255) DEFAULT '', "
        sQuery += " ins_etc4 VARCHAR(255) DEFAULT '', "
        sQuery += " ins_etc5 VARCHAR(255) DEFAULT '', "
        ' ins_auto is the only unique key; the composite ibnsindex serves lookups by date, chart,
        ' name and related fields.
        sQuery += " PRIMARY KEY ( ins_auto ), "
        sQuery += " INDEX ibnsindex ( ins_ymd, ins_chart, ins_yuhyung, ins_suname, ins_jumin, ins_jinchal, ins_ibymd )) "

        ' As in ProgressNoteCreate, the CREATE text is appended only when WSREC.DBEtc is "4", and
        ' before it is executed.
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(sQuery)

        DB_EXECUTE(myCon, sQuery, DbName)
    End Sub

    ''' <summary>
    ''' Creates or upgrades an ntpr_ table whose leading columns and primary key come from a Logs
    ''' object, so this method declares no key column of its own.
    ''' </summary>
    Public Sub nsTPRCreate(ByVal myCon As MySqlConnection, DbName As String, tbName As String)
        Dim sQuery As String = ""
        ' The log flag comes only from the name's last three characters: "ntprlog" gives "log" and
        ' so True, while "ntpr" gives "tpr" and so False.
        Dim islog As Boolean = (Right(tbName, 3) = "log")

        If _dataTable Is Nothing Then
            Return
        End If

        ' The empty Then branch sends a table that has a row straight to the upgrade steps below;
        ' a missing row creates the table and exits.
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length <> 0 Then
        Else
            ' The same prefix and islog drive both GetField and GetPrimary, so the leading columns
            ' and the key clause stay consistent with each other.
            Dim tbLogs As New Logs("ntpr", islog)

            ' The name is not qualified with DbName and there is no IF NOT EXISTS, so a table that
            ' exists but has no row in _dataTable makes this statement fail in MySQL.
            sQuery = String.Format(" CREATE TABLE  {0}( ", tbName)
            sQuery += tbLogs.GetField
            ' Every column here is NOT NULL with no default, so inserts have to supply each one
            ' unless the server's SQL mode fills in implicit values.
            sQuery += " ntpr_itauto BIGINT NOT NULL, "
            sQuery += " ntpr_ibymd VARCHAR(8) NOT NULL, "
            sQuery += " ntpr_ymd VARCHAR(8) NOT NULL, "
            sQuery += " ntpr_check VARCHAR(1) NOT NULL, "
            sQuery += " ntpr_gubun VARCHAR(1) NOT NULL, "
            sQuery += " ntpr_saup VARCHAR(2) NOT NULL, "
            sQuery += " ntpr_chart VARCHAR(8) NOT NULL, "
            sQuery += " ntpr_yuhyung CHAR(2) NOT NULL, "
            sQuery += " ntpr_jinchal VARCHAR(2) NOT NULL, "
            sQuery += " ntpr_bscode VARCHAR(13) NOT NULL, "
            sQuery += " ntpr_suname VARCHAR(50) NOT NULL, "
            sQuery += " ntpr_nai VARCHAR(3) NOT NULL, "
            sQuery += " ntpr_sex VARCHAR(1) NOT NULL, "
            sQuery += " ntpr_jumin VARCHAR(48) NOT NULL, "
            sQuery += " ntpr_ibterm INTEGER NOT NULL, "
            sQuery += " ntpr_tel VARCHAR(13) NOT NULL, "
            sQuery += " ntpr_juso VARCHAR(100) NOT NULL, "
            sQuery += " ntpr_temperature1 VARCHAR(4) NOT NULL, "
            sQuery += " ntpr_temperature2 VARCHAR(4) NOT NULL, "
            sQuery += " ntpr_temperature3 VARCHAR(4) NOT NULL, "
            sQuery += " ntpr_temperature4 VARCHAR(4) NOT NULL, "
            sQuery += " ntpr_pulse1 VARCHAR(4) NOT NULL, "
            sQuery += " ntpr_pulse2 VARCHAR(4) NOT NULL, "
            sQuery += " ntpr_pulse3 VARCHAR(4) NOT NULL, "
            sQuery += " ntpr_pulse4 VARCHAR(4) NOT NULL, "
            sQuery += " ntpr_respire1 VARCHAR(4) NOT NULL, "
            sQuery += " ntpr_respire2 VARCHAR(4) NOT NULL, "
            sQuery += " ntpr_respire3 VARCHAR(4) NOT NULL, "
            sQuery += " ntpr_respire4 VARCHAR(4) NOT NULL, "
            sQuery += " ntpr_bplow1 VARCHAR(4) NOT NULL, "
            sQuery += " ntpr_bplow2 VARCHAR(4) NOT NULL, "
            sQuery += " ntpr_bplow3 VARCHAR(4) NOT NULL, "
            sQuery += " ntpr_bplow4 VARCHAR(4) NOT NULL, "
            sQuery += " ntpr_bphigh1 VARCHAR(4) NOT NULL, "
            sQuery += " ntpr_bphigh2 VARCHAR(4) NOT NULL, "
            sQuery += " ntpr_bphigh3 VARCHAR(4) NOT NULL, "
            sQuery += " ntpr_bphigh4 VARCHAR(4) NOT NULL, "
            sQuery += " ntpr_glucose1 VARCHAR(4) NOT NULL, "
            sQuery += " ntpr_glucose2 VARCHAR(4) NOT NULL, "
            sQuery += " ntpr_glucose3 VARCHAR(4) NOT NULL, "
            sQuery += " ntpr_glucose4 VARCHAR(4) NOT NULL, "
            sQuery += " ntpr_oral1 VARCHAR(10) NOT NULL, "
            sQuery += " ntpr_oral2 VARCHAR(10) NOT NULL, "
            sQuery += " ntpr_oral3 VARCHAR(10) NOT NULL, "
            sQuery += " ntpr_parenteral1 VARCHAR(10) NOT NULL, "
            sQuery += " ntpr_parenteral2 VARCHAR(10) NOT NULL, "
            sQuery += " ntpr_parenteral3 VARCHAR(10) NOT NULL, "
            sQuery += " ntpr_totalintake1 VARCHAR(10) NOT NULL, "
            sQuery += " ntpr_totalintake2 VARCHAR(10) NOT NULL, "
            sQuery += " ntpr_totalintake3 VARCHAR(10) NOT NULL, "
            sQuery += " ntpr_urine1 VARCHAR(10) NOT NULL, "
            sQuery += " ntpr_urine2 VARCHAR(10) NOT NULL, "
            sQuery += " ntpr_urine3 VARCHAR(10) NOT NULL, "
            sQuery += " ntpr_stool1 VARCHAR(10) NOT NULL, "
            sQuery += " ntpr_stool2 VARCHAR(10) NOT NULL, "
            sQuery += " ntpr_stool3 VARCHAR(10) NOT NULL, "
            sQuery += " ntpr_drainage1 VARCHAR(10) NOT NULL, "
            sQuery += " ntpr_drainage2 VARCHAR(10) NOT NULL, "
            sQuery += " ntpr_drainage3 VARCHAR(10) NOT NULL, "
            sQuery += " ntpr_totaloutput1 VARCHAR(4) NOT NULL, "
            sQuery += " ntpr_totaloutput2 VARCHAR(4) NOT NULL, "
            sQuery += " ntpr_totaloutput3 VARCHAR(4) NOT NULL, "
            sQuery += " ntpr_fluid1 VARCHAR(255) NOT NULL, "
            sQuery += " ntpr_fluid2 VARCHAR(255) NOT NULL, "
            sQuery += " ntpr_fluid3 VARCHAR(255) NOT NULL, "
            sQuery += " ntpr_mixed1 VARCHAR(255) NOT NULL, "
            sQuery += " ntpr_mixed2 VARCHAR(255) NOT NULL, "
            sQuery += " ntpr_mixed3 VARCHAR(255) NOT NULL, "
            sQuery += " ntpr_breakfirst1 VARCHAR(10) NOT NULL, "
            sQuery += " ntpr_breakfirst2 VARCHAR(10) NOT NULL, "
            sQuery += " ntpr_breakfirst3 VARCHAR(10) NOT NULL, "
            sQuery += " ntpr_lunch1 VARCHAR(10) NOT NULL, "
            sQuery += " ntpr_lunch2 VARCHAR(10) NOT NULL, "
            sQuery += " ntpr_lunch3 VARCHAR(10) NOT NULL, "
            sQuery += " ntpr_dinner1 VARCHAR(10) NOT NULL, "
            sQuery += " ntpr_dinner2 VARCHAR(10) NOT NULL, "
            sQuery += " ntpr_dinner3 VARCHAR(10) NOT NULL, "
            sQuery += " ntpr_tube1 VARCHAR(10) NOT NULL, "
            sQuery += " ntpr_tube2 VARCHAR(10) NOT NULL, "
            sQuery += " ntpr_tube3 VARCHAR(10) NOT NULL, "
            sQuery += " ntpr_tubefeeding1 VARCHAR(60) NOT NULL, "
            sQuery += " ntpr_tubefeeding2 VARCHAR(60) NOT NULL, "
            sQuery += " ntpr_tubefeeding3 VARCHAR(60) NOT NULL, "
            sQuery += " ntpr_cprstart VARCHAR(20) NOT NULL, "
            sQuery += " ntpr_cprend VARCHAR(20) NOT NULL, "
            sQuery += " ntpr_oxygenkeep VARCHAR(20) NOT NULL, "
            sQuery += " ntpr_oxygenout VARCHAR(20) NOT NULL, "
            sQuery += " ntpr_oxygen VARCHAR(20) NOT NULL, "
            sQuery += " ntpr_artificialkeep VARCHAR(20) NOT NULL, "
            sQuery += " ntpr_artificialout VARCHAR(20) NOT NULL, "
            sQuery += " ntpr_tintubation VARCHAR(100) NOT NULL, "
            sQuery += " ntpr_erorder1 VARCHAR(255) NOT NULL, "
            sQuery += " ntpr_erorder2 VARCHAR(255) NOT NULL, "
            sQuery += " ntpr_erorder3 VARCHAR(255) NOT NULL, "
            sQuery += " ntpr_erorder4 VARCHAR(255) NOT NULL, "
            sQuery += " ntpr_nursesign1 VARCHAR(255) NOT NULL, "
            sQuery += " ntpr_nursesign2 VARCHAR(255) NOT NULL, "
            sQuery += " ntpr_nursesign3 VARCHAR(255) NOT NULL, "
            sQuery += " ntpr_username VARCHAR(20) NOT NULL, "
            sQuery += " ntpr_etc1 VARCHAR(255) NOT NULL, "
            sQuery += " ntpr_etc2 VARCHAR(255) NOT NULL, "
            sQuery += " ntpr_etc3 VARCHAR(255) NOT NULL, "
            sQuery += " ntpr_etc4 VARCHAR(255) NOT NULL, "
            sQuery += " ntpr_etc5 VARCHAR(255) NOT NULL, "
            ' Only the columns from ntpr_stooltimes1 onward are added by the upgrade branch.
            ' Existing tables are expected to have the glucosetime, insulin, oxygen, vstime,
            ' ninsulin and ekg columns already.
            sQuery += " ntpr_glucosetime1 VARCHAR(10) NOT NULL, "
            sQuery += " ntpr_glucosetime2 VARCHAR(10) NOT NULL, "
            sQuery += " ntpr_glucosetime3 VARCHAR(10) NOT NULL, "
            sQuery += " ntpr_glucosetime4 VARCHAR(10) NOT NULL, "
            sQuery += " ntpr_insulin1 VARCHAR(20) NOT NULL, "
            sQuery += " ntpr_insulin2 VARCHAR(20) NOT NULL, "
            sQuery += " ntpr_insulin3 VARCHAR(20) NOT NULL, "
            sQuery += " ntpr_insulin4 VARCHAR(20) NOT NULL, "
            sQuery += " ntpr_insulintime1 VARCHAR(10) NOT NULL, "
            sQuery += " ntpr_insulintime2 VARCHAR(10) NOT NULL, "
            sQuery += " ntpr_insulintime3 VARCHAR(10) NOT NULL, "
            sQuery += " ntpr_insulintime4 VARCHAR(10) NOT NULL, "
            sQuery += " ntpr_oxygen1 VARCHAR(4) NOT NULL, "
            sQuery += " ntpr_oxygen2 VARCHAR(4) NOT NULL, "
            sQuery += " ntpr_oxygen3 VARCHAR(4) NOT NULL, "
            sQuery += " ntpr_vstime1 VARCHAR(10) NOT NULL, "
            sQuery += " ntpr_vstime2 VARCHAR(10) NOT NULL, "
            sQuery += " ntpr_vstime3 VARCHAR(10) NOT NULL, "
            sQuery += " ntpr_vstime4 VARCHAR(10) NOT NULL, "
            sQuery += " ntpr_ninsulin1 VARCHAR(60) NOT NULL, "
            sQuery += " ntpr_ninsulin2 VARCHAR(60) NOT NULL, "
            sQuery += " ntpr_ninsulin3 VARCHAR(60) NOT NULL, "
            sQuery += " ntpr_ninsulin4 VARCHAR(60) NOT NULL, "
            sQuery += " ntpr_ekgstart VARCHAR(60) NOT NULL, "
            sQuery += " ntpr_ekgend VARCHAR(60) NOT NULL, "
            sQuery += " ntpr_ekgspo2 VARCHAR(60) NOT NULL, "
            sQuery += " ntpr_stooltimes1 VARCHAR(10) NOT NULL, "
            sQuery += " ntpr_stooltimes2 VARCHAR(10) NOT NULL, "
            sQuery += " ntpr_stooltimes3 VARCHAR(10) NOT NULL, "
            sQuery += " ntpr_tintubation2 VARCHAR(100) NOT NULL, "
            sQuery += " ntpr_tintubation3 VARCHAR(100) NOT NULL, "
            sQuery += " ntpr_tintubation4 VARCHAR(100) NOT NULL, "
            sQuery += " ntpr_lintubation1 VARCHAR(100) NOT NULL, "
            sQuery += " ntpr_lintubation2 VARCHAR(100) NOT NULL, "
            sQuery += " ntpr_lintubation3 VARCHAR(100) NOT NULL, "
            sQuery += " ntpr_lintubation4 VARCHAR(100) NOT NULL, "
            sQuery += " ntpr_cintubation1 VARCHAR(100) NOT NULL, "
            sQuery += " ntpr_cintubation2 VARCHAR(100) NOT NULL, "
            sQuery += " ntpr_cintubation3 VARCHAR(100) NOT NULL, "
            sQuery += " ntpr_cintubation4 VARCHAR(100) NOT NULL, "
            sQuery += " ntpr_foley1 VARCHAR(100) NOT NULL, "
            sQuery += " ntpr_foley2 VARCHAR(100) NOT NULL, "
            sQuery += " ntpr_foley3 VARCHAR(100) NOT NULL, "
            sQuery += " ntpr_foley4 VARCHAR(100) NOT NULL, "
            ' Because " INDEX" follows directly, the text GetPrimary returns must end with a
            ' separating comma for the statement to parse.
            sQuery += tbLogs.GetPrimary
            ' ntprindex2 and ntprindex3 use the same names and columns as in the upgrade branch,
            ' so IndexExist finds them on a freshly created table.
            sQuery += " INDEX ntprindex ( ntpr_saup, ntpr_chart, ntpr_yuhyung, ntpr_jinchal, ntpr_suname, ntpr_jumin ), "
            sQuery += " INDEX ntprindex2 ( ntpr_chart, ntpr_ibymd, ntpr_ymd, ntpr_check, ntpr_gubun ), "
            sQuery += " INDEX ntprindex3 ( ntpr_chart, ntpr_ymd ) ) "

            ' The CREATE text is appended before execution when WSREC.DBEtc is "4"; the upgrade
            ' ALTERs below are not.
            If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(sQuery)

            DB_EXECUTE(myCon, sQuery, DbName)
            ' Leaving here keeps a newly created table from running FieldExist and IndexExist
            ' checks that would all find their targets present.
            Exit Sub
        End If

        ' ntpr_tintubation2 stands for the whole batch. If it is missing, every listed column is
        ' added in one statement and ntpr_tintubation is redefined as VARCHAR(100) NOT NULL.
        ' Existing rows get MySQL's implicit empty string in each new NOT NULL column.
        If Not FieldExist(DbName, tbName, "ntpr_tintubation2") Then
            sQuery = " ALTER TABLE " & DbName & "." & tbName & " "
            sQuery += " MODIFY ntpr_tintubation VARCHAR(100) NOT NULL, "
            sQuery += " ADD ntpr_stooltimes1 VARCHAR(10) NOT NULL, "
            sQuery += " ADD ntpr_stooltimes2 VARCHAR(10) NOT NULL, "
            sQuery += " ADD ntpr_stooltimes3 VARCHAR(10) NOT NULL, "
            sQuery += " ADD ntpr_tintubation2 VARCHAR(100) NOT NULL, "
            sQuery += " ADD ntpr_tintubation3 VARCHAR(100) NOT NULL, "
            sQuery += " ADD ntpr_tintubation4 VARCHAR(100) NOT NULL, "
            sQuery += " ADD ntpr_lintubation1 VARCHAR(100) NOT NULL, "
            sQuery += " ADD ntpr_lintubation2 VARCHAR(100) NOT NULL, "
            sQuery += " ADD ntpr_lintubation3 VARCHAR(100) NOT NULL, "
            sQuery += " ADD ntpr_lintubation4 VARCHAR(100) NOT NULL, "
            sQuery += " ADD ntpr_cintubation1 VARCHAR(100) NOT NULL, "
            sQuery += " ADD ntpr_cintubation2 VARCHAR(100) NOT NULL, "
            sQuery += " ADD ntpr_cintubation3 VARCHAR(100) NOT NULL, "
            sQuery += " ADD ntpr_cintubation4 VARCHAR(100) NOT NULL, "
            sQuery += " ADD ntpr_foley1 VARCHAR(100) NOT NULL, "
            sQuery += " ADD ntpr_foley2 VARCHAR(100) NOT NULL, "
            sQuery += " ADD ntpr_foley3 VARCHAR(100) NOT NULL, "
            ' The last ADD has no trailing comma because it ends the ALTER statement.
            sQuery += " ADD ntpr_foley4 VARCHAR(100) NOT NULL "

            DB_EXECUTE(myCon, sQuery, DbName)
        End If

        ' The new index is added first and ibnsindex is dropped in a separate statement
        ' afterwards. The drop is reached only in the pass that creates ntprindex2, because the
        ' guard tests ntprindex2 and not ibnsindex.
        If Not IndexExist(DbName, tbName, "ntprindex2") Then
            sQuery = " ALTER TABLE " & DbName & "." & tbName & " "
            sQuery += " ADD INDEX ntprindex2 ( ntpr_chart, ntpr_ibymd, ntpr_ymd, ntpr_check, ntpr_gubun ) "
            DB_EXECUTE(myCon, sQuery, DbName)

            sQuery = " ALTER TABLE " & DbName & "." & tbName & " "
            ' If ibnsindex is already gone, this statement fails, but ntprindex2 was created by
            ' the previous statement, so later runs skip this block.
            sQuery += " DROP INDEX ibnsindex "
            DB_EXECUTE(myCon, sQuery, DbName)
        End If

        ' Independent of the block above: a table that already has ntprindex2 but not ntprindex3
        ' gets only this index added.
        If Not IndexExist(DbName, tbName, "ntprindex3") Then
            sQuery = " ALTER TABLE " & DbName & "." & tbName & " "
            sQuery += " ADD INDEX ntprindex3 ( ntpr_chart, ntpr_ymd ) "
            DB_EXECUTE(myCon, sQuery, DbName)
        End If
    End Sub

End Class
