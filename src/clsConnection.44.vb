' Builds and runs the MySQL statements that create or upgrade a set of tables, with one private
' routine per table layout. Every routine follows the same path. It gives up when _dataTable is
' Nothing, then looks up the database and table pair in _dataTable. Only when no row matches does
' it assemble a CREATE TABLE IF NOT EXISTS statement and run it through DB_EXECUTE. When a row
' does match, most routines stop there, but the exam routines and the I010 routine probe existing
' columns with FieldExist or FieldTypeExist and send ALTER TABLE statements for what they find
' missing. The result therefore depends on _dataTable already holding an accurate list of existing
' tables when these routines are called.
Option Strict Off
Option Explicit On

Imports cspVarSetup.clsVarSetup
Imports MySql.Data.MySqlClient
Imports ConvenientLib.ConvenientModule

Partial Public Class clsConnection

#Region "데이타 베이스 생성"

    ''' <summary>
    ''' Creates the table keyed by bo_kiho plus bo_chart, with every other column a string
    ''' defaulting to ''. There is no upgrade branch, so a table already listed in _dataTable is
    ''' left exactly as it is.
    ''' </summary>
    Private Sub rBoCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim myTb As String = ""

        ' With no table list loaded there is nothing to compare against, so nothing is created at
        ' all, not even with IF NOT EXISTS.
        If _dataTable Is Nothing Then Exit Sub

        ' Select filters _dataTable on the two names, and a non-empty result is treated as the
        ' table already existing. With DbName a and tbName b, one row carrying a and b sends
        ' control to Exit Sub below, while zero rows fall through to build the CREATE.
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
            '계속
        Else
            Exit Sub
        End If

        ' The table name is qualified with DbName, so the CREATE lands in that database whatever
        ' database myCon has selected; IF NOT EXISTS keeps the statement harmless if the table
        ' exists but is missing from _dataTable.
        myTb = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        myTb = myTb & " bo_kiho VARCHAR(10) NOT NULL, "
        myTb = myTb & " bo_chart VARCHAR(8) NOT NULL , "
        myTb = myTb & " bo_myung VARCHAR(100) DEFAULT '', "
        myTb = myTb & " bo_jongbl VARCHAR(1) DEFAULT '', "
        myTb = myTb & " bo_suname VARCHAR(50) DEFAULT '', "
        myTb = myTb & " bo_sex char(2) DEFAULT '', "
        myTb = myTb & " bo_nai VARCHAR(5) DEFAULT '', "
        myTb = myTb & " bo_juso VARCHAR(100) DEFAULT '', "
        myTb = myTb & " bo_ibymd char(8) DEFAULT '', "
        myTb = myTb & " bo_teymd char(8) DEFAULT '',  "
        myTb = myTb & " bo_etc1 VARCHAR(100) DEFAULT '', "
        myTb = myTb & " bo_etc2 VARCHAR(100) DEFAULT '', "
        myTb = myTb & " bo_etc3 VARCHAR(100) DEFAULT '', "
        ' The composite key lets one bo_kiho appear under many bo_chart values, such as (K1, C1)
        ' and (K1, C2), but a second row with (K1, C1) is rejected as a duplicate key.
        myTb = myTb & " PRIMARY KEY ( bo_kiho, bo_chart )) "

        ' The finished statement is passed to AppendEngineQuery only when WSREC.DBEtc equals the
        ' string "4"; any other value skips this step.
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(myTb)
        End If

        ' Runs after the optional engine step, so anything AppendEngineQuery does with the query
        ' happens before execution.
        DB_EXECUTE(myCon, myTb, DbName)

    End Sub

    ''' <summary>
    ''' Same columns and key as rBoCreate, but the non-key columns have no DEFAULT '', so MySQL
    ''' makes them nullable and an insert that leaves one out stores NULL rather than an empty
    ''' string.
    ''' </summary>
    Private Sub rrBoCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim myTb As String = ""

        If _dataTable Is Nothing Then Exit Sub

        ' Same guard as rBoCreate: any matching row ends the routine, and this table also has no
        ' upgrade step.
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
            '계속
        Else
            Exit Sub
        End If

        myTb = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        myTb = myTb & " bo_kiho VARCHAR(10) NOT NULL, "
        myTb = myTb & " bo_chart VARCHAR(8) NOT NULL, "
        ' Without NOT NULL or DEFAULT, MySQL gives this and the following columns an implicit
        ' DEFAULT NULL.
        myTb = myTb & " bo_myung VARCHAR(100), "
        myTb = myTb & " bo_jongbl VARCHAR(1), "
        myTb = myTb & " bo_suname VARCHAR(50), "
        myTb = myTb & " bo_sex char(2), "
        myTb = myTb & " bo_nai VARCHAR(5), "
        myTb = myTb & " bo_juso VARCHAR(100), "
        myTb = myTb & " bo_ibymd char(8), "
        myTb = myTb & " bo_teymd char(8),  "
        myTb = myTb & " bo_etc1 VARCHAR(100), "
        myTb = myTb & " bo_etc2 VARCHAR(100), "
        myTb = myTb & " bo_etc3 VARCHAR(100), "
        myTb = myTb & " PRIMARY KEY ( bo_kiho, bo_chart )) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(myTb)
        End If

        DB_EXECUTE(myCon, myTb, DbName)

    End Sub

    ''' <summary>
    ''' Creates the table keyed by em_mccode plus the integer em_dup. When the table is already
    ''' listed, it instead brings an older layout up to date through two independent checks.
    ''' </summary>
    Private Sub ExamMcCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim myTb As String = ""

        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
            '계속
        Else
            ' em_etc6 alone serves as the marker for all five extra columns. If it is missing,
            ' em_etc6 through em_etc10 are added in one statement; if it is present, none of the
            ' other four are checked.
            If Not FieldExist(DbName, tbName, "em_etc6") Then
                ' Unlike the CREATE below, this ALTER names the table without the DbName prefix,
                ' so MySQL resolves it against whatever database the statement runs in.
                myTb = " ALTER TABLE " & tbName
                myTb = myTb & " ADD COLUMN em_etc6 VARCHAR(255) DEFAULT '', "
                myTb = myTb & " ADD COLUMN em_etc7 VARCHAR(255) DEFAULT '', "
                myTb = myTb & " ADD COLUMN em_etc8 VARCHAR(255) DEFAULT '', "
                myTb = myTb & " ADD COLUMN em_etc9 VARCHAR(255) DEFAULT '', "
                myTb = myTb & " ADD COLUMN em_etc10 VARCHAR(255) DEFAULT '' "

                DB_EXECUTE(myCon, myTb, DbName)
            End If
            ' Runs whether or not the first ALTER ran. When FieldTypeExist does not report
            ' em_yscode as VARCHAR(20), the column is redefined as VARCHAR(20) NOT NULL, unlike
            ' the nullable DEFAULT '' form used in the fresh CREATE.
            If Not FieldTypeExist(DbName, tbName, "em_yscode", "VARCHAR(20)") Then
                myTb = " ALTER TABLE " & tbName & " "
                myTb = myTb & " MODIFY em_yscode VARCHAR(20) NOT NULL "
                DB_EXECUTE(myCon, myTb, DbName)
            End If
            ' An existing table never reaches the CREATE below, so a column added only to the
            ' CREATE text reaches tables already listed in _dataTable only if a matching check is
            ' added above.
            Exit Sub
        End If

        myTb = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        myTb = myTb & " em_mccode VARCHAR(10) NOT NULL, "
        myTb = myTb & " em_dup INTEGER NOT NULL, "
        myTb = myTb & " em_mcmyung VARCHAR(60) DEFAULT '', "
        myTb = myTb & " em_gubun VARCHAR(2) DEFAULT '', "
        myTb = myTb & " em_examcode VARCHAR(10) DEFAULT '', "
        myTb = myTb & " em_yscode VARCHAR(20) DEFAULT '', "
        myTb = myTb & " em_ysmyung VARCHAR(80) DEFAULT '', "
        ' em_ilto is DOUBLE while em_haesu and em_chongto are INTEGER, so only em_ilto keeps a
        ' fraction; MySQL rounds a fractional value stored in an INTEGER column.
        myTb = myTb & " em_ilto DOUBLE DEFAULT 0, "
        myTb = myTb & " em_haesu INTEGER DEFAULT 0, "
        myTb = myTb & " em_chongto INTEGER DEFAULT 0, "
        myTb = myTb & " em_examtype VARCHAR(10) DEFAULT '', "
        myTb = myTb & " em_yongbup VARCHAR(100) DEFAULT '', "
        myTb = myTb & " em_chamgo VARCHAR(255) DEFAULT '', "
        myTb = myTb & " em_username VARCHAR(20) DEFAULT '', "
        myTb = myTb & " em_etc1 VARCHAR(80) DEFAULT '', "
        myTb = myTb & " em_etc2 VARCHAR(80) DEFAULT '', "
        myTb = myTb & " em_etc3 VARCHAR(80) DEFAULT '', "
        myTb = myTb & " em_etc4 VARCHAR(80) DEFAULT '', "
        myTb = myTb & " em_etc5 VARCHAR(80) DEFAULT '', "
        ' These five definitions match what the upgrade branch adds, so fresh and upgraded tables
        ' end up with the same em_etc6 to em_etc10 columns.
        myTb = myTb & " em_etc6 VARCHAR(255) DEFAULT '', "
        myTb = myTb & " em_etc7 VARCHAR(255) DEFAULT '', "
        myTb = myTb & " em_etc8 VARCHAR(255) DEFAULT '', "
        myTb = myTb & " em_etc9 VARCHAR(255) DEFAULT '', "
        myTb = myTb & " em_etc10 VARCHAR(255) DEFAULT '', "
        ' The key lets one em_mccode hold several rows told apart by em_dup, such as (M1, 1) and
        ' (M1, 2).
        myTb = myTb & " PRIMARY KEY ( em_mccode, em_dup ))  "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(myTb)
        End If

        DB_EXECUTE(myCon, myTb, DbName)

    End Sub

    ''' <summary>
    ''' Creates the table keyed on ep_examno alone, which allows one row per exam number. An
    ''' existing table is upgraded in two stages, marked by ep_enctype and ep_birthday.
    ''' </summary>
    Private Sub ExamPatCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim myTb As String = ""

        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
            '계속
        Else
            ' If ep_enctype is missing, one ALTER adds it and also widens ep_jumin to VARCHAR(48)
            ' NOT NULL, so MySQL applies both changes or neither.
            If Not FieldExist(DbName, tbName, "ep_enctype") Then
                myTb = " ALTER TABLE " & tbName & " "
                ' Adding the column with DEFAULT 'Y' fills every existing row with 'Y', the same
                ' value a fresh insert gets when it leaves the column out.
                myTb = myTb & " ADD ep_enctype VARCHAR(1) DEFAULT 'Y', "
                myTb = myTb & " MODIFY ep_jumin VARCHAR(48) NOT NULL "
                DB_EXECUTE(myCon, myTb, DbName)
            End If

            ' This check is separate from the ep_enctype one, so a table that already had
            ' ep_enctype still gets the new columns. ep_birthday is the marker for both
            ' ep_birthday and ep_sex, and ep_sex is never checked on its own.
            If Not FieldExist(DbName, tbName, "ep_birthday") Then
                myTb = " ALTER TABLE " & tbName & " "
                myTb = myTb & " ADD ep_birthday VARCHAR(8) DEFAULT '', "
                myTb = myTb & " ADD ep_sex VARCHAR(1) DEFAULT '' "
                DB_EXECUTE(myCon, myTb, DbName)
            End If

            Exit Sub
        End If

        myTb = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        myTb = myTb & " ep_examno VARCHAR(8) NOT NULL, "
        myTb = myTb & " ep_name VARCHAR(50) DEFAULT '', "
        myTb = myTb & " ep_jumin VARCHAR(48) DEFAULT '', "
        myTb = myTb & " ep_tel VARCHAR(20) DEFAULT '', "
        myTb = myTb & " ep_post VARCHAR(6) DEFAULT '', "
        myTb = myTb & " ep_juso VARCHAR(80) DEFAULT '', "
        myTb = myTb & " ep_bunji VARCHAR(80) DEFAULT '', "
        myTb = myTb & " ep_saupkiho VARCHAR(11) DEFAULT '', "
        myTb = myTb & " ep_saupmyung VARCHAR(60) DEFAULT '', "
        myTb = myTb & " ep_hphone VARCHAR(20) DEFAULT '', "
        myTb = myTb & " ep_email VARCHAR(30) DEFAULT '', "
        myTb = myTb & " ep_examcode VARCHAR(10) DEFAULT '', "
        myTb = myTb & " ep_fymd VARCHAR(8) DEFAULT '', "
        myTb = myTb & " ep_lymd VARCHAR(8) DEFAULT '', "
        ' TEXT columns here carry no DEFAULT, so an insert that leaves ep_chamgo out stores NULL.
        myTb = myTb & " ep_chamgo TEXT, "
        myTb = myTb & " ep_username VARCHAR(20) DEFAULT '', "
        myTb = myTb & " ep_etc1 VARCHAR(80) DEFAULT '', "
        myTb = myTb & " ep_etc2 VARCHAR(80) DEFAULT '', "
        myTb = myTb & " ep_etc3 VARCHAR(80) DEFAULT '', "
        myTb = myTb & " ep_etc4 VARCHAR(80) DEFAULT '', "
        myTb = myTb & " ep_etc5 VARCHAR(80) DEFAULT '', "
        ' These last three columns repeat what the two upgrade stages add, keeping fresh and
        ' upgraded tables alike.
        myTb = myTb & " ep_enctype VARCHAR(1) DEFAULT 'Y', "
        myTb = myTb & " ep_birthday VARCHAR(8) DEFAULT '', "
        myTb = myTb & " ep_sex VARCHAR(1) DEFAULT '', "
        myTb = myTb & " PRIMARY KEY ( ep_examno ))  "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(myTb)
        End If

        DB_EXECUTE(myCon, myTb, DbName)

    End Sub

    ''' <summary>
    ''' Creates the table keyed by el_ymd plus el_examno, or upgrades an existing one through two
    ''' marker checks.
    ''' </summary>
    Private Sub ExamListCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim myTb As String = ""

        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
            '계속
        Else
            ' Follows the same pattern as the ep_enctype step: a missing el_enctype leads to
            ' adding it with DEFAULT 'Y' and widening el_jumin to VARCHAR(48) NOT NULL in a single
            ' ALTER.
            If Not FieldExist(DbName, tbName, "el_enctype") Then
                myTb = " ALTER TABLE " & tbName & " "
                myTb = myTb & " ADD el_enctype VARCHAR(1) DEFAULT 'Y', "
                myTb = myTb & " MODIFY el_jumin VARCHAR(48) NOT NULL "
                DB_EXECUTE(myCon, myTb, DbName)
            End If

            ' Only el_birthday is added here, because el_sex is already part of this layout; the
            ' ep_birthday step in ExamPatCreate also adds a sex column.
            If Not FieldExist(DbName, tbName, "el_birthday") Then
                myTb = " ALTER TABLE " & tbName & " "
                myTb = myTb & " ADD el_birthday VARCHAR(8) DEFAULT '' "
                DB_EXECUTE(myCon, myTb, DbName)
            End If

            Exit Sub
        End If

        myTb = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        myTb = myTb & " el_ymd VARCHAR(8) NOT NULL, "
        myTb = myTb & " el_examno VARCHAR(8) NOT NULL, "
        myTb = myTb & " el_chk VARCHAR(1) DEFAULT '', "
        myTb = myTb & " el_end VARCHAR(1) DEFAULT '', "
        myTb = myTb & " el_time VARCHAR(6) DEFAULT '', "
        myTb = myTb & " el_name VARCHAR(50) DEFAULT '', "
        myTb = myTb & " el_jumin VARCHAR(48) DEFAULT '', "
        myTb = myTb & " el_sex VARCHAR(1) DEFAULT '', "
        myTb = myTb & " el_nai VARCHAR(3) DEFAULT '', "
        myTb = myTb & " el_examcode VARCHAR(10) DEFAULT '', "
        myTb = myTb & " el_endymd VARCHAR(8) DEFAULT '', "
        myTb = myTb & " el_chamgo TEXT, "
        myTb = myTb & " el_username VARCHAR(20) DEFAULT '', "
        myTb = myTb & " el_etc1 VARCHAR(80) DEFAULT '', "
        myTb = myTb & " el_etc2 VARCHAR(80) DEFAULT '', "
        myTb = myTb & " el_etc3 VARCHAR(80) DEFAULT '', "
        myTb = myTb & " el_etc4 VARCHAR(80) DEFAULT '', "
        myTb = myTb & " el_etc5 VARCHAR(80) DEFAULT '', "
        myTb = myTb & " el_enctype VARCHAR(1) DEFAULT 'Y', "
        myTb = myTb & " el_birthday VARCHAR(8) DEFAULT '', "
        ' With this key, one el_examno can appear once for each el_ymd. Rows for day A and day B
        ' can coexist, but a repeat on the same day is a duplicate key.
        myTb = myTb & " PRIMARY KEY ( el_ymd, el_examno ))  "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(myTb)
        End If

        DB_EXECUTE(myCon, myTb, DbName)

    End Sub

    ''' <summary>
    ''' Creates the table keyed by ed_ymd, ed_examno and ed_dup. For an existing table, the only
    ''' check is the type of ed_code.
    ''' </summary>
    Private Sub ExamDataCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim myTb As String = ""

        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
            '계속
        Else
            ' When FieldTypeExist does not report ed_code as VARCHAR(20), the column is redefined
            ' as VARCHAR(20) NOT NULL. A freshly created table keeps the nullable DEFAULT '' form,
            ' so the two paths differ in whether ed_code accepts NULL.
            If Not FieldTypeExist(DbName, tbName, "ed_code", "VARCHAR(20)") Then
                myTb = " ALTER TABLE " & tbName & " "
                myTb = myTb & " MODIFY ed_code VARCHAR(20) NOT NULL "
                DB_EXECUTE(myCon, myTb, DbName)
            End If

            ' No other column is checked, so any column added to the CREATE below is not added to
            ' tables that already exist.
            Exit Sub
        End If

        myTb = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        myTb = myTb & " ed_ymd VARCHAR(8) NOT NULL, "
        myTb = myTb & " ed_examno VARCHAR(8) NOT NULL, "
        myTb = myTb & " ed_dup INTEGER NOT NULL, "
        myTb = myTb & " ed_send VARCHAR(1) DEFAULT '', "
        myTb = myTb & " ed_mcgu VARCHAR(1) DEFAULT '', "
        myTb = myTb & " ed_code VARCHAR(20) DEFAULT '', "
        myTb = myTb & " ed_myung VARCHAR(80) DEFAULT '', "
        myTb = myTb & " ed_ilto DOUBLE DEFAULT 0, "
        myTb = myTb & " ed_haesu INTEGER DEFAULT 0, "
        myTb = myTb & " ed_chongto INTEGER DEFAULT 0, "
        myTb = myTb & " ed_yongbup VARCHAR(100) DEFAULT '', "
        myTb = myTb & " ed_chamgo TEXT, "
        myTb = myTb & " ed_gschk VARCHAR(1) DEFAULT '', "
        myTb = myTb & " ed_sutak VARCHAR(1) DEFAULT '', "
        myTb = myTb & " ed_gubun VARCHAR(2) DEFAULT '', "
        myTb = myTb & " ed_sebugubun VARCHAR(2) DEFAULT '', "
        myTb = myTb & " ed_beginymd VARCHAR(8) DEFAULT '', "
        myTb = myTb & " ed_endymd VARCHAR(8) DEFAULT '', "
        myTb = myTb & " ed_username VARCHAR(20) DEFAULT '', "
        myTb = myTb & " ed_etc1 VARCHAR(80) DEFAULT '', "
        myTb = myTb & " ed_etc2 VARCHAR(80) DEFAULT '', "
        myTb = myTb & " ed_etc3 VARCHAR(80) DEFAULT '', "
        myTb = myTb & " ed_etc4 VARCHAR(80) DEFAULT '', "
        myTb = myTb & " ed_etc5 VARCHAR(80) DEFAULT '', "
        ' This three-part key separates rows for the same ed_ymd and ed_examno by ed_dup, such as
        ' (D, E, 1) and (D, E, 2); inserting (D, E, 1) again is rejected.
        myTb = myTb & " PRIMARY KEY ( ed_ymd, ed_examno, ed_dup ))  "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(myTb)
        End If

        DB_EXECUTE(myCon, myTb, DbName)

    End Sub

    ''' <summary>
    ''' Creates the table keyed by i010_gubun plus i010_chungguno. An existing table is upgraded
    ''' when it lacks i010_version.
    ''' </summary>
    Private Sub I010Create(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim myTb As String = ""

        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
            '계속
        Else
            ' i010_version is the marker for four added columns and two redefined ones; when it
            ' exists, none of the rest is checked.
            If Not FieldExist(DbName, tbName, "i010_version") Then
                ' Unlike the ALTERs in the exam routines, this one qualifies the table with
                ' DbName, as the CREATE does.
                myTb = " ALTER TABLE " & DbName & "." & tbName & " "
                ' The four added columns are NOT NULL without DEFAULT, so for rows already in the
                ' table MySQL fills them with the type's implicit default, which is '' for
                ' VARCHAR.
                myTb = myTb & " ADD i010_version VARCHAR(3) NOT NULL, "
                myTb = myTb & " ADD i010_chunggu VARCHAR(1) NOT NULL, "
                myTb = myTb & " ADD i010_jupymd VARCHAR(8) NOT NULL, "
                myTb = myTb & " ADD i010_ym VARCHAR(6) NOT NULL, "
                ' i010_jupsuno becomes VARCHAR(15) NOT NULL. That matches the width used in the
                ' fresh CREATE, although the CREATE declares it nullable with DEFAULT ''.
                myTb = myTb & " MODIFY i010_jupsuno VARCHAR(15) NOT NULL, "
                myTb = myTb & " MODIFY i010_sayu VARCHAR(4) NOT NULL "
                DB_EXECUTE(myCon, myTb, DbName)
            End If
            Exit Sub
        End If

        myTb = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        myTb = myTb & " i010_gubun VARCHAR(1) NOT NULL, "
        myTb = myTb & " i010_chungguno VARCHAR(10) NOT NULL, "
        myTb = myTb & " i010_jupsugubun VARCHAR(1) DEFAULT '', "
        myTb = myTb & " i010_seosikno VARCHAR(4) DEFAULT '', "
        myTb = myTb & " i010_yoyangkiho VARCHAR(7) DEFAULT '', "
        myTb = myTb & " i010_tongjiymd VARCHAR(8) DEFAULT '', "
        myTb = myTb & " i010_jupsuno VARCHAR(15) DEFAULT '', "
        myTb = myTb & " i010_gensu INTEGER DEFAULT 0, "
        myTb = myTb & " i010_chung DOUBLE DEFAULT 0, "
        myTb = myTb & " i010_sayu VARCHAR(4) DEFAULT '', "
        myTb = myTb & " i010_chamgo TEXT, "
        ' These four NOT NULL columns have no DEFAULT, so a MySQL server in strict SQL mode
        ' rejects any insert that leaves them out.
        myTb = myTb & " i010_version VARCHAR(3) NOT NULL, "
        myTb = myTb & " i010_chunggu VARCHAR(1) NOT NULL, "
        myTb = myTb & " i010_jupymd VARCHAR(8) NOT NULL, "
        myTb = myTb & " i010_ym VARCHAR(6) NOT NULL, "
        myTb = myTb & " PRIMARY KEY ( i010_gubun, i010_chungguno ))  "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(myTb)
        End If

        DB_EXECUTE(myCon, myTb, DbName)

    End Sub

    ''' <summary>
    ''' Creates the table keyed by i020_jupsuno plus i020_schasu. There is no upgrade path, so a
    ''' listed table is never altered.
    ''' </summary>
    Private Sub I020Create(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim myTb As String = ""

        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
            '계속
        Else
            Exit Sub
        End If

        myTb = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        ' i020_jupsuno is VARCHAR(8), narrower than the VARCHAR(15) used for the jupsuno key in
        ' the I0201 to I0203 layouts, so a value longer than 8 characters fits those tables but
        ' not this one.
        myTb = myTb & " i020_jupsuno VARCHAR(8) NOT NULL, "
        myTb = myTb & " i020_schasu VARCHAR(1) NOT NULL, "
        myTb = myTb & " i020_seosikno VARCHAR(4) DEFAULT '', "
        myTb = myTb & " i020_yoyangkiho VARCHAR(7) DEFAULT '', "
        myTb = myTb & " i020_fuymd VARCHAR(8) DEFAULT '', "
        myTb = myTb & " i020_tongjiymd VARCHAR(8) DEFAULT '', "
        myTb = myTb & " i020_jupsugubun VARCHAR(1) DEFAULT '', "
        myTb = myTb & " i020_bankno VARCHAR(17) DEFAULT '', "
        myTb = myTb & " i020_bankcode VARCHAR(11) DEFAULT '', "
        ' Counts are INTEGER and amounts DOUBLE, all defaulting to 0, so a row inserted with only
        ' the two key columns reads back zeros rather than NULLs.
        myTb = myTb & " i020_ibgunsu INTEGER DEFAULT 0, "
        myTb = myTb & " i020_ibsgunsu INTEGER DEFAULT 0, "
        myTb = myTb & " i020_ibbgunsu INTEGER DEFAULT 0, "
        myTb = myTb & " i020_ibjgunsu INTEGER DEFAULT 0, "
        myTb = myTb & " i020_wegunsu INTEGER DEFAULT 0, "
        myTb = myTb & " i020_wesgunsu INTEGER DEFAULT 0, "
        myTb = myTb & " i020_webgunsu INTEGER DEFAULT 0, "
        myTb = myTb & " i020_wejgunsu INTEGER DEFAULT 0, "
        myTb = myTb & " i020_gunsu INTEGER DEFAULT 0, "
        myTb = myTb & " i020_sgunsu INTEGER DEFAULT 0, "
        myTb = myTb & " i020_bgunsu INTEGER DEFAULT 0, "
        myTb = myTb & " i020_jgunsu INTEGER DEFAULT 0, "
        myTb = myTb & " i020_ibchung DOUBLE DEFAULT 0, "
        myTb = myTb & " i020_ibskumak DOUBLE DEFAULT 0, "
        myTb = myTb & " i020_ibbkumak DOUBLE DEFAULT 0, "
        myTb = myTb & " i020_ibjkumak DOUBLE DEFAULT 0, "
        myTb = myTb & " i020_wechung DOUBLE DEFAULT 0, "
        myTb = myTb & " i020_weskumak DOUBLE DEFAULT 0, "
        myTb = myTb & " i020_webkumak DOUBLE DEFAULT 0, "
        myTb = myTb & " i020_wejkumak DOUBLE DEFAULT 0, "
        myTb = myTb & " i020_chung DOUBLE DEFAULT 0, "
        myTb = myTb & " i020_skumak DOUBLE DEFAULT 0, "
        myTb = myTb & " i020_bkumak DOUBLE DEFAULT 0, "
        myTb = myTb & " i020_jkumak DOUBLE DEFAULT 0, "
        myTb = myTb & " i020_tax DOUBLE DEFAULT 0, "
        myTb = myTb & " i020_jumintax DOUBLE DEFAULT 0, "
        myTb = myTb & " i020_sotax DOUBLE DEFAULT 0, "
        myTb = myTb & " i020_wontax DOUBLE DEFAULT 0, "
        myTb = myTb & " i020_kwakumak DOUBLE DEFAULT 0, "
        myTb = myTb & " i020_whankumak DOUBLE DEFAULT 0, "
        myTb = myTb & " i020_sunkumak DOUBLE DEFAULT 0, "
        myTb = myTb & " i020_chakumak DOUBLE DEFAULT 0, "
        myTb = myTb & " i020_chasogae DOUBLE DEFAULT 0, "
        myTb = myTb & " i020_silkumak DOUBLE DEFAULT 0, "
        ' i020_chamgo is the only column without a default value, so it comes back NULL when an
        ' insert leaves it out.
        myTb = myTb & " i020_chamgo TEXT, "
        myTb = myTb & " i020_chungguno VARCHAR(10) DEFAULT '', "
        myTb = myTb & " i020_saup VARCHAR(2) DEFAULT '', "
        myTb = myTb & " i020_weibgu VARCHAR(1) DEFAULT '', "
        myTb = myTb & " i020_chasu VARCHAR(1) DEFAULT '', "
        myTb = myTb & " PRIMARY KEY ( i020_jupsuno, i020_schasu ))  "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(myTb)
        End If

        DB_EXECUTE(myCon, myTb, DbName)

    End Sub

    ''' <summary>
    ''' Creates the table keyed by i0201_jupsuno plus i0201_schasu. Every column except the two TEXT
    ''' ones is declared NOT NULL with no DEFAULT, and there is no upgrade branch.
    ''' </summary>
    Private Sub I0201Create(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim myTb As String = ""

        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
            '계속
        Else
            Exit Sub
        End If

        myTb = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        ' No column here has a DEFAULT, so under strict SQL mode an insert must name every
        ' non-TEXT column. In non-strict mode MySQL stores the implicit default, 0 or '', and
        ' raises a warning.
        myTb = myTb & " i0201_version VARCHAR(3) NOT NULL, "
        myTb = myTb & " i0201_jupsuno VARCHAR(15) NOT NULL, "
        myTb = myTb & " i0201_schasu VARCHAR(1) NOT NULL, "
        myTb = myTb & " i0201_seosikno VARCHAR(4) NOT NULL, "
        myTb = myTb & " i0201_yoyangkiho VARCHAR(7) NOT NULL, "
        myTb = myTb & " i0201_daepyo VARCHAR(40) NOT NULL, "
        myTb = myTb & " i0201_sjgubun VARCHAR(1) NOT NULL, "
        myTb = myTb & " i0201_sendno VARCHAR(20) NOT NULL, "
        myTb = myTb & " i0201_chungguno VARCHAR(10) NOT NULL, "
        myTb = myTb & " i0201_jupymd VARCHAR(8) NOT NULL, "
        myTb = myTb & " i0201_tongjiymd VARCHAR(8) NOT NULL, "
        myTb = myTb & " i0201_payymd VARCHAR(8) NOT NULL, "
        myTb = myTb & " i0201_sotax DOUBLE NOT NULL, "
        myTb = myTb & " i0201_jumintax DOUBLE NOT NULL, "
        myTb = myTb & " i0201_gongjetax DOUBLE NOT NULL, "
        myTb = myTb & " i0201_bankno VARCHAR(17) NOT NULL, "
        myTb = myTb & " i0201_bankcode VARCHAR(11) NOT NULL, "
        ' The five numbered pairs each put an INTEGER count beside a DOUBLE amount, so only the
        ' amounts keep fractions.
        myTb = myTb & " i0201_1gunsu INTEGER NOT NULL, "
        myTb = myTb & " i0201_1kumak DOUBLE NOT NULL, "
        myTb = myTb & " i0201_2gunsu INTEGER NOT NULL, "
        myTb = myTb & " i0201_2kumak DOUBLE NOT NULL, "
        myTb = myTb & " i0201_3gunsu INTEGER NOT NULL, "
        myTb = myTb & " i0201_3kumak DOUBLE NOT NULL, "
        myTb = myTb & " i0201_4gunsu INTEGER NOT NULL, "
        myTb = myTb & " i0201_4kumak DOUBLE NOT NULL, "
        myTb = myTb & " i0201_5gunsu INTEGER NOT NULL, "
        myTb = myTb & " i0201_5kumak DOUBLE NOT NULL, "
        myTb = myTb & " i0201_pkumak DOUBLE NOT NULL, "
        myTb = myTb & " i0201_skumak DOUBLE NOT NULL, "
        myTb = myTb & " i0201_gkumak DOUBLE NOT NULL, "
        myTb = myTb & " i0201_jkumak DOUBLE NOT NULL, "
        ' i0201_bigo and i0201_chamgo are the only nullable columns, so they are the only ones an
        ' insert can leave out without depending on SQL mode.
        myTb = myTb & " i0201_bigo TEXT, "
        myTb = myTb & " i0201_chamgo TEXT, "
        myTb = myTb & " i0201_saup VARCHAR(2) NOT NULL, "
        myTb = myTb & " i0201_weibgu VARCHAR(1) NOT NULL, "
        myTb = myTb & " i0201_chasu VARCHAR(1) NOT NULL, "
        myTb = myTb & " PRIMARY KEY ( i0201_jupsuno, i0201_schasu ))  "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(myTb)
        End If

        DB_EXECUTE(myCon, myTb, DbName)

    End Sub

    ''' <summary>
    ''' Creates the table keyed by i0202_jupsuno, i0202_schasu and i0202_milyun. The first two key
    ''' columns have the same types as the I0201 key, VARCHAR(15) and VARCHAR(1).
    ''' </summary>
    Private Sub I0202Create(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim myTb As String = ""

        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
            '계속
        Else
            Exit Sub
        End If

        myTb = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        myTb = myTb & " i0202_jupsuno VARCHAR(15) NOT NULL, "
        myTb = myTb & " i0202_schasu VARCHAR(1) NOT NULL, "
        myTb = myTb & " i0202_milyun VARCHAR(5) NOT NULL, "
        myTb = myTb & " i0202_suname VARCHAR(20) NOT NULL, "
        myTb = myTb & " i0202_jinryogu VARCHAR(2) NOT NULL, "
        myTb = myTb & " i0202_sagoymd VARCHAR(8) NOT NULL, "
        myTb = myTb & " i0202_gigan VARCHAR(16) NOT NULL, "
        ' All five numbered amounts are NOT NULL without DEFAULT, so each insert is expected to
        ' carry every one of them, zero included.
        myTb = myTb & " i0202_1kumak DOUBLE NOT NULL, "
        myTb = myTb & " i0202_2kumak DOUBLE NOT NULL, "
        myTb = myTb & " i0202_3kumak DOUBLE NOT NULL, "
        myTb = myTb & " i0202_4kumak DOUBLE NOT NULL, "
        myTb = myTb & " i0202_5kumak DOUBLE NOT NULL, "
        myTb = myTb & " i0202_ilsu INTEGER NOT NULL, "
        myTb = myTb & " i0202_sayu TEXT, "
        myTb = myTb & " i0202_chamgo TEXT, "
        ' For jupsuno J and schasu 1, milyun values 00001 and 00002 give two rows; a second 00001
        ' under the same J and 1 is a duplicate key.
        myTb = myTb & " PRIMARY KEY ( i0202_jupsuno, i0202_schasu, i0202_milyun ))  "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(myTb)
        End If

        DB_EXECUTE(myCon, myTb, DbName)

    End Sub

    ''' <summary>
    ''' Creates the table keyed by four columns, which extends the I0202 key with the integer
    ''' i0203_lineno; there is no upgrade branch.
    ''' </summary>
    Private Sub I0203Create(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim myTb As String = ""

        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
            '계속
        Else
            Exit Sub
        End If

        myTb = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        myTb = myTb & " i0203_jupsuno VARCHAR(15) NOT NULL, "
        myTb = myTb & " i0203_schasu VARCHAR(1) NOT NULL, "
        myTb = myTb & " i0203_milyun VARCHAR(5) NOT NULL, "
        ' Because i0203_lineno is the fourth key part, the same jupsuno, schasu and milyun triple
        ' can repeat here with lineno 1, 2 and 3.
        myTb = myTb & " i0203_lineno INTEGER NOT NULL, "
        myTb = myTb & " i0203_hmcode VARCHAR(4) NOT NULL, "
        myTb = myTb & " i0203_yakgu VARCHAR(2) NOT NULL, "
        myTb = myTb & " i0203_ycode VARCHAR(9) NOT NULL, "
        myTb = myTb & " i0203_ysmyung VARCHAR(255) NOT NULL, "
        ' Code, name, unit price, daily quantity and total each appear twice, with the second copy
        ' in the columns whose names end in 2.
        myTb = myTb & " i0203_ycode2 VARCHAR(9) NOT NULL, "
        myTb = myTb & " i0203_ysmyung2 VARCHAR(255) NOT NULL, "
        myTb = myTb & " i0203_danga DOUBLE NOT NULL, "
        myTb = myTb & " i0203_danga2 DOUBLE NOT NULL, "
        myTb = myTb & " i0203_ilto DOUBLE NOT NULL, "
        myTb = myTb & " i0203_ilto2 DOUBLE NOT NULL, "
        ' i0203_chongto and i0203_chongto2 are INTEGER while the daily quantities, i0203_silto and
        ' the amounts are DOUBLE, so only the latter keep fractions.
        myTb = myTb & " i0203_chongto INTEGER NOT NULL, "
        myTb = myTb & " i0203_chongto2 INTEGER NOT NULL, "
        myTb = myTb & " i0203_silto DOUBLE NOT NULL, "
        myTb = myTb & " i0203_kumak DOUBLE NOT NULL, "
        myTb = myTb & " i0203_jokumak DOUBLE NOT NULL, "
        myTb = myTb & " i0203_sayu VARCHAR(4) NOT NULL, "
        ' i0203_reason is the only nullable column in this layout.
        myTb = myTb & " i0203_reason TEXT, "
        myTb = myTb & " PRIMARY KEY ( i0203_jupsuno, i0203_schasu, i0203_milyun, i0203_lineno ))  "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(myTb)
        End If

        DB_EXECUTE(myCon, myTb, DbName)

    End Sub

    ''' <summary>
    ''' Creates the table keyed by i0301_jupsuno plus i0301_simsachasu; like the other I0 layouts,
    ''' it has no upgrade branch.
    ''' </summary>
    Private Sub I0301Create(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim myTb As String = ""

        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
            '계속
        Else
            Exit Sub
        End If

        myTb = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        ' VARCHAR(8), the same width as i020_jupsuno and narrower than the jupsuno columns of
        ' I0201 to I0203.
        myTb = myTb & " i0301_jupsuno VARCHAR(8) NOT NULL, "
        myTb = myTb & " i0301_simsachasu VARCHAR(1) NOT NULL, "
        myTb = myTb & " i0301_seosikno VARCHAR(4) DEFAULT '', "
        myTb = myTb & " i0301_yoyangkiho VARCHAR(7) DEFAULT '', "
        myTb = myTb & " i0301_gubun VARCHAR(1) DEFAULT '', "
        myTb = myTb & " i0301_tongjiymd VARCHAR(8) DEFAULT '', "
        ' Five INTEGER counts, from i0301_gensu to i0301_disgensu, and six DOUBLE amounts, from
        ' i0301_chung to i0301_okchung, all default to 0.
        myTb = myTb & " i0301_gensu INTEGER DEFAULT 0, "
        myTb = myTb & " i0301_simsagensu INTEGER DEFAULT 0, "
        myTb = myTb & " i0301_notgensu INTEGER DEFAULT 0, "
        myTb = myTb & " i0301_boryugensu INTEGER DEFAULT 0, "
        myTb = myTb & " i0301_disgensu INTEGER DEFAULT 0, "
        myTb = myTb & " i0301_chung DOUBLE DEFAULT 0, "
        myTb = myTb & " i0301_simsachung DOUBLE DEFAULT 0, "
        myTb = myTb & " i0301_notchung DOUBLE DEFAULT 0, "
        myTb = myTb & " i0301_boryuchung DOUBLE DEFAULT 0, "
        myTb = myTb & " i0301_dischung DOUBLE DEFAULT 0, "
        myTb = myTb & " i0301_okchung DOUBLE DEFAULT 0, "
        myTb = myTb & " i0301_chamgo TEXT, "
        myTb = myTb & " i0301_chungguno VARCHAR(10) DEFAULT '', "
        myTb = myTb & " i0301_saup VARCHAR(2) DEFAULT '', "
        myTb = myTb & " i0301_weibgu VARCHAR(1) DEFAULT '', "
        myTb = myTb & " i0301_chasu VARCHAR(1) DEFAULT '', "
        ' One row per i0301_jupsuno for each i0301_simsachasu value, so (J, 1) and (J, 2) can
        ' coexist.
        myTb = myTb & " PRIMARY KEY ( i0301_jupsuno, i0301_simsachasu ))  "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(myTb)
        End If

        ' As in every routine here, the engine step runs only for WSREC.DBEtc "4", while
        ' DB_EXECUTE runs whenever the table check lets control reach the CREATE.
        DB_EXECUTE(myCon, myTb, DbName)

    End Sub


#End Region

End Class
