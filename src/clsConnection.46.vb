' Each Private Sub here brings one table in a MySQL database up to a target layout, either by
' creating it or by altering an existing copy in place. Whether the table exists is read from the
' cached _dataTable. A row whose 데이터베이스 and 테이블명 columns match DbName and tbName sends the method
' down the alter branch, where FieldExist, FieldTypeExist, IndexExist or PrimaryKeyExist gate each
' ALTER so that it runs only while the target shape is missing. With no matching row, a CREATE
' TABLE IF NOT EXISTS statement is built for the final layout. Every statement goes through
' DB_EXECUTE with the connection and database name, and each creation statement is also handed to
' _dbEngineService.AppendEngineQuery under the condition that method checks. If _dataTable is
' Nothing, every method returns without touching the database.
Option Strict Off
Option Explicit On

Imports MySql.Data.MySqlClient
Imports ConvenientLib
Imports cspVarSetup.clsVarSetup


Partial Public Class clsConnection

    ''' <summary>
    ''' Brings the gb table to a layout with an auto-increment key, time, card amount and memo
    ''' columns, and three single-column indexes. On an old table the alter steps run in order:
    ''' columns first, then the new key, then the indexes.
    ''' </summary>
    Private Sub GBCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim qry As String = ""

        ' Without the cached table list there is no way to choose between create and alter, so
        ' nothing is executed.
        If _dataTable Is Nothing Then Exit Sub

        ' For DbName "hosp" and tbName "gb01" the filter reads 데이터베이스 = 'hosp' AND 테이블명 = 'gb01'.
        ' One or more matching rows means the table is treated as already present.
        Dim _r() As DataRow = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))
        ' An empty match falls past the If block to the CREATE statement, while the Else branch
        ' handles an existing table and leaves through Exit Sub.
        If _r.Length = 0 Then
        Else '있으면
            ' Only gb_time is checked, yet three columns are added together, so a table lacking
            ' gb_time is taken to lack gb_inkumakcard and gb_memo as well. The AFTER clauses need
            ' gb_gubun, gb_inkumak and gb_hbuser to exist already.
            If Not FieldExist(DbName, tbName, "gb_time") Then
                qry = " ALTER TABLE " & tbName
                qry += " ADD COLUMN gb_time VARCHAR(4) DEFAULT '' AFTER gb_gubun, "
                qry += " ADD COLUMN gb_inkumakcard DOUBLE AFTER gb_inkumak, "
                qry += " ADD COLUMN gb_memo TEXT AFTER gb_hbuser "
                DB_EXECUTE(myCon, qry, DbName)
            End If
            If Not FieldExist(DbName, tbName, "gb_auto") Then
                qry = " ALTER TABLE " & tbName
                ' Dropping the old key, adding gb_auto and making it the primary key happen in one
                ' statement, because MySQL requires an AUTO_INCREMENT column to be part of a key.
                ' Run as separate statements, the ADD COLUMN would be rejected.
                qry += " DROP PRIMARY KEY, "
                qry += " ADD COLUMN gb_auto INT NOT NULL AUTO_INCREMENT FIRST, "
                qry += " ADD PRIMARY KEY (gb_auto), "
                qry += " ADD INDEX gbindex(gb_gubun, gb_ymd, gb_num) "
                DB_EXECUTE(myCon, qry, DbName)
            End If

            ' The presence of gb_index01 stands in for all three single-column indexes, which are
            ' added in one statement.
            If Not IndexExist(DbName, tbName, "gb_index01") Then
                qry = " ALTER TABLE " & tbName & "
                    ADD Index gb_index01 ( gb_gubun ), 
                    ADD INDEX gb_index02 ( gb_ymd ), 
                    ADD INDEX gb_index03 ( gb_num ) "
                DB_EXECUTE(myCon, qry, DbName)
            End If
            ' Leaving here keeps an existing table from reaching the CREATE statement below.
            Exit Sub
        End If

        ' A new table gets the final layout directly, with gb_auto as its key and all four
        ' indexes. A later run then finds every field and index present, and no ALTER above fires.
        qry = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        qry += " gb_auto INT NOT NULL AUTO_INCREMENT, "
        qry += " gb_ymd VARCHAR(8) NOT NULL, "
        qry += " gb_num VARCHAR(5) NOT NULL, "
        qry += " gb_gubun VARCHAR(2) NOT NULL, "
        qry += " gb_time VARCHAR(4) DEFAULT '', "
        qry += " gb_chart VARCHAR(8) DEFAULT '', "
        qry += " gb_yuhyung VARCHAR(2) DEFAULT '', "
        qry += " gb_jongbl VARCHAR(1) DEFAULT '', "
        qry += " gb_suname VARCHAR(50) DEFAULT '', "
        qry += " gb_sex VARCHAR(1) DEFAULT '', "
        qry += " gb_bscode VARCHAR(3) DEFAULT '', "
        qry += " gb_inkumak DOUBLE, "
        qry += " gb_inkumakcard DOUBLE, "
        qry += " gb_inuser VARCHAR(10) DEFAULT '', "
        qry += " gb_hbkumak DOUBLE, "
        qry += " gb_hbuser VARCHAR(10) DEFAULT '', "
        qry += " gb_memo TEXT, "
        qry += " gb_etc1 VARCHAR(60) DEFAULT '', "
        qry += " gb_etc2 VARCHAR(60) DEFAULT '', "
        qry += " gb_etc3 VARCHAR(60) DEFAULT '', "
        qry += " PRIMARY KEY ( gb_auto ), "
        qry += " INDEX gbindex( gb_gubun, gb_ymd, gb_num ), "
        qry += " INDEX gb_index01( gb_gubun ), "
        qry += " INDEX gb_index02( gb_ymd ), "
        qry += " INDEX gb_index03( gb_num )) "
        ' Only when WSREC.DBEtc is "4" is the statement also passed to AppendEngineQuery, and it
        ' is executed in either case.
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(qry)
        End If

        DB_EXECUTE(myCon, qry, DbName)
    End Sub

    ''' <summary>
    ''' Keeps the di table's primary key in step with its columns. Each alter step rebuilds the key,
    ''' and the steps must run in this order because each later key names columns that the earlier
    ''' steps add.
    ''' </summary>
    Private Sub DocIlsuCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim qry As String = ""

        If _dataTable Is Nothing Then Exit Sub

        Dim _r() As DataRow = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))
        If _r.Length = 0 Then
        Else '있으면
            ' A table without di_index gets it as the first column with default '0'. Existing rows
            ' all take '0', so rows that were unique under the old key stay unique under the
            ' widened one.
            If Not FieldExist(DbName, tbName, "di_index") Then
                qry = " ALTER TABLE " & tbName & " "
                qry += " DROP PRIMARY KEY, "
                qry += " ADD di_index VARCHAR(1) NOT NULL DEFAULT '0' FIRST, "
                qry += " ADD PRIMARY KEY ( di_index, di_saup, di_ym, di_week, di_jinchal, di_doctorno ) "
                DB_EXECUTE(myCon, qry, DbName)
            End If
            ' Widens di_jinchal to VARCHAR(20) when its recorded type differs. MODIFY replaces the
            ' whole column definition, so NOT NULL is restated here.
            If Not FieldTypeExist(DbName, tbName, "di_jinchal", "VARCHAR(20)") Then
                qry = " ALTER TABLE " & tbName & " "
                qry += " MODIFY di_jinchal VARCHAR(20) NOT NULL "
                DB_EXECUTE(myCon, qry, DbName)
            End If

            ' di_weibgu, di_symd and di_eymd are added NOT NULL with no default. The key rebuilt
            ' here covers di_weibgu but not yet the two date columns.
            If Not FieldExist(DbName, tbName, "di_weibgu") Then
                qry = " ALTER TABLE " & tbName & " "
                qry += " DROP PRIMARY KEY, "
                qry += " ADD di_weibgu VARCHAR(1) NOT NULL AFTER di_ym, "
                qry += " ADD di_symd VARCHAR(8) NOT NULL AFTER di_jinchal, "
                qry += " ADD di_eymd VARCHAR(8) NOT NULL AFTER di_symd, "
                qry += " ADD PRIMARY KEY ( di_index, di_saup, di_ym, di_weibgu, di_week, di_jinchal, di_doctorno ) "
                DB_EXECUTE(myCon, qry, DbName)
            End If

            ' The final key adds di_symd and di_eymd. Because the exact column list is checked, a
            ' table that has just passed through the step above still gets its key rebuilt, while
            ' one already in final form is left alone.
            If Not PrimaryKeyExist(DbName, tbName, {"di_index", "di_saup", "di_ym", "di_weibgu", "di_week", "di_jinchal", "di_symd", "di_eymd", "di_doctorno"}) Then
                qry = " ALTER TABLE " & tbName & " "
                qry += " DROP PRIMARY KEY, "
                qry += " ADD PRIMARY KEY ( di_index, di_saup, di_ym, di_weibgu, di_week, di_jinchal, di_symd, di_eymd, di_doctorno ) "
                DB_EXECUTE(myCon, qry, DbName)
            End If

            Exit Sub
        End If

        ' A new table is created directly with the final nine-column key that the alter chain ends
        ' with.
        qry = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        qry += " di_index VARCHAR(1) NOT NULL DEFAULT '0', "
        qry += " di_saup VARCHAR(2) NOT NULL, "
        qry += " di_ym VARCHAR(6) NOT NULL, "
        qry += " di_weibgu VARCHAR(1) NOT NULL, "
        qry += " di_week VARCHAR(1) NOT NULL, "
        qry += " di_jinchal VARCHAR(20) NOT NULL, "
        qry += " di_symd VARCHAR(8) NOT NULL, "
        qry += " di_eymd VARCHAR(8) NOT NULL, "
        qry += " di_doctorno VARCHAR(10) NOT NULL, "
        qry += " di_doctorname VARCHAR(20) DEFAULT '', "
        qry += " di_doctorjumin VARCHAR(13) DEFAULT '', "
        qry += " di_doctorsu INTEGER DEFAULT 0, "
        qry += " di_movesu INTEGER DEFAULT 0, "
        qry += " di_jinilsu INTEGER DEFAULT 0, "
        qry += " di_username VARCHAR(20) DEFAULT '', "
        qry += " di_etc1 VARCHAR(255) DEFAULT '', "
        qry += " di_etc2 VARCHAR(255) DEFAULT '', "
        qry += " di_etc3 VARCHAR(255) DEFAULT '', "
        qry += " PRIMARY KEY ( di_index, di_saup, di_ym, di_weibgu, di_week, di_jinchal, di_symd, di_eymd, di_doctorno )) "
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(qry)
        End If

        DB_EXECUTE(myCon, qry, DbName)
    End Sub

    ''' <summary>
    ''' Creates the pi dispensing table or, if it already exists, adds the pi_enctype column and
    ''' widens pi_jumin and pi_yscode.
    ''' </summary>
    Private Sub PhamInCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim qry As String = ""

        If _dataTable Is Nothing Then Exit Sub

        Dim _r() As DataRow = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))
        If _r.Length = 0 Then
        Else '있으면
            ' When pi_enctype is missing it is added with default 'Y', so existing rows read 'Y'.
            ' The same statement widens pi_jumin to VARCHAR(48), the width the create path below
            ' also uses.
            If Not FieldExist(DbName, tbName, "pi_enctype") Then
                qry = " ALTER TABLE " & tbName & " "
                qry += " ADD pi_enctype VARCHAR(1) DEFAULT 'Y', "
                qry += " MODIFY pi_jumin VARCHAR(48) NOT NULL "
                DB_EXECUTE(myCon, qry, DbName)
            End If

            ' Any recorded type for pi_yscode other than VARCHAR(20) triggers the MODIFY, which
            ' also sets the column to NOT NULL.
            If Not FieldTypeExist(DbName, tbName, "pi_yscode", "VARCHAR(20)") Then
                qry = " ALTER TABLE " & tbName & " "
                qry += " MODIFY pi_yscode VARCHAR(20) NOT NULL "
                DB_EXECUTE(myCon, qry, DbName)
            End If

            Exit Sub
        End If

        qry = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        qry += " pi_ymd VARCHAR(8) NOT NULL, "
        qry += " pi_saup VARCHAR(2) NOT NULL, "
        qry += " pi_chart VARCHAR(8) NOT NULL, "
        qry += " pi_yuhyung VARCHAR(2) NOT NULL, "
        qry += " pi_jinchal VARCHAR(2) NOT NULL, "
        qry += " pi_dup INTEGER NOT NULL, "
        qry += " pi_yscode VARCHAR(20) DEFAULT '', "
        qry += " pi_ysmyung VARCHAR(100) DEFAULT '', "
        qry += " pi_ilto FLOAT DEFAULT 0, "
        qry += " pi_chongto INTEGER DEFAULT 0, "
        qry += " pi_danga FLOAT DEFAULT 0, "
        qry += " pi_kumak FLOAT DEFAULT 0, "
        qry += " pi_suname VARCHAR(50) DEFAULT '', "
        qry += " pi_jumin VARCHAR(48) DEFAULT '', "
        qry += " pi_sex VARCHAR(1) DEFAULT '', "
        qry += " pi_nai VARCHAR(3) DEFAULT '', "
        qry += " pi_ibymd VARCHAR(8) DEFAULT '', "
        qry += " pi_byungdong VARCHAR(9) DEFAULT '', "
        qry += " pi_jinchalmyung VARCHAR(30) DEFAULT '', "
        qry += " pi_enctype VARCHAR(1) DEFAULT 'Y', "
        ' The six-column key allows one row per ymd, saup, chart, yuhyung and jinchal for each
        ' pi_dup value, so pi_dup separates rows that share the other five columns.
        qry += " PRIMARY KEY ( pi_ymd, pi_saup, pi_chart, pi_yuhyung, pi_jinchal, pi_dup )) "
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(qry)
        End If

        DB_EXECUTE(myCon, qry, DbName)
    End Sub

    ''' <summary>
    ''' On an existing table, only the type of the MWL_KEY column is reconciled; the other columns
    ''' are not checked.
    ''' </summary>
    Private Sub MwlCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim qry As String = ""

        If _dataTable Is Nothing Then Exit Sub
        Dim _r() As DataRow = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))
        If _r.Length = 0 Then
        Else '있으면
            ' Converts MWL_KEY to DOUBLE NOT NULL when its recorded type differs from DOUBLE.
            If Not FieldTypeExist(DbName, tbName, "MWL_KEY", "DOUBLE") Then
                qry = " ALTER TABLE " & tbName & " "
                qry += " MODIFY MWL_KEY DOUBLE NOT NULL "
                DB_EXECUTE(myCon, qry, DbName)
            End If

            Exit Sub
        End If

        ' Only MWL_KEY is NOT NULL. The *_DTTM columns are mixed: TRIGGER_DTTM and REPLICA_DTTM
        ' are VARCHAR(14) text, SCHEDULED_DTTM is DATETIME, and the other two are DATE.
        qry = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        qry += " MWL_KEY DOUBLE NOT NULL, "
        qry += " TRIGGER_DTTM VARCHAR(14), "
        qry += " REPLICA_DTTM VARCHAR(14), "
        qry += " CHARACTER_SET VARCHAR(32), "
        qry += " SCHEDULED_AETITLE VARCHAR(16), "
        qry += " SCHEDULED_DTTM DATETIME, "
        qry += " SCHEDULED_MODALITY VARCHAR(8), "
        qry += " SCHEDULED_STATION VARCHAR(32), "
        qry += " SCHEDULED_LOCATION VARCHAR(32), "
        qry += " SCHEDULED_PROC_ID VARCHAR(32), "
        qry += " SCHEDULED_PROC_DESC VARCHAR(64), "
        qry += " SCHEDULED_ACTION_CODES VARCHAR(255), "
        qry += " SCHEDULED_PROC_STATUS VARCHAR(32), "
        qry += " PREMEDICATION VARCHAR(32), "
        qry += " CONTRAST_AGENT VARCHAR(32), "
        qry += " REQUESTED_PROC_ID VARCHAR(32), "
        qry += " REQUESTED_PROC_DESC VARCHAR(64), "
        qry += " REQUESTED_PROC_CODES VARCHAR(255), "
        qry += " REQUESTED_PROC_PRIORITY VARCHAR(32), "
        qry += " REQUESTED_PROC_REASON VARCHAR(64), "
        qry += " REQUESTED_PROC_COMMENTS VARCHAR(255), "
        qry += " STUDY_INSTANCE_UID VARCHAR(64), "
        qry += " PROC_PLACER_ORDER_NO VARCHAR(32), "
        qry += " PROC_FILLER_ORDER_NO VARCHAR(32), "
        qry += " ACCESSION_NO VARCHAR(32), "
        qry += " PERFORM_DOCTOR VARCHAR(32), "
        qry += " REQUEST_DOCTOR VARCHAR(32), "
        qry += " REFER_DOCTOR VARCHAR(32), "
        qry += " REQUEST_DEPARTMENT VARCHAR(32), "
        qry += " IMAGING_REQUEST_REASON VARCHAR(64), "
        qry += " IMAGING_REQUEST_COMMENTS VARCHAR(255), "
        qry += " IMAGING_REQUEST_DTTM DATE, "
        qry += " ISR_PLACER_ORDER_NO VARCHAR(32), "
        qry += " ISR_FILLER_ORDER_NO VARCHAR(32), "
        qry += " ADMISSION_ID VARCHAR(32), "
        qry += " PATIENT_TRANSPORT VARCHAR(32), "
        qry += " PATIENT_LOCATION VARCHAR(32), "
        qry += " PATIENT_RESIDENCY VARCHAR(32), "
        qry += " PATIENT_NAME VARCHAR(32), "
        qry += " PATIENT_ID VARCHAR(32), "
        qry += " PATIENT_BIRTH_DTTM DATE, "
        qry += " PATIENT_SEX VARCHAR(1), "
        qry += " PATIENT_WEIGHT VARCHAR(16), "
        qry += " PATIENT_SIZE VARCHAR(16), "
        qry += " PATIENT_STATE VARCHAR(32), "
        qry += " CONFIDENTIALITY VARCHAR(32), "
        qry += " PREGNANCY_STATUS VARCHAR(32), "
        qry += " MEDICAL_ALERTS VARCHAR(32), "
        qry += " CONTRAST_ALLERGIES VARCHAR(32), "
        qry += " SPECIAL_NEEDS VARCHAR(32), "
        qry += " SPECIALTY VARCHAR(32), "
        qry += " DIAGNOSIS TEXT, "
        qry += " PRIMARY KEY ( MWL_KEY )) "
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(qry)
        End If

        DB_EXECUTE(myCon, qry, DbName)
    End Sub


    ''' <summary>
    ''' Creates the report table with its replica_dttm index, or adds that index to an existing
    ''' table that lacks it.
    ''' </summary>
    Private Sub ReportWlCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim qry As String = ""

        If _dataTable Is Nothing Then Exit Sub
        Dim _r() As DataRow = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))
        If _r.Length = 0 Then
        Else '있으면
            ' The alter path adds reportindex01 only when it is missing, and the create path below
            ' declares the same index, so both routes end with the same set of indexes.
            If Not IndexExist(DbName, tbName, "reportindex01") Then
                qry = $"
                ALTER TABLE {tbName}
                ADD INDEX reportindex01(replica_dttm)"

                DB_EXECUTE(myCon, qry, DbName)
            End If

            Exit Sub
        End If

        ' EXAM_ID is the only NOT NULL column and the sole key, so the table holds one report row
        ' per exam id.
        qry = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        qry += " TRIGGER_DTTM VARCHAR(14), "
        qry += " REPLICA_DTTM VARCHAR(14), "
        qry += " EXAM_ID VARCHAR(32) NOT NULL, "
        qry += " PATIENT_ID VARCHAR(32), "
        qry += " REPORT_STAT VARCHAR(4), "
        qry += " CREATOR_ID VARCHAR(32), "
        qry += " CREATOR_NAME VARCHAR(32), "
        qry += " CREATE_DTTM VARCHAR(14), "
        qry += " DICTATOR_ID VARCHAR(32), "
        qry += " DICTATOR_NAME VARCHAR(32), "
        qry += " DICTATE_DTTM VARCHAR(14), "
        qry += " TRANSCRIBER_ID VARCHAR(32), "
        qry += " TRANSCRIBER_NAME VARCHAR(32), "
        qry += " TRANSCRIBE_DTTM VARCHAR(14), "
        qry += " APPROVER_ID VARCHAR(32), "
        qry += " APPROVER_NAME VARCHAR(32), "
        qry += " APPROVE_DTTM VARCHAR(14), "
        qry += " REVISER_ID VARCHAR(32), "
        qry += " REVISER_NAME VARCHAR(32), "
        qry += " REVISE_DTTM VARCHAR(14), "
        qry += " REPORT_TYPE VARCHAR(2), "
        qry += " REPORT_TEXT TEXT, "
        qry += " CONCLUSION TEXT, 
                INDEX reportindex01(replica_dttm),
                PRIMARY KEY ( EXAM_ID )) "
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(qry)
        End If

        DB_EXECUTE(myCon, qry, DbName)
    End Sub

    ''' <summary>
    ''' A table found in _dataTable is left exactly as it is; only a missing table is created.
    ''' </summary>
    Private Sub QueueRecordCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim qry As String = ""

        If _dataTable Is Nothing Then Exit Sub
        Dim _r() As DataRow = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))
        If _r.Length = 0 Then
        Else '있으면
            Exit Sub
        End If

        qry = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        qry += " oid INTEGER NOT NULL, "
        qry += " classid INTEGER, "
        qry += " birthdate DATETIME, "
        qry += " bodypart VARCHAR(80), "
        qry += " cardcode VARCHAR(20), "
        qry += " lastname VARCHAR(25), "
        qry += " firstname VARCHAR(20), "
        qry += " middlename VARCHAR(20), "
        qry += " diagnversion VARCHAR(10), "
        qry += " diagncomment VARCHAR(250), "
        qry += " diagncode VARCHAR(10), "
        qry += " reqinstitution VARCHAR(30), "
        qry += " reqphfirstname VARCHAR(20), "
        qry += " reqphmiddlename VARCHAR(20), "
        qry += " reqphphone VARCHAR(20), "
        qry += " resdiagnversion VARCHAR(10), "
        qry += " resdiagncode VARCHAR(10), "
        qry += " resdiagncomment VARCHAR(250), "
        qry += " physiciancode1 VARCHAR(8), "
        qry += " physiciancode2 VARCHAR(8), "
        qry += " room VARCHAR(20), "
        qry += " dose REAL, "
        qry += " urgent SMALLINT, "
        qry += " id INTEGER, "
        qry += " patientstatus VARCHAR(1), "
        qry += " wardinfo VARCHAR(20), "
        qry += " modalityname VARCHAR(30), "
        qry += " reqdepartment VARCHAR(60), "
        qry += " reqphlastname VARCHAR(25), "
        qry += " sex VARCHAR(1), "
        ' Besides the oid key, status and timedate are the only required columns.
        qry += " status SMALLINT NOT NULL, "
        qry += " studyid INTEGER, "
        qry += " studyname VARCHAR(60), "
        qry += " sugacode VARCHAR(20), "
        qry += " timedate DATETIME NOT NULL, "
        qry += " PRIMARY KEY ( oid )) "
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(qry)
        End If

        DB_EXECUTE(myCon, qry, DbName)
    End Sub


    ''' <summary>
    ''' Creates the report table only when it is absent from _dataTable; an existing table is not
    ''' altered.
    ''' </summary>
    Private Sub PACS_ReportCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim qry As String = ""

        If _dataTable Is Nothing Then Exit Sub
        Dim _r() As DataRow = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))
        If _r.Length = 0 Then
        Else '있으면
            Exit Sub
        End If

        qry = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        qry += " oid INTEGER NOT NULL, "
        qry += " type VARCHAR(10) NOT NULL, "
        qry += " pacsocsbridgekey VARCHAR(50) NOT NULL, "
        qry += " queuerecordid INTEGER NOT NULL, "
        qry += " studyinfoid INTEGER NOT NULL, "
        qry += " finding TEXT, "
        qry += " conclusion TEXT, "
        qry += " recommandation TEXT, "
        qry += " reporttext TEXT, "
        qry += " readingdr VARCHAR(50) NOT NULL, "
        qry += " readflag TINYINT NOT NULL, "
        qry += " timedate DATETIME NOT NULL, "
        qry += " status VARCHAR(10) NOT NULL, "
        qry += " PRIMARY KEY ( oid )) "
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(qry)
        End If

        DB_EXECUTE(myCon, qry, DbName)

    End Sub

    ''' <summary>
    ''' The layout depends on IsLog(DbName). With logging, rows are keyed by an auto-increment id;
    ''' without it, rows are keyed by the saup, ymd and gubun triple.
    ''' </summary>
    Private Sub FoodStaffCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        ' IsLog is called before the _dataTable check, so it runs even when the method then exits
        ' early.
        Dim iCreateLog As Boolean = IsLog(DbName)
        Dim qry As String = ""

        If _dataTable Is Nothing Then Exit Sub
        Dim _r() As DataRow = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))
        If _r.Length = 0 Then
        Else '있으면
            ' fs_value1 stands in for all ten value columns. With no AFTER clause, they are
            ' appended at the end of the existing table.
            If Not FieldExist(DbName, tbName, "fs_value1") Then
                qry = $" 
                ALTER TABLE {tbName} 
                ADD fs_value1 VARCHAR(60) DEFAULT '', 
                ADD fs_value2 VARCHAR(60) DEFAULT '', 
                ADD fs_value3 VARCHAR(60) DEFAULT '', 
                ADD fs_value4 VARCHAR(60) DEFAULT '', 
                ADD fs_value5 VARCHAR(60) DEFAULT '', 
                ADD fs_value6 VARCHAR(60) DEFAULT '', 
                ADD fs_value7 VARCHAR(60) DEFAULT '', 
                ADD fs_value8 VARCHAR(60) DEFAULT '', 
                ADD fs_value9 VARCHAR(60) DEFAULT '', 
                ADD fs_value10 VARCHAR(60) DEFAULT '' "
                DB_EXECUTE(myCon, qry, DbName)
            End If
            Exit Sub
        End If

        qry = " 
                CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "

        '로그 정보
        If iCreateLog Then
            ' With logging, six log columns lead the table: an auto-increment id, a server-filled
            ' timestamp, and gubun, user, computer and sign fields. The trailing comma lets the
            ' data columns follow.
            qry += "
                  fs_logauto bigint(11) NOT NULL AUTO_INCREMENT
                , fs_logdatetime DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP 
                , fs_loggubun VARCHAR(1) NOT NULL 
                , fs_loguser VARCHAR(20) NOT NULL 
                , fs_logcomputer VARCHAR(30) NOT NULL 
                , fs_logsign VARCHAR(20) NOT NULL DEFAULT '', "
        End If
        '로그 정보

        qry += " 
                 fs_saup VARCHAR(2) NOT NULL  
                , fs_ymd VARCHAR(8) NOT NULL  
                , fs_gubun VARCHAR(1) NOT NULL  
                , fs_inwon FLOAT DEFAULT 0  
                , fs_grade INTEGER DEFAULT 0  
                , fs_yes VARCHAR(1) DEFAULT '' 
                , fs_etc1 VARCHAR(255) DEFAULT '' 
                , fs_etc2 VARCHAR(255) DEFAULT '' 
                , fs_etc3 VARCHAR(255) DEFAULT '' 
                , fs_etc4 VARCHAR(255) DEFAULT '' 
                , fs_etc5 VARCHAR(255) DEFAULT ''
                , fs_value1 VARCHAR(60) DEFAULT ''
                , fs_value2 VARCHAR(60) DEFAULT ''
                , fs_value3 VARCHAR(60) DEFAULT ''
                , fs_value4 VARCHAR(60) DEFAULT ''
                , fs_value5 VARCHAR(60) DEFAULT ''
                , fs_value6 VARCHAR(60) DEFAULT ''
                , fs_value7 VARCHAR(60) DEFAULT ''
                , fs_value8 VARCHAR(60) DEFAULT ''
                , fs_value9 VARCHAR(60) DEFAULT ''
                , fs_value10 VARCHAR(60) DEFAULT ''"

        ' A log table is keyed on fs_logauto alone, so the same saup, ymd and gubun may repeat
        ' across log rows. A plain table is keyed on that triple and holds one row for each
        ' combination.
        If iCreateLog Then
            qry += "
                , PRIMARY KEY (fs_logauto) "
        Else
            qry += " 
                , PRIMARY KEY ( fs_saup, fs_ymd, fs_gubun ) "
        End If
        ' Closes the column list opened by the CREATE header.
        qry += " ) "

        _dbEngineService.AppendEngineQuery(qry)

        DB_EXECUTE(myCon, qry, DbName)
    End Sub

    ''' <summary>
    ''' pi_no is the only required column and the sole key. An existing table is left untouched.
    ''' </summary>
    Private Sub PhamIlyunCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim qry As String = ""

        If _dataTable Is Nothing Then Exit Sub
        Dim _r() As DataRow = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))
        If _r.Length = 0 Then
        Else '있으면
            Exit Sub
        End If

        qry = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        qry += " pi_no BIGINT NOT NULL, "
        qry += " pi_saup VARCHAR(2), "
        qry += " pi_weibgu VARCHAR(1), "
        qry += " pi_chart VARCHAR(8), "
        qry += " pi_yuhyung VARCHAR(2), "
        qry += " pi_jinchal VARCHAR(2), "
        qry += " pi_ymd VARCHAR(8), "
        qry += " pi_gubun VARCHAR(2), "
        qry += " pi_sebugubun VARCHAR(2), "
        qry += " PRIMARY KEY ( pi_no )) "
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(qry)
        End If

        DB_EXECUTE(myCon, qry, DbName)
    End Sub

    ''' <summary>
    ''' Creates the tb settings table, with log columns chosen by its name, or adds tb_chk to an
    ''' existing table that lacks it.
    ''' </summary>
    Private Sub TbCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim qry As String = ""
        ' Log mode comes from the table name: "tb_envlog" ends in "log" and gets log columns,
        ' while "tb_env" does not.
        Dim iCreateLog As Boolean = (Right(tbName, 3) = "log")

        If _dataTable Is Nothing Then Exit Sub
        Dim _r() As DataRow = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))

        If _r.Length = 0 Then
        Else '있으면
            '환경이력 추가 20220526
            If Not FieldExist(DbName, tbName, "tb_chk") Then
                ' This ALTER names the table as DbName.tbName, so it reaches the intended database
                ' whichever one the connection has selected. The new tb_chk column goes after
                ' tb_myung with default '0'.
                qry = String.Format("ALTER TABLE {0}.{1}
             ADD COLUMN tb_chk VARCHAR(1) NOT NULL DEFAULT '0' AFTER tb_myung", DbName, tbName)
                DB_EXECUTE(myCon, qry, DbName)
            End If
            Exit Sub
        End If

        ' Logs receives the prefix "tb" and iCreateLog. Its GetField result fills {2} ahead of the
        ' data columns, and its GetPrimary result fills {3}, so the key choice follows the log
        ' mode.
        Dim oLog As New Logs("tb", iCreateLog)
        ' The idx_tb_gubun index closes the column list, so whatever GetPrimary returns sits
        ' between tb_seq and that index.
        qry = String.Format(" CREATE TABLE IF NOT EXISTS {0}.{1} ( 
    {2}
    tb_gubun VARCHAR(20) NOT NULL DEFAULT '',
    tb_myung Text,
    tb_chk VARCHAR(1) NOT NULL DEFAULT '0',
    tb_seq INTEGER NOT NULL DEFAULT 0,
    {3} 
    INDEX idx_tb_gubun (tb_gubun))
", DbName, tbName, oLog.GetField, oLog.GetPrimary)

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(qry)
        End If
        DB_EXECUTE(myCon, qry, DbName)
    End Sub
End Class
