' Creates per-table MySQL schemas on demand, each method first consulting _dataTable, a list of
' existing tables matched on its 데이터베이스 and 테이블명 columns, and building the table only when no row
' names it. TnoteItemCreate routes that check through CheckTableStructure, which chooses between a
' create and an alter callback, while the rv…Create methods repeat the check inline and then issue
' a CREATE TABLE IF NOT EXISTS statement. Every method here returns without touching the database
' while _dataTable is Nothing, so that list must be loaded before any of them is called. Each
' rv…Create statement is run through DB_EXECUTE on the caller's connection, and is also handed to
' _dbEngineService.AppendEngineQuery when WSREC.DBEtc is "4".
Option Strict Off
Option Explicit On
Imports MySql.Data.MySqlClient
Imports ConvenientLib
Imports cspVarSetup
Imports cspVarSetup.clsEnum
Imports MySql.Data.Types

Partial Public Class clsConnection



#Region " 건강검진 테이블 CREATE SQL "

    ''' <summary>
    ''' Runs DoTnoteCreateWorkScript only for a table that _dataTable does not list. No alter
    ''' callback is passed, so a table that is already listed is left exactly as it is, and nothing
    ''' runs at all while _dataTable is Nothing.
    ''' </summary>
    Private Sub TnoteItemCreate(ByVal myCon As MySqlConnection, ByVal dbName As String, ByVal tbName As String)

        ' The log object is built before the check, so it is created even when the table already
        ' exists and the lambda below is never invoked.
        Dim cLog As New CommonLog(dbName)

        ' The lambda captures myCon, dbName, tbName and cLog, so the creation script sees the same
        ' arguments as this call.
        CheckTableStructure(dbName, tbName,
                                    create:=Sub()
                                                DoTnoteCreateWorkScript(myCon, dbName, tbName, cLog)
                                            End Sub)

    End Sub

    ''' <summary>
    ''' Chooses between the two callbacks by whether _dataTable lists the table: no matching row
    ''' invokes create, and one or more rows invoke alter. Either callback may be omitted, and an
    ''' omitted one means nothing happens in that branch; this method never touches the database
    ''' itself.
    ''' </summary>
    Private Sub CheckTableStructure(ByVal dbName As String, ByVal tbName As String,
                                    Optional alter As System.Action = Nothing,
                                    Optional create As System.Action = Nothing _
                                    )


        ' Without the table list there is no way to tell existing tables from missing ones, so
        ' neither callback runs.
        If _dataTable Is Nothing Then Return

        ' Matching is by exact value on both columns. Duplicate rows for one table still count as
        ' existing, because only a zero-length result is treated as missing.
        Dim rows() As DataRow = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", dbName, tbName))

        '없는경우 생성
        If rows.Length = 0 Then

            If create Is Nothing Then

                Return
            Else

                create.Invoke()

            End If

        Else

            ' Reached for any non-empty match, so a table listed twice still takes the alter path
            ' only once.
            If alter Is Nothing Then

                Return

            Else

                alter.Invoke()

            End If

        End If

    End Sub

#End Region '/// 건강검진 테이블 CREATE SQL

#Region "건강인 테이블 CREATE SQL"

    ''' <summary>
    ''' Creates the rh_ table only when _dataTable has no row for it. The empty If branch means the
    ''' zero-row case falls through to the CREATE, and any match returns early.
    ''' </summary>
    Private Sub rvHisCreate(ByVal myCon As MySqlConnection, ByVal dbName As String, ByVal tbName As String)
        Dim sqlQuery As String = ""


        ' Same guard as CheckTableStructure: with no table list nothing is created, even if the
        ' table is really missing.
        If _dataTable Is Nothing Then Return
        Dim rows() As DataRow = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", dbName, tbName))
        If rows.Length = 0 Then
        Else
            Return
        End If

        ' The name is spliced in unquoted as dbName.tbName, so both parts must be valid bare MySQL
        ' identifiers. IF NOT EXISTS keeps the statement from failing when _dataTable was stale
        ' and the table already exists, but it compares no columns, so an existing table with a
        ' different layout stays as it is. Every column is NOT NULL with no DEFAULT, so inserts
        ' that omit one depend on the server's SQL mode. rh_auto is generated by AUTO_INCREMENT
        ' and serves as the primary key.
        sqlQuery = " CREATE TABLE IF NOT EXISTS " & dbName & "." & tbName & " ( 
      rh_auto DOUBLE NOT NULL AUTO_INCREMENT, 
      rh_saup VARCHAR(2) NOT NULL, 
      rh_chart VARCHAR(8) NOT NULL, 
      rh_yuhyung VARCHAR(2) NOT NULL, 
      rh_ibymd VARCHAR(8) NOT NULL,
      rh_symd VARCHAR(8) NOT NULL,
      rh_eymd VARCHAR(8) NOT NULL,
      rh_status VARCHAR(1) NOT NULL,
      rh_getymd VARCHAR(8) NOT NULL,      
      rh_suname VARCHAR(50) NOT NULL,
      rh_csuname VARCHAR(50) NOT NULL,
      rh_sex VARCHAR(1) NOT NULL,
      rh_birthday VARCHAR(8) NOT NULL,
      rh_dc VARCHAR(1) NOT NULL,
      rh_inuser VARCHAR(20) NOT NULL,
      rh_upuser VARCHAR(20) NOT NULL,
      rh_dcuser VARCHAR(20) NOT NULL,
      rh_indate VARCHAR(50) NOT NULL,
      rh_update VARCHAR(50) NOT NULL,
      rh_dcdate VARCHAR(50) NOT NULL,
      rh_etc1 VARCHAR(50) NOT NULL,
      rh_etc2 VARCHAR(50) NOT NULL,
      rh_etc3 VARCHAR(50) NOT NULL,
      rh_etc4 VARCHAR(50) NOT NULL,
      rh_etc5 VARCHAR(50) NOT NULL,
      rh_etc6 VARCHAR(50) NOT NULL,
      rh_etc7 VARCHAR(50) NOT NULL,
      rh_etc8 VARCHAR(50) NOT NULL,
      rh_etc9 VARCHAR(50) NOT NULL,
      rh_etc10 VARCHAR(50) NOT NULL,
      PRIMARY KEY ( rh_auto ),
      INDEX rhlindex01 ( rh_saup, rh_chart, rh_yuhyung, rh_ibymd, rh_symd, rh_eymd ) 
      )"

        ' When WSREC.DBEtc is "4", the same statement text is also passed to
        ' _dbEngineService.AppendEngineQuery, in addition to the direct execution below; any other
        ' value skips this step.
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(sqlQuery)

        ' Executed whether or not the engine-query step ran, so the table is created directly in
        ' every case that reaches this point.
        DB_EXECUTE(myCon, sqlQuery, dbName)


    End Sub

    ''' <summary>
    ''' Same check-then-create flow as rvHisCreate, for the ril_ table.
    ''' </summary>
    Private Sub rvInListCreate(ByVal myCon As MySqlConnection, ByVal dbName As String, ByVal tbName As String)
        Dim sqlQuery As String = ""


        If _dataTable Is Nothing Then Return
        Dim rows() As DataRow = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", dbName, tbName))
        If rows.Length = 0 Then
        Else
            Return
        End If

        ' rilindex01 is a composite index led by ril_saup and then ril_chart. Under MySQL's
        ' leftmost-prefix rule it serves filters that start from ril_saup and continue in column
        ' order, but not filters on ril_ibymd or ril_dept alone. Date-like columns such as
        ' ril_ibymd are VARCHAR(8), so sorting and range filters compare characters rather than
        ' dates. ril_prevkumak and ril_sangkumak are DOUBLE, so they carry binary floating-point
        ' rounding.
        sqlQuery = " CREATE TABLE IF NOT EXISTS " & dbName & "." & tbName & " ( 
      ril_auto DOUBLE NOT NULL AUTO_INCREMENT, 
      ril_saup VARCHAR(2) NOT NULL, 
      ril_chart VARCHAR(8) NOT NULL, 
      ril_yuhyung VARCHAR(2) NOT NULL, 
      ril_fibymd VARCHAR(8) NOT NULL,
      ril_ibymd VARCHAR(8) NOT NULL,
      ril_teymd VARCHAR(8) NOT NULL,
      ril_startymd VARCHAR(8) NOT NULL,
      ril_endymd VARCHAR(8) NOT NULL,
      ril_ibtime VARCHAR(4) NOT NULL,
      ril_tetime VARCHAR(4) NOT NULL,
      ril_gubun VARCHAR(1) NOT NULL,
      ril_jabo VARCHAR(1) NOT NULL,
      ril_dept VARCHAR(2) NOT NULL, 
      ril_jinchal VARCHAR(2) NOT NULL,
      ril_bscode VARCHAR(14) NOT NULL,
      ril_chojae VARCHAR(1) NOT NULL, 
      ril_gongsang VARCHAR(1) NOT NULL, 
      ril_jongbl VARCHAR(2) NOT NULL,
      ril_ibyuhyung VARCHAR(2) NOT NULL, 
      ril_teyuhyuhg VARCHAR(2) NOT NULL, 
      ril_sjhuhyu VARCHAR(1) NOT NULL,
      ril_sjgubun VARCHAR(2) NOT NULL,
      ril_sjtending VARCHAR(2) NOT NULL,
      ril_ibindex VARCHAR(1) NOT NULL,
      ril_ibindex2 VARCHAR(1) NOT NULL,
      ril_ibgubun VARCHAR(1) NOT NULL,
      ril_tegubun VARCHAR(1) NOT NULL,
      ril_previlsu INTEGER NOT NULL,
      ril_prevkumak DOUBLE NOT NULL,
      ril_wibymd VARCHAR(8) NOT NULL,
      ril_fwibymd VARCHAR(8) NOT NULL,
      ril_wykiho VARCHAR(8) NOT NULL,
      ril_result VARCHAR(1) NOT NULL,
      ril_highrisk VARCHAR(1) NOT NULL,
      ril_ldrg VARCHAR(1) NOT NULL,
      ril_ldrgindex VARCHAR(1) NOT NULL,
      ril_spygubun VARCHAR(1) NOT NULL,
      ril_spying VARCHAR(1) NOT NULL,
      ril_vcode VARCHAR(4) NOT NULL,
      ril_restrict VARCHAR(1) NOT NULL,
      ril_dpcode VARCHAR(2) NOT NULL,
      ril_sangkumak DOUBLE NOT NULL,
      ril_toyakilsu INTEGER NOT NULL,
      ril_suname VARCHAR(50) NOT NULL,
      ril_sex VARCHAR(1) NOT NULL,
      ril_birthday VARCHAR(8) NOT NULL,
      ril_ibwonilsu INTEGER NOT NULL,
      ril_icuilsu INTEGER NOT NULL,
      ril_isoilsu INTEGER NOT NULL,
      ril_ldrgilsu INTEGER NOT NULL,
      ril_wdrgilsu INTEGER NOT NULL,
      ril_saupkiho VARCHAR(20) NOT NULL,
      ril_saupmyung VARCHAR(255) NOT NULL,
      ril_jungno VARCHAR(20) NOT NULL,
      ril_sisulkiho VARCHAR(20) NOT NULL,
      ril_jabokiho VARCHAR(50) NOT NULL,
      ril_acceptno VARCHAR(50) NOT NULL,
      ril_vouchno VARCHAR(50) NOT NULL,
      ril_ibload VARCHAR(1) NOT NULL,
      ril_doload VARCHAR(1) NOT NULL,
      ril_dc VARCHAR(1) NOT NULL,
      ril_inuser VARCHAR(20) NOT NULL,
      ril_upuser VARCHAR(20) NOT NULL,
      ril_dcuser VARCHAR(20) NOT NULL,
      ril_indate VARCHAR(50) NOT NULL,
      ril_update VARCHAR(50) NOT NULL,
      ril_dcdate VARCHAR(50) NOT NULL,
      ril_etc1 VARCHAR(50) NOT NULL,
      ril_etc2 VARCHAR(50) NOT NULL,
      ril_etc3 VARCHAR(50) NOT NULL,
      ril_etc4 VARCHAR(50) NOT NULL,
      ril_etc5 VARCHAR(50) NOT NULL,
      ril_etc6 VARCHAR(50) NOT NULL,
      ril_etc7 VARCHAR(50) NOT NULL,
      ril_etc8 VARCHAR(50) NOT NULL,
      ril_etc9 VARCHAR(50) NOT NULL,
      ril_etc10 VARCHAR(50) NOT NULL,
      PRIMARY KEY ( ril_auto ),
      INDEX rilindex01 ( ril_saup, ril_chart, ril_yuhyung, ril_ibymd, ril_startymd, ril_jabo, ril_dept ) 
      )"

        ' As in rvHisCreate, the engine copy is appended only when DBEtc is "4", and DB_EXECUTE
        ' runs regardless.
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(sqlQuery)

        DB_EXECUTE(myCon, sqlQuery, dbName)


    End Sub

    ''' <summary>
    ''' Same check-then-create flow for the rl_ table.
    ''' </summary>
    Private Sub rvListCreate(ByVal myCon As MySqlConnection, ByVal dbName As String, ByVal tbName As String)
        Dim sqlQuery As String = ""


        If _dataTable Is Nothing Then Return
        Dim rows() As DataRow = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", dbName, tbName))
        If rows.Length = 0 Then
        Else
            Return
        End If

        ' rlindex01 indexes rl_rilauto alone, so lookups by that single value need none of the
        ' leading columns of rlindex02. rlindex02 has nine columns, ending with rl_rvindex and
        ' rl_dc. The audit columns here (rl_indate, rl_update, rl_dcdate) are VARCHAR(20),
        ' narrower than the VARCHAR(50) used by the rh_ and ril_ tables, so text written to both
        ' must fit in 20 characters. The etc columns are widened to VARCHAR(60).
        sqlQuery = " CREATE TABLE IF NOT EXISTS  " & dbName & "." & tbName & " ( 
      rl_auto DOUBLE NOT NULL AUTO_INCREMENT, 
      rl_rilauto DOUBLE NOT NULL, 
      rl_saup VARCHAR(2) NOT NULL, 
      rl_weibgu VARCHAR(1) NOT NULL, 
      rl_chart VARCHAR(8) NOT NULL, 
      rl_yuhyung VARCHAR(2) NOT NULL, 
      rl_jinchal VARCHAR(2) NOT NULL, 
      rl_dept VARCHAR(2) NOT NULL, 
      rl_ymd VARCHAR(8) NOT NULL, 
      rl_chojae VARCHAR(1) NOT NULL, 
      rl_examIndex VARCHAR(1) NOT NULL, 
      rl_rvindex VARCHAR(10) NOT NULL, 
      rl_ackgubun VARCHAR(3) NOT NULL, 
      rl_jy VARCHAR(1) NOT NULL, 
      rl_yewe VARCHAR(2) NOT NULL,
      rl_time VARCHAR(6) NOT NULL,
      rl_suname VARCHAR(50) NOT NULL,
      rl_jumin VARCHAR(48) NOT NULL, 
      rl_sex VARCHAR(1) NOT NULL,
      rl_birthday VARCHAR(8) NOT NULL,
      rl_piboname VARCHAR(50) NOT NULL,
      rl_pregnant VARCHAR(1) NOT NULL,
      rl_gongsang VARCHAR(1) NOT NULL,
      rl_jongbl VARCHAR(2) NOT NULL,
      rl_saupkiho VARCHAR(20) NOT NULL,
      rl_saupmyung VARCHAR(255) NOT NULL,
      rl_jungno VARCHAR(20) NOT NULL,
      rl_sisulkiho VARCHAR(20) NOT NULL,
      rl_jabokiho VARCHAR(50) NOT NULL,
      rl_acceptno VARCHAR(50) NOT NULL,
      rl_vouchno VARCHAR(50) NOT NULL,
      rl_sjhuhyu VARCHAR(1) NOT NULL,
      rl_sjgubun VARCHAR(2) NOT NULL,
      rl_sjtending VARCHAR(2) NOT NULL,
      rl_bohungubun VARCHAR(2) NOT NULL,
      rl_bohunno VARCHAR(20) NOT NULL,
      rl_injinchal VARCHAR(2) NOT NULL,
      rl_dockind VARCHAR(1) NOT NULL,
      rl_docmeonheo VARCHAR(10) NOT NULL,
      rl_week VARCHAR(1) NOT NULL,
      rl_fibymd VARCHAR(8) NOT NULL,
      rl_ibymd VARCHAR(8) NOT NULL,                 
      rl_teymd VARCHAR(8) NOT NULL,
      rl_startymd VARCHAR(8) NOT NULL,                
      rl_endymd VARCHAR(8) NOT NULL,
      rl_jabo VARCHAR(1) NOT NULL,
      rl_itjinchal VARCHAR(2) NOT NULL,
      rl_bscode VARCHAR(14) NOT NULL,
      rl_hanbang VARCHAR(1) NOT NULL,
      rl_dc VARCHAR(1) NOT NULL,
      rl_inuser VARCHAR(20) NOT NULL,
      rl_upuser VARCHAR(20) NOT NULL,
      rl_dcuser VARCHAR(20) NOT NULL,
      rl_indate VARCHAR(20) NOT NULL,
      rl_update VARCHAR(20) NOT NULL,
      rl_dcdate VARCHAR(20) NOT NULL,
      rl_etc1 VARCHAR(60) NOT NULL,
      rl_etc2 VARCHAR(60) NOT NULL,
      rl_etc3 VARCHAR(60) NOT NULL,
      rl_etc4 VARCHAR(60) NOT NULL,
      rl_etc5 VARCHAR(60) NOT NULL,
      rl_etc6 VARCHAR(60) NOT NULL,
      rl_etc7 VARCHAR(60) NOT NULL,
      rl_etc8 VARCHAR(60) NOT NULL,
      rl_etc9 VARCHAR(60) NOT NULL,
      rl_etc10 VARCHAR(60) NOT NULL,
      PRIMARY KEY ( rl_auto ),
      INDEX rlindex01 ( rl_rilauto ), 
      INDEX rlindex02 ( rl_saup, rl_weibgu, rl_chart, rl_yuhyung, rl_jinchal, rl_dept, rl_ymd, rl_rvindex, rl_dc ) 
      )"

        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(sqlQuery)

        DB_EXECUTE(myCon, sqlQuery, dbName)


    End Sub

    ''' <summary>
    ''' Same check-then-create flow for the rd_ table.
    ''' </summary>
    Private Sub rvDisCreate(ByVal myCon As MySqlConnection, ByVal dbName As String, ByVal tbName As String)
        Dim sqlQuery As String = ""


        If _dataTable Is Nothing Then Return
        Dim rows() As DataRow = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", dbName, tbName))
        If rows.Length = 0 Then
        Else
            Return
        End If

        ' rd_rlauto gets its own single-column index, rdindex01, like rl_rilauto in the rl_ table.
        ' rdindex02 repeats the rl_ key columns and adds rd_seq between rd_rvindex and rd_dc, so
        ' scans ordered by rd_seq within one rd_rvindex value can use the index. rd_korname and
        ' rd_engname allow up to 255 characters, the widest non-TEXT columns in this table.
        sqlQuery = " CREATE TABLE IF NOT EXISTS  " & dbName & "." & tbName & " ( 
      rd_auto DOUBLE NOT NULL AUTO_INCREMENT, 
      rd_rlauto DOUBLE NOT NULL, 
      rd_saup VARCHAR(2) NOT NULL, 
      rd_weibgu VARCHAR(1) NOT NULL, 
      rd_chart VARCHAR(8) NOT NULL, 
      rd_yuhyung VARCHAR(2) NOT NULL, 
      rd_jinchal VARCHAR(2) NOT NULL, 
      rd_dept VARCHAR(2) NOT NULL, 
      rd_ymd VARCHAR(8) NOT NULL, 
      rd_rvindex VARCHAR(10) NOT NULL, 
      rd_seq INTEGER NOT NULL, 
      rd_skcode VARCHAR(6) NOT NULL, 
      rd_korname VARCHAR(255) NOT NULL,
      rd_engname VARCHAR(255) NOT NULL,
      rd_kwamok VARCHAR(4) NOT NULL,
      rd_symd VARCHAR(8) NOT NULL,
      rd_part VARCHAR(1) NOT NULL,
      rd_sanghae VARCHAR(1) NOT NULL, 
      rd_specialcode VARCHAR(6) NOT NULL,
      rd_result VARCHAR(1) NOT NULL,
      rd_dockind VARCHAR(1) NOT NULL,
      rd_docmeonheo VARCHAR(10) NOT NULL,
      rd_skgubun VARCHAR(1) NOT NULL,
      rd_sksex VARCHAR(1) NOT NULL,
      rd_skdrg VARCHAR(6) NOT NULL,
      rd_drggubun VARCHAR(10) NOT NULL,
      rd_imperfect VARCHAR(1) NOT NULL,
      rd_notmain VARCHAR(1) NOT NULL,
      rd_ibload VARCHAR(1) NOT NULL,
      rd_doload VARCHAR(1) NOT NULL,
      rd_mansung VARCHAR(1) NOT NULL,
      rd_jungji VARCHAR(8) NOT NULL,
      rd_dc VARCHAR(1) NOT NULL,
      rd_inuser VARCHAR(20) NOT NULL,
      rd_upuser VARCHAR(20) NOT NULL,
      rd_dcuser VARCHAR(20) NOT NULL,
      rd_indate VARCHAR(20) NOT NULL,
      rd_update VARCHAR(20) NOT NULL,
      rd_dcdate VARCHAR(20) NOT NULL,
      rd_etc1 VARCHAR(60) NOT NULL,
      rd_etc2 VARCHAR(60) NOT NULL,
      rd_etc3 VARCHAR(60) NOT NULL,
      rd_etc4 VARCHAR(60) NOT NULL,
      rd_etc5 VARCHAR(60) NOT NULL,
      rd_etc6 VARCHAR(60) NOT NULL,
      rd_etc7 VARCHAR(60) NOT NULL,
      rd_etc8 VARCHAR(60) NOT NULL,
      rd_etc9 VARCHAR(60) NOT NULL,
      rd_etc10 VARCHAR(60) NOT NULL,
      PRIMARY KEY (rd_auto ),
      INDEX rdindex01 (rd_rlauto ), 
      INDEX rdindex02 (rd_saup,rd_weibgu,rd_chart,rd_yuhyung,rd_jinchal,rd_dept,rd_ymd,rd_rvindex,rd_seq,rd_dc ) 
      )"

        ' Engine copy only for DBEtc "4"; the direct CREATE below always runs once this line is
        ' reached.
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(sqlQuery)

        DB_EXECUTE(myCon, sqlQuery, dbName)


    End Sub

    ''' <summary>
    ''' Same check-then-create flow for the rr_ table.
    ''' </summary>
    Private Sub rvRefCreate(ByVal myCon As MySqlConnection, ByVal dbName As String, ByVal tbName As String)
        Dim sqlQuery As String = ""


        If _dataTable Is Nothing Then Return
        Dim rows() As DataRow = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", dbName, tbName))
        If rows.Length = 0 Then
        Else
            Return
        End If

        ' rr_ysMyung and rr_chamgo are TEXT without NOT NULL, so unlike every other column they
        ' accept NULL and may be left out of inserts; neither appears in an index. rrindex02
        ' follows the same column order as rdindex02, with rr_seq placed before rr_dc.
        sqlQuery = " CREATE TABLE IF NOT EXISTS  " & dbName & "." & tbName & " ( 
      rr_auto DOUBLE NOT NULL AUTO_INCREMENT, 
      rr_rlauto DOUBLE NOT NULL, 
      rr_saup VARCHAR(2) NOT NULL, 
      rr_weibgu VARCHAR(1) NOT NULL, 
      rr_chart VARCHAR(8) NOT NULL, 
      rr_yuhyung VARCHAR(2) NOT NULL, 
      rr_jinchal VARCHAR(2) NOT NULL, 
      rr_dept VARCHAR(2) NOT NULL, 
      rr_ymd VARCHAR(8) NOT NULL, 
      rr_rvindex VARCHAR(10) NOT NULL, 
      rr_seq INTEGER NOT NULL, 
      rr_spgubun VARCHAR(1) NOT NULL,
      rr_spcode VARCHAR(6) NOT NULL,
      rr_yscode VARCHAR(20) NOT NULL,
      rr_ysMyung TEXT,
      rr_ysseq INTEGER NOT NULL, 
      rr_chamgo TEXT,
      rr_gyobu VARCHAR(20) NOT NULL,
      rr_dc VARCHAR(1) NOT NULL,
      rr_inuser VARCHAR(20) NOT NULL,
      rr_upuser VARCHAR(20) NOT NULL,
      rr_dcuser VARCHAR(20) NOT NULL,
      rr_indate VARCHAR(20) NOT NULL,
      rr_update VARCHAR(20) NOT NULL,
      rr_dcdate VARCHAR(20) NOT NULL,
      rr_etc1 VARCHAR(60) NOT NULL,
      rr_etc2 VARCHAR(60) NOT NULL,
      rr_etc3 VARCHAR(60) NOT NULL,
      rr_etc4 VARCHAR(60) NOT NULL,
      rr_etc5 VARCHAR(60) NOT NULL,
      rr_etc6 VARCHAR(60) NOT NULL,
      rr_etc7 VARCHAR(60) NOT NULL,
      rr_etc8 VARCHAR(60) NOT NULL,
      rr_etc9 VARCHAR(60) NOT NULL,
      rr_etc10 VARCHAR(60) NOT NULL,
      PRIMARY KEY ( rr_auto ),
      INDEX rrindex01 ( rr_rlauto ), 
      INDEX rrindex02 ( rr_saup, rr_weibgu, rr_chart, rr_yuhyung, rr_jinchal, rr_dept, rr_ymd, rr_rvindex, rr_seq, rr_dc ) 
      )"

        ' Engine copy only for DBEtc "4", followed by the direct execution in every case.
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(sqlQuery)

        DB_EXECUTE(myCon, sqlQuery, dbName)


    End Sub


    ''' <summary>
    ''' Same check-then-create flow for the rt_ table, which has the most columns of this group.
    ''' </summary>
    Private Sub rvTrCreate(ByVal myCon As MySqlConnection, ByVal dbName As String, ByVal tbName As String)
        Dim sqlQuery As String = ""


        If _dataTable Is Nothing Then Return
        Dim rows() As DataRow = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", dbName, tbName))
        If rows.Length = 0 Then
        Else
            Return
        End If


        ' rt_ysmyung, rt_chamgo and rt_extend are the only nullable columns; everything else is
        ' NOT NULL. The money-like and score columns (rt_jumsu, rt_danga, rt_kumak and the other
        ' …kumak columns) are DOUBLE, so sums computed in SQL carry floating-point rounding.
        ' rt_haesu and rt_chongto are INTEGER, while rt_htoyak, rt_ilto, rt_originilto and
        ' rt_restilto are DOUBLE and so can hold fractions. rtindex01 and rtindex02 mirror the rd_
        ' and rr_ index layout.
        sqlQuery = " CREATE TABLE IF NOT EXISTS " & dbName & "." & tbName & " ( 
      rt_auto DOUBLE NOT NULL AUTO_INCREMENT, 
      rt_rlauto DOUBLE NOT NULL, 
      rt_saup VARCHAR(2) NOT NULL, 
      rt_weibgu VARCHAR(1) NOT NULL, 
      rt_chart VARCHAR(8) NOT NULL, 
      rt_yuhyung VARCHAR(2) NOT NULL, 
      rt_jinchal VARCHAR(2) NOT NULL, 
      rt_dept VARCHAR(2) NOT NULL, 
      rt_ymd VARCHAR(8) NOT NULL, 
      rt_rvindex VARCHAR(10) NOT NULL, 
      rt_seq INTEGER NOT NULL,
      rt_odrseq INTEGER NOT NULL,
      rt_autosuga VARCHAR(1) NOT NULL,
      rt_yscode VARCHAR(20) NOT NULL,
      rt_ycode VARCHAR(9) NOT NULL,
      rt_ysmyung TEXT,
      rt_gu VARCHAR(1) NOT NULL, 
      rt_wecode VARCHAR(2) NOT NULL,    
      rt_htoyak DOUBLE NOT NULL,  
      rt_ilto DOUBLE NOT NULL,  
      rt_haesu INTEGER NOT NULL,
      rt_chongto INTEGER NOT NULL,
      rt_yongbup VARCHAR(10) NOT NULL,
      rt_yongbupname VARCHAR(255) NOT NULL,
      rt_chamgo TEXT,
      rt_extend TEXT,
      rt_dpgubun VARCHAR(2) NOT NULL,
      rt_dpcode VARCHAR(5) NOT NULL,
      rt_dpyoyangkiho VARCHAR(8) NOT NULL,
      rt_changedate VARCHAR(8) NOT NULL,
      rt_jumsu DOUBLE NOT NULL,  
      rt_jumsuperdanga DOUBLE NOT NULL,  
      rt_danga DOUBLE NOT NULL,  
      rt_gasandanga DOUBLE NOT NULL,  
      rt_tejang DOUBLE NOT NULL,      
      rt_kumak DOUBLE NOT NULL,  
      rt_kumak1 DOUBLE NOT NULL,  
      rt_kumak2 DOUBLE NOT NULL,  
      rt_bonkumak DOUBLE NOT NULL,
      rt_chungkumak DOUBLE NOT NULL,
      rt_allkumak DOUBLE NOT NULL,
      rt_selectkumak DOUBLE NOT NULL,
      rt_bigupkumak DOUBLE NOT NULL,
      rt_hcode VARCHAR(2) NOT NULL,
      rt_mcode VARCHAR(2) NOT NULL,
      rt_ohcode VARCHAR(2) NOT NULL,
      rt_omcode VARCHAR(2) NOT NULL,
      rt_ehcode VARCHAR(2) NOT NULL,
      rt_emcode VARCHAR(2) NOT NULL,
      rt_shcode VARCHAR(2) NOT NULL,
      rt_smcode VARCHAR(2) NOT NULL,
      rt_injinchal VARCHAR(2) NOT NULL,
      rt_dockind VARCHAR(1) NOT NULL,
      rt_docmeonheo VARCHAR(10) NOT NULL,                
      rt_jkymd VARCHAR(8) NOT NULL,
      rt_yakgu VARCHAR(1) NOT NULL,
      rt_gasan VARCHAR(2) NOT NULL,
      rt_junyong VARCHAR(255) NOT NULL,
      rt_sungbun VARCHAR(9) NOT NULL,
      rt_notjumsu VARCHAR(1) NOT NULL,
      rt_notldrg VARCHAR(1) NOT NULL,
      rt_notwdrg VARCHAR(1) NOT NULL,
      rt_notdrg VARCHAR(1) NOT NULL,
      rt_nottusuk VARCHAR(1) NOT NULL,
      rt_amp VARCHAR(1) NOT NULL,
      rt_originilto DOUBLE NOT NULL,
      rt_restilto DOUBLE NOT NULL,
      rt_dc VARCHAR(1) NOT NULL,
      rt_inuser VARCHAR(20) NOT NULL,
      rt_upuser VARCHAR(20) NOT NULL,
      rt_dcuser VARCHAR(20) NOT NULL,
      rt_indate VARCHAR(20) NOT NULL,
      rt_update VARCHAR(20) NOT NULL,
      rt_dcdate VARCHAR(20) NOT NULL,
      rt_etc1 VARCHAR(60) NOT NULL,
      rt_etc2 VARCHAR(60) NOT NULL,
      rt_etc3 VARCHAR(60) NOT NULL,
      rt_etc4 VARCHAR(60) NOT NULL,
      rt_etc5 VARCHAR(60) NOT NULL,
      rt_etc6 VARCHAR(60) NOT NULL,
      rt_etc7 VARCHAR(60) NOT NULL,
      rt_etc8 VARCHAR(60) NOT NULL,
      rt_etc9 VARCHAR(60) NOT NULL,
      rt_etc10 VARCHAR(60) NOT NULL,
      PRIMARY KEY ( rt_auto ),
      INDEX rtindex01 ( rt_rlauto ), 
      INDEX rtindex02 ( rt_saup, rt_weibgu, rt_chart, rt_yuhyung, rt_jinchal, rt_dept, rt_ymd, rt_rvindex, rt_seq, rt_dc ) 
      )"

        ' As in the other creators, the statement is appended to the engine service only for DBEtc
        ' "4", and DB_EXECUTE runs regardless.
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(sqlQuery)

        DB_EXECUTE(myCon, sqlQuery, dbName)


    End Sub


#End Region
End Class
