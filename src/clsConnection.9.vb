' Creates or upgrades the MySQL tables for the ys-related data, medicine info, KCD, content,
' doctor, query and member tables. Each method takes an open connection, a database name and a
' table name, and first looks that pair up in _dataTable. For a pair that is not listed, the
' method issues a CREATE TABLE IF NOT EXISTS statement. For a listed pair, it probes the table
' with FieldExist, FieldTypeExist or IndexExist and sends one ALTER TABLE through DB_EXECUTE for
' each missing column, type or index. Log variants take extra column and key text from the Logs
' helper. KcdCreate's table has a foreign key into the ys table, so that table must be created
' first.
Imports MySql.Data.MySqlClient
Imports ConvenientLib
Imports cspVarSetup.clsVarSetup

Partial Public Class clsConnection

    ''' <summary>
    ''' Builds the full ys table for a new database. For an existing one, it runs a fixed series of
    ''' upgrade steps, and each step is skipped once the column, type or index it adds is already
    ''' present. Running it again is therefore harmless.
    ''' </summary>
    Private Sub YjCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim strQuery As String = ""
        ' Without the catalog table, the method has no way to choose between create and upgrade,
        ' so it does neither.
        If _dataTable Is Nothing Then Return
        ' _dataTable is filtered on its database and table-name columns. Zero matching rows takes
        ' the create path, and any match takes the upgrade path.
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
            ' ys_code is the primary key, so each code holds one row. Other tables refer to it,
            ' for example the kcd foreign key in KcdCreate. The composite indexes here are the
            ' same ones the upgrade steps below add one at a time to older tables.
            strQuery = String.Format("
CREATE TABLE IF NOT EXISTS {0}.{1}
( 
  ys_code VARCHAR(20) NOT NULL, 
  jk_ycode VARCHAR(9) DEFAULT '', 
  jk_kormyung VARCHAR(255) DEFAULT '', 
  ys_hcode VARCHAR(2) DEFAULT '', 
  ys_mcode VARCHAR(2) DEFAULT '', 
  jk_bodanga VARCHAR(10) DEFAULT '', 
  jk_tejang VARCHAR(10) DEFAULT '', 
  ys_yewe VARCHAR(2) DEFAULT '', 
  jk_bogu VARCHAR(1) DEFAULT '', 
  jk_bogasan VARCHAR(1) DEFAULT '', 
  jk_ymd VARCHAR(8) DEFAULT '', 
  ys_jungji VARCHAR(8) DEFAULT '', 
  ys_bunryu VARCHAR(15) DEFAULT '', 
  ys_yakgu VARCHAR(1) DEFAULT '', 
  ys_wechk VARCHAR(1) DEFAULT '', 
  ys_etc1 VARCHAR(255) DEFAULT '', 
  ys_etc2 VARCHAR(255) DEFAULT '', 
  ys_jinchal VARCHAR(2) DEFAULT '', 
  ys_etc3 VARCHAR(255) DEFAULT '', 
  ys_etc4 VARCHAR(255) DEFAULT '', 
  jk_engname VARCHAR(255) DEFAULT '', 
  ys_etc5 VARCHAR(50) DEFAULT '', 
  ys_etc6 VARCHAR(50) DEFAULT '', 
  ys_etc7 VARCHAR(50) DEFAULT '', 
  ys_etc8 VARCHAR(50) DEFAULT '', 
  ys_etc9 VARCHAR(50) DEFAULT '', 
  ys_etc10 VARCHAR(50) DEFAULT '', 
  ys_class VARCHAR(100) NOT NULL , 
  ys_lclass VARCHAR(60) NOT NULL , 
  ys_mclass VARCHAR(60) NOT NULL , 
  ys_sclass VARCHAR(100) NOT NULL, 
  PRIMARY KEY ( ys_code ), 
  INDEX name ( ys_code, jk_ycode, ys_hcode, ys_mcode, ys_bunryu ), 
  INDEX yj_ycode_index ( jk_ycode ),
  INDEX emryjindex01 ( jk_bogu, ys_code ),
  INDEX emryjindex02 ( ys_yakgu, ys_code ),
  INDEX emryjindex03 ( ys_bunryu, ys_hcode ),
  INDEX emryjindex04 ( ys_lclass, ys_mclass, ys_sclass, ys_code ),
  INDEX emryjindex05 ( jk_bogasan, ys_code )
)  ", DbName, tbName)
            ' The create statement is handed to _dbEngineService only when WSREC.DBEtc is "4". It
            ' is executed against the connection in either case.
            If WSREC.DBEtc = "4" Then
                _dbEngineService.AppendEngineQuery(strQuery)
            End If

            DB_EXECUTE(myCon, strQuery, DbName)
        Else
            ' Widens or resets jk_kormyung whenever its reported type differs from VARCHAR(255),
            ' keeping the '' default.
            If FieldTypeExist(DbName, tbName, "jk_kormyung", "VARCHAR(255)") = False Then
                strQuery = " ALTER TABLE " & tbName & " "
                strQuery &= " MODIFY jk_kormyung VARCHAR(255) DEFAULT '' "
                Call DB_EXECUTE(myCon, strQuery, DbName)
            End If
            ' jk_bogu is placed after ys_yewe, so ys_yewe must already exist. This step has to
            ' come before the emryjindex01 step, because that index covers jk_bogu.
            If FieldExist(DbName, tbName, "jk_bogu") = False Then
                strQuery = " ALTER TABLE " & tbName
                strQuery &= " ADD COLUMN jk_bogu VARCHAR(1) DEFAULT '' AFTER ys_yewe "
                Call DB_EXECUTE(myCon, strQuery, DbName)
            End If

            ' ys_code is re-declared as VARCHAR(20) NOT NULL if its type differs. The column stays
            ' the primary key.
            If FieldTypeExist(DbName, tbName, "ys_code", "VARCHAR(20)") = False Then
                strQuery = " ALTER TABLE " & tbName & " "
                strQuery &= " MODIFY ys_code VARCHAR(20) NOT NULL "
                Call DB_EXECUTE(myCon, strQuery, DbName)
            End If

            ' The old column name is renamed to jk_engname before the next check. That way the
            ' check below sees the column and does not add a second English-name column next to
            ' the renamed one.
            If FieldExist(DbName, tbName, "jk_engmyung") = True Then
                strQuery = " ALTER TABLE " & tbName
                strQuery &= " CHANGE COLUMN jk_engmyung jk_engname VARCHAR(255) DEFAULT '' "
                Call DB_EXECUTE(myCon, strQuery, DbName)
            End If

            ' When jk_engname is still missing, one ALTER re-applies the jk_kormyung type, adds
            ' jk_engname and adds ys_etc5 through ys_etc10 together. These columns therefore
            ' appear as a group or not at all.
            If FieldExist(DbName, tbName, "jk_engname") = False Then
                strQuery = " ALTER TABLE " & tbName
                strQuery &= " MODIFY jk_kormyung VARCHAR(255) DEFAULT '', "
                strQuery &= " ADD jk_engname VARCHAR(255) DEFAULT '', "
                strQuery &= " ADD ys_etc5 VARCHAR(50) DEFAULT '', "
                strQuery &= " ADD ys_etc6 VARCHAR(50) DEFAULT '', "
                strQuery &= " ADD ys_etc7 VARCHAR(50) DEFAULT '', "
                strQuery &= " ADD ys_etc8 VARCHAR(50) DEFAULT '', "
                strQuery &= " ADD ys_etc9 VARCHAR(50) DEFAULT '', "
                strQuery &= " ADD ys_etc10 VARCHAR(50) DEFAULT '' "
                Call DB_EXECUTE(myCon, strQuery, DbName)
            End If

            ' Adds the single-column lookup index on jk_ycode if a table lacks it.
            If IndexExist(DbName, tbName, "yj_ycode_index") = False Then
                strQuery = String.Format("
ALTER TABLE {0}
ADD INDEX yj_ycode_index(jk_ycode)", tbName)
                Call DB_EXECUTE(myCon, strQuery, DbName)
            End If

            ' Only emryjindex01 is checked. Its absence adds both emryjindex01 and emryjindex02 in
            ' one statement.
            If IndexExist(DbName, tbName, "emryjindex01") = False Then
                strQuery = String.Format("
                            ALTER TABLE {0}
                            ADD INDEX emryjindex01 ( jk_bogu, ys_code ),
                            ADD INDEX emryjindex02 ( ys_yakgu, ys_code ) ", tbName)
                Call DB_EXECUTE(myCon, strQuery, DbName)
            End If

            ' The four class columns are added together and declared NOT NULL without a default.
            ' This step must run before the emryjindex03 step, because emryjindex04 indexes
            ' ys_lclass, ys_mclass and ys_sclass.
            If FieldExist(DbName, tbName, "ys_class") = False Then
                strQuery = String.Format("
                            ALTER TABLE {0}
                            ADD COLUMN ys_class VARCHAR(100) NOT NULL ,
                            ADD COLUMN ys_lclass VARCHAR(60) NOT NULL ,
                            ADD COLUMN ys_mclass VARCHAR(60) NOT NULL ,
                            ADD COLUMN ys_sclass VARCHAR(100) NOT NULL ", tbName)
                Call DB_EXECUTE(myCon, strQuery, DbName)
            End If

            ' The presence of emryjindex03 alone decides whether both emryjindex03 and
            ' emryjindex04 are added. The table name here is qualified with DbName.
            If IndexExist(DbName, tbName, "emryjindex03") = False Then
                strQuery = " ALTER TABLE " & DbName & "." & tbName

                strQuery &= " ADD INDEX emryjindex03 ( ys_bunryu, ys_hcode ), "
                strQuery &= " ADD INDEX emryjindex04 ( ys_lclass, ys_mclass, ys_sclass, ys_code ) "
                DB_EXECUTE(myCon, strQuery, DbName)
            End If
            ' Adds the jk_bogasan index on its own. It relies on jk_bogasan already being in the
            ' table, and no step in this method adds that column.
            If IndexExist(DbName, tbName, "emryjindex05") = False Then
                strQuery = " ALTER TABLE " & DbName & "." & tbName
                strQuery &= " ADD INDEX emryjindex05 ( jk_bogasan, ys_code ) "
                DB_EXECUTE(myCon, strQuery, DbName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates the medicine information table, or its log form when the name is exactly
    ''' "medinfolog". The catalog lookup does not change the path taken. The CREATE below runs every
    ''' time, and IF NOT EXISTS turns it into a no-op for an existing table.
    ''' </summary>
    Private Sub MedInfoCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim strQuery As String = ""
        If _dataTable Is Nothing Then Return
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        End If
        ' Only the exact name "medinfolog" counts as a log table here, so a name like
        ' "medinfo_log" takes the plain layout.
        Dim isLog As Boolean = tbName = "medinfolog"
        Dim l As New Logs("m", isLog)
        ' {1} is the Logs header text and sits before m_code, so if it is not empty it must end
        ' with a comma. {2} closes the column list. For a log table it is the Logs key text;
        ' otherwise m_code is the primary key.
        strQuery = String.Format("
CREATE TABLE IF NOT EXISTS {0} ( 
{1}
m_code varchar(20) NOT NULL, 
m_labelgubun varchar(255) DEFAULT '', 
m_hyoneung varchar(255) DEFAULT '', 
m_annae varchar(255) DEFAULT '', 
m_bogwan varchar(255) DEFAULT '', 
m_simsagijun varchar(255) DEFAULT '', 
m_userid varchar(20) NOT NULL, 
m_etc1 varchar(255) DEFAULT '', 
m_etc2 varchar(255) DEFAULT '', 
m_etc3 varchar(255) DEFAULT '',
{2}
)", tbName, l.NonAutoHeaderText, If(isLog, l.NonAutoPrimaryKeyText, "PRIMARY KEY (m_code)"))
        ' Unlike the ys and doctor methods, this statement goes to _dbEngineService without
        ' checking WSREC.DBEtc.
        _dbEngineService.AppendEngineQuery(strQuery)
        Call DB_EXECUTE(myCon, strQuery, DbName)
    End Sub

    ''' <summary>
    ''' Creates the image table keyed by mi_code, with one image per code. As in MedInfoCreate, the
    ''' CREATE IF NOT EXISTS runs whether or not the catalog lists the table.
    ''' </summary>
    Private Sub MedInfoImageCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim strQuery As String = ""
        If _dataTable Is Nothing Then Return
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        End If

        ' The table name is not qualified with DbName here. Which database it lands in depends on
        ' how DB_EXECUTE uses its DbName argument.
        strQuery = String.Format("
CREATE TABLE IF NOT EXISTS {0} ( 
mi_code varchar(20) NOT NULL, 
mi_image longblob DEFAULT '', 
mi_userid varchar(20) DEFAULT '', 
mi_etc1 varchar(255) DEFAULT '', 
mi_etc2 varchar(255) DEFAULT '', 
mi_etc3 varchar(255) DEFAULT '', 
PRIMARY KEY (mi_code)
)", tbName)
        _dbEngineService.AppendEngineQuery(strQuery)
        Call DB_EXECUTE(myCon, strQuery, DbName)
    End Sub

    ''' <summary>
    ''' Adds the kcd_seq column to a listed table, then always runs a CREATE IF NOT EXISTS. The
    ''' upgrade is applied before the create, which does nothing once the table exists.
    ''' </summary>
    Private Sub KcdCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim strQuery As String = ""
        If _dataTable Is Nothing Then Return
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else

            ' 액티의 명칭 kcd_auto로 수정 18.07.10
            If FieldExist(DbName, tbName, "kcd_seq") = False Then
                ' kcd_seq is inserted after kcd_engmyung and defaults to 0 for existing rows.
                strQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                strQuery &= " ADD kcd_seq INTEGER DEFAULT 0 AFTER kcd_engmyung"
                Call DB_EXECUTE(myCon, strQuery, DbName)
            End If
        End If

        ' Only the exact name "kcdlog" selects the log variant of the Logs text.
        Dim isLog As Boolean = tbName = "kcdlog"
        Dim l As New Logs("kcd", isLog)
        ' On the {1} line, everything after "#" is a MySQL comment, so only the Logs field text
        ' from that line reaches the server. {2} is followed directly by the FOREIGN KEY clause,
        ' so the key text must end with a comma. The foreign key requires DbName.ys with ys_code
        ' to exist, or the CREATE fails.
        strQuery = String.Format(" 
CREATE TABLE IF NOT EXISTS {0} ( 
  {1}  # kcd_auto BIGINT NOT NULL AUTO_INCREMENT, 
  kcd_code varchar(20) Not NULL , 
  kcd_skcode varchar(20) Not NULL, 
  kcd_kormyung varchar(255) DEFAULT '', 
  kcd_engmyung varchar(255) DEFAULT '', 
  kcd_seq INTEGER DEFAULT 0, 
  kcd_etc1 varchar(255) DEFAULT '', 
  kcd_etc2 varchar(255) DEFAULT '', 
  kcd_etc3 varchar(255) DEFAULT '', 
  {2}
  FOREIGN KEY(kcd_code) REFERENCES {3}.ys(ys_code)
)", tbName, l.GetField, l.GetPrimary, DbName)

        Call _dbEngineService.AppendEngineQuery(strQuery)
        Call DB_EXECUTE(myCon, strQuery, DbName)
    End Sub


    ' 함량
    Private Sub YsRepCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        ' Builds the content table, with one row per yr_code and date (yr_ymd) thanks to the
        ' two-column primary key. For a listed table, it widens the code columns and adds the
        ' audit columns.
        Dim strQuery As String = ""
        If _dataTable Is Nothing Then Return
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
            ' The primary key (yr_code, yr_ymd) rejects a second row for the same code on the same
            ' date, for example "A1" and "20240101" twice.
            strQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            strQuery &= " yr_code VARCHAR(20) NOT NULL, "
            strQuery &= " yr_ymd VARCHAR(8) NOT NULL, "
            strQuery &= " yr_rcode VARCHAR(20) NOT NULL, "
            strQuery &= " yr_name VARCHAR(255) DEFAULT '', "
            strQuery &= " yr_rname VARCHAR(255) DEFAULT '', "
            strQuery &= " yr_indate VARCHAR(20) DEFAULT '', "
            strQuery &= " yr_update VARCHAR(20) DEFAULT '', "
            strQuery &= " yr_inuser VARCHAR(20) DEFAULT '', "
            strQuery &= " yr_upuser VARCHAR(20) DEFAULT '', "
            strQuery &= " yr_etc1 VARCHAR(255) DEFAULT '', "
            strQuery &= " yr_etc2 VARCHAR(255) DEFAULT '', "
            strQuery &= " yr_etc3 VARCHAR(255) DEFAULT '', "
            strQuery &= " PRIMARY KEY ( yr_code, yr_ymd )) "
            If WSREC.DBEtc = "4" Then
                Call _dbEngineService.AppendEngineQuery(strQuery)
            End If
            DB_EXECUTE(myCon, strQuery, DbName)

        Else ' 테이블 체크

            ' yr_code keeps its NOT NULL and its place in the primary key while being set to
            ' VARCHAR(20).
            If FieldTypeExist(DbName, tbName, "yr_code", "VARCHAR(20)") = False Then
                strQuery = " ALTER TABLE " & tbName & " "
                strQuery &= " MODIFY yr_code VARCHAR(20) NOT NULL "
                Call DB_EXECUTE(myCon, strQuery, DbName)
            End If

            ' yr_inuser is the marker for the whole group. The four audit columns are chained with
            ' AFTER so they land in the order yr_indate, yr_update, yr_inuser, yr_upuser, directly
            ' after yr_rname.
            If FieldExist(DbName, tbName, "yr_inuser") = False Then
                strQuery = " ALTER TABLE " & tbName & " "
                strQuery &= " ADD yr_indate VARCHAR(20) DEFAULT '' AFTER yr_rname, "
                strQuery &= " ADD yr_update VARCHAR(20) DEFAULT '' AFTER yr_indate, "
                strQuery &= " ADD yr_inuser VARCHAR(20) DEFAULT '' AFTER yr_update, "
                strQuery &= " ADD yr_upuser VARCHAR(20) DEFAULT '' AFTER yr_inuser "
                Call DB_EXECUTE(myCon, strQuery, DbName)
            End If

            ' yr_rcode is brought to VARCHAR(20) NOT NULL, matching yr_code.
            If FieldTypeExist(DbName, tbName, "yr_rcode", "VARCHAR(20)") = False Then
                strQuery = " ALTER TABLE " & tbName & " "
                strQuery &= " MODIFY yr_rcode VARCHAR(20) NOT NULL "
                Call DB_EXECUTE(myCon, strQuery, DbName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Public, unlike most methods here. It creates the doctor table, or upgrades it in four
    ''' independent steps, each gated on one marker column.
    ''' </summary>
    Public Sub DoctorCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        ' Any name ending in "log" is treated as a log table. For example, "doctorlog" gives True
        ' and "doctor" gives False.
        Dim isLog As Boolean = Strings.Right(tbName, 3) = "log"
        Dim strQuery As String = ""
        If _dataTable Is Nothing Then Return
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
            ' The Logs instance is only needed on the create path, where it supplies the header
            ' text and the log key text.
            Dim l As New Logs("doctor", isLog)
            strQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            ' The Logs header text is placed before doctor_code, so when it is not empty it must
            ' end in a comma.
            strQuery &= String.Format(" {0} ", l.NonAutoHeaderText)
            strQuery &= " doctor_code VARCHAR(2) NOT NULL, "
            strQuery &= " doctor_ymd VARCHAR(8) NOT NULL, "
            strQuery &= " doctor_saup VARCHAR(2) DEFAULT '', "
            strQuery &= " doctor_jungji VARCHAR(1) DEFAULT '', "
            strQuery &= " doctor_myung VARCHAR(30) DEFAULT '', "
            strQuery &= " doctor_name VARCHAR(50) DEFAULT '', "
            strQuery &= " doctor_meonheo VARCHAR(10) DEFAULT '', "
            strQuery &= " doctor_kwamok VARCHAR(4) DEFAULT '', "
            strQuery &= " doctor_jong VARCHAR(10) DEFAULT '', "
            strQuery &= " doctor_jinryogye VARCHAR(1) DEFAULT '', "
            strQuery &= " doctor_tel VARCHAR(16) DEFAULT '', "
            strQuery &= " doctor_hptel VARCHAR(16) DEFAULT '', "
            strQuery &= " doctor_email VARCHAR(30) DEFAULT '', "
            strQuery &= " doctor_post VARCHAR(6) DEFAULT '', "
            strQuery &= " doctor_bunji VARCHAR(60) DEFAULT '', "
            strQuery &= " doctor_university VARCHAR(30) DEFAULT '', "
            strQuery &= " doctor_hakbun VARCHAR(20) DEFAULT '', 
                                 doctor_drugkey VARCHAR(100) NOT NULL,
                                 doctor_drugenckey TEXT NOT NULL,"
            strQuery &= " doctor_etc1 VARCHAR(255) DEFAULT '', "
            strQuery &= " doctor_etc2 VARCHAR(255) DEFAULT '', "
            strQuery &= " doctor_etc3 VARCHAR(255) DEFAULT '', "
            strQuery &= " doctor_user VARCHAR(10) DEFAULT '', "
            strQuery &= " doctor_sign MEDIUMBLOB, "
            strQuery &= " doctor_jik MEDIUMBLOB, "
            strQuery &= " doctor_etc4 VARCHAR(255) DEFAULT '', "
            strQuery &= " doctor_etc5 VARCHAR(255) DEFAULT '', "
            strQuery &= " doctor_etc6 VARCHAR(255) DEFAULT '', "
            strQuery &= " doctor_kind VARCHAR(1) DEFAULT '1', "
            strQuery &= " doctor_skwamok VARCHAR(1) DEFAULT '1', "
            strQuery &= " doctor_etc7 VARCHAR(255) DEFAULT '', "
            strQuery &= " doctor_etc8 VARCHAR(255) DEFAULT '', "
            strQuery &= " doctor_etc9 VARCHAR(255) DEFAULT '', "
            strQuery &= " doctor_etc10 VARCHAR(255) DEFAULT '', 
                                 doctor_bubcode VARCHAR(2) NOT NULL,
                                 doctor_etc11 VARCHAR(50) NOT NULL,
                                 doctor_etc12 VARCHAR(50) NOT NULL,
                                 doctor_etc13 VARCHAR(50) NOT NULL,
                                 doctor_etc14 VARCHAR(50) NOT NULL,
                                 doctor_etc15 VARCHAR(50) NOT NULL,
                                 doctor_gumjin tinyint(1) DEFAULT 0, 
                                 "
            ' A plain table gets the primary key (doctor_code, doctor_ymd). A log table gets the
            ' Logs key text plus a non-unique doctor_index on the same two columns, so the key
            ' clause does not force one row per code and date.
            strQuery &= String.Format("{0})", If(isLog, String.Format("{0}, INDEX doctor_index(doctor_code, doctor_ymd)", l.NonAutoPrimaryKeyText), "PRIMARY KEY ( doctor_code, doctor_ymd )"))

            If WSREC.DBEtc = "4" Then
                Call _dbEngineService.AppendEngineQuery(strQuery)
            End If

            DB_EXECUTE(myCon, strQuery, DbName)
        Else
            ' doctor_kind is the marker for this group. The kind, specialty and etc7 to etc10
            ' columns are added together, and existing rows are then reclassified by the UPDATE
            ' below.
            If FieldExist(DbName, tbName, "doctor_kind") = False Then
                strQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                strQuery &= " ADD doctor_kind VARCHAR(1) DEFAULT '1', "
                strQuery &= " ADD doctor_skwamok VARCHAR(2) DEFAULT '00', "
                strQuery &= " ADD doctor_etc7 VARCHAR(255) DEFAULT '', "
                strQuery &= " ADD doctor_etc8 VARCHAR(255) DEFAULT '', "
                strQuery &= " ADD doctor_etc9 VARCHAR(255) DEFAULT '', "
                strQuery &= " ADD doctor_etc10 VARCHAR(255) DEFAULT '' "
                Call DB_EXECUTE(myCon, strQuery, DbName)
                ' The UPDATE runs only in the pass that adds doctor_kind. It compares
                ' doctor_kwamok as text, so "85" and "9" both become kind "3", while "12" keeps
                ' the default "1".
                strQuery = " UPDATE " & DbName & "." & tbName & " SET "
                strQuery &= " doctor_kind = '3' "
                strQuery &= " WHERE doctor_kwamok >= '80' "
                Call DB_EXECUTE(myCon, strQuery, DbName)
            End If

            ' The code column and etc11 to etc15 are added as NOT NULL with no default, all in one
            ' statement.
            If FieldExist(DbName, tbName, "doctor_bubcode") = False Then
                strQuery = String.Format("
                            ALTER TABLE {0}
                            ADD COLUMN doctor_bubcode VARCHAR(2) NOT NULL,
                            ADD COLUMN doctor_etc11 VARCHAR(50) NOT NULL,
                            ADD COLUMN doctor_etc12 VARCHAR(50) NOT NULL,
                            ADD COLUMN doctor_etc13 VARCHAR(50) NOT NULL,
                            ADD COLUMN doctor_etc14 VARCHAR(50) NOT NULL,
                            ADD COLUMN doctor_etc15 VARCHAR(50) NOT NULL", tbName)
                Call DB_EXECUTE(myCon, strQuery, DbName)
            End If

            ' doctor_jik is placed after doctor_sign, so doctor_sign must already exist in the
            ' table.
            If FieldExist(DbName, tbName, "doctor_jik") = False Then
                strQuery = String.Format("
                            ALTER TABLE {0}
                            ADD COLUMN doctor_jik MEDIUMBLOB AFTER doctor_sign", tbName)
                Call DB_EXECUTE(myCon, strQuery, DbName)
            End If

            ' doctor_drugenckey is positioned after doctor_drugkey, which is added earlier in the
            ' same statement. Both columns go after doctor_hakbun.
            If FieldExist(DbName, tbName, "doctor_drugkey") = False Then
                strQuery = String.Format("
                ALTER TABLE {0}
                ADD COLUMN doctor_drugkey VARCHAR(100) NOT NULL AFTER doctor_hakbun,
                ADD COLUMN doctor_drugenckey TEXT NOT NULL AFTER doctor_drugkey", tbName)
                Call DB_EXECUTE(myCon, strQuery, DbName)
            End If

            ' doctor_gumjin is a tinyint(1) flag, and existing rows get 0.
            If FieldExist(DbName, tbName, "doctor_gumjin") = False Then
                strQuery = String.Format("
                            ALTER TABLE {0}
                            ADD COLUMN doctor_gumjin tinyint(1) DEFAULT 0 ", tbName)
                Call DB_EXECUTE(myCon, strQuery, DbName)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Builds the query-code table keyed by (ys_jinchal, ys_code), or widens ys_code on a listed
    ''' table. Each pair holds one row.
    ''' </summary>
    Private Sub YsqueryCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim strQuery As String = ""
        If _dataTable Is Nothing Then Return
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
            strQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " (  "
            strQuery &= " ys_jinchal VARCHAR(2) NOT NULL   , "
            strQuery &= " ys_code VARCHAR(20) NOT NULL , "
            strQuery &= " ys_myung VARCHAR(40) DEFAULT '', "
            strQuery &= " ys_hmcode  VARCHAR(4) DEFAULT '', "
            strQuery &= " PRIMARY KEY ( ys_jinchal, ys_code )) "
            ' As in the other create paths, the statement reaches _dbEngineService only when
            ' WSREC.DBEtc is "4".
            If WSREC.DBEtc = "4" Then
                Call _dbEngineService.AppendEngineQuery(strQuery)
            End If
            DB_EXECUTE(myCon, strQuery, DbName)
        Else
            ' ys_code is widened to VARCHAR(20) here as well, so it matches the same column in the
            ' ys table.
            If FieldTypeExist(DbName, tbName, "ys_code", "VARCHAR(20)") = False Then
                strQuery = " ALTER TABLE " & tbName & " "
                strQuery &= " MODIFY ys_code VARCHAR(20) NOT NULL "
                Call DB_EXECUTE(myCon, strQuery, DbName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Public. It creates the user table, or brings an existing one up to date through six column
    ''' checks, each run in order.
    ''' </summary>
    Public Sub MemberCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim strQuery As String = ""
        ' Only the exact name "memberlog" selects the log layout.
        Dim isLog As Boolean = tbName = "memberlog"
        If _dataTable Is Nothing Then Return
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
            Dim l As New Logs("user", isLog)
            ' {2} is the Logs header text placed before user_id. {3} is either user_id as the
            ' primary key, or the Logs key text plus a non-unique id_index on user_id for the log
            ' table. user_jungji defaults to "99991231".
            strQuery = String.Format("
CREATE TABLE IF NOT EXISTS {0}.{1} ( 
{2}
user_id VARCHAR(20)  NOT NULL, 
user_pass VARCHAR(100) NOT NULL DEFAULT '', 
user_jinchal VARCHAR(2) DEFAULT '', 
user_bu VARCHAR(20) DEFAULT '', 
user_name VARCHAR(100) DEFAULT '', 
user_jungji VARCHAR(8) DEFAULT '99991231', 
user_part VARCHAR(30) DEFAULT '', 
user_sign MEDIUMBLOB, 
user_signpath VARCHAR(255) DEFAULT '', 
user_etc1 VARCHAR(255) DEFAULT '', 
user_etc2 VARCHAR(255) DEFAULT '', 
user_indate VARCHAR(20) DEFAULT '', 
user_pwdate VARCHAR(20) DEFAULT '', 
user_etc3 VARCHAR(255) DEFAULT '', 
user_etc4 VARCHAR(255) DEFAULT '', 
user_etc5 VARCHAR(255) DEFAULT '', 
user_certid VARCHAR(50) DEFAULT '', 
user_certpass VARCHAR(50) DEFAULT '', 
user_certdn TEXT, 
user_certssn VARCHAR(50) DEFAULT '', 
user_certstatus VARCHAR(10) DEFAULT '', 
user_certsymd VARCHAR(10) DEFAULT '', 
user_certeymd VARCHAR(10) DEFAULT '', 
user_certnumber VARCHAR(100) DEFAULT '', 
user_certdate VARCHAR(10) DEFAULT '', 
user_lock VARCHAR(1) DEFAULT '0', 
user_lockdate VARCHAR(20) DEFAULT '', 
user_prevpass VARCHAR(100) DEFAULT '', 
user_ymd VARCHAR(8) DEFAULT '', 
user_inmanager VARCHAR(20) DEFAULT '', 
user_upmanager VARCHAR(20) DEFAULT '', 
user_etc6 VARCHAR(255) DEFAULT '', 
user_etc7 VARCHAR(255) DEFAULT '', 
user_etc8 VARCHAR(255) DEFAULT '', 
user_etc9 VARCHAR(255) DEFAULT '', 
user_etc10 VARCHAR(255) DEFAULT '', 
{3}
) ", DbName, tbName, l.NonAutoHeaderText, If(isLog, String.Format("{0},
INDEX id_index(user_id)", l.NonAutoPrimaryKeyText),
"PRIMARY KEY ( user_id )"))

            If WSREC.DBEtc = "4" Then
                Call _dbEngineService.AppendEngineQuery(strQuery)
            End If

            DB_EXECUTE(myCon, strQuery, DbName)

        Else
            ' Each of the four columns is placed directly after user_name, and they are listed in
            ' reverse. As a result they end up in the order user_jungji, user_part, user_sign,
            ' user_signpath, the same order as the create path.
            If FieldExist(DbName, tbName, "user_part") = False Then
                strQuery = " ALTER TABLE " & tbName & " "
                strQuery &= " ADD user_signpath VARCHAR(255) DEFAULT ' ' AFTER user_name, "
                strQuery &= " ADD user_sign MEDIUMBLOB AFTER user_name, "
                strQuery &= " ADD user_part VARCHAR(30) DEFAULT ' ' AFTER user_name, "
                strQuery &= " ADD user_jungji VARCHAR(8) DEFAULT '99991231' AFTER user_name, "
                strQuery &= " MODIFY user_etc1 VARCHAR(255) DEFAULT '', "
                strQuery &= " MODIFY user_etc2 VARCHAR(255) DEFAULT '' "
                Call DB_EXECUTE(myCon, strQuery, DbName)

                ' In this same pass, the authnew table loses its index named "name" and gets the
                ' primary key (auth_user, auth_pro). That ALTER fails if authnew holds duplicate
                ' user and program pairs.
                strQuery = " ALTER TABLE authnew "
                strQuery &= " DROP INDEX name, "
                strQuery &= " ADD PRIMARY KEY ( auth_user, auth_pro) "
                Call DB_EXECUTE(myCon, strQuery, DbName)

                ' user_id and user_name are made NOT NULL only in the pass that adds user_part.
                strQuery = " ALTER TABLE " & tbName & " "
                strQuery &= " MODIFY user_id VARCHAR(20) NOT NULL, "
                strQuery &= " MODIFY user_name VARCHAR(100) NOT NULL "
                Call DB_EXECUTE(myCon, strQuery, DbName)
            End If
            ' user_indate is the marker for the date columns and etc3 to etc5, which are added
            ' together.
            If FieldExist(DbName, tbName, "user_indate") = False Then
                strQuery = " ALTER TABLE " & tbName & " "
                strQuery &= " ADD user_indate VARCHAR(20) DEFAULT '', "
                strQuery &= " ADD user_pwdate VARCHAR(20) DEFAULT '', "
                strQuery &= " ADD user_etc3 VARCHAR(255) DEFAULT '', "
                strQuery &= " ADD user_etc4 VARCHAR(255) DEFAULT '', "
                strQuery &= " ADD user_etc5 VARCHAR(255) DEFAULT '' "
                Call DB_EXECUTE(myCon, strQuery, DbName)
            End If
            ' The certificate id, password and DN columns are added as one group, gated by
            ' user_certid.
            If FieldExist(DbName, tbName, "user_certid") = False Then
                strQuery = " ALTER TABLE " & tbName & " "
                strQuery &= " ADD user_certid VARCHAR(50) DEFAULT '', "
                strQuery &= " ADD user_certpass VARCHAR(50) DEFAULT '', "
                strQuery &= " ADD user_certdn TEXT "
                Call DB_EXECUTE(myCon, strQuery, DbName)
            End If
            ' user_certssn gates the next four certificate columns, including the start and end
            ' date columns.
            If FieldExist(DbName, tbName, "user_certssn") = False Then
                strQuery = " ALTER TABLE " & tbName & " "
                strQuery &= " ADD user_certssn VARCHAR(50) DEFAULT '', "
                strQuery &= " ADD user_certstatus VARCHAR(10) DEFAULT '', "
                strQuery &= " ADD user_certsymd VARCHAR(10) DEFAULT '', "
                strQuery &= " ADD user_certeymd VARCHAR(10) DEFAULT '' "
                Call DB_EXECUTE(myCon, strQuery, DbName)
            End If
            ' user_certnumber and user_certdate are added together as the last certificate group.
            If FieldExist(DbName, tbName, "user_certnumber") = False Then
                strQuery = " ALTER TABLE " & tbName & " "
                strQuery &= " ADD user_certnumber VARCHAR(100) DEFAULT '', "
                strQuery &= " ADD user_certdate VARCHAR(10) DEFAULT '' "
                Call DB_EXECUTE(myCon, strQuery, DbName)
            End If

            ' A user_pass type other than VARCHAR(100) triggers the widening. The same statement
            ' adds user_lock with default "0" and user_lockdate, so those two columns come only
            ' with this change.
            If FieldTypeExist(DbName, tbName, "user_pass", "VARCHAR(100)") = False Then
                strQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                strQuery &= " MODIFY user_pass VARCHAR(100) NOT NULL DEFAULT '', "
                strQuery &= " ADD user_lock VARCHAR(1) DEFAULT '0', "
                strQuery &= " ADD user_lockdate VARCHAR(20) DEFAULT '' "
                Call DB_EXECUTE(myCon, strQuery, DbName)
            End If
            ' The vbLf prefixes only break the statement into lines. The nine columns are added
            ' together when user_prevpass is missing.
            If FieldExist(DbName, tbName, "user_prevpass") = False Then
                strQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                strQuery &= vbLf & " ADD user_prevpass VARCHAR(100) DEFAULT '', "
                strQuery &= vbLf & " ADD user_ymd VARCHAR(8) DEFAULT '', "
                strQuery &= vbLf & " ADD user_inmanager VARCHAR(20) DEFAULT '', "
                strQuery &= vbLf & " ADD user_upmanager VARCHAR(20) DEFAULT '', "
                strQuery &= vbLf & " ADD user_etc6 VARCHAR(255) DEFAULT '', "
                strQuery &= vbLf & " ADD user_etc7 VARCHAR(255) DEFAULT '', "
                strQuery &= vbLf & " ADD user_etc8 VARCHAR(255) DEFAULT '', "
                strQuery &= vbLf & " ADD user_etc9 VARCHAR(255) DEFAULT '', "
                strQuery &= vbLf & " ADD user_etc10 VARCHAR(255) DEFAULT '' "
                Call DB_EXECUTE(myCon, strQuery, DbName)
            End If
        End If
    End Sub
End Class
