' Creates or upgrades a set of MySQL tables on demand, with one routine per table layout. Each
' routine first searches the shared _dataTable for a row matching the database and table name. No
' matching row means the table is absent, so a CREATE TABLE IF NOT EXISTS statement is built and
' run. A matching row instead leads to column checks through FieldExist or FieldTypeExist and
' targeted ALTER TABLE statements. All statements go through DB_EXECUTE with the caller's
' connection and database name, and when WSREC.DBEtc is "4" each CREATE statement is also passed
' to _dbEngineService.AppendEngineQuery, so _dataTable must be loaded before any routine is
' called.
Option Strict Off
Option Explicit On
Imports MySql.Data.MySqlClient
Imports cspVarSetup.clsVarSetup

Partial Public Class clsConnection


    ''' <summary>
    ''' Builds the sn_ table or brings an existing one up to date. The primary key is (sn_auto,
    ''' sn_gubun, sn_dcdate), so several rows may share one sn_auto as long as sn_gubun or sn_dcdate
    ''' differs; sn_dcdate is NOT NULL with no default, so every insert must supply it.
    ''' </summary>
    Private Sub SnLogCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)


        Dim SQL As String = ""
        ' A missing catalog is treated as nothing to do: neither CREATE nor ALTER runs, and the
        ' caller gets no error and no table.
        If _dataTable Is Nothing Then Exit Sub

        ' Example: DbName "db1" and tbName "sn01" give the filter 데이터베이스 = 'db1' AND 테이블명 =
        ' 'sn01'. No match leaves the empty Then branch and falls through to the CREATE path,
        ' while a match runs the upgrade steps. A name containing an apostrophe would break the
        ' filter expression and make Select throw.
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else

            ' Retypes sn_saupno to VARCHAR(20) whenever its current type differs, keeping older
            ' tables in line with the CREATE definition below.
            If FieldTypeExist(DbName, tbName, "sn_saupno", "VARCHAR(20)") = False Then
                SQL = " ALTER TABLE " & tbName & " "
                SQL = SQL & " MODIFY sn_saupno VARCHAR(20) DEFAULT '' "
                DB_EXECUTE(myCon, SQL, DbName)
            End If
            ' Existing rows receive the default 'Y' when the column is added, matching what new
            ' tables get.
            If FieldExist(DbName, tbName, "sn_enctype") = False Then
                SQL = " ALTER TABLE " & tbName & " "
                SQL = SQL & " ADD sn_enctype VARCHAR(1) DEFAULT 'Y' "
                DB_EXECUTE(myCon, SQL, DbName)
            End If

            ' Returning here means the CREATE below runs only for tables absent from the catalog.
            Exit Sub
        End If


        ' The table is qualified with DbName, and IF NOT EXISTS keeps the statement harmless if
        ' the catalog is stale and the table already exists.
        SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        SQL = SQL & " sn_saup VARCHAR(2) NOT NULL, "
        SQL = SQL & " sn_weibgu VARCHAR(2) NOT NULL, "
        SQL = SQL & " sn_ymd VARCHAR(8)  NOT NULL, "
        SQL = SQL & " sn_number DOUBLE NOT NULL, "
        SQL = SQL & " sn_chart VARCHAR(8) NOT NULL, "
        SQL = SQL & " sn_yuhyung VARCHAR(2) NOT NULL, "
        SQL = SQL & " sn_sunapgu VARCHAR(1) NOT NULL, "
        SQL = SQL & " sn_magamgu VARCHAR(1) NOT NULL, "
        SQL = SQL & " sn_jinchal VARCHAR(2), "
        SQL = SQL & " sn_gubun VARCHAR(3) NOT NULL, "
        SQL = SQL & " sn_cash DOUBLE DEFAULT 0, "
        SQL = SQL & " sn_card DOUBLE DEFAULT 0, "
        SQL = SQL & " sn_misukumak DOUBLE DEFAULT 0, "
        SQL = SQL & " sn_misusayu VARCHAR(2) DEFAULT '', "
        SQL = SQL & " sn_dckumak DOUBLE DEFAULT 0, "
        SQL = SQL & " sn_dcsayu VARCHAR(2) DEFAULT '', "
        SQL = SQL & " sn_hbymd VARCHAR(8) DEFAULT '', "
        SQL = SQL & " sn_hbkumak DOUBLE DEFAULT 0, "
        SQL = SQL & " sn_hbsayu VARCHAR(2) DEFAULT '', "
        SQL = SQL & " sn_fymd VARCHAR(8) DEFAULT '', "
        SQL = SQL & " sn_lymd VARCHAR(8) DEFAULT '', "
        SQL = SQL & " sn_wonsunapkumak DOUBLE DEFAULT 0, "
        SQL = SQL & " sn_misutot DOUBLE DEFAULT 0, "
        SQL = SQL & " sn_time VARCHAR(8) DEFAULT '', "
        SQL = SQL & " sn_chongkumak DOUBLE DEFAULT 0, "
        SQL = SQL & " sn_chungkumak DOUBLE DEFAULT 0, "
        SQL = SQL & " sn_boninkumak DOUBLE DEFAULT 0, "
        SQL = SQL & " sn_bigupkumak DOUBLE DEFAULT 0, "
        SQL = SQL & " sn_memoment VARCHAR(255) DEFAULT '', "
        SQL = SQL & " sn_username VARCHAR(20) DEFAULT '', "
        SQL = SQL & " sn_cashyongkumak DOUBLE DEFAULT 0, "
        SQL = SQL & " sn_cashyonggubun VARCHAR(2) DEFAULT '', "
        SQL = SQL & " sn_sinbunnum VARCHAR(20) DEFAULT '', "
        SQL = SQL & " sn_cashyongnum VARCHAR(20) DEFAULT '', "
        SQL = SQL & " sn_jangkumak DOUBLE DEFAULT 0, "
        SQL = SQL & " sn_daebulkumak DOUBLE DEFAULT 0, "
        SQL = SQL & " sn_sanghankumak DOUBLE DEFAULT 0, "
        SQL = SQL & " sn_all100 DOUBLE DEFAULT 0, "
        SQL = SQL & " sn_chong DOUBLE DEFAULT 0, "
        SQL = SQL & " sn_bchung DOUBLE DEFAULT 0, "
        SQL = SQL & " sn_achong DOUBLE DEFAULT 0, "
        SQL = SQL & " sn_bchong DOUBLE DEFAULT 0, "
        ' sn_auto is part of the key but has no AUTO_INCREMENT, so the inserting code must provide
        ' its value.
        SQL = SQL & " sn_auto BIGINT NOT NULL , "
        SQL = SQL & " sn_jymd VARCHAR(8) DEFAULT '', "
        SQL = SQL & " sn_jauto BIGINT DEFAULT 0, "
        SQL = SQL & " sn_chamgo VARCHAR(255) DEFAULT '', "
        SQL = SQL & " sn_suname VARCHAR(50) DEFAULT '', "
        SQL = SQL & " sn_gonghyu VARCHAR(1) DEFAULT '0', "
        SQL = SQL & " sn_kwamok VARCHAR(30) DEFAULT '', "
        SQL = SQL & " sn_drgcode VARCHAR(6) DEFAULT '', "
        SQL = SQL & " sn_bscode VARCHAR(13) DEFAULT '', "
        SQL = SQL & " sn_jongbl VARCHAR(1) DEFAULT '', "
        SQL = SQL & " sn_pymd VARCHAR(8) DEFAULT '', "
        SQL = SQL & " sn_saupno VARCHAR(20) DEFAULT '', "
        SQL = SQL & " sn_sangho VARCHAR(60) DEFAULT '', "
        SQL = SQL & " sn_daepyo VARCHAR(20) DEFAULT '', "
        SQL = SQL & " sn_juso VARCHAR(100) DEFAULT '', "
        SQL = SQL & " sn_tongyn CHAR(1) DEFAULT '', "
        SQL = SQL & " sn_tongjang CHAR(2) DEFAULT '', "
        SQL = SQL & " sn_kicash DOUBLE DEFAULT 0, "
        SQL = SQL & " sn_kicard DOUBLE DEFAULT 0, "
        SQL = SQL & " sn_kicashyong DOUBLE DEFAULT 0, "
        SQL = SQL & " sn_kidc DOUBLE DEFAULT 0, "
        SQL = SQL & " sn_kihb DOUBLE DEFAULT 0, "
        SQL = SQL & " sn_dcdate VARCHAR(20) NOT NULL, "
        SQL = SQL & " sn_dcuser VARCHAR(20), "

        SQL = SQL & " sn_etc1 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " sn_etc2 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " sn_etc3 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " sn_etc4 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " sn_etc5 VARCHAR(255) DEFAULT '', "

        SQL = SQL & " sn_drugmargin DOUBLE DEFAULT 0, "
        SQL = SQL & " sn_schong DOUBLE DEFAULT 0, "
        SQL = SQL & " sn_etc6 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " sn_etc7 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " sn_etc8 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " sn_etc9 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " sn_etc10 VARCHAR(255) DEFAULT '', "
        ' The type and default must stay identical to the ALTER above so that upgraded and new
        ' tables match.
        SQL = SQL & " sn_enctype VARCHAR(1) DEFAULT 'Y', "
        SQL = SQL & " PRIMARY KEY ( sn_auto, sn_gubun, sn_dcdate  ), "
        ' snIndex leads with sn_chart and snindex1 with sn_saup, so only queries filtering on
        ' those leading columns can use each index.
        SQL = SQL & " INDEX snIndex ( sn_chart, sn_ymd, sn_number, sn_weibgu ), "
        SQL = SQL & " INDEX snindex1 ( sn_saup, sn_weibgu, sn_ymd, sn_number, sn_chart, sn_yuhyung, sn_sunapgu, sn_magamgu ) )"

        ' The query is appended before execution, so it is recorded even if DB_EXECUTE then fails.
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(SQL)

        DB_EXECUTE(myCon, SQL, DbName)

    End Sub

    ''' <summary>
    ''' Builds the snjip_ table or upgrades it in three guarded steps. The six-column primary key
    ''' allows one row per combination of saup, weibgu, ymd, number, chart and yuhyung.
    ''' </summary>
    Private Sub SnJipCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim SQL As String = ""
        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            ' Only snjip_jangkumak is probed, and its two companions are added in the same
            ' statement, so the three columns form one group. The AFTER chain relies on MySQL
            ' applying clauses left to right: jiwonkumak follows the jangkumak just added, and
            ' sangkumak follows jiwonkumak.
            If FieldExist(DbName, tbName, "snjip_jangkumak") = False Then
                SQL = " ALTER TABLE " & tbName & " "
                SQL = SQL & " ADD snjip_jangkumak DOUBLE DEFAULT 0 AFTER snjip_bigupkumak, "
                SQL = SQL & " ADD snjip_jiwonkumak DOUBLE DEFAULT 0 AFTER snjip_jangkumak, "
                SQL = SQL & " ADD snjip_sangkumak DOUBLE DEFAULT 0 AFTER snjip_jiwonkumak "
                DB_EXECUTE(myCon, SQL, DbName)
            End If

            ' This step must run before the snjip_all100 step, because that column is placed AFTER
            ' snjip_p100chung, which is created here. The columns are NOT NULL without a default,
            ' so existing rows are filled with the DOUBLE implicit default of 0.
            If FieldExist(DbName, tbName, "snjip_p100chong") = False Then
                SQL = String.Format("
                            ALTER TABLE {0}
                            ADD COLUMN snjip_p100chong DOUBLE NOT NULL AFTER snjip_gamkumak, 
                            ADD COLUMN snjip_p100bon DOUBLE NOT NULL AFTER snjip_p100chong, 
                            ADD COLUMN snjip_p100chung DOUBLE NOT NULL AFTER snjip_p100bon ", tbName)
                DB_EXECUTE(myCon, SQL, DbName)
            End If
            If FieldExist(DbName, tbName, "snjip_all100") = False Then
                SQL = String.Format("
                            ALTER TABLE {0}
                            ADD COLUMN snjip_all100 DOUBLE NOT NULL AFTER snjip_p100chung ", tbName)
                DB_EXECUTE(myCon, SQL, DbName)
            End If

            Exit Sub
        End If

        ' Column order here matches the positions the ALTER steps use, so upgraded and newly
        ' created tables end up laid out alike.
        SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        SQL = SQL & " snjip_saup VARCHAR(2) NOT NULL, "
        SQL = SQL & " snjip_weibgu VARCHAR(2) NOT NULL, "
        SQL = SQL & " snjip_ymd VARCHAR(8) NOT NULL, "
        SQL = SQL & " snjip_number DOUBLE NOT NULL, "
        SQL = SQL & " snjip_chart VARCHAR(8) NOT NULL, "
        SQL = SQL & " snjip_yuhyung VARCHAR(2) NOT NULL, "
        SQL = SQL & " snjip_suname VARCHAR(50) DEFAULT '', "
        SQL = SQL & " snjip_chongkumak DOUBLE DEFAULT 0, "
        SQL = SQL & " snjip_chungkumak DOUBLE DEFAULT 0, "
        SQL = SQL & " snjip_boninkumak DOUBLE DEFAULT 0, "
        SQL = SQL & " snjip_bigupkumak DOUBLE DEFAULT 0, "

        SQL = SQL & " snjip_jangkumak DOUBLE DEFAULT 0, "
        SQL = SQL & " snjip_jiwonkumak DOUBLE DEFAULT 0, "
        SQL = SQL & " snjip_sangkumak DOUBLE DEFAULT 0, "

        SQL = SQL & " snjip_gaekumak DOUBLE DEFAULT 0, "
        SQL = SQL & " snjip_bukumak DOUBLE DEFAULT 0, "
        SQL = SQL & " snjip_snkumak DOUBLE DEFAULT 0, "
        SQL = SQL & " snjip_misukumak DOUBLE DEFAULT 0, "

        ' These four columns are NOT NULL with no default, so an insert that omits them fails
        ' under strict SQL mode.
        SQL = SQL & " snjip_gamkumak DOUBLE DEFAULT 0, 
                                 snjip_p100chong DOUBLE NOT NULL, 
                                 snjip_p100bon DOUBLE NOT NULL, 
                                 snjip_p100chung DOUBLE NOT NULL,
                                 snjip_all100 DOUBLE NOT NULL,"

        SQL = SQL & " snjip_username VARCHAR(20) DEFAULT '', "

        SQL = SQL & " snjip_etc1 VARCHAR(100) DEFAULT '', "
        SQL = SQL & " snjip_etc2 VARCHAR(100) DEFAULT '', "
        SQL = SQL & " snjip_etc3 VARCHAR(100) DEFAULT '', "
        SQL = SQL & " snjip_etc4 VARCHAR(100) DEFAULT '', "
        SQL = SQL & " snjip_etc5 VARCHAR(100) DEFAULT '', "

        SQL = SQL & " PRIMARY KEY ( snjip_saup, snjip_weibgu, snjip_ymd, snjip_number, snjip_chart, snjip_yuhyung ), "
        SQL = SQL & " INDEX SnIndex (snjip_chart, snjip_ymd, snjip_number, snjip_weibgu ))  "


        ' As with the other tables, the statement goes to the engine service before it is
        ' executed.
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(SQL)

        DB_EXECUTE(myCon, SQL, DbName)

    End Sub

    ''' <summary>
    ''' This is the only Public routine here; it builds or upgrades the ms_ table. Its key is
    ''' (ms_chart, ms_snauto, ms_ymd, ms_prevauto, ms_prevymd), and ms_jauto is also NOT NULL
    ''' without a default, so inserts must supply it as well.
    ''' </summary>
    Public Sub MisuCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim SQL As String = ""
        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            ' Only ms_cash is probed, and four columns are added together. ms_tongjang is placed
            ' AFTER ms_dckumak, so ms_dckumak must already exist in the table or the whole
            ' statement fails and none of the four columns is added.
            If FieldExist(DbName, tbName, "ms_cash") = False Then
                ' The table is qualified with DbName here, so the statement targets that database
                ' directly.
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                SQL = SQL & " ADD ms_cash DOUBLE DEFAULT 0 AFTER ms_end, "
                SQL = SQL & " ADD ms_card DOUBLE DEFAULT 0 AFTER ms_cash, "
                SQL = SQL & " ADD ms_cashyong DOUBLE DEFAULT 0 AFTER ms_card, "
                SQL = SQL & " ADD ms_tongjang CHAR(1) DEFAULT '' AFTER ms_dckumak  "
                DB_EXECUTE(myCon, SQL, DbName)
            End If
            Exit Sub
        End If

        SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        SQL = SQL & " ms_chart VARCHAR(8) NOT NULL, "
        SQL = SQL & " ms_snauto BIGINT NOT NULL, "
        SQL = SQL & " ms_ymd VARCHAR(8) NOT NULL, "
        SQL = SQL & " ms_prevauto BIGINT NOT NULL, "
        SQL = SQL & " ms_prevymd VARCHAR(8) NOT NULL, "
        SQL = SQL & " ms_gubun VARCHAR(1) DEFAULT '0', "
        SQL = SQL & " ms_misukumak DOUBLE DEFAULT 0, "
        SQL = SQL & " ms_restkumak DOUBLE DEFAULT 0, "
        SQL = SQL & " ms_jymd VARCHAR(9) DEFAULT '', "
        SQL = SQL & " ms_jauto BIGINT NOT NULL, "
        SQL = SQL & " ms_saup VARCHAR(2) DEFAULT '', "
        SQL = SQL & " ms_weibgu VARCHAR(1) DEFAULT '', "
        SQL = SQL & " ms_yuhyung VARCHAR(2) DEFAULT '', "
        SQL = SQL & " ms_jinchal VARCHAR(2) DEFAULT '', "
        SQL = SQL & " ms_suname VARCHAR(50) DEFAULT '', "
        SQL = SQL & " ms_fymd VARCHAR(8) DEFAULT '', "
        SQL = SQL & " ms_lymd VARCHAR(8) DEFAULT '', "
        SQL = SQL & " ms_snymd VARCHAR(8) DEFAULT '', "
        SQL = SQL & " ms_end VARCHAR(1) DEFAULT '', "
        SQL = SQL & " ms_cash DOUBLE DEFAULT 0, "
        SQL = SQL & " ms_card DOUBLE DEFAULT 0, "
        SQL = SQL & " ms_cashyong DOUBLE DEFAULT 0, "
        SQL = SQL & " ms_dckumak DOUBLE DEFAULT 0, "
        SQL = SQL & " ms_tongjang CHAR(1) DEFAULT '', "
        SQL = SQL & " ms_etc1 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " ms_etc2 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " ms_etc3 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " ms_etc4 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " ms_etc5 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " PRIMARY KEY ( ms_chart, ms_snauto, ms_ymd, ms_prevauto, ms_prevymd )) "


        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(SQL)

        DB_EXECUTE(myCon, SQL, DbName)

    End Sub

    ''' <summary>
    ''' Builds the mh_ table. Unlike most tables here, its key is the surrogate AUTO_INCREMENT
    ''' column mh_auto, so identical content can occur in many rows. mhindex1 covers mh_snauto, and
    ''' amounts and dates are stored as text.
    ''' </summary>
    Private Sub MediSunapCreate(ByVal MyCon As MySqlConnection, ByVal DbNAme As String, ByVal tbName As String)

        Dim SQL As String = ""
        If _dataTable Is Nothing Then Exit Sub

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbNAme, tbName)).Length = 0 Then
        Else

            ' Probes only mh_aprvcancel but adds both columns after mh_acquirecd; the defaults 0
            ' and '' fill existing rows.
            If FieldExist(DbNAme, tbName, "mh_aprvcancel") = False Then
                SQL = " ALTER TABLE " & DbNAme & "." & tbName & " "
                SQL = SQL & " ADD mh_aprvcancel INTEGER DEFAULT 0 AFTER mh_acquirecd, "
                SQL = SQL & " ADD mh_aprvccymd VARCHAR(20) DEFAULT '' AFTER mh_aprvcancel "
                DB_EXECUTE(MyCon, SQL, DbNAme)
            End If

            Exit Sub
        End If


        ' String.Format puts tbName into {0} without a DbName prefix, unlike the CREATE statements
        ' in the other routines. mh_payid is NOT NULL without a default, so every insert must
        ' include it.
        SQL = String.Format(" CREATE TABLE IF NOT EXISTS {0}(
                                 mh_auto INT NOT NULL AUTO_INCREMENT,
                                 mh_chart VARCHAR(10),
                                 mh_snauto VARCHAR(20),
                                 mh_deptcd VARCHAR(10),
                                 mh_drcd VARCHAR(10),
                                 mh_retcd VARCHAR(5),
                                 mh_aprvno VARCHAR(50),
                                 mh_aprvymd VARCHAR(10),
                                 mh_aprvtime VARCHAR(10),
                                 mh_aprvamt VARCHAR(20),
                                 mh_halbu VARCHAR(5),
                                 mh_acquirecd VARCHAR(5),
                                 mh_aprvcancel INTEGER DEFAULT 0,
                                 mh_aprvccymd VARCHAR(20) DEFAULT '',
                                 mh_dcamt VARCHAR(20),
                                 mh_payid VARCHAR(30) NOT NULL,                   
                                 PRIMARY KEY (mh_auto),
                                 INDEX mhindex1(mh_snauto)) ", tbName)

        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(SQL)

        DB_EXECUTE(MyCon, SQL, DbNAme)

    End Sub


    ''' <summary>
    ''' Creates the mr_ table and has no upgrade steps, so an existing table is left exactly as it
    ''' is. Every column except mr_etc1 to mr_etc3 is NOT NULL without a default.
    ''' </summary>
    Private Sub MHAlimResultCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim SQL As String = ""
        If _dataTable Is Nothing Then Exit Sub

        ' As in the other routines, the empty Then branch means the table is absent and creation
        ' proceeds; a catalog hit returns at once.
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            Exit Sub
        End If

        ' mrindex orders by mr_ymd then mr_chart, so a date filter can use it, but a filter on
        ' chart alone cannot.
        SQL = String.Format(" CREATE TABLE IF NOT EXISTS {0}( 
              mr_auto INT NOT NULL AUTO_INCREMENT,
              mr_ymd VARCHAR(8) NOT NULL,
              mr_time VARCHAR(8) NOT NULL,
              mr_gubun VARCHAR(10) NOT NULL,
              mr_chart VARCHAR(8) NOT NULL,
              mr_suname VARCHAR(50) NOT NULL,
              mr_hp VARCHAR(15) NOT NULL,
              mr_jinchal VARCHAR(2) NOT NULL,
              mr_sendyn CHAR(1) NOT NULL,
              mr_etc1 VARCHAR(255) DEFAULT '',
              mr_etc2 VARCHAR(255) DEFAULT '',
              mr_etc3 VARCHAR(255) DEFAULT '',
              PRIMARY KEY (mr_auto),
              INDEX mrindex(mr_ymd, mr_chart)) ", tbName)

        ' The statement is appended for the engine service before it is executed.
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(SQL)

        DB_EXECUTE(myCon, SQL, DbName)

    End Sub

    ''' <summary>
    ''' Create-only routine for the tt_ table. The primary key spans eleven columns, from tt_saup
    ''' through tt_mcode, so a row is unique only for the full combination including tt_hcode and
    ''' tt_mcode.
    ''' </summary>
    Private Sub TtCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)


        Dim SQL As String = ""
        If _dataTable Is Nothing Then Exit Sub

        ' A catalog hit returns at once, so later column changes to this layout would reach only
        ' new tables.
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            Exit Sub
        End If

        SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        SQL = SQL & " tt_saup VARCHAR(2) NOT NULL, "
        SQL = SQL & " tt_weibgu VARCHAR(1) NOT NULL, "
        SQL = SQL & " tt_snymd VARCHAR(8) NOT NULL, "
        SQL = SQL & " tt_number INTEGER NOT NULL, "
        SQL = SQL & " tt_chart VARCHAR(8) NOT NULL, "
        SQL = SQL & " tt_yuhyung VARCHAR(2) NOT NULL, "
        SQL = SQL & " tt_sunapgu VARCHAR(1) NOT NULL, "
        SQL = SQL & " tt_magamgu VARCHAR(1) NOT NULL, "
        SQL = SQL & " tt_jinchal VARCHAR(2) NOT NULL, "
        SQL = SQL & " tt_hcode INTEGER NOT NULL, "
        SQL = SQL & " tt_mcode INTEGER NOT NULL, "
        ' The four amount columns default to 0, so an insert may omit any of them.
        SQL = SQL & " tt_kumak1 DOUBLE DEFAULT 0, "
        SQL = SQL & " tt_kumak2 DOUBLE DEFAULT 0, "
        SQL = SQL & " tt_kumak3 DOUBLE DEFAULT 0, "
        SQL = SQL & " tt_kumak4 DOUBLE DEFAULT 0, "
        SQL = SQL & " PRIMARY KEY ( tt_saup, tt_weibgu, tt_snymd, tt_number, tt_chart, tt_yuhyung, tt_sunapgu , tt_magamgu, tt_jinchal, tt_hcode, tt_mcode ))  "

        ' When WSREC.DBEtc is "4", the statement is first passed to the engine service and then
        ' executed like the others.
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(SQL)

        DB_EXECUTE(myCon, SQL, DbName)

    End Sub
End Class
