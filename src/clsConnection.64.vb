' Brings a set of MySQL tables up to the expected layout: each Sub either creates its table from
' scratch or adds the columns and keys that an existing copy lacks. Every Sub follows the same
' path. If _dataTable is Nothing it does nothing. If _dataTable has a row whose 데이터베이스 and 테이블명
' match DbName and tbName, it runs only the guarded ALTER steps and exits. Otherwise it builds a
' CREATE TABLE IF NOT EXISTS statement, passes it to _dbEngineService.AppendEngineQuery when
' WSREC.DBEtc is "4", and executes it through DB_EXECUTE on the given connection.
Option Strict Off
Option Explicit On

Imports MySql.Data.MySqlClient
Imports syviRex.clsConnection.TABLENAMES
Imports ConvenientLib.CsAsc
Imports ConvenientLib.CsRecord
Imports ConvenientLib.CsString
Imports cspVarSetup.clsVarSetup
Imports System.Runtime.InteropServices.Marshal
Imports System.Math

Partial Public Class clsConnection

    ''' <summary>
    ''' Creates or migrates the drr_ table. The migration runs in three ALTER groups, each guarded
    ''' by one FieldExist check. The groups must run in order, because the second places drr_drgname
    ''' after drr_drgcode, which the first group adds.
    ''' </summary>
    Private Sub DRGReportCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim qry As String = ""

        ' A Nothing _dataTable falls to the Exit Sub at the bottom of this If, so neither ALTER
        ' nor CREATE runs without it.
        If Not _dataTable Is Nothing Then
            With _dataTable
                ' The empty Then branch is intentional: no matching row means the code skips the
                ' migrations and drops through to the CREATE TABLE below. One or more matching
                ' rows send it into the ALTER branch instead.
                If .Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
                Else
                    ' The whole group of nine columns plus the index is keyed on drr_addcode1
                    ' alone. The group is therefore treated as present or absent as a unit, and
                    ' only one ALTER statement adds all of it.
                    If FieldExist(DbName, tbName, "drr_addcode1") = False Then
                        ' Each ADD below places its column directly after drr_nurse, so a later
                        ' clause lands ahead of an earlier one. Listing them from drr_optime's
                        ' neighbours down to drr_drgcode makes the final order drr_nurse,
                        ' drr_drgcode, drr_addcode1 … drr_addcode5, drr_weight, drr_respiration,
                        ' which matches the CREATE TABLE layout.
                        qry = " ALTER TABLE " & DbName & "." & tbName & " "
                        qry = qry & " ADD drr_optime VARCHAR(5) NOT NULL AFTER drr_opymd, "
                        qry = qry & " ADD drr_respiration VARCHAR(5) NOT NULL AFTER drr_nurse, "
                        qry = qry & " ADD drr_weight VARCHAR(5) NOT NULL AFTER drr_nurse, "
                        qry = qry & " ADD drr_addcode5 VARCHAR(5) NOT NULL AFTER drr_nurse, "
                        qry = qry & " ADD drr_addcode4 VARCHAR(5) NOT NULL AFTER drr_nurse, "
                        qry = qry & " ADD drr_addcode3 VARCHAR(5) NOT NULL AFTER drr_nurse, "
                        qry = qry & " ADD drr_addcode2 VARCHAR(5) NOT NULL AFTER drr_nurse, "
                        qry = qry & " ADD drr_addcode1 VARCHAR(5) NOT NULL AFTER drr_nurse, "
                        qry = qry & " ADD drr_drgcode VARCHAR(9) NOT NULL AFTER drr_nurse, "
                        ' This adds the same emrdrrindex that the CREATE TABLE defines, so a
                        ' migrated table and a newly created one end up with matching indexes.
                        qry = qry & " ADD INDEX emrdrrindex ( drr_saup, drr_chart, drr_yuhyung, drr_ibymd, drr_startymd, drr_dc ) "
                        Call DB_EXECUTE(myCon, qry, DbName)
                    End If
                    If FieldExist(DbName, tbName, "drr_drgname") = False Then
                        ' This group and the next name the table by tbName alone, while the first
                        ' group qualifies it with DbName.
                        qry = " ALTER TABLE " & tbName & " "
                        qry = qry & " ADD drr_drgname VARCHAR(255) NOT NULL AFTER drr_drgcode, "
                        qry = qry & " ADD drr_exceptindex VARCHAR(1) NOT NULL DEFAULT '0', "
                        qry = qry & " ADD drr_etc6 VARCHAR(255) NOT NULL, "
                        qry = qry & " ADD drr_etc7 VARCHAR(255) NOT NULL, "
                        qry = qry & " ADD drr_etc8 VARCHAR(255) NOT NULL, "
                        qry = qry & " ADD drr_etc9 VARCHAR(255) NOT NULL, "
                        qry = qry & " ADD drr_etc10 VARCHAR(255) NOT NULL "
                        Call DB_EXECUTE(myCon, qry, DbName)
                    End If
                    ' Create 시력
                    If FieldExist(DbName, tbName, "drr_r_turbid") = False Then
                        ' The six eye-related columns are keyed on drr_r_turbid and appended at
                        ' the end of the table with no AFTER clause.
                        qry = " ALTER TABLE " & tbName & " "
                        qry = qry & " ADD drr_r_turbid VARCHAR(40) NOT NULL, "
                        qry = qry & " ADD drr_r_reason VARCHAR(80) NOT NULL, "
                        qry = qry & " ADD drr_l_turbid VARCHAR(40) NOT NULL, "
                        qry = qry & " ADD drr_l_reason VARCHAR(80) NOT NULL, "
                        qry = qry & " ADD drr_life_effect VARCHAR(1) NOT NULL DEFAULT '0', "
                        qry = qry & " ADD drr_effect_reason VARCHAR(80) NOT NULL "
                        Call DB_EXECUTE(myCon, qry, DbName)
                    End If
                    ' After the migrations the Sub always returns, so an existing table never
                    ' reaches the CREATE statement.
                    Exit Sub
                End If
            End With
        Else
            Exit Sub
        End If

        ' The column list here already contains every column the ALTER groups above add. A newly
        ' created table therefore needs no migration on its next pass.
        qry = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        qry = qry & " drr_auto BIGINT NOT NULL AUTO_INCREMENT, "
        qry = qry & " drr_ymd VARCHAR(8) NOT NULL, "
        qry = qry & " drr_saup VARCHAR(2) NOT NULL, "
        qry = qry & " drr_chart VARCHAR(8) NOT NULL, "
        qry = qry & " drr_yuhyung VARCHAR(2) NOT NULL, "
        qry = qry & " drr_fibymd VARCHAR(8) NOT NULL, " '최초입원일 
        qry = qry & " drr_ibymd VARCHAR(8) NOT NULL, " '병동입원일 
        qry = qry & " drr_teymd VARCHAR(8) NOT NULL, " '퇴원일 
        qry = qry & " drr_startymd VARCHAR(8) NOT NULL, "
        qry = qry & " drr_yoyangkiho VARCHAR(8) NOT NULL, "
        qry = qry & " drr_suname VARCHAR(50) NOT NULL, "
        qry = qry & " drr_sex VARCHAR(1) NOT NULL, "
        qry = qry & " drr_nai VARCHAR(3) NOT NULL, "
        qry = qry & " drr_jumin VARCHAR(48) NOT NULL, "
        qry = qry & " drr_byungsil VARCHAR(15) NOT NULL, "
        qry = qry & " drr_opymd VARCHAR(8) NOT NULL, " '수술년월일 
        qry = qry & " drr_optime VARCHAR(5) NOT NULL, " '수술시간 
        qry = qry & " drr_skcode VARCHAR(8) NOT NULL, "
        qry = qry & " drr_skcode1 VARCHAR(8) NOT NULL, "
        qry = qry & " drr_skcode2 VARCHAR(8) NOT NULL, "
        qry = qry & " drr_skcode3 VARCHAR(8) NOT NULL, "
        qry = qry & " drr_1_1 TINYINT NOT NULL ," '진단
        qry = qry & " drr_1_1_1 TINYINT NOT NULL, "
        qry = qry & " drr_2_1_1 TINYINT NOT NULL, "
        qry = qry & " drr_2_1_2 TINYINT NOT NULL, "
        qry = qry & " drr_2_1_3 TINYINT NOT NULL, "
        qry = qry & " drr_2_1_4 TINYINT NOT NULL, "  '병리검사
        qry = qry & " drr_2_1_4_1 VARCHAR(1) NOT NULL, "
        qry = qry & " drr_2_1_4_2 TINYINT NOT NULL, "
        qry = qry & " drr_2_2 TINYINT NOT NULL, "  '영상검사
        qry = qry & " drr_2_3 TINYINT NOT NULL, "  '약제 T:비급여
        qry = qry & " drr_2_3_1 TINYINT NOT NULL, "  '주사제
        qry = qry & " drr_2_3_2 TINYINT NOT NULL, "  '마취제
        qry = qry & " drr_2_4 TINYINT NOT NULL, "  '검체검사
        qry = qry & " drr_3_1 TINYINT NOT NULL, "
        qry = qry & " drr_3_1_1 TINYINT NOT NULL, "
        qry = qry & " drr_3_2_1 TINYINT NOT NULL, "
        qry = qry & " drr_3_2_2 TINYINT NOT NULL, "  '외래마약
        qry = qry & " drr_3_2_3 TINYINT NOT NULL, "  '외래약
        qry = qry & " drr_3_2_4 TINYINT NOT NULL, "  '외래주사
        qry = qry & " drr_3_2_5 TINYINT NOT NULL, "  '내시경
        qry = qry & " drr_3_2_6 TINYINT NOT NULL, "  '수혈
        qry = qry & " drr_nurse VARCHAR(20) NOT NULL, " ' 담당간호사확인
        qry = qry & " drr_drgcode VARCHAR(9) NOT NULL, "
        qry = qry & " drr_drgname VARCHAR(255) NOT NULL, "
        qry = qry & " drr_addcode1 VARCHAR(5) NOT NULL, "
        qry = qry & " drr_addcode2 VARCHAR(5) NOT NULL, "
        qry = qry & " drr_addcode3 VARCHAR(5) NOT NULL, "
        qry = qry & " drr_addcode4 VARCHAR(5) NOT NULL, "
        qry = qry & " drr_addcode5 VARCHAR(5) NOT NULL, "
        qry = qry & " drr_weight VARCHAR(5) NOT NULL, "
        qry = qry & " drr_respiration VARCHAR(5) NOT NULL, "
        qry = qry & " drr_dc VARCHAR(1) NOT NULL DEFAULT '0', "
        qry = qry & " drr_indate VARCHAR(20) DEFAULT '', "
        qry = qry & " drr_update VARCHAR(20) DEFAULT '', "
        qry = qry & " drr_dcdate VARCHAR(20) DEFAULT '', "
        qry = qry & " drr_inuser VARCHAR(20) NOT NULL, "
        qry = qry & " drr_upuser VARCHAR(20) NOT NULL, "
        qry = qry & " drr_dcuser VARCHAR(20) NOT NULL, "
        qry = qry & " drr_insign MEDIUMBLOB, "
        qry = qry & " drr_upsign MEDIUMBLOB, "
        qry = qry & " drr_dcsign MEDIUMBLOB, "
        qry = qry & " drr_incert TEXT, "
        qry = qry & " drr_upcert TEXT, "
        qry = qry & " drr_dccert TEXT, "
        qry = qry & " drr_mt036 TEXT, "
        qry = qry & " drr_etc1 VARCHAR(255) NOT NULL, "
        qry = qry & " drr_etc2 VARCHAR(255) NOT NULL, "
        qry = qry & " drr_etc3 VARCHAR(255) NOT NULL, "
        qry = qry & " drr_etc4 VARCHAR(255) NOT NULL, "
        qry = qry & " drr_etc5 VARCHAR(255) NOT NULL, "
        qry = qry & " drr_exceptindex VARCHAR(1) NOT NULL DEFAULT '0', "
        qry = qry & " drr_etc6 VARCHAR(255) NOT NULL, "
        qry = qry & " drr_etc7 VARCHAR(255) NOT NULL, "
        qry = qry & " drr_etc8 VARCHAR(255) NOT NULL, "
        qry = qry & " drr_etc9 VARCHAR(255) NOT NULL, "
        qry = qry & " drr_etc10 VARCHAR(255) NOT NULL, "
        qry = qry & " drr_r_turbid VARCHAR(40) NOT NULL, "
        qry = qry & " drr_r_reason VARCHAR(80) NOT NULL, "
        qry = qry & " drr_l_turbid VARCHAR(40) NOT NULL, "
        qry = qry & " drr_l_reason VARCHAR(80) NOT NULL, "
        qry = qry & " drr_life_effect VARCHAR(1) NOT NULL DEFAULT '0', "
        qry = qry & " drr_effect_reason VARCHAR(80) NOT NULL, "
        ' drr_auto is the only primary key column. emrdrrindex is a secondary index over site,
        ' chart, type, admission date, start date and drr_dc, ending the statement with the double
        ' closing parenthesis.
        qry = qry & " PRIMARY KEY ( drr_auto ), "
        qry = qry & " INDEX emrdrrindex ( drr_saup, drr_chart, drr_yuhyung, drr_ibymd, drr_startymd, drr_dc )) "
        ' When WSREC.DBEtc is "4", the finished CREATE text is handed to
        ' _dbEngineService.AppendEngineQuery before it is executed. This Sub adds no COMMENT
        ' clause.
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(qry)

        ' IF NOT EXISTS makes a repeat call harmless if the table exists in the database but has
        ' no row in _dataTable.
        Call DB_EXECUTE(myCon, qry, DbName)

    End Sub

    ''' <summary>
    ''' Creates or migrates the di_ table, whose key is made up of di_computer, di_code and
    ''' di_index.
    ''' </summary>
    Private Sub DaegiInfoCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim qry As String = ""

        If Not _dataTable Is Nothing Then
            With _dataTable
                If .Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
                Else
                    ' If di_computer is missing, two separate ALTERs run in sequence. The column
                    ' has to be added before the new primary key can reference it.
                    If FieldExist(DbName, tbName, "di_computer") = False Then
                        qry = " ALTER TABLE " & DbName & "." & tbName & " "
                        ' FIRST puts di_computer at the front of the column list, matching its
                        ' position in the CREATE statement.
                        qry = qry & " ADD di_computer VARCHAR(40)  NOT NULL FIRST "
                        Call DB_EXECUTE(myCon, qry, DbName)
                        qry = " ALTER TABLE " & DbName & "." & tbName & " "
                        ' Dropping and re-adding the key in one statement swaps it to the
                        ' three-column form without a moment when the table has no primary key.
                        qry = qry & " DROP PRIMARY KEY, "
                        qry = qry & " ADD PRIMARY KEY ( di_computer,di_code,di_index ) "
                        Call DB_EXECUTE(myCon, qry, DbName)
                    End If
                    Exit Sub
                End If
            End With
        Else
            Exit Sub
        End If

        ' The CREATE builds the key with di_computer from the start, so only older tables pass
        ' through the migration above.
        qry = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        qry = qry & " di_computer VARCHAR(40) NOT NULL, "
        qry = qry & " di_code VARCHAR(8) NOT NULL, "
        qry = qry & " di_index INTEGER NOT NULL, "
        qry = qry & " di_value1 INTEGER DEFAULT 0, "
        qry = qry & " di_value2 TEXT, "
        qry = qry & " PRIMARY KEY( di_computer, di_code, di_index )) "
        ' The engine call receives the statement before the COMMENT clause is appended on the next
        ' line, so the text it gets has no table comment.
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(qry)
        ' COMMENT = '대기자설정' is a table option written after the closing parenthesis, and only the
        ' text passed to DB_EXECUTE carries it.
        qry = qry & " COMMENT = '대기자설정' "
        Call DB_EXECUTE(myCon, qry, DbName)

    End Sub

    ''' <summary>
    ''' Creates or migrates the nh_ table. The only migration adds three VARCHAR extension columns
    ''' and three LONGBLOB columns in one ALTER.
    ''' </summary>
    Private Sub NoticeHospCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim qry As String = ""

        If Not _dataTable Is Nothing Then
            With _dataTable
                If .Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
                Else
                    ' All six columns are added together, keyed on nh_blob1 alone.
                    If FieldExist(DbName, tbName, "nh_blob1") = False Then

                        ' This is a multi-line interpolated string, so line breaks and indentation
                        ' become whitespace inside the SQL. The table is named by tbName without
                        ' DbName.
                        qry = $"
                                ALTER TABLE {tbName}
                                ADD COLUMN nh_extension1 VARCHAR(20) NOT NULL,
                                ADD COLUMN nh_extension2 VARCHAR(20) NOT NULL,
                                ADD COLUMN nh_extension3 VARCHAR(20) NOT NULL,
                                ADD COLUMN nh_blob1 LONGBLOB,
                                ADD COLUMN nh_blob2 LONGBLOB,
                                ADD COLUMN nh_blob3 LONGBLOB"

                        Call DB_EXECUTE(myCon, qry, DbName)
                    End If
                    Exit Sub
                End If
            End With
        Else
            Exit Sub
        End If

        ' The column list includes the six columns added by the migration, so a newly created
        ' table already has them.
        qry = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        qry = qry & " nh_auto BIGINT NOT NULL AUTO_INCREMENT, "
        qry = qry & " nh_ymd VARCHAR(8) NOT NULL, "
        qry = qry & " nh_date VARCHAR(20) NOT NULL, "
        qry = qry & " nh_title VARCHAR(255) NOT NULL, "
        qry = qry & " nh_notice TEXT, "
        qry = qry & " nh_noticertf TEXT, "
        qry = qry & " nh_noticeimage MEDIUMBLOB, "
        qry = qry & " nh_file1 VARCHAR(255) NOT NULL, "
        qry = qry & " nh_file2 VARCHAR(255) NOT NULL, "
        qry = qry & " nh_file3 VARCHAR(255) NOT NULL, "
        qry = qry & " nh_etc1 VARCHAR(255) NOT NULL, "
        qry = qry & " nh_etc2 VARCHAR(255) NOT NULL, "
        ' This literal spans several source lines and ends with a comma, which lets the PRIMARY
        ' KEY clause appended next continue the column list.
        qry = qry & " nh_etc3 VARCHAR(255) NOT NULL,     
                                 nh_extension1 VARCHAR(20) NOT NULL,
                                 nh_extension2 VARCHAR(20) NOT NULL,
                                 nh_extension3 VARCHAR(20) NOT NULL,
                                 nh_blob1 LONGBLOB,
                                 nh_blob2 LONGBLOB,
                                 nh_blob3 LONGBLOB,"
        qry = qry & " PRIMARY KEY ( nh_auto ), "
        qry = qry & " INDEX ncindex ( nh_ymd , nh_title )) "
        ' AppendEngineQuery gets the statement before the COMMENT = '병원공지사항' clause is added, so
        ' only DB_EXECUTE sees the comment.
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(qry)
        qry = qry & " COMMENT = '병원공지사항' "
        Call DB_EXECUTE(myCon, qry, DbName)

    End Sub

    ''' <summary>
    ''' Creates the pi_ table only. A matching row in _dataTable ends the Sub with no migration, so
    ''' later column changes would need a guarded ALTER branch like those above.
    ''' </summary>
    Private Sub pInfoCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim qry As String = ""

        If Not _dataTable Is Nothing Then
            With _dataTable
                If .Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
                Else
                    Exit Sub
                End If
            End With
        Else
            Exit Sub
        End If

        ' pi_seq alone is the primary key, and it has no AUTO_INCREMENT, so callers must supply a
        ' distinct value for each row.
        qry = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        qry = qry & " pi_seq INTEGER NOT NULL, "
        qry = qry & " pi_type VARCHAR(1) NOT NULL, "
        qry = qry & " pi_name VARCHAR(255) NOT NULL, "
        qry = qry & " pi_form VARCHAR(100) NOT NULL, "
        qry = qry & " pi_formname VARCHAR(255) NOT NULL, "
        qry = qry & " pi_attr1 VARCHAR(100) NOT NULL, "
        qry = qry & " pi_attr2 VARCHAR(100) NOT NULL, "
        qry = qry & " pi_attr3 VARCHAR(100) NOT NULL, "
        qry = qry & " pi_attrtype1 VARCHAR(1) NOT NULL, "
        qry = qry & " pi_attrtype2 VARCHAR(1) NOT NULL, "
        qry = qry & " pi_attrtype3 VARCHAR(1) NOT NULL, "
        qry = qry & " pi_attrname1 VARCHAR(255) NOT NULL, "
        qry = qry & " pi_attrname2 VARCHAR(255) NOT NULL, "
        qry = qry & " pi_attrname3 VARCHAR(255) NOT NULL, "
        qry = qry & " pi_etc1 VARCHAR(255) NOT NULL, "
        qry = qry & " pi_etc2 VARCHAR(255) NOT NULL, "
        qry = qry & " pi_etc3 VARCHAR(255) NOT NULL, "
        qry = qry & " PRIMARY KEY ( pi_seq )) "
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(qry)

        Call DB_EXECUTE(myCon, qry, DbName)

    End Sub

    ''' <summary>
    ''' Creates the pii_ table only, with no migration branch for an existing table.
    ''' </summary>
    Private Sub pInfoItemsCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim qry As String = ""

        If Not _dataTable Is Nothing Then
            With _dataTable
                If .Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
                Else
                    Exit Sub
                End If
            End With
        Else
            Exit Sub
        End If

        ' pii_min and pii_max are DOUBLE and NOT NULL with no default, so every insert has to
        ' supply both.
        qry = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        qry = qry & " pii_piseq INTEGER NOT NULL, "
        qry = qry & " pii_attr VARCHAR(100) NOT NULL, "
        qry = qry & " pii_seq INTEGER NOT NULL, "
        qry = qry & " pii_name VARCHAR(100) NOT NULL, "
        qry = qry & " pii_min DOUBLE NOT NULL, "
        qry = qry & " pii_max DOUBLE NOT NULL, "
        qry = qry & " pii_format VARCHAR(100) NOT NULL, "
        qry = qry & " pii_forecolor VARCHAR(50) NOT NULL, "
        qry = qry & " pii_backcolor VARCHAR(50) NOT NULL, "
        qry = qry & " pii_etc1 VARCHAR(255) NOT NULL, "
        qry = qry & " pii_etc2 VARCHAR(255) NOT NULL, "
        qry = qry & " pii_etc3 VARCHAR(255) NOT NULL, "
        ' The three-part key lets the same pii_seq repeat across different pii_piseq and pii_attr
        ' pairs, but not within one pair.
        qry = qry & " PRIMARY KEY ( pii_piseq, pii_attr, pii_seq )) "
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(qry)
        Call DB_EXECUTE(myCon, qry, DbName)

    End Sub

    ''' <summary>
    ''' Creates the ps_ table only. Like pInfoCreate, it returns without change when _dataTable
    ''' already lists the table.
    ''' </summary>
    Private Sub pStatusCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim qry As String = ""

        If Not _dataTable Is Nothing Then

            With _dataTable
                If .Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
                Else
                    Exit Sub
                End If
            End With
        Else
            Exit Sub
        End If

        ' This table keeps the same audit columns as the drr_ table: a _dc flag defaulting to '0',
        ' in/up/dc dates and users, MEDIUMBLOB signatures and TEXT certificates.
        qry = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        qry = qry & " ps_auto BIGINT NOT NULL AUTO_INCREMENT, "
        qry = qry & " ps_index VARCHAR(10) NOT NULL, "
        qry = qry & " ps_chart VARCHAR(8) NOT NULL, "
        qry = qry & " ps_status VARCHAR(10) NOT NULL, "
        qry = qry & " ps_sdate VARCHAR(20) NOT NULL, "
        qry = qry & " ps_edate VARCHAR(20) NOT NULL, "
        qry = qry & " ps_dc VARCHAR(1) NOT NULL DEFAULT '0', "
        qry = qry & " ps_indate VARCHAR(20) DEFAULT '', "
        qry = qry & " ps_update VARCHAR(20) DEFAULT '', "
        qry = qry & " ps_dcdate VARCHAR(20) DEFAULT '', "
        qry = qry & " ps_inuser VARCHAR(20) NOT NULL, "
        qry = qry & " ps_upuser VARCHAR(20) NOT NULL, "
        qry = qry & " ps_dcuser VARCHAR(20) NOT NULL, "
        qry = qry & " ps_insign MEDIUMBLOB, "
        qry = qry & " ps_upsign MEDIUMBLOB, "
        qry = qry & " ps_dcsign MEDIUMBLOB, "
        qry = qry & " ps_incert TEXT, "
        qry = qry & " ps_upcert TEXT, "
        qry = qry & " ps_dccert TEXT, "
        qry = qry & " ps_etc1 VARCHAR(255) NOT NULL, "
        qry = qry & " ps_etc2 VARCHAR(255) NOT NULL, "
        qry = qry & " ps_etc3 VARCHAR(255) NOT NULL, "
        qry = qry & " PRIMARY KEY ( ps_auto ), "
        ' The index is named ncindex, the same name the nh_ table uses. MySQL index names only
        ' need to be unique within one table.
        qry = qry & " INDEX ncindex ( ps_index , ps_chart, ps_status, ps_sdate, ps_edate, ps_dc )) "
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(qry)
        ' The COMMENT = '환자상태정보' option is added after the engine call, so only DB_EXECUTE
        ' receives it.
        qry = qry & " COMMENT = '환자상태정보' "
        Call DB_EXECUTE(myCon, qry, DbName)

    End Sub

    ''' <summary>
    ''' Creates or migrates the ol_ table through three guarded ALTERs. They must run in this order,
    ''' because ol_cancel is placed after ol_tel, which the first step adds.
    ''' </summary>
    Private Sub outLabListCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim qry As String = ""

        If Not _dataTable Is Nothing Then
            With _dataTable
                If .Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
                Else
                    ' ol_tel is added right after ol_reference, the position it has in the CREATE
                    ' statement.
                    If FieldExist(DbName, tbName, "ol_tel") = False Then
                        qry = " ALTER TABLE " & DbName & "." & tbName & " "
                        qry = qry & " ADD ol_tel VARCHAR(20) NOT NULL AFTER ol_reference "
                        Call DB_EXECUTE(myCon, qry, DbName)
                    End If
                    If FieldExist(DbName, tbName, "ol_cancel") = False Then
                        qry = " ALTER TABLE " & DbName & "." & tbName & " "
                        qry = qry & " ADD ol_cancel VARCHAR(1) NOT NULL DEFAULT '0' AFTER ol_tel "
                        Call DB_EXECUTE(myCon, qry, DbName)
                    End If
                    ' The last step is keyed on ol_lano. In one statement it adds ol_lano after
                    ' ol_no, moves ol_testcd to sit after ol_acptno, adds ol_subcd after it, and
                    ' rebuilds the primary key over six columns.
                    If FieldExist(DbName, tbName, "ol_lano") = False Then
                        ' This multi-line string names the table by tbName without DbName, unlike
                        ' the two ALTERs above it.
                        qry = $"
                ALTER TABLE {tbName}
                ADD COLUMN ol_lano BIGINT NOT NULL AFTER ol_no,
                MODIFY COLUMN ol_testcd VARCHAR(20) NOT NULL AFTER ol_acptno,
                ADD COLUMN ol_subcd VARCHAR(20) NOT NULL AFTER ol_testcd, 
                DROP PRIMARY KEY,
                ADD PRIMARY KEY (ol_date, ol_no, ol_lano, ol_acptno, ol_testcd, ol_subcd)"
                        Call DB_EXECUTE(myCon, qry, DbName)
                    End If
                    Exit Sub
                End If
            End With
        Else
            Exit Sub
        End If

        ' The CREATE uses the same six-column key the last migration builds, so new and migrated
        ' tables share one key.
        qry = $" 
                CREATE TABLE IF NOT EXISTS {DbName}.{tbName} ( 
                ol_date VARCHAR(8) NOT NULL, 
                ol_no BIGINT NOT NULL, 
                ol_lano BIGINT NOT NULL,
                ol_acptno VARCHAR(20) NOT NULL,
                ol_testcd VARCHAR(20) NOT NULL,
                ol_subcd VARCHAR(20) NOT NULL,
                ol_name VARCHAR(50) NOT NULL, 
                ol_jumin VARCHAR(48) NOT NULL, 
                ol_sex VARCHAR(1) NOT NULL, 
                ol_age VARCHAR(3) NOT NULL, 
                ol_chart VARCHAR(8) NOT NULL, 
                ol_department VARCHAR(50) NOT NULL, 
                ol_doctor VARCHAR(50) NOT NULL, 
                ol_etc VARCHAR(100) NOT NULL, 
                ol_indate VARCHAR(20) NOT NULL, 
                ol_testname VARCHAR(255) DEFAULT '', 
                ol_requestdate VARCHAR(50) NOT NULL, 
                ol_examno VARCHAR(50) NOT NULL, 
                ol_examcd VARCHAR(50) NOT NULL, 
                ol_result1 TEXT, 
                ol_result2 TEXT, 
                ol_unit VARCHAR(100) NOT NULL, 
                ol_reference VARCHAR(255) NOT NULL, 
                ol_tel VARCHAR(20) NOT NULL, 
                ol_cancel VARCHAR(1) NOT NULL DEFAULT '0', 
                result_decision VARCHAR(2) NOT NULL, 
                result_date VARCHAR(20) NOT NULL, 
                update_check VARCHAR(1) NOT NULL, 
                PRIMARY KEY ( ol_date, ol_no, ol_lano, ol_acptno, ol_testcd, ol_subcd )) "
        ' AppendEngineQuery receives the statement without the COMMENT = '위탁검사결과연동' clause
        ' appended next.
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(qry)
        qry = qry & " COMMENT = '위탁검사결과연동' "
        Call DB_EXECUTE(myCon, qry, DbName)

    End Sub

    ''' <summary>
    ''' Creates the RAYINTERFACE table only. tbName and DbName take part in the _dataTable lookup,
    ''' and DbName is also passed to DB_EXECUTE.
    ''' </summary>
    Private Sub RayInterfaceCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim qry As String = ""

        If Not _dataTable Is Nothing Then
            With _dataTable
                If .Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
                Else
                    Exit Sub
                End If
            End With
        Else
            Exit Sub
        End If

        ' The table name is written as the literal RAYINTERFACE with no DbName prefix, so tbName
        ' does not change which table is created.
        qry = " CREATE TABLE IF NOT EXISTS RAYINTERFACE ( "
        qry = qry & " INSERT_KEY VARCHAR(21) NOT NULL, "
        qry = qry & " MESSAGE_GU VARCHAR(3) NOT NULL, "
        qry = qry & " EVENT_GU VARCHAR(3) NOT NULL, "
        qry = qry & " IDNO VARCHAR(64) NOT NULL, "
        qry = qry & " ACCESS_ID VARCHAR(16) NOT NULL, "
        qry = qry & " NAMEK VARCHAR(64) NOT NULL,  "
        qry = qry & " NAMEE VARCHAR(64) NOT NULL, "
        qry = qry & " JUMINNO1 VARCHAR(8) DEFAULT '', "
        qry = qry & " TARGETIDNO VARCHAR(64) DEFAULT '', "
        qry = qry & " SEX VARCHAR(1) DEFAULT '', "
        qry = qry & " AGE VARCHAR(4) DEFAULT '', "
        qry = qry & " IOGU VARCHAR(1) DEFAULT '', "
        qry = qry & " MODALITY VARCHAR(16) DEFAULT '', "
        qry = qry & " ROOMCD VARCHAR(64) DEFAULT '', "
        qry = qry & " SUGACD VARCHAR(10) DEFAULT '', "
        qry = qry & " SUGANM VARCHAR(255) DEFAULT '', "
        qry = qry & " STAFFID VARCHAR(64) DEFAULT '', "
        qry = qry & " STAFFNAME VARCHAR(64) DEFAULT '', "
        qry = qry & " DOCTID VARCHAR(64) DEFAULT '', "
        qry = qry & " DOCTNAME VARCHAR(64) DEFAULT '', "
        qry = qry & " WARD VARCHAR(16) DEFAULT '', "
        qry = qry & " KWACD VARCHAR(16) DEFAULT '', "
        qry = qry & " KWANAME VARCHAR(64) DEFAULT '', "
        qry = qry & " REVYMD VARCHAR(8) DEFAULT '',"
        qry = qry & " DISEASECD VARCHAR(10) DEFAULT '', "
        qry = qry & " DISEASENM VARCHAR(200) DEFAULT '', "
        qry = qry & " DOCT_COMMENT TEXT, "
        qry = qry & " REASON_INSPECT VARCHAR(255)  DEFAULT '', "
        qry = qry & " PROCDESC VARCHAR(64) DEFAULT '', "
        qry = qry & " READDOCTID VARCHAR(64) DEFAULT '', "
        qry = qry & " SHOOTDOCTID VARCHAR(64) DEFAULT '', "
        qry = qry & " SHOOTDOCTNAME VARCHAR(64) DEFAULT '', "
        qry = qry & " RESULT_STATUS VARCHAR(2) DEFAULT '', "
        qry = qry & " PROCESS_FLAG VARCHAR(1) DEFAULT '', "
        qry = qry & " LEVEL_FLAG VARCHAR(1) DEFAULT '', "
        qry = qry & " READYMD VARCHAR(8) DEFAULT '', "
        qry = qry & " READTIME VARCHAR(6) DEFAULT '', "
        qry = qry & " READ_DOCTID VARCHAR(64) DEFAULT '', "
        qry = qry & " READ_DOCTNAME VARCHAR(64) DEFAULT '', "
        qry = qry & " READ_STAFFID VARCHAR(64) DEFAULT '', "
        qry = qry & " READ_STAFFNAME VARCHAR(64) DEFAULT '', "
        qry = qry & " READING1 VARCHAR(255) DEFAULT '', "
        qry = qry & " READING2 TEXT, "
        qry = qry & " TRANSCRIBID VARCHAR(64) DEFAULT '', "
        qry = qry & " TRANSCRIBNAME VARCHAR(64) DEFAULT '', "
        qry = qry & " DELETE_FLAG INTEGER  DEFAULT 0, "
        qry = qry & " ORDYMD VARCHAR(8) DEFAULT '', "
        qry = qry & " ORDGU VARCHAR(2) DEFAULT '', "
        qry = qry & " ORDNO INTEGER DEFAULT 0, "
        qry = qry & " TYPEDESC VARCHAR(20) DEFAULT '', "
        qry = qry & " PATHNO VARCHAR(10) DEFAULT '', "
        qry = qry & " SPECIMEN_NAME VARCHAR(80) DEFAULT '', "
        qry = qry & " OP_NAME VARCHAR(100) DEFAULT '', "
        qry = qry & " PATIENT_COMMENTS VARCHAR(255) DEFAULT '', "
        ' INSERT_KEY, a VARCHAR(21), is the only key, so each row needs its own INSERT_KEY.
        qry = qry & " PRIMARY KEY ( INSERT_KEY )) "
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(qry)
        Call DB_EXECUTE(myCon, qry, DbName)

    End Sub

    ''' <summary>
    ''' Creates or migrates the n0101_ table. The two migrations widen the primary key one column at
    ''' a time, and the second assumes n0101_acnumber from the first is already present.
    ''' </summary>
    Private Sub N0101Create(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim qry As String = ""

        If Not _dataTable Is Nothing Then
            With _dataTable
                If .Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
                Else
                    ' If n0101_acnumber is missing, three statements run in order: add the column,
                    ' rebuild the key to include it, then delete rows.
                    If FieldExist(DbName, tbName, "n0101_acnumber") = False Then
                        qry = " ALTER TABLE " & DbName & "." & tbName & " "
                        qry = qry & " ADD n0101_acnumber VARCHAR(7) NOT NULL AFTER n0101_yoyangkiho "
                        Call DB_EXECUTE(myCon, qry, DbName)
                        ' The key rebuild runs as its own ALTER after the column exists, because
                        ' ADD PRIMARY KEY cannot name a column that is not there yet.
                        qry = " ALTER TABLE " & DbName & "." & tbName & " "
                        qry = qry & " DROP PRIMARY KEY, "
                        qry = qry & " ADD PRIMARY KEY ( n0101_yoyangkiho, n0101_jabokiho, n0101_acindex, n0101_acdate, n0101_acnumber ) "
                        Call DB_EXECUTE(myCon, qry, DbName)
                        ' The DELETE targets the literal table n0101 rather than DbName.tbName. It
                        ' removes every row whose new n0101_acnumber is blank.
                        qry = " DELETE FROM n0101 "
                        qry = qry & " WHERE n0101_acnumber = '' "
                        Call DB_EXECUTE(myCon, qry, DbName)
                    End If
                    ' Keyed on n0101_chungguno, this single ALTER drops the key, adds the column
                    ' and re-adds the key with n0101_chungguno as its sixth part.
                    If FieldExist(DbName, tbName, "n0101_chungguno") = False Then
                        qry = " ALTER TABLE " & DbName & "." & tbName & " "
                        qry = qry & " DROP PRIMARY KEY, "
                        qry = qry & " ADD n0101_chungguno VARCHAR(12) NOT NULL, "
                        qry = qry & " ADD PRIMARY KEY ( n0101_yoyangkiho, n0101_jabokiho, n0101_acindex, n0101_acdate, n0101_acnumber, n0101_chungguno ) "
                        Call DB_EXECUTE(myCon, qry, DbName)
                    End If
                    Exit Sub
                End If
            End With
        Else
            Exit Sub
        End If

        ' The CREATE already holds both migrated columns and the six-column key, so a new table
        ' skips both ALTER branches on later calls.
        qry = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        qry = qry & " n0101_version VARCHAR(3) NOT NULL, "
        qry = qry & " n0101_jabokiho VARCHAR(2) NOT NULL, "
        qry = qry & " n0101_acindex VARCHAR(1) NOT NULL, "
        qry = qry & " n0101_acdate VARCHAR(8) NOT NULL, "
        qry = qry & " n0101_seosik VARCHAR(4) NOT NULL, "
        qry = qry & " n0101_yoyangkiho VARCHAR(8) NOT NULL, "
        qry = qry & " n0101_acnumber VARCHAR(7) NOT NULL, "
        qry = qry & " n0101_chamgo TEXT, "
        qry = qry & " n0101_chungguno VARCHAR(12) NOT NULL, "
        qry = qry & " PRIMARY KEY ( n0101_yoyangkiho, n0101_jabokiho, n0101_acindex, n0101_acdate, n0101_acnumber, n0101_chungguno )) "
        ' No COMMENT clause is added here, so the engine call and DB_EXECUTE receive the same
        ' statement text.
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(qry)
        Call DB_EXECUTE(myCon, qry, DbName)

    End Sub

End Class
