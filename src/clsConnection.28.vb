' Creates or upgrades the MySQL tables behind clsConnection. Each private Sub takes an open
' MySqlConnection, a database name and a table name, builds SQL text and passes it to DB_EXECUTE.
' Every Sub first looks in the shared _dataTable for a row matching the database and table names,
' so _dataTable must be filled before any of them runs; while it is Nothing they do nothing. A
' name with no matching row gets a full CREATE TABLE IF NOT EXISTS. A matching name either returns
' at once or, in GiCreate, GyCreate and ReSimsaCreate, first runs ALTER TABLE steps guarded by
' FieldExist, FieldTypeExist or IndexExist, so each step is applied only while the table lacks it.
' When WSREC.DBEtc is "4", each CREATE statement is also passed to
' _dbEngineService.AppendEngineQuery before it is executed.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Imports MySql.Data
Imports ConvenientLib
Partial Public Class clsConnection


    ''' <summary>
    ''' A listed gi table is patched by a chain of ALTER blocks and then left alone. An unlisted one
    ''' is created with every column in one statement. Any column an ALTER block adds must therefore
    ''' also appear in the CREATE list, or the two paths produce different layouts.
    ''' </summary>
    Private Sub GiCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim sCreate, sQuery As String

        sQuery = ""
        ' Without the lookup table the Sub cannot tell listed tables from unlisted ones, so it
        ' neither alters nor creates anything.
        If _dataTable Is Nothing Then
            Return
        Else
            ' The Then branch is empty. Zero matching rows means the name is not listed, and
            ' control drops past the whole If to the CREATE statement. One or more rows sends it
            ' into the ALTER chain. DbName and tbName are placed inside single quotes in the
            ' filter expression.
            If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
            Else
                ' Each block tests only its first new column, so a table that already has that
                ' column is taken to have the rest of the block too. The four columns are chained
                ' with AFTER so that they sit in order directly after gi_jabokiho.
                If FieldExist(DbName, tbName, "gi_pchongkumak") = False Then
                    sQuery = " ALTER TABLE " & tbName & " "
                    sQuery = sQuery & " ADD gi_pchongkumak DOUBLE DEFAULT 0 AFTER gi_jabokiho, "        '퇴직총금액
                    sQuery = sQuery & " ADD gi_pbonkumak DOUBLE DEFAULT 0 AFTER gi_pchongkumak, "       '퇴직본인금액
                    sQuery = sQuery & " ADD gi_pchungkumak DOUBLE DEFAULT 0 AFTER gi_pbonkumak, "      '퇴직청구금액
                    sQuery = sQuery & " ADD gi_pbchungkumak DOUBLE DEFAULT 0 AFTER gi_pchungkumak "   '퇴직본인청구금액

                    DB_EXECUTE(myCon, sQuery, DbName)
                End If
                ' gi_wfibymd is placed AFTER gi_pbchungkumak, which the previous block adds, so
                ' these blocks must stay in this order. On a table missing both, the first ALTER
                ' runs and creates gi_pbchungkumak before this statement refers to it.
                If FieldExist(DbName, tbName, "gi_wfibymd") = False Then
                    sQuery = " ALTER TABLE " & tbName & " "
                    sQuery = sQuery & " ADD gi_wfibymd VARCHAR(8) DEFAULT '' AFTER gi_pbchungkumak, "
                    sQuery = sQuery & " ADD gi_etc11 VARCHAR(255) DEFAULT '' AFTER gi_wfibymd, "
                    sQuery = sQuery & " ADD gi_etc12 VARCHAR(255) DEFAULT '' AFTER gi_etc11, "
                    sQuery = sQuery & " ADD gi_etc13 VARCHAR(255) DEFAULT '' AFTER gi_etc12, "
                    sQuery = sQuery & " ADD gi_etc14 VARCHAR(255) DEFAULT '' AFTER gi_etc13, "
                    sQuery = sQuery & " ADD gi_etc15 VARCHAR(255) DEFAULT '' AFTER gi_etc14 "

                    DB_EXECUTE(myCon, sQuery, DbName)
                End If
                ' Adding gi_enctype is bundled with widening gi_jumin to 48 characters, so both
                ' changes are made in one statement the first time gi_enctype is found missing.
                ' Existing rows receive the default 'Y' in the new column.
                If FieldExist(DbName, tbName, "gi_enctype") = False Then
                    sQuery = " ALTER TABLE " & tbName & " "
                    sQuery = sQuery & " ADD gi_enctype VARCHAR(1) DEFAULT 'Y', "
                    sQuery = sQuery & " MODIFY gi_jumin VARCHAR(48) NOT NULL "

                    DB_EXECUTE(myCon, sQuery, DbName)
                End If
                ' FieldTypeExist checks the declared type, not just the name, so this runs
                ' whenever gi_ackgubun exists but is not VARCHAR(3). Giving CHANGE the same old
                ' and new name only retypes the column.
                If FieldTypeExist(DbName, tbName, "gi_ackgubun", "VARCHAR(3)") = False Then
                    sQuery = " ALTER TABLE " & tbName & " "
                    sQuery = sQuery & " CHANGE gi_ackgubun  gi_ackgubun VARCHAR(3) DEFAULT '' "

                    DB_EXECUTE(myCon, sQuery, DbName)
                End If
                ' This block has no AFTER clauses, so its seven columns are appended at the end of
                ' the table in the order listed.
                If FieldExist(DbName, tbName, "gi_drgkumak") = False Then
                    sQuery = " ALTER TABLE " & tbName & " "
                    sQuery = sQuery & " ADD gi_drgkumak DOUBLE DEFAULT 0, "
                    sQuery = sQuery & " ADD gi_dchongkumak DOUBLE DEFAULT 0, "
                    sQuery = sQuery & " ADD gi_etc16 VARCHAR(255) DEFAULT '', "
                    sQuery = sQuery & " ADD gi_etc17 VARCHAR(255) DEFAULT '', "
                    sQuery = sQuery & " ADD gi_etc18 VARCHAR(255) DEFAULT '', "
                    sQuery = sQuery & " ADD gi_etc19 VARCHAR(255) DEFAULT '', "
                    sQuery = sQuery & " ADD gi_etc20 VARCHAR(255) DEFAULT '' "

                    DB_EXECUTE(myCon, sQuery, DbName)
                End If
                ' Only gi_ilyun_index is probed. The four indexes are added together in one
                ' statement, so a table that has that one index is taken to have the other three
                ' as well.
                If IndexExist(DbName, tbName, "gi_ilyun_index") = False Then
                    sQuery = " ALTER TABLE " & tbName & " "
                    sQuery = sQuery & " ADD INDEX gi_ilyun_index ( gi_ilyun ), "
                    sQuery = sQuery & " ADD INDEX gi_okchk_index ( gi_okchk ), "
                    sQuery = sQuery & " ADD INDEX gi_sutak_index ( gi_sutak ), "
                    sQuery = sQuery & " ADD INDEX gi_jongbl_index ( gi_jongbl ) "

                    DB_EXECUTE(myCon, sQuery, DbName)

                End If
                ' gi_itsanghae is the guard for the ten columns gi_etc21 to gi_etc30. These are
                ' VARCHAR(100), while gi_etc1 to gi_etc20 are VARCHAR(255).
                If FieldExist(DbName, tbName, "gi_itsanghae") = False Then
                    sQuery = " ALTER TABLE " & tbName & " "
                    sQuery = sQuery & " ADD gi_itsanghae VARCHAR(10) DEFAULT '', "
                    sQuery = sQuery & " ADD gi_etc21 VARCHAR(100) DEFAULT '', "
                    sQuery = sQuery & " ADD gi_etc22 VARCHAR(100) DEFAULT '', "
                    sQuery = sQuery & " ADD gi_etc23 VARCHAR(100) DEFAULT '', "
                    sQuery = sQuery & " ADD gi_etc24 VARCHAR(100) DEFAULT '', "
                    sQuery = sQuery & " ADD gi_etc25 VARCHAR(100) DEFAULT '', "
                    sQuery = sQuery & " ADD gi_etc26 VARCHAR(100) DEFAULT '', "
                    sQuery = sQuery & " ADD gi_etc27 VARCHAR(100) DEFAULT '', "
                    sQuery = sQuery & " ADD gi_etc28 VARCHAR(100) DEFAULT '', "
                    sQuery = sQuery & " ADD gi_etc29 VARCHAR(100) DEFAULT '', "
                    sQuery = sQuery & " ADD gi_etc30 VARCHAR(100) DEFAULT '' "


                    DB_EXECUTE(myCon, sQuery, DbName)

                End If
                ' This runs whenever gi_jupsuno is not already VARCHAR(20), and it keeps the
                ' empty-string default.
                If FieldTypeExist(DbName, tbName, "gi_jupsuno", "VARCHAR(20)") = False Then
                    sQuery = " ALTER TABLE " & tbName & " "
                    sQuery = sQuery & " MODIFY gi_jupsuno VARCHAR(20) DEFAULT '' "

                    DB_EXECUTE(myCon, sQuery, DbName)

                End If
                ' A listed gi table never reaches the CREATE statement below.
                Return
            End If
        End If

        ' This list is the full current layout, including every column the ALTER blocks above add.
        ' Not being listed in _dataTable does not prove the table is absent, and IF NOT EXISTS
        ' leaves an existing table with this name untouched.
        sCreate = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        sCreate = sCreate & " gi_week VARCHAR(1) NOT NULL, "
        sCreate = sCreate & " gi_section VARCHAR(2) NOT NULL DEFAULT '0', "
        sCreate = sCreate & " gi_saup VARCHAR(2) NOT NULL, "
        sCreate = sCreate & " gi_weibgu VARCHAR(1) NOT NULL, "
        sCreate = sCreate & " gi_chart VARCHAR(8) NOT NULL, "
        sCreate = sCreate & " gi_yuhyung VARCHAR(2) NOT NULL, "
        sCreate = sCreate & " gi_ackgubun VARCHAR(3) NOT NULL, "
        sCreate = sCreate & " gi_inymd VARCHAR(8) NOT NULL, "
        sCreate = sCreate & " gi_dup INTEGER NOT NULL, "
        sCreate = sCreate & " gi_jy VARCHAR(1) DEFAULT '', "
        sCreate = sCreate & " gi_yulaek VARCHAR(1) DEFAULT '', "
        sCreate = sCreate & " gi_sutak VARCHAR(2) DEFAULT '', "
        sCreate = sCreate & " gi_saupkiho VARCHAR(11) DEFAULT '', "
        sCreate = sCreate & " gi_jungno VARCHAR(13) DEFAULT '', "
        sCreate = sCreate & " gi_piboname VARCHAR(50) DEFAULT '', "
        sCreate = sCreate & " gi_suname VARCHAR(50) DEFAULT '',  "
        sCreate = sCreate & " gi_jumin VARCHAR(48) DEFAULT '', "
        sCreate = sCreate & " gi_machino VARCHAR(6) DEFAULT '', "
        sCreate = sCreate & " gi_ilsu INTEGER DEFAULT 0, "
        sCreate = sCreate & " gi_kigan INTEGER DEFAULT 0, "
        sCreate = sCreate & " gi_naewonil VARCHAR(31) DEFAULT '', "
        sCreate = sCreate & " gi_1hap DOUBLE DEFAULT 0, "
        sCreate = sCreate & " gi_2hap DOUBLE DEFAULT 0, "
        sCreate = sCreate & " gi_gasanyul INTEGER DEFAULT 0, "
        sCreate = sCreate & " gi_gasankum DOUBLE DEFAULT 0, "
        sCreate = sCreate & " gi_chong DOUBLE DEFAULT 0, "
        sCreate = sCreate & " gi_bon DOUBLE DEFAULT 0, "
        sCreate = sCreate & " gi_chung DOUBLE DEFAULT 0, "
        sCreate = sCreate & " gi_gongsangchk VARCHAR(1) DEFAULT '', "
        sCreate = sCreate & " gi_chohaesu INTEGER DEFAULT 0, "
        sCreate = sCreate & " gi_chosimhaesu INTEGER DEFAULT 0, "
        sCreate = sCreate & " gi_jaehaesu INTEGER DEFAULT 0, "
        sCreate = sCreate & " gi_jaesimhaesu INTEGER DEFAULT 0, "
        sCreate = sCreate & " gi_balhanghaesu INTEGER DEFAULT 0, "
        sCreate = sCreate & " gi_ctchong DOUBLE DEFAULT 0, "
        sCreate = sCreate & " gi_mrichong DOUBLE DEFAULT 0, "
        sCreate = sCreate & " gi_jongbl VARCHAR(2) DEFAULT '', "
        sCreate = sCreate & " gi_jangkikum DOUBLE DEFAULT 0, "
        sCreate = sCreate & " gi_daebulkum DOUBLE DEFAULT 0, "
        sCreate = sCreate & " gi_machiname VARCHAR(12) DEFAULT '', "
        sCreate = sCreate & " gi_machijumin VARCHAR(13) DEFAULT '', "
        sCreate = sCreate & " gi_ibymd VARCHAR(8) DEFAULT '', "
        sCreate = sCreate & " gi_chymd VARCHAR(8) DEFAULT '', "
        sCreate = sCreate & " gi_teymd VARCHAR(8) DEFAULT '', "
        sCreate = sCreate & " gi_chojintime VARCHAR(4) DEFAULT '', "
        sCreate = sCreate & " gi_tetime VARCHAR(4) DEFAULT '', "
        sCreate = sCreate & " gi_gongjechk VARCHAR(1) DEFAULT '', "
        sCreate = sCreate & " gi_gongjeno VARCHAR(50) DEFAULT '', "
        sCreate = sCreate & " gi_ilyun VARCHAR(5) DEFAULT '', "
        sCreate = sCreate & " gi_beforeilyun VARCHAR(5) DEFAULT '', "
        sCreate = sCreate & " gi_chunggu VARCHAR(1) DEFAULT '', "
        sCreate = sCreate & " gi_simsachasu VARCHAR(50) DEFAULT '', "
        sCreate = sCreate & " gi_jupsuno VARCHAR(20) DEFAULT '', "
        sCreate = sCreate & " gi_nextilyun VARCHAR(20) DEFAULT '', "
        sCreate = sCreate & " gi_sayu VARCHAR(10) DEFAULT '', "
        sCreate = sCreate & " gi_style VARCHAR(1) DEFAULT '', "
        sCreate = sCreate & " gi_jinchalhaesu INTEGER DEFAULT 0, "
        sCreate = sCreate & " gi_jinchongkum DOUBLE DEFAULT 0, "
        sCreate = sCreate & " gi_chachungkum DOUBLE DEFAULT 0, "
        sCreate = sCreate & " gi_okchk VARCHAR(1) DEFAULT '', "
        sCreate = sCreate & " gi_username VARCHAR(20), "
        sCreate = sCreate & " gi_chongkumak DOUBLE DEFAULT 0, "
        sCreate = sCreate & " gi_bchung DOUBLE DEFAULT 0, "
        sCreate = sCreate & " gi_bchong DOUBLE DEFAULT 0, "
        sCreate = sCreate & " gi_achong DOUBLE DEFAULT 0, "
        sCreate = sCreate & " gi_etc1 VARCHAR(255) DEFAULT '', "
        sCreate = sCreate & " gi_etc2 VARCHAR(255) DEFAULT '', "
        sCreate = sCreate & " gi_etc3 VARCHAR(255) DEFAULT '', "
        sCreate = sCreate & " gi_etc4 VARCHAR(255) DEFAULT '', "
        sCreate = sCreate & " gi_etc5 VARCHAR(255) DEFAULT '', "
        sCreate = sCreate & " gi_etc6 VARCHAR(255) DEFAULT '', "
        sCreate = sCreate & " gi_etc7 VARCHAR(255) DEFAULT '', "
        sCreate = sCreate & " gi_etc8 VARCHAR(255) DEFAULT '', "
        sCreate = sCreate & " gi_etc9 VARCHAR(255) DEFAULT '', "
        sCreate = sCreate & " gi_etc10 VARCHAR(255) DEFAULT '', "
        sCreate = sCreate & " gi_jiwon DOUBLE DEFAULT 0, "
        sCreate = sCreate & " gi_dischosimhaesu INTEGER DEFAULT 0, "
        sCreate = sCreate & " gi_disjaesimhaesu INTEGER DEFAULT 0, "
        sCreate = sCreate & " gi_disjinchalhaesu INTEGER DEFAULT 0, "
        sCreate = sCreate & " gi_disjinchongkum DOUBLE DEFAULT 0, "
        sCreate = sCreate & " gi_schong DOUBLE DEFAULT 0, "
        sCreate = sCreate & " gi_drugmargin DOUBLE DEFAULT 0, "
        sCreate = sCreate & " gi_achongkumak DOUBLE DEFAULT 0, "
        sCreate = sCreate & " gi_bhbonkumak DOUBLE DEFAULT 0, "
        sCreate = sCreate & " gi_acceptno VARCHAR(30) DEFAULT '', "
        sCreate = sCreate & " gi_vouchno VARCHAR(17) DEFAULT '', "
        sCreate = sCreate & " gi_jabokiho VARCHAR(20) DEFAULT '', "
        sCreate = sCreate & " gi_pchongkumak DOUBLE DEFAULT 0, "
        sCreate = sCreate & " gi_pbonkumak DOUBLE DEFAULT 0, "
        sCreate = sCreate & " gi_pchungkumak DOUBLE DEFAULT 0, "
        sCreate = sCreate & " gi_pbchungkumak DOUBLE DEFAULT 0, "
        sCreate = sCreate & " gi_wfibymd VARCHAR(8) DEFAULT '', "
        sCreate = sCreate & " gi_etc11 VARCHAR(255) DEFAULT '', "
        sCreate = sCreate & " gi_etc12 VARCHAR(255) DEFAULT '', "
        sCreate = sCreate & " gi_etc13 VARCHAR(255) DEFAULT '', "
        sCreate = sCreate & " gi_etc14 VARCHAR(255) DEFAULT '', "
        sCreate = sCreate & " gi_etc15 VARCHAR(255) DEFAULT '', "
        sCreate = sCreate & " gi_enctype VARCHAR(1) DEFAULT 'Y', "
        '2017.05.19 원금환수금액 추가
        sCreate = sCreate & " gi_drgkumak DOUBLE DEFAULT 0, "
        sCreate = sCreate & " gi_dchongkumak DOUBLE DEFAULT 0, "
        sCreate = sCreate & " gi_etc16 VARCHAR(255) DEFAULT '', "
        sCreate = sCreate & " gi_etc17 VARCHAR(255) DEFAULT '', "
        sCreate = sCreate & " gi_etc18 VARCHAR(255) DEFAULT '', "
        sCreate = sCreate & " gi_etc19 VARCHAR(255) DEFAULT '', "
        sCreate = sCreate & " gi_etc20 VARCHAR(255) DEFAULT '', "
        sCreate = sCreate & " gi_itsanghae VARCHAR(10) DEFAULT '', "
        sCreate = sCreate & " gi_etc21 VARCHAR(100) DEFAULT '', "
        sCreate = sCreate & " gi_etc22 VARCHAR(100) DEFAULT '', "
        sCreate = sCreate & " gi_etc23 VARCHAR(100) DEFAULT '', "
        sCreate = sCreate & " gi_etc24 VARCHAR(100) DEFAULT '', "
        sCreate = sCreate & " gi_etc25 VARCHAR(100) DEFAULT '', "
        sCreate = sCreate & " gi_etc26 VARCHAR(100) DEFAULT '', "
        sCreate = sCreate & " gi_etc27 VARCHAR(100) DEFAULT '', "
        sCreate = sCreate & " gi_etc28 VARCHAR(100) DEFAULT '', "
        sCreate = sCreate & " gi_etc29 VARCHAR(100) DEFAULT '', "
        sCreate = sCreate & " gi_etc30 VARCHAR(100) DEFAULT '', "
        ' The nine key columns are all NOT NULL. gi_section defaults to '0', so rows inserted
        ' without it still get a key value.
        sCreate = sCreate & " PRIMARY KEY ( gi_week, gi_section, gi_saup, gi_weibgu, gi_chart, gi_yuhyung, gi_ackgubun, gi_inymd, gi_dup ))  "

        ' When WSREC.DBEtc is "4" the same text is also handed to
        ' _dbEngineService.AppendEngineQuery. The DB_EXECUTE call below runs in every case.
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(sCreate)

        DB_EXECUTE(myCon, sCreate, DbName)

    End Sub

    ''' <summary>
    ''' This uses the same lookup test as GiCreate, but a listed table does not return after its
    ''' ALTER steps. The CREATE TABLE IF NOT EXISTS at the end therefore runs for listed tables too,
    ''' and it leaves them unchanged.
    ''' </summary>
    Private Sub GyCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim sCreate, sQuery As String

        sQuery = ""
        sCreate = ""
        If _dataTable Is Nothing Then
            Return
        Else
            If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
            Else
                ' Adding gy_section changes the key, so one statement drops the old primary key,
                ' adds the column and adds a twelve-column key that includes it. Because the
                ' column is NOT NULL DEFAULT '0', existing rows get '0' and can take part in the
                ' new key.
                If FieldExist(DbName, tbName, "gy_section") = False Then
                    sQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                    sQuery = sQuery & " DROP PRIMARY KEY,"
                    sQuery = sQuery & " ADD gy_section VARCHAR(2) NOT NULL DEFAULT '0' AFTER gy_week, "
                    sQuery = sQuery & " ADD PRIMARY KEY ( gy_week, gy_section, gy_saup, gy_weibgu, gy_chart, gy_yuhyung, gy_ackgubun, gy_inymd, gy_gidup,gy_ymd, gy_jinchal, gy_dup ) "

                    DB_EXECUTE(myCon, sQuery, DbName)
                End If
                ' CHANGE with the same column name retypes gy_ackgubun to VARCHAR(3) whenever
                ' FieldTypeExist reports another type.
                If FieldTypeExist(DbName, tbName, "gy_ackgubun", "VARCHAR(3)") = False Then
                    sQuery = " ALTER TABLE " & tbName & " "
                    sQuery = sQuery & " CHANGE gy_ackgubun gy_ackgubun VARCHAR(3) DEFAULT '' "

                    DB_EXECUTE(myCon, sQuery, DbName)
                End If
                '2017.09.14
                If FieldTypeExist(DbName, tbName, "gy_yscode", "VARCHAR(20)") = False Then
                    ' This runs whenever gy_yscode is not VARCHAR(20), and it sets the column to
                    ' VARCHAR(20) NOT NULL.
                    sQuery = " ALTER TABLE " & tbName & " "
                    sQuery = sQuery & " MODIFY gy_yscode VARCHAR(20) NOT NULL "

                    DB_EXECUTE(myCon, sQuery, DbName)
                End If
            End If
        End If

        ' This is reached both for unlisted names and for listed ones after their ALTER steps. IF
        ' NOT EXISTS keeps the second case from changing the existing table.
        sCreate = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        sCreate = sCreate & " gy_week VARCHAR(1) NOT NULL, "
        sCreate = sCreate & " gy_section VARCHAR(2) NOT NULL DEFAULT '0', "
        sCreate = sCreate & " gy_saup VARCHAR(2) NOT NULL, "
        sCreate = sCreate & " gy_weibgu VARCHAR(1) NOT NULL, "
        sCreate = sCreate & " gy_chart VARCHAR(8) NOT NULL, "
        sCreate = sCreate & " gy_yuhyung VARCHAR(2) NOT NULL, "
        sCreate = sCreate & " gy_ackgubun VARCHAR(3) NOT NULL, "
        sCreate = sCreate & " gy_inymd VARCHAR(8) NOT NULL, "
        sCreate = sCreate & " gy_gidup INTEGER NOT NULL, "
        sCreate = sCreate & " gy_ymd VARCHAR(8) NOT NULL, "
        sCreate = sCreate & " gy_jinchal VARCHAR(2) NOT NULL, "
        sCreate = sCreate & " gy_dup INTEGER NOT NULL, "
        sCreate = sCreate & " gy_yscode VARCHAR(20) DEFAULT '',  "
        sCreate = sCreate & " gy_ycode VARCHAR(9) DEFAULT '', "
        sCreate = sCreate & " gy_ilto DOUBLE DEFAULT 0, "
        sCreate = sCreate & " gy_chongto INTEGER DEFAULT 0, "
        sCreate = sCreate & " gy_htoyak DOUBLE DEFAULT 0, "
        sCreate = sCreate & " gy_haesu INTEGER DEFAULT 0, "
        sCreate = sCreate & " gy_yewe VARCHAR(2) DEFAULT '', "
        sCreate = sCreate & " gy_yulaek VARCHAR(1) DEFAULT '', "
        sCreate = sCreate & " gy_sutak VARCHAR(2) DEFAULT '',  "
        '2017.09.15
        sCreate = sCreate & " gy_ysmyung VARCHAR(50) DEFAULT '', "
        sCreate = sCreate & " gy_yongbup VARCHAR(100) DEFAULT '', "
        sCreate = sCreate & " gy_etc1 VARCHAR(255) DEFAULT '', "
        sCreate = sCreate & " gy_etc2 VARCHAR(255) DEFAULT '', "
        sCreate = sCreate & " gy_etc3 VARCHAR(255) DEFAULT '', "
        sCreate = sCreate & " gy_etc4 VARCHAR(255) DEFAULT '', "
        sCreate = sCreate & " gy_etc5 VARCHAR(255) DEFAULT '', "
        sCreate = sCreate & " gy_etc6 VARCHAR(255) DEFAULT '', "
        sCreate = sCreate & " gy_etc7 VARCHAR(255) DEFAULT '', "
        sCreate = sCreate & " gy_etc8 VARCHAR(255) DEFAULT '', "
        ' The key repeats the first eight gi key fields with the gy_ prefix, then adds gy_gidup,
        ' gy_ymd, gy_jinchal and gy_dup. That makes twelve columns, all of them NOT NULL.
        sCreate = sCreate & " PRIMARY KEY ( gy_week, gy_section, gy_saup, gy_weibgu, gy_chart, gy_yuhyung, gy_ackgubun, gy_inymd, gy_gidup,gy_ymd, gy_jinchal, gy_dup ))  "

        ' When WSREC.DBEtc is "4" the statement also goes to _dbEngineService.AppendEngineQuery,
        ' and it is executed either way.
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(sCreate)

        DB_EXECUTE(myCon, sCreate, DbName)

    End Sub
    ''' <summary>
    ''' This Sub only creates. A listed op table is returned from at once with no ALTER steps, so
    ''' columns added to this list reach only tables created from now on.
    ''' </summary>
    Private Sub OpCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim sqlStr As String

        sqlStr = ""
        If _dataTable Is Nothing Then
            Return
        Else
            ' An empty Then branch means the name is not listed and control goes on to build the
            ' CREATE. A match ends the Sub before any SQL is built.
            If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
            Else
                Return
            End If
        End If
        ' Eight NOT NULL columns lead the list and together form the key. The optional columns
        ' after them default to '' or 0, except op_sayu.
        sqlStr = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        sqlStr = sqlStr & " op_num VARCHAR(8) NOT NULL,  "
        sqlStr = sqlStr & " op_jupnum VARCHAR(8) NOT NULL, "
        sqlStr = sqlStr & " op_mcnum VARCHAR(5) NOT NULL, "
        sqlStr = sqlStr & " op_schasu VARCHAR(8) NOT NULL, "
        sqlStr = sqlStr & " op_tymd VARCHAR(8) NOT NULL, "
        sqlStr = sqlStr & " op_milyun VARCHAR(5) NOT NULL, "
        sqlStr = sqlStr & " op_gyobu VARCHAR(13) NOT NULL, "
        sqlStr = sqlStr & " op_julnum VARCHAR(3) NOT NULL, "
        sqlStr = sqlStr & " op_yoyangno VARCHAR(8) DEFAULT '', "
        sqlStr = sqlStr & " op_jinpart VARCHAR(60) DEFAULT '', "
        sqlStr = sqlStr & " op_suname VARCHAR(50) DEFAULT '',  "
        sqlStr = sqlStr & " op_weibgu VARCHAR(2) DEFAULT '', "
        sqlStr = sqlStr & " op_kumak1 DOUBLE DEFAULT 0, "
        sqlStr = sqlStr & " op_kumak2 DOUBLE DEFAULT 0, "
        ' op_sayu is TEXT with no DEFAULT clause, so rows inserted without it hold NULL.
        sqlStr = sqlStr & " op_sayu TEXT, "
        '2018.01.29 append
        sqlStr = sqlStr & " op_chumbu VARCHAR(2) DEFAULT '', "
        '2018.01.29 append
        sqlStr = sqlStr & " op_balymd VARCHAR(8) DEFAULT '', "
        sqlStr = sqlStr & " op_user VARCHAR(10) DEFAULT '',  "
        '2019.03.22 Added
        sqlStr = sqlStr & " op_bunryu VARCHAR(1) DEFAULT '', "

        '2017.07.18 added
        sqlStr = sqlStr & " op_saup VARCHAR(2) DEFAULT '', "
        sqlStr = sqlStr & " op_etc1 VARCHAR(60) DEFAULT '', "
        sqlStr = sqlStr & " op_etc2 VARCHAR(60) DEFAULT '', "
        sqlStr = sqlStr & " op_etc3 VARCHAR(60) DEFAULT '', "
        ' The eight-column key includes op_gyobu, which the ReSimsaCreate layout does not have.
        sqlStr = sqlStr & " PRIMARY KEY ( op_num, op_jupnum, op_mcnum, op_schasu, op_tymd, op_milyun, op_gyobu, op_julnum )) "

        ' The statement is also handed to _dbEngineService.AppendEngineQuery when WSREC.DBEtc is
        ' "4".
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(sqlStr)

        DB_EXECUTE(myCon, sqlStr, DbName)

    End Sub
    ''' <summary>
    ''' This covers the same op_ column family as OpCreate, but without op_gyobu and with a
    ''' seven-column key. A listed table gets one guarded ALTER step and then returns, so it never
    ''' reaches the CREATE below.
    ''' </summary>
    Private Sub ReSimsaCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim sCreate, sQuery As String

        sQuery = ""
        sCreate = ""
        If _dataTable Is Nothing Then
            Return
        Else
            If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
            Else
                ' Only op_saup is probed, and the four columns are added together, so a table that
                ' has op_saup is taken to have op_etc1 to op_etc3 as well. op_saup is CHAR(2) here
                ' and in the CREATE below, while OpCreate declares it VARCHAR(2).
                If FieldExist(DbName, tbName, "op_saup") = False Then
                    sQuery = " ALTER TABLE " & tbName
                    sQuery = sQuery & " ADD COLUMN op_saup CHAR(2) DEFAULT '', "
                    sQuery = sQuery & " ADD COLUMN op_etc1 VARCHAR(60) DEFAULT '', "
                    sQuery = sQuery & " ADD COLUMN op_etc2 VARCHAR(60) DEFAULT '', "
                    sQuery = sQuery & " ADD COLUMN op_etc3 VARCHAR(60) DEFAULT '' "

                    ' These columns carry no AFTER clause, so they are appended at the end of the
                    ' existing table.
                    DB_EXECUTE(myCon, sQuery, DbName)
                End If
                Return
            End If
        End If

        ' This is reached only for names not listed in _dataTable, and IF NOT EXISTS leaves any
        ' existing table as it is.
        sCreate = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        sCreate = sCreate & " op_num VARCHAR(8) NOT NULL, "
        sCreate = sCreate & " op_jupnum VARCHAR(8) NOT NULL , "
        sCreate = sCreate & " op_mcnum VARCHAR(5) NOT NULL, "
        sCreate = sCreate & " op_schasu VARCHAR(8) NOT NULL, "
        sCreate = sCreate & " op_tymd VARCHAR(8) NOT NULL, "
        sCreate = sCreate & " op_milyun VARCHAR(5) NOT NULL, "
        sCreate = sCreate & " op_julnum VARCHAR(3) NOT NULL, "
        sCreate = sCreate & " op_yoyangno VARCHAR(8) DEFAULT '', "
        sCreate = sCreate & " op_jinpart VARCHAR(60) DEFAULT '', "
        sCreate = sCreate & " op_suname VARCHAR(50) DEFAULT '',  "
        sCreate = sCreate & " op_weibgu VARCHAR(2) DEFAULT '', "
        ' op_kumak1 and op_kumak2 have no DEFAULT here, so they hold NULL when not supplied,
        ' whereas OpCreate gives them DEFAULT 0.
        sCreate = sCreate & " op_kumak1 DOUBLE, "
        sCreate = sCreate & " op_kumak2 DOUBLE ,  "
        sCreate = sCreate & " op_sayu TEXT, "
        '2018.01.29 append
        sCreate = sCreate & " op_chumbu VARCHAR(2) DEFAULT '', "
        '2018.01.29 append
        sCreate = sCreate & " op_balymd VARCHAR(8) DEFAULT '', "
        sCreate = sCreate & " op_user VARCHAR(10) DEFAULT '', "
        sCreate = sCreate & " op_bunryu VARCHAR(1) DEFAULT '', "

        sCreate = sCreate & " op_saup CHAR(2) DEFAULT '', "
        sCreate = sCreate & " op_etc1 VARCHAR(60) DEFAULT '', "
        sCreate = sCreate & " op_etc2 VARCHAR(60) DEFAULT '', "
        sCreate = sCreate & " op_etc3 VARCHAR(60) DEFAULT '', "
        ' The key has seven columns, the same as OpCreate's without op_gyobu.
        sCreate = sCreate & " PRIMARY KEY ( op_num, op_jupnum, op_mcnum, op_schasu, op_tymd, op_milyun, op_julnum )) "

        ' When WSREC.DBEtc is "4", the statement is also appended through _dbEngineService before
        ' being executed.
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(sCreate)

        DB_EXECUTE(myCon, sCreate, DbName)

    End Sub
    ''' <summary>
    ''' This Sub only creates, like OpCreate. A listed name returns before any SQL is built, so
    ''' changes to this column list never reach existing tables.
    ''' </summary>
    Private Sub F0101Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim sCreate As String

        sCreate = ""
        If _dataTable Is Nothing Then
            Return
        Else
            If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
            Else
                Return
            End If
        End If

        ' Of the five NOT NULL columns, only four are in the key.
        sCreate = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        sCreate = sCreate & " f0101_snum VARCHAR(4) NOT NULL, "
        sCreate = sCreate & " f0101_jupymd VARCHAR(8) NOT NULL, "
        sCreate = sCreate & " f0101_singubun VARCHAR(1) NOT NULL, "
        sCreate = sCreate & " f0101_version VARCHAR(3) NOT NULL, "
        sCreate = sCreate & " f0101_yoyangnum VARCHAR(8) NOT NULL, "
        sCreate = sCreate & " f0101_jiwoncode VARCHAR(2) DEFAULT '', "
        '2017.04.17 기존 VARCHAR(200)에서 TEXT로 변환
        sCreate = sCreate & " f0101_chamgo TEXT, "
        ' f0101_version is NOT NULL but outside the key, so two rows that differ only in version
        ' collide on the primary key.
        sCreate = sCreate & " PRIMARY KEY ( f0101_snum, f0101_jupymd, f0101_singubun, f0101_yoyangnum )) "

        ' The statement is also passed to _dbEngineService.AppendEngineQuery when WSREC.DBEtc is
        ' "4".
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(sCreate)

        DB_EXECUTE(myCon, sCreate, DbName)

    End Sub

    ''' <summary>
    ''' This Sub only creates. A listed table returns unchanged, so f0102_yoyangnum exists only in
    ''' tables created from this list.
    ''' </summary>
    Private Sub F0102Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim sCreate As String

        sCreate = ""
        If _dataTable Is Nothing Then
            Return
        Else
            If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
            Else
                Return
            End If
        End If

        ' The key is the five NOT NULL columns in declaration order: f0102_jupymd, f0102_singubun,
        ' f0102_gubun, f0102_chnum and f0102_jupnum.
        sCreate = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        sCreate = sCreate & " f0102_jupymd VARCHAR(8) NOT NULL, "
        sCreate = sCreate & " f0102_singubun VARCHAR(1) NOT NULL, "
        sCreate = sCreate & " f0102_gubun VARCHAR(3) NOT NULL, "
        sCreate = sCreate & " f0102_chnum VARCHAR(12) NOT NULL, "
        sCreate = sCreate & " f0102_jupnum VARCHAR(8) NOT NULL, "
        sCreate = sCreate & " f0102_bojonggubun VARCHAR(1) DEFAULT '', "
        sCreate = sCreate & " f0102_sutakkiho VARCHAR(8) DEFAULT '', "
        sCreate = sCreate & " f0102_jupgubun VARCHAR(1) DEFAULT '', "
        ' f0102_gunsu and f0102_chungkumak have no DEFAULT, so an insert that omits them stores
        ' NULL rather than 0.
        sCreate = sCreate & " f0102_gunsu INTEGER, "
        sCreate = sCreate & " f0102_chungkumak DOUBLE, "
        sCreate = sCreate & " f0102_ym VARCHAR(8) DEFAULT '', "
        sCreate = sCreate & " f0102_chunggu VARCHAR(1) DEFAULT '', "
        '2019.08.20 interface start
        sCreate = sCreate & " f0102_yoyangnum VARCHAR(8) DEFAULT '', "
        '2019.08.20 interface END
        sCreate = sCreate & " PRIMARY KEY ( f0102_jupymd, f0102_singubun, f0102_gubun, f0102_chnum, f0102_jupnum )) "

        ' When WSREC.DBEtc is "4", the same text is also handed to
        ' _dbEngineService.AppendEngineQuery.
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(sCreate)

        DB_EXECUTE(myCon, sCreate, DbName)

    End Sub
    ''' <summary>
    ''' This Sub only creates. A listed name returns at once and the table is never altered.
    ''' </summary>
    Private Sub F0103Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim sCreate As String

        sCreate = ""
        If _dataTable Is Nothing Then
            Return
        Else
            If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
            Else
                Return
            End If
        End If

        ' The four NOT NULL columns are exactly the key. f0103_bsayu defaults to '', and
        ' f0103_bigo, being TEXT, has no default.
        sCreate = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        sCreate = sCreate & " f0103_jupymd VARCHAR(8) NOT NULL, "
        sCreate = sCreate & " f0103_singubun VARCHAR(1) NOT NULL, "
        sCreate = sCreate & " f0103_chnum VARCHAR(12) NOT NULL, "
        sCreate = sCreate & " f0103_ilyun VARCHAR(5) NOT NULL, "
        sCreate = sCreate & " f0103_bsayu VARCHAR(70) DEFAULT '', "
        '2017.04.17 기존 VARCHAR(200)에서 TEXT로 변환
        sCreate = sCreate & " f0103_bigo TEXT, "
        ' f0103_ilyun is part of the key, so several rows can share a date, kind and chart number
        ' when their f0103_ilyun differs.
        sCreate = sCreate & " PRIMARY KEY ( f0103_jupymd, f0103_singubun, f0103_chnum, f0103_ilyun )) "

        ' The statement is also passed to _dbEngineService.AppendEngineQuery when WSREC.DBEtc is
        ' "4".
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(sCreate)

        DB_EXECUTE(myCon, sCreate, DbName)

    End Sub
    '2015.08.07 추가
    Private Sub F0201Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        ' This Sub only creates, like the other f0 tables. A listed name returns before any SQL is
        ' built.
        Dim sCreate As String

        sCreate = ""
        If _dataTable Is Nothing Then
            Return
        Else
            If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
            Else
                Return
            End If
        End If

        ' Five NOT NULL columns lead the list, and a sixth, f0201_jupnum, comes after
        ' f0201_chamgo.
        sCreate = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        sCreate = sCreate & " f0201_schasu VARCHAR(8) NOT NULL, "
        sCreate = sCreate & " f0201_tymd VARCHAR(8) NOT NULL, "
        sCreate = sCreate & " f0201_snum VARCHAR(4) NOT NULL, "
        sCreate = sCreate & " f0201_yoyangnum VARCHAR(8) NOT NULL, "
        sCreate = sCreate & " f0201_version VARCHAR(3) NOT NULL, "
        sCreate = sCreate & " f0201_jiwoncode VARCHAR(2) DEFAULT '', "
        '2017.04.17 기존 VARCHAR(200)에서 TEXT로 변환
        sCreate = sCreate & " f0201_chamgo TEXT, "

        ' f0201_jupnum is NOT NULL with no default, so every insert must supply it. Although it is
        ' declared after the optional columns, it is the last key column.
        sCreate = sCreate & " f0201_jupnum VARCHAR(8) NOT NULL, "
        sCreate = sCreate & " f0201_mcnum VARCHAR(5) DEFAULT '', "
        sCreate = sCreate & " f0201_chilyun VARCHAR(3) DEFAULT '', "
        sCreate = sCreate & " f0201_cnum VARCHAR(10) DEFAULT '', "
        '2017.06.27
        sCreate = sCreate & " f0201_gigan VARCHAR(16) DEFAULT '', "
        sCreate = sCreate & " f0201_bojonggubun VARCHAR(1) DEFAULT '', "
        sCreate = sCreate & " f0201_damdangtim VARCHAR(35) DEFAULT '', "
        sCreate = sCreate & " f0201_damdangjo VARCHAR(35) DEFAULT '', "
        sCreate = sCreate & " f0201_damdangname VARCHAR(35) DEFAULT '', "
        sCreate = sCreate & " f0201_tel VARCHAR(20) DEFAULT '', "

        ' The key order (schasu, snum, tymd, yoyangnum, version, jupnum) differs from the column
        ' order. Unlike in F0101Create, version is part of this key, so rows may differ only by
        ' version.
        sCreate = sCreate & " PRIMARY KEY ( f0201_schasu, f0201_snum, f0201_tymd, f0201_yoyangnum, f0201_version, f0201_jupnum )) "

        ' When WSREC.DBEtc is "4" the CREATE text also goes to _dbEngineService.AppendEngineQuery,
        ' and DB_EXECUTE runs it either way.
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(sCreate)

        DB_EXECUTE(myCon, sCreate, DbName)

    End Sub
End Class
