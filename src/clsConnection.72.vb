' Keeps a MySQL schema current and offers shared query helpers. Each private Create method first
' needs the cached listing _dataTable; when it is Nothing the method does nothing. When the
' listing has no row for the database and table name, the method runs a fixed CREATE TABLE. For an
' existing table, some methods apply ALTER steps, each guarded by a field, index or column-type
' check, so that a step runs only while its change is still missing. All statements go through
' DB_EXECUTE, which first points the shared connection at the target database; DB_SELECT does the
' same for reads, and ErrLog2 appends single lines to a daily log file.
Imports MySql.Data
Imports MySql.Data.MySqlClient
Imports pelnodexVarSetup.clsVarSetup
Imports ConvenientLib
Imports System.IO
Imports System.Windows.Forms

Partial Public Class clsConnection

    ''' <summary>
    ''' Brings the fetch table to its current layout. For an existing table it adds three groups of
    ''' columns, each detected by one marker column. A new table gets every column at once, so on a
    ''' later run all three guards find their columns and nothing is altered.
    ''' </summary>
    Private Sub TB_HIE_FETCH_Create(ByVal mycon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim sQuery As String
        ' Without the listing the method cannot tell whether the table exists, so it stops rather
        ' than risk a CREATE against a table that is already there.
        If _dataTable Is Nothing Then Exit Sub

        ' The empty Then branch is intended: zero matching rows means the table is absent and
        ' control falls through to CREATE TABLE. Any match runs the upgrade steps and exits. With
        ' DbName "cs2002" and tbName "t", the filter reads 데이터베이스 = 'cs2002' AND 테이블명 = 't'.
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            ' C_SCHEDULED marks the whole group below, because a single ALTER adds all ten columns
            ' and both indexes, so either all of them exist or none do.
            If FieldExist(DbName, tbName, "C_SCHEDULED") = False Then
                ' IDX6 and IDX7 are dropped first because the group ALTER re-adds indexes under
                ' the same names. MySQL rejects a duplicate key name, and that would fail the
                ' whole statement, so none of the columns would be added.
                If IndexExist(DbName, tbName, "IDX6_HIE_FETCH") Then
                    sQuery = " ALTER TABLE " & tbName & " "
                    sQuery &= " DROP INDEX IDX6_HIE_FETCH "
                    DB_EXECUTE(mycon, sQuery, DbName)
                End If
                If IndexExist(DbName, tbName, "IDX7_HIE_FETCH") Then
                    sQuery = " ALTER TABLE " & tbName & " "
                    sQuery &= " DROP INDEX IDX7_HIE_FETCH "
                    DB_EXECUTE(mycon, sQuery, DbName)
                End If
                sQuery = " ALTER TABLE " & tbName & " "
                sQuery &= " ADD C_SCHEDULED VARCHAR(14) NOT NULL, "
                sQuery &= " ADD C_UNIQUEID VARCHAR(100) NOT NULL, "
                sQuery &= " ADD C_DATE VARCHAR(14) NOT NULL, "
                sQuery &= " ADD C_LABTYPE VARCHAR(100) NOT NULL, "
                sQuery &= " ADD C_TESTNAME VARCHAR(255) NOT NULL, "
                sQuery &= " ADD C_RESULTVALUE TEXT, "
                sQuery &= " ADD C_WEBPACSBASEURL VARCHAR(255) NOT NULL, "
                sQuery &= " ADD C_ACCESSIONNUMBER VARCHAR(50) NOT NULL, "
                sQuery &= " ADD C_ORGANIZATIONOID VARCHAR(100) NOT NULL, "
                sQuery &= " ADD C_PACSINDEX VARCHAR(20) NOT NULL, "
                sQuery &= " ADD INDEX IDX6_HIE_FETCH (C_UNIQUEID), "
                sQuery &= " ADD INDEX IDX7_HIE_FETCH (C_DATE) "
                DB_EXECUTE(mycon, sQuery, DbName)
            End If
            ' AFTER C_INSERTED places the column where CREATE TABLE puts it; this relies on
            ' C_INSERTED being present in the older layout.
            If FieldExist(DbName, tbName, "C_UPDATED") = False Then
                sQuery = " ALTER TABLE " & tbName & " "
                sQuery &= " ADD C_UPDATED VARCHAR(14) NOT NULL AFTER C_INSERTED "
                DB_EXECUTE(mycon, sQuery, DbName)
            End If
            ' With no AFTER clause the column is appended at the end, which matches its last place
            ' in the CREATE TABLE column list.
            If FieldExist(DbName, tbName, "C_REFERRAL_UID") = False Then
                sQuery = " ALTER TABLE " & tbName & " "
                sQuery &= " ADD C_REFERRAL_UID VARCHAR(255) NOT NULL "
                DB_EXECUTE(mycon, sQuery, DbName)
            End If


            ' Leaving here ensures an existing table never reaches the CREATE statement below.
            Exit Sub
        End If
        sQuery = " CREATE TABLE " & tbName & " ( "
        sQuery &= " C_HIE_FETCH_NO BIGINT NOT NULL AUTO_INCREMENT, "
        sQuery &= " C_TR_YN VARCHAR(1) DEFAULT 'N', "
        sQuery &= " C_MPI VARCHAR(255) NOT NULL, "
        sQuery &= " C_ACC_NUM VARCHAR(255) NOT NULL, "
        sQuery &= " C_KOS_UID VARCHAR(255) NOT NULL, "
        sQuery &= " C_PATIENT_UID VARCHAR(64) DEFAULT '', "
        sQuery &= " C_PATIENT_NM VARCHAR(255) DEFAULT '', "
        sQuery &= " C_PATIENT_SEX VARCHAR(1) DEFAULT '', "
        sQuery &= " C_PATIENT_BDATE VARCHAR(8) DEFAULT '', "
        sQuery &= " C_STUDY_UID VARCHAR(64) DEFAULT '', "
        sQuery &= " C_MODALITY VARCHAR(255) DEFAULT '', "
        sQuery &= " C_ERROR_CODE VARCHAR(16) DEFAULT '', "
        sQuery &= " C_ERROR_CONT TEXT, "
        sQuery &= " C_INSERTED VARCHAR(14) NOT NULL, "
        sQuery &= " C_UPDATED VARCHAR(14) NOT NULL, "
        sQuery &= " C_SCHEDULED VARCHAR(14) NOT NULL, "
        sQuery &= " C_UNIQUEID VARCHAR(100) NOT NULL, "
        sQuery &= " C_DATE VARCHAR(14) NOT NULL, "
        sQuery &= " C_LABTYPE VARCHAR(100) NOT NULL, "
        sQuery &= " C_TESTNAME VARCHAR(255) NOT NULL, "
        sQuery &= " C_RESULTVALUE TEXT, "
        sQuery &= " C_WEBPACSBASEURL VARCHAR(255) NOT NULL, "
        sQuery &= " C_ACCESSIONNUMBER VARCHAR(50) NOT NULL, "
        sQuery &= " C_ORGANIZATIONOID VARCHAR(100) NOT NULL, "
        sQuery &= " C_PACSINDEX VARCHAR(20) NOT NULL, "
        sQuery &= " C_REFERRAL_UID VARCHAR(255) NOT NULL, "
        sQuery &= " PRIMARY KEY ( C_HIE_FETCH_NO ), "
        sQuery &= " INDEX IDX1_HIE_FETCH (C_TR_YN), "
        sQuery &= " INDEX IDX2_HIE_FETCH (C_MPI), "
        sQuery &= " INDEX IDX3_HIE_FETCH (C_ACC_NUM), "
        sQuery &= " INDEX IDX4_HIE_FETCH (C_KOS_UID), "
        sQuery &= " INDEX IDX5_HIE_FETCH (C_PATIENT_UID), "
        sQuery &= " INDEX IDX6_HIE_FETCH (C_UNIQUEID), "
        sQuery &= " INDEX IDX7_HIE_FETCH (C_DATE)) "
        sQuery &= " COMMENT = '진료정보교류사업-영상다운로드정보' "
        ' The statement is executed in every case. Only when WSREC.DBEtc equals "4" is it also
        ' handed to AppendEngineQuery first.
        If WSREC.DBEtc = "4" Then Call _dbEngineService.AppendEngineQuery(sQuery)
        DB_EXECUTE(mycon, sQuery, DbName)
    End Sub
    ''' <summary>
    ''' Create-only: an existing upload table is left as it is, with no upgrade steps. Its three
    ''' indexes cover the transfer flag, the KOS UID and the referral UID.
    ''' </summary>
    Private Sub TB_HIE_UP_TABLE_Create(ByVal mycon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim sQuery As String
        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            Exit Sub
        End If
        sQuery = " CREATE TABLE " & tbName & " ( "
        sQuery &= " C_HIE_UP_NO BIGINT NOT NULL AUTO_INCREMENT, "
        sQuery &= " C_TR_YN VARCHAR(1) DEFAULT 'N', "
        sQuery &= " C_MPI VARCHAR(255) NOT NULL, "
        sQuery &= " C_ACC_NUM VARCHAR(64) DEFAULT '', "
        sQuery &= " C_REFERRAL_UID VARCHAR(255) DEFAULT '', "
        sQuery &= " C_KOS_UID VARCHAR(255) DEFAULT '', "
        sQuery &= " C_READ_READING_DT VARCHAR(255) NOT NULL, "
        sQuery &= " C_READ_DOCTOR_NM VARCHAR(255) DEFAULT '', "
        sQuery &= " C_PATIENT_UID VARCHAR(64) DEFAULT '', "
        sQuery &= " C_PATIENT_NM VARCHAR(255) DEFAULT '', "
        sQuery &= " C_PATIENT_SEX VARCHAR(1) DEFAULT '', "
        sQuery &= " C_PATIENT_BDATE VARCHAR(8) DEFAULT '', "
        sQuery &= " C_STUDY_UID VARCHAR(64) DEFAULT '', "
        sQuery &= " C_REPORT_UID VARCHAR(255) DEFAULT '', "
        sQuery &= " C_INSERTED VARCHAR(14) NOT NULL, "
        sQuery &= " C_UPDATED VARCHAR(14) NOT NULL, "
        sQuery &= " C_ERROR_CODE VARCHAR(16) DEFAULT '', "
        sQuery &= " C_ERROR_CONT TEXT, "
        sQuery &= " PRIMARY KEY ( C_HIE_UP_NO ), "
        sQuery &= " INDEX IDX1_HIE_UP_TABLE ( C_TR_YN ), "
        sQuery &= " INDEX IDX2_HIE_UP_TABLE ( C_KOS_UID ), "
        sQuery &= " INDEX IDX3_HIE_UP_TABLE ( C_REFERRAL_UID )) "
        sQuery &= " COMMENT = '진료정보교류사업-영상업로드정보' "
        If WSREC.DBEtc = "4" Then Call _dbEngineService.AppendEngineQuery(sQuery)
        DB_EXECUTE(mycon, sQuery, DbName)
    End Sub
    ''' <summary>
    ''' Create-only, like the upload table, but C_ACC_NUM and C_KOS_UID are NOT NULL here and the
    ''' only secondary index is on C_TR_YN.
    ''' </summary>
    Private Sub TB_HIE_DN_TABLE_Create(ByVal mycon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim sQuery As String
        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            Exit Sub
        End If
        sQuery = " CREATE TABLE " & tbName & " ( "
        sQuery &= " C_HIE_DN_NO BIGINT NOT NULL AUTO_INCREMENT, "
        sQuery &= " C_TR_YN VARCHAR(1) DEFAULT 'N', "
        sQuery &= " C_MPI VARCHAR(255) NOT NULL, "
        sQuery &= " C_ACC_NUM VARCHAR(64) NOT NULL, "
        sQuery &= " C_KOS_UID VARCHAR(255) NOT NULL, "
        sQuery &= " C_PATIENT_UID VARCHAR(64) DEFAULT '', "
        sQuery &= " C_PATIENT_NM VARCHAR(255) DEFAULT '', "
        sQuery &= " C_PATIENT_SEX VARCHAR(1) DEFAULT '', "
        sQuery &= " C_PATIENT_BDATE VARCHAR(8) DEFAULT '', "
        sQuery &= " C_STUDY_UID VARCHAR(64) DEFAULT '', "
        sQuery &= " C_MODALITY VARCHAR(255) DEFAULT '', "
        sQuery &= " C_INSERTED VARCHAR(14) NOT NULL, "
        sQuery &= " C_UPDATED VARCHAR(14) NOT NULL, "
        sQuery &= " C_ERROR_CODE VARCHAR(16) DEFAULT '', "
        sQuery &= " C_ERROR_CONT TEXT, "
        sQuery &= " PRIMARY KEY ( C_HIE_DN_NO ), "
        sQuery &= " INDEX IDX_HIE_DN_TABLE ( C_TR_YN )) "
        sQuery &= " COMMENT = '진료정보교류사업-영상다운로드정보' "
        If WSREC.DBEtc = "4" Then Call _dbEngineService.AppendEngineQuery(sQuery)
        DB_EXECUTE(mycon, sQuery, DbName)
    End Sub
    ''' <summary>
    ''' Upgrades an existing table in a fixed order: order number, then the check-result column
    ''' group, the wider drug code, the second index, and finally drm_auto. Later steps name columns
    ''' that earlier steps add (drm_ordernumber, drm_type, drm_level), so this order matters for old
    ''' tables.
    ''' </summary>
    Private Sub durMediCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim sTemp As String = ""
        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            ' The index is dropped and re-added in the same statement so that its new definition
            ' includes drm_ordernumber. AFTER drm_jyseq keeps the column order the same as in
            ' CREATE TABLE.
            If FieldExist(DbName, tbName, "drm_ordernumber") = False Then
                sTemp = " ALTER TABLE " & tbName & " "
                sTemp &= " DROP INDEX emrdrmindex1, "
                sTemp &= " ADD drm_ordernumber VARCHAR(30) NOT NULL AFTER drm_jyseq, "
                sTemp &= " ADD INDEX emrdrmindex1 ( drm_chart, drm_ymd, drm_seq, drm_jyseq, drm_ordernumber, drm_yscode, drm_dc ) "
                DB_EXECUTE(myCon, sTemp, DbName)
            End If
            ' drm_type marks the nine-column group. Each AFTER names the column added just before
            ' it, so the group lands in the same order as in CREATE TABLE.
            If FieldExist(DbName, tbName, "drm_type") = False Then
                sTemp = " ALTER TABLE " & tbName & " "
                sTemp &= " ADD drm_type VARCHAR(2) DEFAULT '' AFTER drm_inout, "
                sTemp &= " ADD drm_examtype VARCHAR(1) DEFAULT '' AFTER drm_type, "
                sTemp &= " ADD drm_level VARCHAR(1) DEFAULT '' AFTER drm_examtype, "
                sTemp &= " ADD drm_message TEXT AFTER drm_level, "
                sTemp &= " ADD drm_notice TEXT AFTER drm_message, "
                sTemp &= " ADD drm_reasoncd VARCHAR(10) DEFAULT '' AFTER drm_notice, "
                sTemp &= " ADD drm_reason TEXT AFTER drm_reasoncd, "
                sTemp &= " ADD drm_preasoncd VARCHAR(10) DEFAULT '' AFTER drm_reason, "
                sTemp &= " ADD drm_preason TEXT AFTER drm_preasoncd "
                DB_EXECUTE(myCon, sTemp, DbName)
            End If
            ' Any type other than VARCHAR(20) triggers MODIFY. MODIFY changes the column
            ' definition and keeps the stored values.
            If FieldTypeExist(DbName, tbName, "drm_yscode", "VARCHAR(20)") = False Then
                sTemp = " ALTER TABLE " & tbName & " "
                sTemp &= " MODIFY drm_yscode VARCHAR(20) NOT NULL "
                DB_EXECUTE(myCon, sTemp, DbName)
            End If
            ' Older tables lack this index; new tables get it from CREATE TABLE, so the check is
            ' false for them.
            If Not IndexExist(DbName, tbName, "emrdrmindex2") Then
                sTemp = $"
ALTER TABLE {tbName}
ADD INDEX emrdrmindex2( drm_chart, drm_ordernumber, drm_yscode, drm_type, drm_level, drm_dc, drm_ymd)"
                DB_EXECUTE(myCon, sTemp, DbName)
            End If

            ' The MODIFY definition leaves out AUTO_INCREMENT, so an auto-increment drm_auto
            ' becomes a plain DOUBLE NOT NULL column.
            If isAutoIncrementField(DbName, tbName, "drm_auto") Then
                sTemp = $" 
      ALTER TABLE {tbName}
      MODIFY drm_auto DOUBLE NOT NULL  "
                DB_EXECUTE(myCon, sTemp, DbName)
            End If

            Exit Sub
        End If
        sTemp = " CREATE TABLE " & tbName & " ( "
        sTemp &= " drm_dlauto DOUBLE NOT NULL, "
        sTemp &= " drm_auto DOUBLE NOT NULL, "
        sTemp &= " drm_chart VARCHAR(8) NOT NULL, "
        sTemp &= " drm_ymd VARCHAR(8) NOT NULL, "
        sTemp &= " drm_seq INTEGER NOT NULL, "
        sTemp &= " drm_jyseq INTEGER NOT NULL, "
        sTemp &= " drm_ordernumber VARCHAR(30) NOT NULL, "
        sTemp &= " drm_yscode VARCHAR(20) NOT NULL, "
        sTemp &= " drm_ycode VARCHAR(9) NOT NULL, "
        sTemp &= " drm_ysmyung VARCHAR(255) DEFAULT '', "
        sTemp &= " drm_sungbun VARCHAR(9) NOT NULL, "
        sTemp &= " drm_sungname VARCHAR(255) DEFAULT '', "
        sTemp &= " drm_htoyak DOUBLE DEFAULT 0, "
        sTemp &= " drm_haesu INTEGER DEFAULT 0, "
        sTemp &= " drm_chongto INTEGER DEFAULT 0, "
        sTemp &= " drm_yongbup VARCHAR(255) DEFAULT '', "
        sTemp &= " drm_yakgu VARCHAR(1) DEFAULT '', "
        sTemp &= " drm_bigup VARCHAR(1) DEFAULT '', "
        sTemp &= " drm_inout VARCHAR(1) DEFAULT '', "
        sTemp &= " drm_type VARCHAR(2) DEFAULT '', "
        sTemp &= " drm_examtype VARCHAR(1) DEFAULT '', "
        sTemp &= " drm_level VARCHAR(1) DEFAULT '', "
        sTemp &= " drm_message TEXT, "
        sTemp &= " drm_notice TEXT, "
        sTemp &= " drm_reasoncd VARCHAR(10) DEFAULT '', "
        sTemp &= " drm_reason TEXT, "
        sTemp &= " drm_preasoncd VARCHAR(10) DEFAULT '', "
        sTemp &= " drm_preason TEXT, "
        sTemp &= " drm_dc VARCHAR(1) NOT NULL DEFAULT '0', "
        sTemp &= " drm_indate VARCHAR(20) DEFAULT '', "
        sTemp &= " drm_update VARCHAR(20) DEFAULT '', "
        sTemp &= " drm_dcdate VARCHAR(20) DEFAULT '', "
        sTemp &= " drm_inuser VARCHAR(20) DEFAULT '', "
        sTemp &= " drm_upuser VARCHAR(20) DEFAULT '', "
        sTemp &= " drm_dcuser VARCHAR(20) DEFAULT '', "
        sTemp &= " drm_insign MEDIUMBLOB, "
        sTemp &= " drm_upsign MEDIUMBLOB, "
        sTemp &= " drm_dcsign MEDIUMBLOB, "
        sTemp &= " drm_incert TEXT, "
        sTemp &= " drm_upcert TEXT, "
        sTemp &= " drm_dccert TEXT, "
        sTemp &= " drm_etc1 VARCHAR(255) DEFAULT '', "
        sTemp &= " drm_etc2 VARCHAR(255) DEFAULT '', "
        sTemp &= " drm_etc3 VARCHAR(255) DEFAULT '', "
        sTemp &= " drm_etc4 VARCHAR(255) DEFAULT '', "
        sTemp &= " drm_etc5 VARCHAR(255) DEFAULT '', "
        ' A composite key: the same drm_auto value may appear under different drm_dlauto values,
        ' but each pair is unique.
        sTemp &= " PRIMARY KEY ( drm_dlauto, drm_auto ), "
        sTemp &= " INDEX emrdrmindex1 ( drm_chart, drm_ymd, drm_seq, drm_jyseq, drm_ordernumber, drm_yscode, drm_dc ),
INDEX emrdrmindex2( drm_chart, drm_ordernumber, drm_yscode, drm_type, drm_level, drm_dc, drm_ymd)) "
        ' Unlike the methods gated on WSREC.DBEtc, this one passes the statement to
        ' AppendEngineQuery without a condition.
        Call _dbEngineService.AppendEngineQuery(sTemp)
        DB_EXECUTE(myCon, sTemp, DbName)

    End Sub
    ''' <summary>
    ''' Only ycl_yscode's type is checked. When it is not VARCHAR(20), ycl_yscode and ycl_nyscode
    ''' are both changed in one statement.
    ''' </summary>
    Private Sub yakgaChangeListCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        '// 약어코드변환테이블
        Dim sTemp As String = ""
        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            If FieldTypeExist(DbName, tbName, "ycl_yscode", "VARCHAR(20)") = False Then
                sTemp = " ALTER TABLE " & tbName & " "
                sTemp &= " MODIFY ycl_yscode VARCHAR(20) NOT NULL, "
                sTemp &= " MODIFY ycl_nyscode VARCHAR(20) NOT NULL "
                DB_EXECUTE(myCon, sTemp, DbName)
            End If
            Exit Sub
        End If

        sTemp = " CREATE TABLE yakgachangelist ( "
        sTemp &= " ycl_ycode VARCHAR(9) NOT NULL, "
        sTemp &= " ycl_myung VARCHAR(255) NOT NULL, "
        sTemp &= " ycl_site VARCHAR(255) NOT NULL, "
        sTemp &= " ycl_fixed VARCHAR(10) NOT NULL, "
        sTemp &= " ycl_danwi VARCHAR(20) NOT NULL, "
        sTemp &= " ycl_danga DOUBLE NOT NULL, "
        sTemp &= " ycl_junmun VARCHAR(4) NOT NULL, "
        sTemp &= " ycl_sungbun VARCHAR(9) NOT NULL, "
        sTemp &= " ycl_toyeo VARCHAR(4) NOT NULL, "
        sTemp &= " ycl_bunryu VARCHAR(3) NOT NULL, "
        sTemp &= " ycl_oycode VARCHAR(9) NOT NULL, "
        sTemp &= " ycl_yscode VARCHAR(20) NOT NULL, "
        sTemp &= " ycl_nyscode VARCHAR(20) NOT NULL, "
        ' One row per ycl_ycode.
        sTemp &= " PRIMARY KEY ( ycl_ycode )) "
        _dbEngineService.AppendEngineQuery(sTemp)
        DB_EXECUTE(myCon, sTemp, DbName)

    End Sub

    ''' <summary>
    ''' Runs a query into a new DataTable on the given connection. If the query fails, the exception
    ''' is discarded and the table is returned as Fill left it, often with no rows.
    ''' </summary>
    Public Shared Function DB_SELECT(ByVal tCon As MySqlConnection, ByVal SQuery As String, Optional ByVal DBNm As String = "") As DataTable
        Dim myADT As New MySqlDataAdapter
        Dim myCMD As New MySqlCommand
        Dim dTable As New DataTable

        ' 600 seconds, for long queries.
        myCMD.CommandTimeout = 600

        ' A blank or whitespace-only name falls back to cs2002.
        If Trim(DBNm) = "" Then DBNm = "cs2002"

        myCMD.Connection = tCon
        ' The names are compared without regard to case, so ChangeDatabase runs only on a real
        ' change. The switch stays on tCon for any later command on that connection.
        If UCase(tCon.Database) <> UCase(DBNm) Then tCon.ChangeDatabase(DBNm)

        myCMD.CommandText = SQuery
        myADT.SelectCommand = myCMD
        Try
            myADT.Fill(dTable)
        Catch

        End Try

        DB_SELECT = dTable
    End Function


    ''' <summary>
    ''' Returns True when the statement ran. None of the callers in this file check the result.
    ''' </summary>
    Public Shared Function DB_EXECUTE(ByVal tCon As MySqlConnection, ByVal SQuery As String, Optional ByVal DBNm As String = "") As Boolean
        Dim myCMD As New MySqlCommand

        myCMD.CommandTimeout = 600

        If Trim(DBNm) = "" Then DBNm = "cs2002"

        myCMD.Connection = tCon

        ' Same database switch as DB_SELECT; it also changes the current database for later users
        ' of tCon.
        If UCase(tCon.Database) <> UCase(DBNm) Then tCon.ChangeDatabase(DBNm)

        myCMD.CommandText = SQuery
        ' Errors are not passed on, only False. A failed schema step leaves its guard check
        ' unchanged, so the step is tried again on the next run.
        Try
            myCMD.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Appends one line per call to a log file under the startup folder, in
    ''' Log\&lt;year&gt;\&lt;yyyyMMdd&gt;.
    ''' </summary>
    Public Sub ErrLog2(ByVal Message As String)
        Dim st As New StackTrace
        ' Frame 1 is the method that called ErrLog2, so the log names the caller rather than
        ' ErrLog2 itself.
        Dim sf As StackFrame = st.GetFrame(1)

        '에러 로그 파일 경로

        Dim ErrLogPath As String = Application.StartupPath & "\Log\" & Date.Now.ToString("yyyy") & "\" & Date.Now.ToString("yyyyMMdd")
        '에러 로그 파일명
        Dim ErrLogFile As String = st.GetFrame(0).GetMethod().ReflectedType.[Assembly].GetName().Name & ".txt"
        '어디서
        Dim ErrLogFrom As String = sf.GetMethod().ReflectedType.Name & "." & sf.GetMethod().Name


        ' CreateDirectory also builds any missing parent folders, so the first call on a new day
        ' creates both the year folder and the day folder.
        If Not Directory.Exists(ErrLogPath) Then
            Directory.CreateDirectory(ErrLogPath)
        End If

        ' The second argument True opens the file for appending. The writer is closed after a
        ' single line, so the file is not held open between calls.
        Dim sw As New StreamWriter(ErrLogPath & "\" & ErrLogFile, True)

        ' Each line holds the timestamp, a tab, CallerType.CallerMethod, a tab, and the message.
        sw.WriteLine(Date.Now.ToString("yyyy-MM-dd HH:mm:ss") & vbTab & ErrLogFrom & vbTab & Message)

        sw.Close()
    End Sub
    ''' <summary>
    ''' Create-only. The composite key lets the same vl_version exist under different vl_gubun
    ''' values.
    ''' </summary>
    Private Sub VersionListCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim sTemp As String = ""
        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            Exit Sub
        End If
        sTemp = " CREATE TABLE " & tbName & " ( "
        sTemp &= " vl_gubun VARCHAR(10) NOT NULL, "
        sTemp &= " vl_version VARCHAR(20) NOT NULL, "
        ' When an insert leaves vl_date out, it is filled with the insert time.
        sTemp &= " vl_date timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, "
        sTemp &= " vl_conversion VARCHAR(255) NOT NULL, "
        sTemp &= " vl_convfile mediumblob, "
        sTemp &= " vl_subject VARCHAR(255) NOT NULL, "
        sTemp &= " vl_note TEXT, "
        sTemp &= " vl_etc1 VARCHAR(255) DEFAULT '', "
        sTemp &= " vl_etc2 VARCHAR(255) DEFAULT '', "
        sTemp &= " vl_etc3 VARCHAR(255) DEFAULT '', "
        sTemp &= " PRIMARY KEY (vl_gubun,vl_version)) "
        sTemp &= " COMMENT = '프로그램버전리스트' "
        If WSREC.DBEtc = "4" Then Call _dbEngineService.AppendEngineQuery(sTemp)
        DB_EXECUTE(myCon, sTemp, DbName)
    End Sub
    ''' <summary>
    ''' An existing table gets one upgrade: vl_profile widened from MEDIUMBLOB to LONGBLOB. Unlike
    ''' the other ALTERs, the table name here is qualified with DbName.
    ''' </summary>
    Private Sub ProgramListCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim sTemp As String = ""
        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            ' The guard here is the reverse of the others: the ALTER runs when the type matches
            ' MEDIUMBLOB. Once the column is LONGBLOB the check is false, so the step runs at most
            ' once.
            If FieldTypeExist(DbName, tbName, "vl_profile", "MEDIUMBLOB") Then
                sTemp = " ALTER TABLE " & DbName & "." & tbName & " "
                sTemp &= " MODIFY vl_profile LONGBLOB "
                DB_EXECUTE(myCon, sTemp, DbName)
            End If
            Exit Sub
        End If
        sTemp = " CREATE TABLE " & tbName & " ( "
        sTemp &= " vl_promyung VARCHAR(100) NOT NULL, "
        sTemp &= " vl_version VARCHAR(10) NOT NULL, "
        sTemp &= " vl_profile LONGBLOB, "
        ' ON UPDATE CURRENT_TIMESTAMP refreshes vl_indate whenever a row changes, not only when it
        ' is inserted.
        sTemp &= " vl_indate timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, "
        sTemp &= " vl_user VARCHAR(50) DEFAULT '', "
        sTemp &= " vl_etc1 VARCHAR(255) DEFAULT '', "
        sTemp &= " vl_etc2 VARCHAR(255) DEFAULT '', "
        sTemp &= " vl_etc3 VARCHAR(255) DEFAULT '', "
        sTemp &= " vl_etc4 VARCHAR(255) DEFAULT '', "
        sTemp &= " vl_etc5 VARCHAR(255) DEFAULT '', "
        ' One row per program name.
        sTemp &= " PRIMARY KEY (vl_promyung)) "
        sTemp &= " COMMENT = '프로그램리스트' "
        If WSREC.DBEtc = "4" Then Call _dbEngineService.AppendEngineQuery(sTemp)
        DB_EXECUTE(myCon, sTemp, DbName)
    End Sub
    ''' <summary>
    ''' Create-only. The statement's lines are joined with vbLf, and the key (pro_user, pro_pgname)
    ''' allows one settings row per user and program.
    ''' </summary>
    Private Sub ProgramDisplaySet(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim sTemp As String = ""
        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            Exit Sub
        End If
        sTemp = " "
        sTemp &= vbLf & "CREATE TABLE " & tbName & " ( "
        sTemp &= vbLf & "  pro_auto int(11) DEFAULT NULL,"
        sTemp &= vbLf & "  pro_user varchar(10) DEFAULT NULL,"
        sTemp &= vbLf & "  pro_pgname varchar(20) DEFAULT NULL,"
        sTemp &= vbLf & "  pro_template varchar(50) DEFAULT NULL,"
        sTemp &= vbLf & "  pro_style varchar(50) DEFAULT NULL,"
        sTemp &= vbLf & "  pro_color varchar(50) DEFAULT NULL,"
        sTemp &= vbLf & "  pro_button varchar(50) DEFAULT NULL,"
        sTemp &= vbLf & "  pro_etc1 varchar(100) DEFAULT NULL,"
        sTemp &= vbLf & "  pro_etc2 varchar(100) DEFAULT NULL,"
        sTemp &= vbLf & "  pro_etc3 varchar(100) DEFAULT NULL,"
        sTemp &= vbLf & "  pro_etc4 varchar(100) DEFAULT NULL,"
        sTemp &= vbLf & "  pro_etc5 varchar(100) DEFAULT NULL,"
        sTemp &= vbLf & "  PRIMARY KEY (pro_user, pro_pgname))"
        If WSREC.DBEtc = "4" Then Call _dbEngineService.AppendEngineQuery(sTemp)
        DB_EXECUTE(myCon, sTemp, DbName)
    End Sub

    ''' <summary>
    ''' Creates an order table keyed by ORDER_KEY with many optional fields. For an existing table,
    ''' the only step changes ORDER_KEY to DOUBLE NOT NULL when its type is not DOUBLE.
    ''' </summary>
    Private Sub ZettaPACSCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim sTemp As String = ""
        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else


            ' CREATE TABLE below defines ORDER_KEY as INTEGER. This check runs only for a table
            ' that already exists, so such a table is converted to DOUBLE on a later run.
            If FieldTypeExist(DbName, tbName, "ORDER_KEY", "DOUBLE") = False Then
                sTemp = " ALTER TABLE " & tbName & " "
                sTemp &= " MODIFY ORDER_KEY DOUBLE NOT NULL "
                DB_EXECUTE(myCon, sTemp, DbName)
            End If
            Exit Sub
        End If
        sTemp = " CREATE TABLE " & tbName & " ( "
        sTemp &= " ORDER_KEY INTEGER NOT NULL, "
        sTemp &= " CREATE_DATE VARCHAR(14) DEFAULT '', "
        sTemp &= " FLAG VARCHAR(14) DEFAULT '', "
        sTemp &= " PATIENT_ID VARCHAR(64) DEFAULT '', "
        sTemp &= " PATIENT_NAME VARCHAR(255) DEFAULT '', "
        sTemp &= " PATIENT_UID VARCHAR(64) DEFAULT '', "
        sTemp &= " LAST_NAME VARCHAR(32) DEFAULT '', "
        sTemp &= " FIRST_NAME VARCHAR(32) DEFAULT '', "
        sTemp &= " MIDDLE_NAME VARCHAR(32) DEFAULT '', "
        sTemp &= " AETITLE VARCHAR(32) DEFAULT '', "
        sTemp &= " STUDY_RESERV_DATE VARCHAR(14) DEFAULT '', "
        sTemp &= " ORDER_MODALITY VARCHAR(8) DEFAULT '', "
        sTemp &= " ACCESSION_NUM VARCHAR(32) DEFAULT '', "
        sTemp &= " ORDER_STATUS VARCHAR(32) DEFAULT '', "
        sTemp &= " ORDER_CODE VARCHAR(32) DEFAULT '', "
        sTemp &= " ORDER_NAME VARCHAR(64) DEFAULT '', "
        sTemp &= " ORDER_REASON VARCHAR(255) DEFAULT '', "
        sTemp &= " STUDY_REMARK TEXT, "
        sTemp &= " ORDER_BODYPART VARCHAR(32) DEFAULT '', "
        sTemp &= " CHARGE_DOC_ID VARCHAR(32) DEFAULT '', "
        sTemp &= " CHARGE_DOC_NAME VARCHAR(64) DEFAULT '', "
        sTemp &= " CONSULT_DOC_ID VARCHAR(32) DEFAULT '', "
        sTemp &= " CONSULT_DOC_NAME VARCHAR(64) DEFAULT '', "
        sTemp &= " ORDER_DEPT VARCHAR(64) DEFAULT '', "
        sTemp &= " ORDER_DATE VARCHAR(14) DEFAULT '', "
        sTemp &= " ORDER_NO VARCHAR(32) DEFAULT '', "
        sTemp &= " PATIENT_IO VARCHAR(1) DEFAULT '', "
        sTemp &= " PATIENT_WARD VARCHAR(64) DEFAULT '', "
        sTemp &= " IO_DATE VARCHAR(14) DEFAULT '', "
        sTemp &= " PATIENT_BIRTH_DATE VARCHAR(8) DEFAULT '', "
        sTemp &= " PATIENT_SEX VARCHAR(1) DEFAULT '', "
        sTemp &= " ORDER_DIAG TEXT, "
        sTemp &= " PATIENT_BLOOD VARCHAR(8) DEFAULT '', "
        sTemp &= " ORDER_CNT INTEGER DEFAULT 0, "
        sTemp &= " GROUP1 VARCHAR(32) DEFAULT '', "
        sTemp &= " GROUP2 VARCHAR(32) DEFAULT '', "
        sTemp &= " GROUP3 VARCHAR(32) DEFAULT '', "
        sTemp &= " ORDER_COMMENT TEXT, "
        sTemp &= " EXTENSION1 VARCHAR(255) DEFAULT '', "
        sTemp &= " EXTENSION2 VARCHAR(255) DEFAULT '', "
        sTemp &= " EXTENSION3 VARCHAR(255) DEFAULT '', "
        sTemp &= " EXTENSION4 VARCHAR(255) DEFAULT '', "
        sTemp &= " EXTENSION5 VARCHAR(255) DEFAULT '', "
        sTemp &= " EXTENSION6 VARCHAR(255) DEFAULT '', "
        sTemp &= " EXTENSION7 VARCHAR(255) DEFAULT '', "
        sTemp &= " EXTENSION8 VARCHAR(255) DEFAULT '', "
        sTemp &= " EXTENSION9 VARCHAR(255) DEFAULT '', "
        sTemp &= " EXTENSION10 VARCHAR(255) DEFAULT '', "
        sTemp &= " PRIMARY KEY ( ORDER_KEY )) "
        If WSREC.DBEtc = "4" Then Call _dbEngineService.AppendEngineQuery(sTemp)
        DB_EXECUTE(myCon, sTemp, DbName)
    End Sub
End Class
