' Creates or updates a set of MySQL tables, one private method per table, each taking an open
' MySqlConnection, a database name and a table name. Every method returns at once when the shared
' _dataTable snapshot of existing tables is Nothing; otherwise it filters that snapshot for the
' database and table pair. When no row matches, it builds a CREATE TABLE statement, passes that
' text to _dbEngineService.AppendEngineQuery (in most methods only when WSREC.DBEtc is "4"), and
' runs it through DB_EXECUTE. When a row matches, most methods probe with FieldExist,
' FieldTypeExist or IndexExist and send ALTER statements for whatever is missing. hKcdCreate
' declares a foreign key to hys.ys_code in the same database, so it depends on that table.
Option Strict Off
Option Explicit On

Imports pelnodexVarSetup.clsVarSetup
Imports MySql.Data.MySqlClient
Imports System.Data.OleDb

Partial Public Class clsConnection

#Region "변수 선언"
#End Region

#Region "한방약수가 조회명단 테이블 생성"
    ''' <summary>
    ''' Makes sure tbName exists with the schema below, keyed on ys_code. An existing table is
    ''' brought forward one guarded step at a time, so a second run against an up-to-date table
    ''' sends no ALTER.
    ''' </summary>
    Private Sub hYjCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim hQuery As String = ""

        ' If there is no snapshot of existing tables, the method neither creates nor alters
        ' anything.
        If _dataTable Is Nothing Then Return
        ' This is a DataTable.Select filter on the database and table-name columns, and zero
        ' matching rows counts as absent. The CREATE below has no IF NOT EXISTS, so this lookup is
        ' the only thing that keeps it from being sent for a table that already exists.
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
            hQuery = " CREATE TABLE " & tbName & " ( "
            hQuery = hQuery & " ys_code VARCHAR(20) NOT NULL, "                 '// 약수가코드 //
            hQuery = hQuery & " jk_ycode VARCHAR(9) DEFAULT '', "               '// jk_ycode.hys.ys_ycode //
            hQuery = hQuery & " jk_kormyung VARCHAR(255) DEFAULT '', "            '// 명칭 //
            hQuery = hQuery & " jk_engname VARCHAR(255) DEFAULT '', "           '// 영문명칭 //
            hQuery = hQuery & " ys_hcode VARCHAR(2) DEFAULT '', "               '// 병원코드 //
            hQuery = hQuery & " ys_mcode VARCHAR(2) DEFAULT '', "
            hQuery = hQuery & " jk_bodanga VARCHAR(10) DEFAULT '0', "
            hQuery = hQuery & " jk_tejang VARCHAR(10) DEFAULT '0', "
            hQuery = hQuery & " ys_yewe VARCHAR(2) DEFAULT '', "
            hQuery = hQuery & " jk_bogu VARCHAR(1) DEFAULT '', "                '// 보구체크 //
            hQuery = hQuery & " jk_bogasan VARCHAR(1) DEFAULT '', "
            hQuery = hQuery & " jk_ymd VARCHAR(8) DEFAULT '', "                 '// 약수가 일 //
            hQuery = hQuery & " ys_jungji VARCHAR(8) DEFAULT '', "              '// 검색용 //
            hQuery = hQuery & " ys_bunryu VARCHAR(15) DEFAULT '', "             '// 분류 //
            hQuery = hQuery & " ys_yakgu VARCHAR(1) DEFAULT '',  "
            hQuery = hQuery & " ys_wechk VARCHAR(1) DEFAULT '', "               '// 외국체크 //
            hQuery = hQuery & " ys_hchk VARCHAR(1) DEFAULT '0', "               '// 한방체크 //
            hQuery = hQuery & " ys_notldrg VARCHAR(1) DEFAULT '0', "            '// 기본적으로사용안함 ("") //
            hQuery = hQuery & " ys_bigup VARCHAR(1) DEFAULT '0', "              '// 별지별도 //
            hQuery = hQuery & " ys_bohoon VARCHAR(1) DEFAULT '0', "             '// 보훈 //
            hQuery = hQuery & " ys_jinchal VARCHAR(2) DEFAULT '', "             '// 진찰료 //
            hQuery = hQuery & " ys_notjumsu VARCHAR(1) DEFAULT '0', "           '// 점수변환원내 //
            hQuery = hQuery & " ys_basis VARCHAR(1) DEFAULT '', "               '// 포괄근거 //
            hQuery = hQuery & " ys_etc1 VARCHAR(255) DEFAULT '', "             '// 기타1 //
            hQuery = hQuery & " ys_etc2 VARCHAR(255) DEFAULT '', "             '// 기타2 //
            hQuery = hQuery & " ys_etc3 VARCHAR(255) DEFAULT '', "             '// 기타3 //
            hQuery = hQuery & " ys_class VARCHAR(100) NOT NULL , "
            hQuery = hQuery & " ys_lclass VARCHAR(60) NOT NULL , "
            hQuery = hQuery & " ys_mclass VARCHAR(60) NOT NULL , "
            hQuery = hQuery & " ys_sclass VARCHAR(100) NOT NULL, "
            ' ys_code alone is the primary key, so each code can appear at most once.
            hQuery = hQuery & " PRIMARY KEY (ys_code), "
            hQuery = hQuery & " INDEX name ( ys_code, jk_ycode, ys_hcode, ys_mcode, ys_bunryu ), "
            hQuery = hQuery & " INDEX emryjindex03 ( ys_bunryu, ys_hcode ), "
            hQuery = hQuery & " INDEX emryjindex04 ( ys_lclass, ys_mclass, ys_sclass, ys_code ), "
            hQuery = hQuery & " INDEX emryjindex05 ( jk_bogasan, ys_code )) "
            ' The COMMENT is added before the hand-off. Here AppendEngineQuery receives it, unlike
            ' in hJkCreate, hYhCreate, hSyhCreate, hHyCreate and hySkCreate.
            hQuery = hQuery & " COMMENT = '한방약수가조회명단' "

            ' The statement text goes to _dbEngineService only when WSREC.DBEtc equals "4".
            ' DB_EXECUTE below runs in either case.
            If WSREC.DBEtc = "4" Then
                _dbEngineService.AppendEngineQuery(hQuery)
            End If


            DB_EXECUTE(myCon, hQuery, DbName)
        Else
            ' jk_kormyung is widened to VARCHAR(200) only when it is neither 200 nor 255 wide, so
            ' a column already at 255 is never narrowed. Example: a table with jk_kormyung
            ' VARCHAR(60) and no jk_engname is set to 200 here, then to 255 by the jk_engname step
            ' below.
            If Not FieldTypeExist(DbName, tbName, "jk_kormyung", "VARCHAR(200)") AndAlso Not FieldTypeExist(DbName, tbName, "jk_kormyung", "VARCHAR(255)") Then
                hQuery = " ALTER TABLE " & tbName & " "
                hQuery = hQuery & " MODIFY jk_kormyung VARCHAR(200) DEFAULT '' "
                DB_EXECUTE(myCon, hQuery, DbName)
            End If

            ' jk_bogu is placed right after ys_yewe, the same position it has in the CREATE above,
            ' so new and upgraded tables share one column order.
            If Not FieldExist(DbName, tbName, "jk_bogu") Then
                hQuery = " ALTER TABLE " & tbName
                hQuery = hQuery & " ADD COLUMN jk_bogu VARCHAR(1) DEFAULT '' AFTER ys_yewe "
                DB_EXECUTE(myCon, hQuery, DbName)
            End If

            ' When FieldTypeExist does not report VARCHAR(20), ys_code is redefined with the width
            ' and NOT NULL used by the CREATE.
            If Not FieldTypeExist(DbName, tbName, "ys_code", "VARCHAR(20)") Then
                hQuery = " ALTER TABLE " & tbName & " "
                hQuery = hQuery & " MODIFY ys_code VARCHAR(20) NOT NULL "
                DB_EXECUTE(myCon, hQuery, DbName)
            End If

            ' Two statements share one command text. The ALTER widens jk_kormyung to 255 and
            ' inserts jk_engname after it, then the UPDATE copies each row's jk_kormyung into
            ' jk_engname. This relies on the command accepting batched statements.
            If Not FieldExist(DbName, tbName, "jk_engname") Then
                hQuery = $"
                            ALTER TABLE {tbName}
                            MODIFY jk_kormyung VARCHAR(255) DEFAULT '', 
                            ADD jk_engname VARCHAR(255) DEFAULT '' AFTER jk_kormyung;
                            UPDATE {tbName} SET
                            jk_engname = jk_kormyung;"
                DB_EXECUTE(myCon, hQuery, DbName)
            End If

            ' The four class columns are added together at the end of the table, since no AFTER is
            ' given. A table that has ys_class is taken to have the other three as well.
            If Not FieldExist(DbName, tbName, "ys_class") Then
                hQuery = $"
                            ALTER TABLE {tbName}
                            ADD COLUMN ys_class VARCHAR(100) NOT NULL ,
                            ADD COLUMN ys_lclass VARCHAR(60) NOT NULL ,
                            ADD COLUMN ys_mclass VARCHAR(60) NOT NULL ,
                            ADD COLUMN ys_sclass VARCHAR(100) NOT NULL "
                DB_EXECUTE(myCon, hQuery, DbName)
            End If

            ' Only emryjindex03 is probed, but both 03 and 04 are added, so a table holding 03 is
            ' assumed to hold 04 too. These index statements qualify the table with DbName, unlike
            ' the column steps above.
            If Not IndexExist(DbName, tbName, "emryjindex03") Then
                hQuery = " ALTER TABLE " & DbName & "." & tbName
                hQuery = hQuery & " ADD INDEX emryjindex03 ( ys_bunryu, ys_hcode ), "
                hQuery = hQuery & " ADD INDEX emryjindex04 ( ys_lclass, ys_mclass, ys_sclass, ys_code ) "
                DB_EXECUTE(myCon, hQuery, DbName)
            End If

            ' emryjindex05 is probed on its own, so a table that already has 03 and 04 still gets
            ' it.
            If Not IndexExist(DbName, tbName, "emryjindex05") Then
                hQuery = " ALTER TABLE " & DbName & "." & tbName
                hQuery = hQuery & " ADD INDEX emryjindex05 ( jk_bogasan, ys_code ) "
                DB_EXECUTE(myCon, hQuery, DbName)
            End If
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Makes sure the m_code table, or its log variant, exists. The lookup result is not branched
    ''' on: after the Nothing check, CREATE TABLE IF NOT EXISTS is always sent, and no ALTER is ever
    ''' issued for an existing table.
    ''' </summary>
    Private Sub hMedInfoCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim hQuery As String = ""

        If _dataTable Is Nothing Then Return
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
        End If

        ' Only the exact name "hmedinfolog" selects the log layout. The Logs object, built with
        ' isLog, supplies the text placed before m_code. When isLog is True, it also supplies the
        ' key clause used in place of PRIMARY KEY (m_code).
        Dim isLog As Boolean = tbName = "hmedinfolog"
        Dim logs As New Logs("m", isLog)

        hQuery = $"
CREATE TABLE IF NOT EXISTS {tbName} ( 
{logs.NonAutoHeaderText}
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
{If(isLog, logs.NonAutoPrimaryKeyText, "PRIMARY KEY (m_code)")}
)"
        ' In this method the text goes to AppendEngineQuery whatever WSREC.DBEtc holds.
        _dbEngineService.AppendEngineQuery(hQuery)


        DB_EXECUTE(myCon, hQuery, DbName)
    End Sub
    ''' <summary>
    ''' Makes sure the mi_code-keyed table exists. Like hMedInfoCreate, it sends CREATE TABLE IF NOT
    ''' EXISTS after the Nothing check whatever the lookup finds, and it has no log variant and no
    ''' upgrade steps.
    ''' </summary>
    Private Sub hMedInfoImageCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim hQuery As String = ""

        If _dataTable Is Nothing Then Return
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
        End If


        ' Each mi_code has at most one row, and that row holds the image bytes in mi_image.
        hQuery = $"
CREATE TABLE IF NOT EXISTS {tbName} ( 
mi_code varchar(20) NOT NULL, 
mi_image longblob DEFAULT '', 
mi_userid varchar(20) DEFAULT '', 
mi_etc1 varchar(255) DEFAULT '', 
mi_etc2 varchar(255) DEFAULT '', 
mi_etc3 varchar(255) DEFAULT '', 
PRIMARY Key (mi_code)
)"
        _dbEngineService.AppendEngineQuery(hQuery)


        DB_EXECUTE(myCon, hQuery, DbName)
    End Sub


#Region "KCD코드 테이블 생성"
    ''' <summary>
    ''' Makes sure the kcd table or its log variant exists. If the lookup finds the table, kcd_seq
    ''' is added when missing. In both cases the CREATE TABLE IF NOT EXISTS below is then sent, and
    ''' it leaves an existing table as it is.
    ''' </summary>
    Private Sub hKcdCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim hQuery As String = ""

        If _dataTable Is Nothing Then Return
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
        Else
            ' kcd_seq goes after kcd_engmyung, matching its place in the CREATE below. Existing
            ' rows get the default 0.
            If Not FieldExist(DbName, tbName, "kcd_seq") Then
                hQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                hQuery = hQuery & " ADD kcd_seq INTEGER DEFAULT 0 AFTER kcd_engmyung"
                DB_EXECUTE(myCon, hQuery, DbName)
            End If
        End If

        ' Only tbName "hkcdlog" is treated as the log table. logs.GetField and logs.GetPrimary
        ' supply the leading column text and the key clause.
        Dim isLog As Boolean = tbName = "hkcdlog"
        Dim logs As New Logs("kcd", isLog)

        ' In MySQL, # starts a comment that runs to the end of the line, so the kcd_auto text
        ' after it is not executed; only what logs.GetField returns comes before kcd_code. The
        ' FOREIGN KEY ties kcd_code to ys_code in DbName.hys.
        hQuery = $" 
CREATE TABLE IF NOT EXISTS {tbName} ( 
  {logs.GetField}  # kcd_auto BIGINT NOT NULL AUTO_INCREMENT, 
  kcd_code varchar(20) Not NULL , 
  kcd_skcode varchar(20) Not NULL, 
  kcd_kormyung varchar(255) DEFAULT '', 
  kcd_engmyung varchar(255) DEFAULT '', 
  kcd_seq INTEGER DEFAULT 0,
  kcd_etc1 varchar(255) DEFAULT '', 
  kcd_etc2 varchar(255) DEFAULT '', 
  kcd_etc3 varchar(255) DEFAULT '', 
  {logs.GetPrimary}
  FOREIGN KEY(kcd_code) REFERENCES {DbName}.hys(ys_code)
)"
        ' As in hMedInfoCreate, the text is handed on whatever WSREC.DBEtc holds.
        _dbEngineService.AppendEngineQuery(hQuery)

        DB_EXECUTE(myCon, hQuery, DbName)
    End Sub
#End Region

#Region "한방약수가 적용일자별단가 테이블 생성"
    ''' <summary>
    ''' Makes sure the jk table exists. Log selects the log layout: four jk_log* columns first, no
    ''' primary key, and single-column indexes instead. For an existing table, two column fixes are
    ''' applied and the method returns, whatever Log was passed.
    ''' </summary>
    Private Sub hJkCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String, ByVal Log As Boolean)
        Dim hQuery As String = ""

        If _dataTable Is Nothing Then Return
        ' Zero rows means control falls through to the CREATE below. Otherwise the upgrade steps
        ' run, and the Return keeps the CREATE from being sent.
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
        Else
            If Not FieldTypeExist(DbName, tbName, "jk_code", "VARCHAR(20)") Then
                hQuery = " ALTER TABLE " & tbName & " "
                hQuery = hQuery & " MODIFY jk_code VARCHAR(20) NOT NULL "
                DB_EXECUTE(myCon, hQuery, DbName)
            End If

            ' jk_engname is added as NOT NULL after jk_engmyung. In the same command text,
            ' jk_kormyung is copied into it for every existing row.
            If Not FieldExist(DbName, tbName, "jk_engname") Then
                hQuery = $"
                            ALTER TABLE {tbName} 
                            ADD jk_engname VARCHAR(255) NOT NULL AFTER jk_engmyung; 
                            UPDATE {tbName} SET
                            jk_engname = jk_kormyung;"
                DB_EXECUTE(myCon, hQuery, DbName)
            End If

            Return
        End If

        ' Unlike hYjCreate, this CREATE qualifies the table as DbName.tbName and includes IF NOT
        ' EXISTS.
        hQuery = " CREATE TABLE IF NOT EXISTS  " & DbName & "." & tbName & " ( "
        ' The log columns come first. The server fills jk_logdatetime with CURRENT_TIMESTAMP when
        ' an insert leaves it out.
        If Log Then
            hQuery = hQuery & " jk_logdatetime DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP,"
            hQuery = hQuery & " jk_loggubun VARCHAR(1) NOT NULL,"
            hQuery = hQuery & " jk_loguser VARCHAR(20) NOT NULL,"
            hQuery = hQuery & " jk_logcomputer VARCHAR(30) NOT NULL,"
        End If
        hQuery = hQuery & " jk_code VARCHAR(20) NOT NULL, "
        hQuery = hQuery & " jk_ymd VARCHAR(8) NOT NULL, "
        hQuery = hQuery & " jk_ycode VARCHAR(9) DEFAULT '', "
        hQuery = hQuery & " jk_kormyung VARCHAR(255) DEFAULT '', "
        hQuery = hQuery & " jk_engmyung VARCHAR(255) DEFAULT '', "
        hQuery = hQuery & " jk_engname VARCHAR(255) DEFAULT '', "
        hQuery = hQuery & " jk_tejang VARCHAR(10) DEFAULT '0', "
        hQuery = hQuery & " jk_bogu VARCHAR(1) DEFAULT '', "
        hQuery = hQuery & " jk_bogasan VARCHAR(1) DEFAULT '', "
        hQuery = hQuery & " jk_jbgu VARCHAR(1) DEFAULT '', "
        hQuery = hQuery & " jk_jbgasan VARCHAR(1) DEFAULT '', "
        hQuery = hQuery & " jk_sjgu VARCHAR(1) DEFAULT '', "
        hQuery = hQuery & " jk_sjgasan VARCHAR(1) DEFAULT '', "
        hQuery = hQuery & " jk_gHcheck VARCHAR(1) DEFAULT '', "
        hQuery = hQuery & " jk_smcheck VARCHAR(1) DEFAULT '', "
        hQuery = hQuery & " jk_naicheck VARCHAR(1) DEFAULT '', "
        hQuery = hQuery & " jk_xraycheck VARCHAR(1) DEFAULT '', "
        hQuery = hQuery & " jk_macheck VARCHAR(1) DEFAULT '', "
        hQuery = hQuery & " jk_ycodecheck VARCHAR(1) DEFAULT '', "
        hQuery = hQuery & " jk_bodanga VARCHAR(10) DEFAULT '0', "
        hQuery = hQuery & " jk_bokdanga VARCHAR(10) DEFAULT '0', "
        hQuery = hQuery & " jk_bosdanga VARCHAR(10) DEFAULT '0', "
        hQuery = hQuery & " jk_jbdanga VARCHAR(10) DEFAULT '0', "
        hQuery = hQuery & " jk_jbkdanga VARCHAR(10) DEFAULT '0', "
        hQuery = hQuery & " jk_jbsdanga VARCHAR(10) DEFAULT '0', "
        hQuery = hQuery & " jk_ildanga VARCHAR(10) DEFAULT '0', "
        hQuery = hQuery & " jk_noincheck VARCHAR(1) DEFAULT '', "
        hQuery = hQuery & " jk_extend VARCHAR(1) DEFAULT '', "
        hQuery = hQuery & " jk_daeche VARCHAR(1) DEFAULT '',  "
        hQuery = hQuery & " jk_username VARCHAR(20) DEFAULT '', "
        hQuery = hQuery & " jk_addPct VARCHAR(3) DEFAULT '0', "
        hQuery = hQuery & " jk_minusPct VARCHAR(3) DEFAULT '0', "
        hQuery = hQuery & " jk_dur VARCHAR(1) DEFAULT '', "
        hQuery = hQuery & " jk_age VARCHAR(3) DEFAULT '', "
        hQuery = hQuery & " jk_agedanwi VARCHAR(1) DEFAULT '', "
        hQuery = hQuery & " jk_etc1 VARCHAR(255) DEFAULT '', "
        hQuery = hQuery & " jk_etc2 VARCHAR(255) DEFAULT '', "
        hQuery = hQuery & " jk_etc3 VARCHAR(255) DEFAULT '', "
        ' Each branch ends with the parenthesis that closes the column list. The log table has no
        ' key, so the same jk_code and jk_ymd can appear in many log rows.
        If Log Then
            hQuery = hQuery & " INDEX jklogindex1(jk_logdatetime), "
            hQuery = hQuery & " INDEX jklogindex2(jk_loggubun), "
            hQuery = hQuery & " INDEX jklogindex3(jk_loguser), "
            hQuery = hQuery & " INDEX jkindex1(jk_code), "
            hQuery = hQuery & " INDEX jkindex2(jk_ymd), "
            hQuery = hQuery & " INDEX jkindex3(jk_ycode),"
            hQuery = hQuery & " INDEX jkindex4(jk_kormyung),"
            hQuery = hQuery & " INDEX jkindex5(jk_bogasan))"
        Else
            ' The (jk_code, jk_ymd) key allows one row per code per jk_ymd. For example, ('A','1')
            ' and ('A','2') are two separate rows, while a second ('A','1') is rejected.
            hQuery = hQuery & " PRIMARY KEY (jk_code,jk_ymd), "
            hQuery = hQuery & " INDEX jkemrindex ( jk_code, jk_ymd, jk_ycode, jk_kormyung, jk_bogasan )) "
        End If
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(hQuery)
        End If

        ' The COMMENT is appended after the hand-off, so AppendEngineQuery gets text ending at the
        ' closing parenthesis, while DB_EXECUTE gets it with the table comment.
        hQuery = hQuery & " COMMENT = '한방약수가적용일자별단가' "

        DB_EXECUTE(myCon, hQuery, DbName)
    End Sub
#End Region

#Region "한방약수가 별상병경혈 테이블 생성"
    ''' <summary>
    ''' Makes sure the yh table exists. For an existing table it adds yh_seq if missing, fixes the
    ''' type of yh_code, and returns.
    ''' </summary>
    Private Sub hYhCreate(ByVal mycon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim hQuery As String = ""

        If _dataTable Is Nothing Then Return
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
        Else
            ' A single ALTER makes all three changes, so yh_kormyung and yh_hmyung are redefined
            ' only on the run that adds yh_seq. Existing rows get yh_seq 0.
            If Not FieldExist(DbName, tbName, "yh_seq") Then
                hQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                hQuery = hQuery & " ADD yh_seq INTEGER NOT NULL DEFAULT '0' AFTER yh_ycode, "
                hQuery = hQuery & " MODIFY yh_kormyung VARCHAR(255) NOT NULL, "
                hQuery = hQuery & " MODIFY yh_hmyung VARCHAR(255) NOT NULL "
                DB_EXECUTE(mycon, hQuery, DbName)
            End If

            If Not FieldTypeExist(DbName, tbName, "yh_code", "VARCHAR(20)") Then
                hQuery = " ALTER TABLE " & tbName & " "
                hQuery = hQuery & " MODIFY yh_code VARCHAR(20) NOT NULL "
                DB_EXECUTE(mycon, hQuery, DbName)
            End If

            Return
        End If

        hQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        hQuery = hQuery & " yh_code VARCHAR(20) NOT NULL, "         '// PK //
        hQuery = hQuery & " yh_gubun VARCHAR(1) NOT NULL, "         '// Pk //
        hQuery = hQuery & " yh_hcode VARCHAR(9) NOT NULL, "
        hQuery = hQuery & " yh_ycode VARCHAR(9) NOT NULL, "
        hQuery = hQuery & " yh_seq INTEGER NOT NULL, "
        hQuery = hQuery & " yh_kormyung VARCHAR(255) NOT NULL, "
        hQuery = hQuery & " yh_hmyung VARCHAR(255) NOT NULL, "
        ' The key leaves out yh_ycode and yh_seq, so there is at most one row per yh_code,
        ' yh_gubun and yh_hcode.
        hQuery = hQuery & " PRIMARY KEY ( yh_code, yh_gubun, yh_hcode )) "
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(hQuery)
        End If
        ' As in hJkCreate, the COMMENT reaches DB_EXECUTE but not AppendEngineQuery.
        hQuery = hQuery & " COMMENT = '한방약수가별상병경혈' "

        DB_EXECUTE(mycon, hQuery, DbName)
    End Sub
#End Region

#Region "한방상병별약수가 경혈 테이블 생성"
    ''' <summary>
    ''' Creates the syh table only when the lookup finds none. An existing table gets no column
    ''' checks.
    ''' </summary>
    Private Sub hSyhCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim hQuery As String = ""

        If _dataTable Is Nothing Then Return
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
        Else
            Return
        End If

        hQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        hQuery = hQuery & " syh_skcode VARCHAR(6) NOT NULL, "       '// PK1 //
        hQuery = hQuery & " syh_ycode VARCHAR(9) NOT NULL, "        '// PK2 //
        hQuery = hQuery & " syh_hycode VARCHAR(9) NOT NULL, "        '// PK3 //
        hQuery = hQuery & " syh_hcode VARCHAR(2) NOT NULL, "
        hQuery = hQuery & " syh_skmyung VARCHAR(100) DEFAULT '', "
        hQuery = hQuery & " syh_ysmyung VARCHAR(100) DEFAULT '', "
        hQuery = hQuery & " syh_hymyung VARCHAR(100) DEFAULT '', "
        hQuery = hQuery & " syh_etc1 VARCHAR(255) DEFAULT '', "
        hQuery = hQuery & " syh_etc2 VARCHAR(255) DEFAULT '', "
        hQuery = hQuery & " syh_etc3 VARCHAR(255) DEFAULT '', "
        ' The key is skcode, ycode and hycode. syh_hcode and the name columns are outside it.
        hQuery = hQuery & " PRIMARY KEY ( syh_skcode, syh_ycode, syh_hycode )) "
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(hQuery)
        End If
        hQuery = hQuery & " COMMENT = '한방상병별약수가경혈' "

        DB_EXECUTE(myCon, hQuery, DbName)
    End Sub
#End Region

#Region "한방경혈코드 테이블 생성"
    ''' <summary>
    ''' Makes sure the hy code table exists. For an existing table, two guarded ALTERs bring it
    ''' toward the CREATE layout, and then the method returns.
    ''' </summary>
    Private Sub hHyCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim hQuery As String = ""

        If _dataTable Is Nothing Then Return
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
        Else
            ' The missing hy_index alone triggers this one statement. It adds hy_index after
            ' hy_code, adds the three etc columns at the end, and redefines hy_myung as
            ' VARCHAR(255) NOT NULL.
            If Not FieldExist(DbName, tbName, "hy_index") Then
                hQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                hQuery = hQuery & " ADD hy_index VARCHAR(1) NOT NULL DEFAULT '0' AFTER hy_code, "
                hQuery = hQuery & " ADD hy_etc1 VARCHAR(255) NOT NULL, "
                hQuery = hQuery & " ADD hy_etc2 VARCHAR(255) NOT NULL, "
                hQuery = hQuery & " ADD hy_etc3 VARCHAR(255) NOT NULL, "
                hQuery = hQuery & " MODIFY hy_myung VARCHAR(255) NOT NULL "
                DB_EXECUTE(myCon, hQuery, DbName)
            End If

            ' Only hy_group is probed, so a table that has hy_group is assumed to have
            ' hy_groupname too.
            If Not FieldExist(DbName, tbName, "hy_group") Then
                hQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                hQuery = hQuery & " ADD hy_groupname VARCHAR(255) NOT NULL AFTER hy_myung, "
                hQuery = hQuery & " ADD hy_group VARCHAR(20) NOT NULL AFTER hy_myung "
                DB_EXECUTE(myCon, hQuery, DbName)
            End If

            Return
        End If

        hQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        hQuery = hQuery & " hy_code VARCHAR(9) NOT NULL, "
        hQuery = hQuery & " hy_index VARCHAR(1) NOT NULL DEFAULT '0', "
        hQuery = hQuery & " hy_myung VARCHAR(255) NOT NULL, "
        hQuery = hQuery & " hy_group VARCHAR(20) NOT NULL, "
        hQuery = hQuery & " hy_groupname VARCHAR(255) NOT NULL, "
        hQuery = hQuery & " hy_etc1 VARCHAR(255) NOT NULL, "
        hQuery = hQuery & " hy_etc2 VARCHAR(255) NOT NULL, "
        hQuery = hQuery & " hy_etc3 VARCHAR(255) NOT NULL, "
        hQuery = hQuery & " PRIMARY KEY ( hy_code )) "
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(hQuery)
        End If
        hQuery = hQuery & " COMMENT = '한방경혈코드' "

        DB_EXECUTE(myCon, hQuery, DbName)
    End Sub
#End Region

#Region "한방경혈코드 테이블 생성"
    ''' <summary>
    ''' Makes sure the table keyed by hy_code, hy_index and hy_skcode exists. An existing table that
    ''' lacks hy_index is moved to that key in one ALTER, and then the method returns.
    ''' </summary>
    Private Sub hySkCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim hQuery As String = ""

        If _dataTable Is Nothing Then Return
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
        Else
            ' DROP PRIMARY KEY and ADD PRIMARY KEY are in the same ALTER, so the new key is built
            ' once hy_index and hy_seq exist. Every existing row gets hy_index '0', so the new key
            ' is unique only if hy_code with hy_skcode already was.
            If Not FieldExist(DbName, tbName, "hy_index") Then
                hQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                hQuery = hQuery & " DROP PRIMARY KEY, "
                hQuery = hQuery & " ADD hy_index VARCHAR(1) NOT NULL DEFAULT '0' AFTER hy_code, "
                hQuery = hQuery & " ADD hy_seq INTEGER NOT NULL DEFAULT 0 AFTER hy_skcode, "
                hQuery = hQuery & " ADD hy_etc1 VARCHAR(255) NOT NULL, "
                hQuery = hQuery & " ADD hy_etc2 VARCHAR(255) NOT NULL, "
                hQuery = hQuery & " ADD hy_etc3 VARCHAR(255) NOT NULL, "
                hQuery = hQuery & " ADD PRIMARY KEY ( hy_code, hy_index, hy_skcode )"
                DB_EXECUTE(myCon, hQuery, DbName)
            End If

            Return
        End If

        hQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        hQuery = hQuery & " hy_code VARCHAR(9) NOT NULL, "
        hQuery = hQuery & " hy_index VARCHAR(1) NOT NULL DEFAULT '0', "
        hQuery = hQuery & " hy_skcode VARCHAR(6) NOT NULL, "
        hQuery = hQuery & " hy_seq INTEGER NOT NULL DEFAULT 0, "
        hQuery = hQuery & " hy_etc1 VARCHAR(255) NOT NULL, "
        hQuery = hQuery & " hy_etc2 VARCHAR(255) NOT NULL, "
        hQuery = hQuery & " hy_etc3 VARCHAR(255) NOT NULL, "
        hQuery = hQuery & " PRIMARY KEY ( hy_code, hy_index, hy_skcode )) "
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(hQuery)
        End If
        hQuery = hQuery & " COMMENT = '한방경혈코드' "

        DB_EXECUTE(myCon, hQuery, DbName)
    End Sub
#End Region

#Region "MCC 조회 명단"
    ''' <summary>
    ''' Makes sure the cc table exists. For an existing table it only sets cc_mccode to VARCHAR(20)
    ''' NOT NULL and returns.
    ''' </summary>
    Private Sub HMccCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim hQuery As String = ""

        If _dataTable Is Nothing Then Return
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
        Else
            If Not FieldTypeExist(DbName, tbName, "cc_mccode", "VARCHAR(20)") Then
                hQuery = " ALTER TABLE " & tbName & " "
                hQuery = hQuery & " MODIFY cc_mccode VARCHAR(20) NOT NULL "
                DB_EXECUTE(myCon, hQuery, DbName)
            End If

            Return
        End If

        hQuery = " CREATE TABLE IF NOT EXISTS  " & DbName & "." & tbName & " ( "
        hQuery = hQuery & " cc_mccode  VARCHAR(20)   NOT NULL  , "
        hQuery = hQuery & " cc_gubun VARCHAR(1) NOT NULL , "           '//한방 구분코드 W :기능검사 //
        hQuery = hQuery & " cc_dup INTEGER  NOT NULL  , "
        hQuery = hQuery & " cc_myung VARCHAR(255) , "
        ' Putting cc_dup in the key lets one cc_mccode and cc_gubun pair hold several rows, such
        ' as (X,'W',1) and (X,'W',2). No COMMENT clause is added here.
        hQuery = hQuery & " PRIMARY KEY ( cc_mccode, cc_gubun, cc_dup )) "
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(hQuery)
        End If

        DB_EXECUTE(myCon, hQuery, DbName)
    End Sub
#End Region

#Region "마취조회명단"
    ''' <summary>
    ''' Makes sure the mc table exists. On an existing table, three guarded steps run in an order
    ''' that matters: the group columns, then the rename of mc_chamgo, then the mc_code width.
    ''' </summary>
    Private Sub hMcCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim hQuery As String = ""

        If _dataTable Is Nothing Then Return
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
        Else
            ' A missing mc_lgroup triggers adding the whole chain from mc_grpcheck to mc_etc6,
            ' each column placed after the one before it, starting from mc_etc3. Here the group
            ' code columns are VARCHAR(10), while the CREATE below makes them VARCHAR(100).
            If Not FieldExist(DbName, tbName, "mc_lgroup") Then
                hQuery = " ALTER TABLE " & tbName & " "
                hQuery = hQuery & " ADD mc_grpcheck CHAR(1) DEFAULT '0' AFTER mc_etc3, "
                hQuery = hQuery & " ADD mc_lgroup VARCHAR(10) DEFAULT '' AFTER mc_grpcheck, "                   'L: 대그룹
                hQuery = hQuery & " ADD mc_lgroupname VARCHAR(100) DEFAULT '' AFTER mc_lgroup, "
                hQuery = hQuery & " ADD mc_mgroup VARCHAR(10) DEFAULT '' AFTER mc_lgroupname, "
                hQuery = hQuery & " ADD mc_mgroupname VARCHAR(100) DEFAULT '' AFTER mc_mgroup, "
                hQuery = hQuery & " ADD mc_sgroup VARCHAR(10) DEFAULT '' AFTER mc_mgroupname, "
                hQuery = hQuery & " ADD mc_sgroupname VARCHAR(100) DEFAULT '' AFTER mc_sgroup, "
                hQuery = hQuery & " ADD mc_chejil VARCHAR(100) DEFAULT '' AFTER mc_sgroupname, "              'chejil : 체질(내과, 외과 ==>소아/신경/정형/재활)
                hQuery = hQuery & " ADD mc_bigo TEXT AFTER mc_chejil, "
                hQuery = hQuery & " ADD mc_etc4 VARCHAR(255) DEFAULT '' AFTER mc_bigo , "
                hQuery = hQuery & " ADD mc_etc5 VARCHAR(255) DEFAULT '' AFTER mc_etc4, "
                hQuery = hQuery & " ADD mc_etc6 VARCHAR(255) DEFAULT '' AFTER mc_etc5 "
                DB_EXECUTE(myCon, hQuery, DbName)
            End If

            ' mc_chamgo is renamed to mc_bigo as TEXT. The block above already adds mc_bigo, so
            ' this rename runs only when mc_lgroup was present but mc_bigo was not, and it needs
            ' mc_chamgo to exist.
            If Not FieldExist(DbName, tbName, "mc_bigo") Then
                hQuery = " ALTER TABLE " & tbName & " "
                hQuery = hQuery & " CHANGE mc_chamgo mc_bigo TEXT "
                DB_EXECUTE(myCon, hQuery, DbName)
            End If

            If Not FieldTypeExist(DbName, tbName, "mc_code", "VARCHAR(20)") Then
                hQuery = " ALTER TABLE " & tbName & " "
                hQuery = hQuery & " MODIFY mc_code VARCHAR(20) NOT NULL "
                DB_EXECUTE(myCon, hQuery, DbName)
            End If

            Return
        End If

        ' There is no IF NOT EXISTS and no DbName qualifier. The lookup alone decides whether this
        ' runs, and the bare name is resolved in the command's current database.
        hQuery = " CREATE TABLE " & tbName & " ( "
        hQuery = hQuery & " mc_code VARCHAR(20) NOT NULL, "
        hQuery = hQuery & " mc_jinchal VARCHAR(2) DEFAULT '', "
        hQuery = hQuery & " mc_hmcode VARCHAR(6) DEFAULT '', "
        hQuery = hQuery & " mc_jungji VARCHAR(8) DEFAULT '', "
        hQuery = hQuery & " mc_myung VARCHAR(60) DEFAULT '', "
        hQuery = hQuery & " mc_username VARCHAR(20) DEFAULT '', "
        hQuery = hQuery & " mc_chk VARCHAR(1) DEFAULT '', "
        hQuery = hQuery & " mc_bu VARCHAR(2) DEFAULT '', "
        hQuery = hQuery & " mc_etc1 VARCHAR(255) DEFAULT '', "
        hQuery = hQuery & " mc_etc2 VARCHAR(255) DEFAULT '', "
        hQuery = hQuery & " mc_etc3 VARCHAR(255) DEFAULT '', "
        hQuery = hQuery & " mc_grpcheck CHAR(1) DEFAULT '0', "
        hQuery = hQuery & " mc_lgroup VARCHAR(100) DEFAULT '', "                   'L: 대그룹
        hQuery = hQuery & " mc_lgroupname VARCHAR(100) DEFAULT '', "
        hQuery = hQuery & " mc_mgroup VARCHAR(100) DEFAULT '', "
        hQuery = hQuery & " mc_mgroupname VARCHAR(100) DEFAULT '', "
        hQuery = hQuery & " mc_sgroup VARCHAR(100) DEFAULT '', "
        hQuery = hQuery & " mc_sgroupname VARCHAR(100) DEFAULT '', "
        hQuery = hQuery & " mc_chejil VARCHAR(100) DEFAULT '', "              'chejil : 체질(내과, 외과 ==>소아/신경/정형/재활)
        hQuery = hQuery & " mc_bigo TEXT, "
        hQuery = hQuery & " mc_etc4 VARCHAR(255) DEFAULT '', "
        hQuery = hQuery & " mc_etc5 VARCHAR(255) DEFAULT '', "
        hQuery = hQuery & " mc_etc6 VARCHAR(255) DEFAULT '', "
        hQuery = hQuery & " PRIMARY KEY ( mc_code ))  "
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(hQuery)
        End If

        DB_EXECUTE(myCon, hQuery, DbName)

    End Sub
#End Region

#Region "마취조회명단 마취조합"
    ''' <summary>
    ''' Creates the mcm table only when it is absent. An existing table gets no checks.
    ''' </summary>
    Private Sub hMcmCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim hQuery As String = ""

        If _dataTable Is Nothing Then Return
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
        Else
            Return
        End If

        hQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        hQuery = hQuery & " mcm_hcode VARCHAR(2)  NOT NULL , "        '// 병원코드 1//
        hQuery = hQuery & " mcm_mcode  VARCHAR(4)  NOT NULL , "                    '// 마취구분(1:흡입 2:정맥 3:척추 4:경막외 5:신경차단 6:국소 7:국소+수면) //
        hQuery = hQuery & " mcm_myung VARCHAR(20) DEFAULT '', "                   '// 마취조합//
        hQuery = hQuery & " mcm_username VARCHAR(20) DEFAULT '', "                '// 사용자//
        ' The key is mcm_hcode with mcm_mcode, so each pair holds a single mcm_myung and
        ' mcm_username.
        hQuery = hQuery & " PRIMARY KEY ( mcm_hcode ,  mcm_mcode ))  "
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(hQuery)
        End If

        DB_EXECUTE(myCon, hQuery, DbName)
    End Sub
#End Region

End Class
