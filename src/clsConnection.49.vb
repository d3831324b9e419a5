' Creates MySQL tables on demand, one public Sub per table, each taking an open connection, a
' database name and a table name. Every Sub first consults the shared _dataTable, a list of known
' tables matched on its 데이터베이스 and 테이블명 columns. When that list is Nothing, the Sub does nothing.
' A table missing from the list gets a CREATE TABLE statement built by string concatenation,
' optionally passed to _dbEngineService, and run through DB_EXECUTE. NtpsCreate, NtpCodeCreate and
' SsCreate handle a table already in the list differently: they check one column's type with
' FieldTypeExist and issue an ALTER TABLE when it differs.
Option Strict Off
Option Explicit On

Imports MySql.Data.MySqlClient
Imports cspVarSetup.clsVarSetup
Imports ConvenientLib

Partial Public Class clsConnection
#Disable Warning IDE1006 ' 명명 스타일
#Enable Warning IDE1006 ' 명명 스타일

    ''' <summary>
    ''' Creates the ntp table when the cached list has no row for DbName and tbName. A listed table
    ''' is left untouched with no column check, unlike NtpsCreate. ntp_auto is the surrogate key,
    ''' and ntp_itauto is a required BIGINT with no foreign-key constraint declared here.
    ''' </summary>
    Public Sub NtpCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim Query As String = ""

        ' _dataTable must be loaded before this is called. While it is Nothing the Sub returns
        ' without creating anything, so an early call silently skips the table.
        If Me._dataTable Is Nothing Then Exit Sub
        ' DataTable.Select filters on the 데이터베이스 and 테이블명 columns, and zero matching rows lets
        ' control fall through to CREATE. For example, DbName "db1" and tbName "t1" give the
        ' filter 데이터베이스 = 'db1' AND 테이블명 = 't1'.
        If Me._dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
            '존재하지 않음
        Else
            Exit Sub
        End If

        ' The table name is qualified with DbName, so the statement does not depend on the
        ' connection's current database. IF NOT EXISTS keeps it harmless when the cached list is
        ' stale and the table already exists on the server.
        Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        Query += " ntp_auto BIGINT NOT NULL AUTO_INCREMENT, "
        Query += " ntp_itauto BIGINT NOT NULL, "
        Query += " ntp_ibymd VARCHAR(8) DEFAULT '', "
        Query += " ntp_ymd VARCHAR(8) NOT NULL, "
        Query += " ntp_shift VARCHAR(1) NOT NULL, "
        Query += " ntp_saup VARCHAR(2) DEFAULT '', "
        Query += " ntp_chart VARCHAR(8) NOT NULL, "
        Query += " ntp_yuhyung CHAR(2) NOT NULL, "
        Query += " ntp_suname VARCHAR(50) NOT NULL, "
        Query += " ntp_check CHAR(1) DEFAULT '', "
        Query += " ntp_nai VARCHAR(3) DEFAULT '', "
        Query += " ntp_sex VARCHAR(1) DEFAULT '', "
        Query += " ntp_jumin VARCHAR(48) DEFAULT '', "
        Query += " ntp_jinchal VARCHAR(2) DEFAULT '', "
        Query += " ntp_tel VARCHAR(13) DEFAULT '', "
        Query += " ntp_juso VARCHAR(100) DEFAULT '', "
        Query += " ntp_bscode VARCHAR(13) DEFAULT '', "
        Query += " ntp_nurse VARCHAR(255) DEFAULT '', "
        ' ntp_nursesign is MEDIUMBLOB with no DEFAULT, so rows inserted without it hold NULL.
        Query += " ntp_nursesign MEDIUMBLOB, "
        Query += " ntp_username VARCHAR(20) DEFAULT '', "
        Query += " ntp_etc1 VARCHAR(255) DEFAULT '', "
        Query += " ntp_etc2 VARCHAR(255) DEFAULT '', "
        Query += " ntp_etc3 VARCHAR(255) DEFAULT '', "
        Query += " ntp_etc4 VARCHAR(255) DEFAULT '', "
        Query += " ntp_etc5 VARCHAR(255) DEFAULT '', "
        Query += " PRIMARY KEY ( ntp_auto ), "
        ' ibnsindex leads with ntp_ymd, so lookups that filter on ntp_ymd first can use it. This
        ' line also closes both the index column list and the CREATE TABLE parenthesis.
        Query += " INDEX ibnsindex ( ntp_ymd, ntp_saup, ntp_chart, ntp_yuhyung, ntp_suname, ntp_jumin )) "

        ' The engine hook runs after the whole statement is built and before it executes, so
        ' anything it contributes applies to the finished CREATE TABLE. With any other WSREC.DBEtc
        ' value the statement runs exactly as built.
        If WSREC.DBEtc = "4" Then  'MariaDB 설정 추가
            Me._dbEngineService.AppendEngineQuery(Query)
        End If

        ' There is no Try block here, so any failure of the statement surfaces however DB_EXECUTE
        ' handles it.
        Me.DB_EXECUTE(myCon, Query, DbName)

    End Sub

    ''' <summary>
    ''' Creates the ntps table. When the table is already listed, it instead widens ntps_code to
    ''' VARCHAR(20) NOT NULL if FieldTypeExist reports a different type. ntps_ntpauto is a required
    ''' BIGINT, and no constraint ties it to another table here.
    ''' </summary>
    Public Sub NtpsCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim Query As String = ""

        If Me._dataTable Is Nothing Then Exit Sub
        If Me._dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
            '존재하지 않음
        Else
            ' Only a False answer triggers the ALTER, so repeated calls on an already upgraded
            ' table issue no DDL.
            If Me.FieldTypeExist(DbName, tbName, "ntps_code", "VARCHAR(20)") = False Then
                ' Unlike the CREATE path, the ALTER names tbName without the DbName prefix. Which
                ' database it affects therefore depends on the context in which DB_EXECUTE runs
                ' it.
                Query = " ALTER TABLE " & tbName & " "
                ' MODIFY also sets NOT NULL, whereas a freshly created table declares ntps_code
                ' with DEFAULT '' and allows NULL, so the two paths end with different
                ' nullability.
                Query += " MODIFY ntps_code VARCHAR(20) NOT NULL "
                Me.DB_EXECUTE(myCon, Query, DbName)
            End If

            ' This Exit runs whether or not the ALTER was issued, so the CREATE below is reached
            ' only for unlisted tables.
            Exit Sub
        End If

        Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        Query += " ntps_auto BIGINT NOT NULL AUTO_INCREMENT, "
        Query += " ntps_ntpauto BIGINT NOT NULL, "
        Query += " ntps_shift VARCHAR(1) NOT NULL, "
        Query += " ntps_dup INTEGER NOT NULL, "
        ' Single-character flag columns such as ntps_check and ntps_feedback default to '0' rather
        ' than to an empty string.
        Query += " ntps_check VARCHAR(1) DEFAULT '0', "
        Query += " ntps_time VARCHAR(6) DEFAULT '', "
        Query += " ntps_section VARCHAR(2) DEFAULT '', "
        Query += " ntps_ntpcdup INTEGER DEFAULT 0, "
        Query += " ntps_sectionname VARCHAR(80) DEFAULT '', "
        Query += " ntps_code VARCHAR(20) DEFAULT '', "
        Query += " ntps_myung VARCHAR(80) DEFAULT '', "
        Query += " ntps_feedback VARCHAR(1) DEFAULT '0', "
        Query += " ntps_yscode VARCHAR(8) DEFAULT '', "
        Query += " ntps_ysmyung VARCHAR(80) DEFAULT '', "
        Query += " ntps_ntpccount INTEGER DEFAULT 0, "
        Query += " ntps_jyauto BIGINT DEFAULT 0, "
        Query += " ntps_username VARCHAR(20) DEFAULT '', "
        Query += " ntps_etc1 VARCHAR(255) DEFAULT '', "
        Query += " ntps_etc2 VARCHAR(255) DEFAULT '', "
        Query += " ntps_etc3 VARCHAR(255) DEFAULT '', "
        Query += " ntps_etc4 VARCHAR(255) DEFAULT '', "
        Query += " ntps_etc5 VARCHAR(255) DEFAULT '', "
        Query += " PRIMARY KEY ( ntps_auto ), "
        ' Index names only need to be unique within a table, so reusing ibnsindex here and in the
        ' ntp and nnh tables causes no clash.
        Query += " INDEX ibnsindex ( ntps_ntpauto, ntps_shift, ntps_dup, ntps_check )) "

        If WSREC.DBEtc = "4" Then  'MariaDB 설정 추가
            Me._dbEngineService.AppendEngineQuery(Query)
        End If

        Me.DB_EXECUTE(myCon, Query, DbName)

    End Sub

    ''' <summary>
    ''' Creates the ntpc table, keyed by the composite (ntpc_section, ntpc_dup) instead of an
    ''' AUTO_INCREMENT column. Each section/dup pair can hold only one row, and every insert must
    ''' supply both values.
    ''' </summary>
    Public Sub NtpCodeCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim Query As String = ""

        If Me._dataTable Is Nothing Then Exit Sub
        If Me._dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
            '존재하지 않음
        Else
            ' Only the type of ntpc_code is tested. When it is not VARCHAR(20), ntpc_code and
            ' ntpc_yscode are both modified in one statement, so ntpc_yscode is never checked on
            ' its own.
            If Me.FieldTypeExist(DbName, tbName, "ntpc_code", "VARCHAR(20)") = False Then
                Query = " ALTER TABLE " & tbName & " "
                Query += " MODIFY ntpc_code VARCHAR(20) NOT NULL, "
                ' Both columns become NOT NULL here, while the CREATE path below declares them
                ' with only DEFAULT ''.
                Query += " MODIFY ntpc_yscode VARCHAR(20) NOT NULL "
                Me.DB_EXECUTE(myCon, Query, DbName)
            End If

            Exit Sub
        End If

        Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        ' ntpc_section and ntpc_dup are NOT NULL because together they form the primary key.
        Query += " ntpc_section VARCHAR(2) NOT NULL, "
        Query += " ntpc_dup INTEGER NOT NULL, "
        Query += " ntpc_sectionname VARCHAR(80) DEFAULT '', "
        Query += " ntpc_code VARCHAR(20) DEFAULT '', "
        Query += " ntpc_myung VARCHAR(80) DEFAULT '', "
        Query += " ntpc_feedback VARCHAR(1) DEFAULT '0', "
        Query += " ntpc_yscode VARCHAR(20) DEFAULT '', "
        Query += " ntpc_ysmyung VARCHAR(80) DEFAULT '', "
        Query += " ntpc_count INTEGER DEFAULT 0, "
        Query += " ntpc_username VARCHAR(20) DEFAULT '', "
        Query += " ntpc_etc1 VARCHAR(255) DEFAULT '', "
        Query += " ntpc_etc2 VARCHAR(255) DEFAULT '', "
        Query += " ntpc_etc3 VARCHAR(255) DEFAULT '', "
        Query += " ntpc_etc4 VARCHAR(255) DEFAULT '', "
        Query += " ntpc_etc5 VARCHAR(255) DEFAULT '', "
        Query += " PRIMARY KEY ( ntpc_section, ntpc_dup )) "

        If WSREC.DBEtc = "4" Then  'MariaDB 설정 추가
            Me._dbEngineService.AppendEngineQuery(Query)
        End If

        Me.DB_EXECUTE(myCon, Query, DbName)

    End Sub

    ''' <summary>
    ''' Creates the nnh table when unlisted. Like NtpCreate it never alters an existing table, so
    ''' columns later added to this list reach only newly created tables.
    ''' </summary>
    Public Sub NsNHCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim Query As String = ""

        If Me._dataTable Is Nothing Then Exit Sub
        If Me._dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
            '존재하지 않음
        Else
            Exit Sub
        End If

        Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        Query += " nnh_auto BIGINT NOT NULL AUTO_INCREMENT, "
        Query += " nnh_itauto BIGINT NOT NULL, "
        ' nnh_ibymd is NOT NULL here, whereas ntp_ibymd in NtpCreate only defaults to ''.
        Query += " nnh_ibymd VARCHAR(8) NOT NULL, "
        Query += " nnh_ymd VARCHAR(8) NOT NULL, "
        Query += " nnh_check VARCHAR(1) DEFAULT '', "
        Query += " nnh_saup VARCHAR(2) DEFAULT '', "
        Query += " nnh_chart VARCHAR(8) DEFAULT '', "
        Query += " nnh_yuhyung CHAR(2) DEFAULT '', "
        Query += " nnh_jinchal VARCHAR(2) DEFAULT '', "
        Query += " nnh_bscode VARCHAR(13) DEFAULT '', "
        Query += " nnh_suname VARCHAR(50) DEFAULT '', "
        Query += " nnh_nai VARCHAR(3) DEFAULT '', "
        Query += " nnh_sex VARCHAR(1) DEFAULT '', "
        Query += " nnh_jumin VARCHAR(48) DEFAULT '', "
        Query += " nnh_tel VARCHAR(13) DEFAULT '', "
        Query += " nnh_juso VARCHAR(100) DEFAULT '', "
        ' Many columns come in pairs: a VARCHAR(1) column defaulting to '0' plus a VARCHAR(255)
        ' column with the same name and a "text" suffix, such as nnh_gyungro and nnh_gyungrotext.
        Query += " nnh_gyungro VARCHAR(1) DEFAULT '0', "
        Query += " nnh_gyungrotext VARCHAR(255) DEFAULT '', "
        Query += " nnh_bohoja VARCHAR(1) DEFAULT '0', "
        Query += " nnh_bohojatext VARCHAR(255) DEFAULT '', "
        Query += " nnh_occupation VARCHAR(255) DEFAULT '', "
        Query += " nnh_background VARCHAR(255) DEFAULT '', "
        Query += " nnh_religion VARCHAR(255) DEFAULT '', "
        Query += " nnh_hobby VARCHAR(255) DEFAULT '', "
        Query += " nnh_married VARCHAR(255) DEFAULT '', "
        Query += " nnh_riches VARCHAR(255) DEFAULT '', "
        Query += " nnh_sleep VARCHAR(255) DEFAULT '', "
        Query += " nnh_intake VARCHAR(255) DEFAULT '', "
        Query += " nnh_outtake VARCHAR(255) DEFAULT '', "
        Query += " nnh_likes VARCHAR(255) DEFAULT '', "
        Query += " nnh_kita VARCHAR(255) DEFAULT '', "
        Query += " nnh_bp VARCHAR(20) DEFAULT '', "
        Query += " nnh_temperature VARCHAR(10) DEFAULT '', "
        Query += " nnh_pulse VARCHAR(10) DEFAULT '', "
        Query += " nnh_weight VARCHAR(10) DEFAULT '', "
        Query += " nnh_height VARCHAR(10) DEFAULT '', "
        Query += " nnh_cause VARCHAR(255) DEFAULT '', "
        Query += " nnh_sgigan VARCHAR(8) DEFAULT '', "
        Query += " nnh_egigan VARCHAR(8) DEFAULT '', "
        Query += " nnh_outtreat VARCHAR(255) DEFAULT '', "
        Query += " nnh_inhospital VARCHAR(255) DEFAULT '', "
        Query += " nnh_incount VARCHAR(5) DEFAULT '', "
        Query += " nnh_yoyang VARCHAR(255) DEFAULT '', "
        Query += " nnh_yocount VARCHAR(5) DEFAULT '', "
        Query += " nnh_hsk VARCHAR(1) DEFAULT '0', "
        Query += " nnh_skmyung VARCHAR(255) DEFAULT '', "
        Query += " nnh_diathesis VARCHAR(1) DEFAULT '0', "
        Query += " nnh_diathesistext VARCHAR(255) DEFAULT '', "
        Query += " nnh_familyhis VARCHAR(1) DEFAULT '0', "
        Query += " nnh_familyhistext VARCHAR(255) DEFAULT '', "
        Query += " nnh_forecharacter VARCHAR(255) DEFAULT '', "
        Query += " nnh_familyrelation VARCHAR(255) DEFAULT '', "
        Query += " nnh_sanitation VARCHAR(1) DEFAULT '0', "
        Query += " nnh_sanitationtext VARCHAR(255) DEFAULT '', "
        Query += " nnh_conduct VARCHAR(1) DEFAULT '0', "
        Query += " nnh_conducttext VARCHAR(255) DEFAULT '', "
        Query += " nnh_posture VARCHAR(1) DEFAULT '0', "
        Query += " nnh_posturetext VARCHAR(255) DEFAULT '', "
        Query += " nnh_emotion VARCHAR(1) DEFAULT '0', "
        Query += " nnh_emotiontext VARCHAR(255) DEFAULT '', "
        Query += " nnh_friendship VARCHAR(1) DEFAULT '0', "
        Query += " nnh_friendshiptext VARCHAR(255) DEFAULT '', "
        Query += " nnh_purpose VARCHAR(1) DEFAULT '0', "
        Query += " nnh_purposetext VARCHAR(255) DEFAULT '', "
        Query += " nnh_delution VARCHAR(1) DEFAULT '0', "
        Query += " nnh_delutiontext VARCHAR(255) DEFAULT '', "
        Query += " nnh_auditory VARCHAR(1) DEFAULT '0', "
        Query += " nnh_auditorytext VARCHAR(255) DEFAULT '', "
        Query += " nnh_recognize VARCHAR(1) DEFAULT '0', "
        Query += " nnh_recognizetext VARCHAR(255) DEFAULT '', "
        Query += " nnh_actuality VARCHAR(1) DEFAULT '0', "
        Query += " nnh_actualitytext VARCHAR(255) DEFAULT '', "
        Query += " nnh_prognosis VARCHAR(1) DEFAULT '0', "
        Query += " nnh_prognosistext VARCHAR(255) DEFAULT '', "
        Query += " nnh_protector VARCHAR(1) DEFAULT '0', "
        Query += " nnh_protectortext VARCHAR(255) DEFAULT '', "
        Query += " nnh_skrecognize VARCHAR(1) DEFAULT '0', "
        Query += " nnh_skrecognizetext VARCHAR(255) DEFAULT '', "
        Query += " nnh_future VARCHAR(255) DEFAULT '', "
        ' nnh_incheck0 through nnh_incheck9 are ten one-character columns, each defaulting to '0'.
        Query += " nnh_incheck0 VARCHAR(1) DEFAULT '0', "
        Query += " nnh_incheck1 VARCHAR(1) DEFAULT '0', "
        Query += " nnh_incheck2 VARCHAR(1) DEFAULT '0', "
        Query += " nnh_incheck3 VARCHAR(1) DEFAULT '0', "
        Query += " nnh_incheck4 VARCHAR(1) DEFAULT '0', "
        Query += " nnh_incheck5 VARCHAR(1) DEFAULT '0', "
        Query += " nnh_incheck6 VARCHAR(1) DEFAULT '0', "
        Query += " nnh_incheck7 VARCHAR(1) DEFAULT '0', "
        Query += " nnh_incheck8 VARCHAR(1) DEFAULT '0', "
        Query += " nnh_incheck9 VARCHAR(1) DEFAULT '0', "
        ' The acheck, bcheck, ccheck and dcheck groups have four numbered VARCHAR(20) columns
        ' each. The echeck group adds an unnumbered nnh_echeck to its four.
        Query += " nnh_acheck1 VARCHAR(20) DEFAULT '', "
        Query += " nnh_acheck2 VARCHAR(20) DEFAULT '', "
        Query += " nnh_acheck3 VARCHAR(20) DEFAULT '', "
        Query += " nnh_acheck4 VARCHAR(20) DEFAULT '', "
        Query += " nnh_bcheck1 VARCHAR(20) DEFAULT '', "
        Query += " nnh_bcheck2 VARCHAR(20) DEFAULT '', "
        Query += " nnh_bcheck3 VARCHAR(20) DEFAULT '', "
        Query += " nnh_bcheck4 VARCHAR(20) DEFAULT '', "
        Query += " nnh_ccheck1 VARCHAR(20) DEFAULT '', "
        Query += " nnh_ccheck2 VARCHAR(20) DEFAULT '', "
        Query += " nnh_ccheck3 VARCHAR(20) DEFAULT '', "
        Query += " nnh_ccheck4 VARCHAR(20) DEFAULT '', "
        Query += " nnh_dcheck1 VARCHAR(20) DEFAULT '', "
        Query += " nnh_dcheck2 VARCHAR(20) DEFAULT '', "
        Query += " nnh_dcheck3 VARCHAR(20) DEFAULT '', "
        Query += " nnh_dcheck4 VARCHAR(20) DEFAULT '', "
        Query += " nnh_echeck VARCHAR(20) DEFAULT '', "
        Query += " nnh_echeck1 VARCHAR(20) DEFAULT '', "
        Query += " nnh_echeck2 VARCHAR(20) DEFAULT '', "
        Query += " nnh_echeck3 VARCHAR(20) DEFAULT '', "
        Query += " nnh_echeck4 VARCHAR(20) DEFAULT '', "
        Query += " nnh_bohojasign VARCHAR(20) DEFAULT '', "
        Query += " nnh_nurse VARCHAR(20) DEFAULT '', "
        ' nnh_nursesign is MEDIUMBLOB and is NULL when not supplied. Note that nnh_nurse is
        ' VARCHAR(20) here, while ntp_nurse is VARCHAR(255).
        Query += " nnh_nursesign MEDIUMBLOB, "
        Query += " nnh_username VARCHAR(20) DEFAULT '', "
        Query += " nnh_etc1 VARCHAR(255) DEFAULT '', "
        Query += " nnh_etc2 VARCHAR(255) DEFAULT '', "
        Query += " nnh_etc3 VARCHAR(255) DEFAULT '', "
        Query += " nnh_etc4 VARCHAR(255) DEFAULT '', "
        Query += " nnh_etc5 VARCHAR(255) DEFAULT '', "
        Query += " PRIMARY KEY ( nnh_auto ), "
        ' There are two secondary indexes: ibnsindex leads with nnh_itauto and nnhindex leads with
        ' nnh_saup. A query filtering on either leading column can use one of them.
        Query += " INDEX ibnsindex ( nnh_itauto, nnh_ibymd, nnh_ymd, nnh_check ), "
        Query += " INDEX nnhindex ( nnh_saup, nnh_chart, nnh_yuhyung, nnh_jinchal, nnh_suname, nnh_jumin )) "
        ' As in the other Subs, the engine hook sees only the finished statement text, just before
        ' execution.
        If WSREC.DBEtc = "4" Then  'MariaDB 설정 추가
            Me._dbEngineService.AppendEngineQuery(Query)
        End If

        Me.DB_EXECUTE(myCon, Query, DbName)

    End Sub

    ''' <summary>
    ''' Creates the pet table when unlisted and otherwise leaves it alone. pet_ibymd is VARCHAR(13),
    ''' wider than the VARCHAR(8) used for pet_ymd.
    ''' </summary>
    Public Sub SspetCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim Query As String = ""

        If Me._dataTable Is Nothing Then Exit Sub
        If Me._dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
            '존재하지 않음
        Else
            Exit Sub
        End If

        Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        Query += " pet_auto BIGINT NOT NULL AUTO_INCREMENT, "
        Query += " pet_itauto BIGINT NOT NULL, "
        Query += " pet_ymd VARCHAR(8) NOT NULL, "
        Query += " pet_chart VARCHAR(8) NOT NULL, "
        Query += " pet_yuhyung CHAR(2) NOT NULL, "
        Query += " pet_suname VARCHAR(50) NOT NULL, "
        Query += " pet_check CHAR(1) DEFAULT '', "
        Query += " pet_nai VARCHAR(3) DEFAULT '', "
        Query += " pet_sex VARCHAR(1) DEFAULT '', "
        Query += " pet_jumin VARCHAR(48) DEFAULT '', "
        Query += " pet_jinchal VARCHAR(2) DEFAULT '', "
        Query += " pet_tel VARCHAR(13) DEFAULT '', "
        Query += " pet_bs VARCHAR(13) DEFAULT '', "
        Query += " pet_juso VARCHAR(100) DEFAULT '', "
        Query += " pet_ibymd VARCHAR(13) DEFAULT '', "
        ' The TEXT columns get no DEFAULT clause, so omitted values are stored as NULL.
        Query += " pet_jindan TEXT , "
        Query += " pet_Jungsang TEXT , "
        Query += " pet_sayu TEXT , "
        ' pet_ctime has neither NOT NULL nor DEFAULT, so it is NULL when omitted, unlike the
        ' neighbouring VARCHAR columns that default to ''.
        Query += " pet_ctime VARCHAR(8) , "
        Query += " pet_jisija VARCHAR(50) DEFAULT '', "
        Query += " pet_suhengja VARCHAR(50) DEFAULT '', "
        Query += " pet_username VARCHAR(20) DEFAULT '', "
        Query += " pet_sign VARCHAR(100) DEFAULT '', "
        Query += " pet_etc1 VARCHAR(255) DEFAULT '', "
        Query += " pet_etc2 VARCHAR(255) DEFAULT '', "
        Query += " pet_etc3 VARCHAR(255) DEFAULT '', "
        Query += " pet_etc4 VARCHAR(255) DEFAULT '', "
        Query += " pet_etc5 VARCHAR(255) DEFAULT '', "
        Query += " PRIMARY KEY ( pet_auto ), "
        ' petindex spans seven columns, starting with pet_ymd and pet_chart. Only lookups that
        ' constrain pet_ymd first can use it fully.
        Query += " INDEX petindex ( pet_ymd, pet_chart, pet_yuhyung, pet_suname, pet_jumin, pet_jinchal,  pet_ibymd ))"
        If WSREC.DBEtc = "4" Then  'MariaDB 설정 추가
            Me._dbEngineService.AppendEngineQuery(Query)
        End If
        Me.DB_EXECUTE(myCon, Query, DbName)

    End Sub

    ''' <summary>
    ''' Creates the ss table keyed by (ss_gubun, ss_code). On an existing listed table, it widens
    ''' ss_code to VARCHAR(20) when FieldTypeExist reports another type.
    ''' </summary>
    Public Sub SsCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim Query As String = ""

        If Me._dataTable Is Nothing Then Exit Sub
        If Me._dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
            '존재하지 않음
        Else
            If Me.FieldTypeExist(DbName, tbName, "ss_code", "VARCHAR(20)") = False Then
                Query = " ALTER TABLE " & tbName & " "
                ' Unlike NtpsCreate, the CREATE path here also declares ss_code NOT NULL, so both
                ' paths agree on nullability.
                Query += " MODIFY ss_code VARCHAR(20) NOT NULL "
                Me.DB_EXECUTE(myCon, Query, DbName)
            End If

            Exit Sub
        End If

        Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        Query += " ss_gubun VARCHAR(2) NOT NULL, "
        Query += " ss_gubunmyung VARCHAR(255) DEFAULT '', "
        Query += " ss_code VARCHAR(20) NOT NULL, "
        Query += " ss_myung TEXT , "
        ' ss_username is VARCHAR(8), narrower than the VARCHAR(20) username columns of the other
        ' tables, so longer values do not fit.
        Query += " ss_username VARCHAR(8) DEFAULT '', "
        Query += " ss_etc1 VARCHAR(255) DEFAULT '', "
        Query += " ss_etc2 VARCHAR(255) DEFAULT '', "
        Query += " ss_etc3 VARCHAR(255) DEFAULT '', "
        Query += " ss_etc4 VARCHAR(255) DEFAULT '', "
        Query += " ss_etc5 VARCHAR(255) DEFAULT '', "
        ' ss_code belongs to the primary key, so widening it through the ALTER above also widens
        ' the key.
        Query += " PRIMARY KEY ( ss_gubun, ss_code )) "
        If WSREC.DBEtc = "4" Then  'MariaDB 설정 추가
            Me._dbEngineService.AppendEngineQuery(Query)
        End If
        Me.DB_EXECUTE(myCon, Query, DbName)

    End Sub

    ''' <summary>
    ''' Creates the gan table when unlisted. Its columns match the pet and fam tables from the key
    ''' through gan_ibymd and differ only in the three TEXT columns that follow.
    ''' </summary>
    Public Sub SsganCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim Query As String = ""

        If Me._dataTable Is Nothing Then Exit Sub
        If Me._dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
            '존재하지 않음
        Else
            Exit Sub
        End If

        Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        Query += " gan_auto BIGINT NOT NULL AUTO_INCREMENT, "
        Query += " gan_itauto BIGINT NOT NULL, "
        Query += " gan_ymd VARCHAR(8) NOT NULL, "
        Query += " gan_chart VARCHAR(8) NOT NULL, "
        Query += " gan_yuhyung CHAR(2) NOT NULL, "
        Query += " gan_suname VARCHAR(50) NOT NULL, "
        Query += " gan_check CHAR(1) DEFAULT '', "
        Query += " gan_nai VARCHAR(3) DEFAULT '', "
        Query += " gan_sex VARCHAR(1) DEFAULT '', "
        Query += " gan_jumin VARCHAR(48) DEFAULT '', "
        Query += " gan_jinchal VARCHAR(2) DEFAULT '', "
        Query += " gan_tel VARCHAR(13) DEFAULT '', "
        Query += " gan_bs VARCHAR(13) DEFAULT '', "
        Query += " gan_juso VARCHAR(100) DEFAULT '', "
        Query += " gan_ibymd VARCHAR(13) DEFAULT '', "
        ' These TEXT columns have no DEFAULT and hold NULL when an insert omits them.
        Query += " gan_sang TEXT , "
        Query += " gan_kyung TEXT , "
        Query += " gan_iya TEXT , "
        Query += " gan_username VARCHAR(20) DEFAULT '', "
        Query += " gan_etc1 VARCHAR(255) DEFAULT '', "
        Query += " gan_etc2 VARCHAR(255) DEFAULT '', "
        Query += " gan_etc3 VARCHAR(255) DEFAULT '', "
        Query += " gan_etc4 VARCHAR(255) DEFAULT '', "
        Query += " gan_etc5 VARCHAR(255) DEFAULT '', "
        Query += " PRIMARY KEY ( gan_auto ), "
        ' ganindex mirrors the seven-column shape of petindex and famindex, leading with gan_ymd.
        Query += " INDEX ganindex ( gan_ymd, gan_chart, gan_yuhyung, gan_suname, gan_jumin, gan_jinchal,  gan_ibymd ))"
        If WSREC.DBEtc = "4" Then  'MariaDB 설정 추가
            Me._dbEngineService.AppendEngineQuery(Query)
        End If
        Me.DB_EXECUTE(myCon, Query, DbName)

    End Sub

    ''' <summary>
    ''' Creates the fam table when unlisted. It uses the same leading columns and seven-column index
    ''' shape as pet and gan, followed by two TEXT columns.
    ''' </summary>
    Public Sub SsfamCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim Query As String = ""

        If Me._dataTable Is Nothing Then Exit Sub
        If Me._dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
            '존재하지 않음
        Else
            Exit Sub
        End If

        Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        Query += " fam_auto BIGINT NOT NULL AUTO_INCREMENT, "
        Query += " fam_itauto BIGINT NOT NULL, "
        Query += " fam_ymd VARCHAR(8) NOT NULL, "
        Query += " fam_chart VARCHAR(8) NOT NULL, "
        Query += " fam_yuhyung CHAR(2) NOT NULL, "
        Query += " fam_suname VARCHAR(50) NOT NULL, "
        Query += " fam_check CHAR(1) DEFAULT '', "
        Query += " fam_nai VARCHAR(3) DEFAULT '', "
        Query += " fam_sex VARCHAR(1) DEFAULT '', "
        Query += " fam_jumin VARCHAR(48) DEFAULT '', "
        Query += " fam_jinchal VARCHAR(2) DEFAULT '', "
        Query += " fam_tel VARCHAR(13) DEFAULT '', "
        Query += " fam_bs VARCHAR(13) DEFAULT '', "
        Query += " fam_juso VARCHAR(100) DEFAULT '', "
        Query += " fam_ibymd VARCHAR(13) DEFAULT '', "
        ' fam_cham and fam_chi are TEXT with no DEFAULT, so they are NULL unless supplied.
        Query += " fam_cham TEXT , "
        Query += " fam_chi TEXT , "
        Query += " fam_username VARCHAR(20) DEFAULT '', "
        Query += " fam_etc1 VARCHAR(255) DEFAULT '', "
        Query += " fam_etc2 VARCHAR(255) DEFAULT '', "
        Query += " fam_etc3 VARCHAR(255) DEFAULT '', "
        Query += " fam_etc4 VARCHAR(255) DEFAULT '', "
        Query += " fam_etc5 VARCHAR(255) DEFAULT '', "
        Query += " PRIMARY KEY ( fam_auto ), "
        ' famindex is named per table like petindex and ganindex, and it leads with fam_ymd.
        Query += " INDEX famindex ( fam_ymd, fam_chart, fam_yuhyung, fam_suname, fam_jumin, fam_jinchal,  fam_ibymd ))"
        If WSREC.DBEtc = "4" Then  'MariaDB 설정 추가
            Me._dbEngineService.AppendEngineQuery(Query)
        End If
        Me.DB_EXECUTE(myCon, Query, DbName)

    End Sub

    ''' <summary>
    ''' Creates the jip table when unlisted. It lacks the suname/jumin/tel column block of the other
    ''' tables. Its jip_jinchal is VARCHAR(50) NOT NULL, against VARCHAR(2) elsewhere.
    ''' </summary>
    Public Sub SsjipCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim Query As String = ""

        If Me._dataTable Is Nothing Then Exit Sub
        If Me._dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
            '존재하지 않음
        Else
            Exit Sub
        End If

        Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        Query += " jip_auto BIGINT NOT NULL AUTO_INCREMENT, "
        Query += " jip_itauto BIGINT NOT NULL, "
        Query += " jip_jinchal VARCHAR(50) NOT NULL, "
        Query += " jip_ymd VARCHAR(8) NOT NULL, "
        ' jip_bd is required and, being part of jipindex, every row must carry a value for it.
        Query += " jip_bd VARCHAR(255) NOT NULL, "
        Query += " jip_dymd VARCHAR(8) NOT NULL, "
        ' jip_time is VARCHAR(4), compared with VARCHAR(6) for ntps_time.
        Query += " jip_time VARCHAR(4) DEFAULT '', "
        Query += " jip_jangso TEXT , "
        Query += " jip_cham TEXT , "
        ' jip_chart is TEXT rather than the VARCHAR(8) chart columns used elsewhere, and it is not
        ' part of jipindex.
        Query += " jip_chart TEXT , "
        Query += " jip_neyong TEXT , "
        Query += " jip_check CHAR(1) DEFAULT '', "
        Query += " jip_username VARCHAR(20) DEFAULT '', "
        Query += " jip_etc1 VARCHAR(255) DEFAULT '', "
        Query += " jip_etc2 VARCHAR(255) DEFAULT '', "
        Query += " jip_etc3 VARCHAR(255) DEFAULT '', "
        Query += " jip_etc4 VARCHAR(255) DEFAULT '', "
        Query += " jip_etc5 VARCHAR(255) DEFAULT '', "
        Query += " PRIMARY KEY ( jip_auto ), "
        ' jipindex covers only jip_ymd, jip_jinchal and jip_bd, in that order.
        Query += " INDEX jipindex ( jip_ymd, jip_jinchal, jip_bd))"
        If WSREC.DBEtc = "4" Then  'MariaDB 설정 추가
            Me._dbEngineService.AppendEngineQuery(Query)
        End If
        ' DbName both qualifies the CREATE statement and is handed to DB_EXECUTE, as in the other
        ' Subs.
        Me.DB_EXECUTE(myCon, Query, DbName)

    End Sub

End Class
