' Schema setup and upgrade routines for several MySQL tables, all following one pattern. Each
' method looks up the database and table names in the cached _dataTable listing. If no row
' matches, it builds a CREATE TABLE statement and runs it through DB_EXECUTE. If a row matches,
' the method either returns at once or runs guarded ALTER statements that bring an older layout up
' to date, using FieldExist, FieldTypeExist, IndexExist or PrimaryKeyExist so that each change
' runs only while the table still lacks it. When WSREC.DBEtc is "4", each CREATE statement is also
' passed to _dbEngineService.AppendEngineQuery before it is executed.
Option Explicit On

Imports MySql.Data.MySqlClient
Imports System.Windows.Forms
Imports ConvenientLib

Partial Public Class clsConnection

    ''' <summary>
    ''' Creates the usersetting table, or upgrades an existing one to an auto-increment key. The
    ''' table's presence is decided only from _dataTable, so that listing must be loaded and current
    ''' before this runs. The statements here name usersetting literally rather than using tbName,
    ''' while the lookup and FieldExist use tbName.
    ''' </summary>
    Private Sub UserSettingCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SelectQuery As String = ""

        ' With no cached listing there is no way to tell create from upgrade, so nothing runs at
        ' all. Every method in this file stops the same way.
        If Me._dataTable Is Nothing Then Exit Sub

        ' The filter puts both names inside single-quoted literals of a DataTable expression. It
        ' matches rows whose database column equals DbName and whose table-name column equals
        ' tbName.
        Dim foundRows() As DataRow = Me._dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))

        ' No matching row means the table is treated as missing and gets the full current layout.
        ' One or more rows sends control to the upgrade branch.
        If foundRows.Length = 0 Then
            SelectQuery = " CREATE TABLE usersetting ( "
            SelectQuery = SelectQuery + " us_auto BIGINT NOT NULL AUTO_INCREMENT, "
            SelectQuery = SelectQuery + " us_id varchar(20) NOT NULL DEFAULT '',"
            SelectQuery = SelectQuery + " us_gubun varchar(10) NOT NULL DEFAULT '',"
            SelectQuery = SelectQuery + " us_dup int(11) NOT NULL DEFAULT 0,"
            SelectQuery = SelectQuery + " us_value1 varchar(255) NOT NULL DEFAULT '',"
            SelectQuery = SelectQuery + " us_value2 varchar(255) NOT NULL DEFAULT '',"
            SelectQuery = SelectQuery + " us_value3 varchar(255) NOT NULL DEFAULT '',"
            SelectQuery = SelectQuery + " us_value4 varchar(255) NOT NULL DEFAULT '',"
            SelectQuery = SelectQuery + " us_value5 varchar(255) NOT NULL DEFAULT '',"
            SelectQuery = SelectQuery + " us_value6 varchar(255) NOT NULL DEFAULT '',"
            SelectQuery = SelectQuery + " us_value7 varchar(255) NOT NULL DEFAULT '',"
            SelectQuery = SelectQuery + " us_value8 varchar(255) NOT NULL DEFAULT '',"
            SelectQuery = SelectQuery + " us_value9 varchar(255) NOT NULL DEFAULT '',"
            SelectQuery = SelectQuery + " us_value10 varchar(255) NOT NULL DEFAULT '',"
            SelectQuery = SelectQuery + " PRIMARY KEY (us_auto), "
            ' usidx1 covers us_value3 as well as us_id and us_gubun. In upgraded tables, the
            ' copied 'B' rows store the auto id of their source row in us_value3, so a lookup by
            ' id, kind and that value can use this index.
            SelectQuery = SelectQuery + " INDEX usidx1(us_id, us_gubun, us_value3))"

            ' The statement is appended before DB_EXECUTE runs, so it is already recorded even if
            ' execution then fails.
            If Me.WSREC.DBEtc = "4" Then Me._dbEngineService.AppendEngineQuery(SelectQuery)
            Me.DB_EXECUTE(myCon, SelectQuery, DbName)
        Else
            ' 인덱스 변경
            If Me.FieldExist(DbName, tbName, "us_auto") = False Then
                ' The old primary key is dropped and us_auto is added in one statement together
                ' with its new primary key. MySQL requires an AUTO_INCREMENT column to be a key,
                ' so splitting the ADD COLUMN from the ADD PRIMARY KEY would fail. FIRST makes
                ' us_auto the leading column, and existing rows are numbered as the column is
                ' added.
                SelectQuery = " ALTER TABLE usersetting "
                SelectQuery = SelectQuery + " DROP PRIMARY KEY, "
                SelectQuery = SelectQuery + " ADD COLUMN us_auto BIGINT NOT NULL AUTO_INCREMENT FIRST, "
                SelectQuery = SelectQuery + " ADD PRIMARY KEY (us_auto), "
                SelectQuery = SelectQuery + " ADD INDEX usidx1(us_id, us_gubun, us_value3) "
                Me.DB_EXECUTE(myCon, SelectQuery, DbName)

                ' This must run after the ALTER because it reads us_auto. Each 'A' row is copied
                ' as a 'B' row with us_dup 1, and its own us_auto goes into us_value3. For
                ' example, an 'A' row numbered 7 gains a 'B' twin whose us_value3 holds 7, while
                ' us_value4 to us_value10 take their '' defaults. The copy happens only inside the
                ' branch guarded by the missing us_auto column.
                SelectQuery = " INSERT INTO usersetting(us_id, us_gubun, us_dup, us_value1, us_value2, us_value3) SELECT us_id, 'B', 1, us_value1, us_value2, us_auto FROM usersetting WHERE us_gubun = 'A' "
                Me.DB_EXECUTE(myCon, SelectQuery, DbName)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Creates the pro table layout only when the listing has no entry for it. An existing table is
    ''' left exactly as it is, with no column upgrades.
    ''' </summary>
    Private Sub ProCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SelectQuery As String = ""

        If Me._dataTable Is Nothing Then Exit Sub

        Dim foundRows() As DataRow = Me._dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))

        ' The Then branch is empty on purpose. Execution continues to the CREATE only when no rows
        ' match, and any match returns at once.
        If foundRows.Length = 0 Then
        Else
            Exit Sub
        End If

        ' The name is qualified with DbName. IF NOT EXISTS turns the statement into a no-op if the
        ' table exists but the listing does not show it.
        SelectQuery = " CREATE TABLE IF NOT EXISTS " + DbName + "." + tbName + " ( "
        SelectQuery = SelectQuery + " pro_index VARCHAR(1) NOT NULL, "
        SelectQuery = SelectQuery + " pro_myung VARCHAR(50) NOT NULL, "
        SelectQuery = SelectQuery + " pro_remark VARCHAR(255) DEFAULT '', "
        SelectQuery = SelectQuery + " pro_hanbang VARCHAR(1) DEFAULT '0', "
        SelectQuery = SelectQuery + " pro_group VARCHAR(100) DEFAULT '', "
        SelectQuery = SelectQuery + " pro_subgroup VARCHAR(100) DEFAULT '', "
        SelectQuery = SelectQuery + " pro_seq INTEGER DEFAULT 0, "
        SelectQuery = SelectQuery + " pro_groupseq INTEGER DEFAULT 0, "
        SelectQuery = SelectQuery + " pro_subgroupseq INTEGER DEFAULT 0, "
        SelectQuery = SelectQuery + " pro_kind VARCHAR(1) DEFAULT '0', "
        SelectQuery = SelectQuery + " pro_dismenu VARCHAR(1) DEFAULT '0', "
        SelectQuery = SelectQuery + " pro_dislogin VARCHAR(1) DEFAULT '0', "
        SelectQuery = SelectQuery + " pro_etc1 VARCHAR(255) DEFAULT '', "
        SelectQuery = SelectQuery + " pro_etc2 VARCHAR(255) DEFAULT '', "
        SelectQuery = SelectQuery + " pro_etc3 VARCHAR(255) DEFAULT '', "
        SelectQuery = SelectQuery + " pro_etc4 VARCHAR(255) DEFAULT '', "
        SelectQuery = SelectQuery + " pro_etc5 VARCHAR(255) DEFAULT '', "
        ' The composite key allows one row per pro_index and pro_myung pair. Both columns are
        ' declared NOT NULL, as MySQL requires for primary key columns.
        SelectQuery = SelectQuery + " PRIMARY KEY ( pro_index, pro_myung )) "

        If Me.WSREC.DBEtc = "4" Then Me._dbEngineService.AppendEngineQuery(SelectQuery)
        Me.DB_EXECUTE(myCon, SelectQuery, DbName)
    End Sub
    ''' <summary>
    ''' Create-only routine for the an table, keyed by the four-character an_code. If the listing
    ''' already shows the table, it returns without checking columns.
    ''' </summary>
    Private Sub AnCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SelectQuery As String = ""

        If Me._dataTable Is Nothing Then Exit Sub

        Dim foundRows() As DataRow = Me._dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))

        If foundRows.Length = 0 Then
        Else
            Exit Sub
        End If

        SelectQuery = " CREATE TABLE IF NOT EXISTS " + DbName + "." + tbName + " ( "
        SelectQuery = SelectQuery + " an_code VARCHAR(4)  NOT NULL, "
        SelectQuery = SelectQuery + " an_myung VARCHAR(100) DEFAULT '', "
        SelectQuery = SelectQuery + " an_neyong VARCHAR(255) DEFAULT '', "
        SelectQuery = SelectQuery + " an_chamgo  VARCHAR(255) DEFAULT '', "
        SelectQuery = SelectQuery + " an_username VARCHAR(20) DEFAULT '', "
        ' an_code is the only key column. A second insert with the same code is rejected by the
        ' key instead of adding a row.
        SelectQuery = SelectQuery + " PRIMARY KEY(an_code))   "

        If Me.WSREC.DBEtc = "4" Then Me._dbEngineService.AppendEngineQuery(SelectQuery)
        Me.DB_EXECUTE(myCon, SelectQuery, DbName)
    End Sub
    ''' <summary>
    ''' Create-only routine for the am table. The key pairs the eight-character am_ymd with
    ''' am_title1, so each title can appear once per am_ymd value.
    ''' </summary>
    Private Sub AmCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SelectQuery As String = ""

        If Me._dataTable Is Nothing Then Exit Sub

        Dim foundRows() As DataRow = Me._dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))

        If foundRows.Length = 0 Then
        Else
            Exit Sub
        End If

        SelectQuery = " CREATE TABLE IF NOT EXISTS " + DbName + "." + tbName + " ( "
        SelectQuery = SelectQuery + " am_ymd  VARCHAR(8) NOT NULL , "
        SelectQuery = SelectQuery + " am_title1 VARCHAR(50) NOT NULL , "
        SelectQuery = SelectQuery + " am_t1 VARCHAR(100) DEFAULT '', "
        SelectQuery = SelectQuery + " am_t2 VARCHAR(100) DEFAULT '', "
        SelectQuery = SelectQuery + " am_t3 VARCHAR(100) DEFAULT '', "
        SelectQuery = SelectQuery + " am_t4 VARCHAR(100) DEFAULT '',  "
        SelectQuery = SelectQuery + " am_t5 VARCHAR(100) DEFAULT '', "
        SelectQuery = SelectQuery + " am_last VARCHAR(50) DEFAULT '', "
        SelectQuery = SelectQuery + " am_n1 VARCHAR(255) DEFAULT '', "
        SelectQuery = SelectQuery + " am_n2 VARCHAR(255) DEFAULT '', "
        SelectQuery = SelectQuery + " am_n3 VARCHAR(255) DEFAULT '', "
        SelectQuery = SelectQuery + " am_n4 VARCHAR(255) DEFAULT '', "
        SelectQuery = SelectQuery + " am_n5 VARCHAR(255) DEFAULT '', "
        SelectQuery = SelectQuery + " am_user VARCHAR(10) DEFAULT '', "
        SelectQuery = SelectQuery + " PRIMARY KEY( am_ymd, am_title1 ))   "

        If Me.WSREC.DBEtc = "4" Then Me._dbEngineService.AppendEngineQuery(SelectQuery)
        Me.DB_EXECUTE(myCon, SelectQuery, DbName)
    End Sub
    ''' <summary>
    ''' Creates the gh table, or makes sure an existing one is keyed on gh_saup, gh_ymd and
    ''' gh_movesu.
    ''' </summary>
    Private Sub GhCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SelectQuery As String = ""

        If Me._dataTable Is Nothing Then Exit Sub

        Dim foundRows() As DataRow = Me._dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))

        If foundRows.Length = 0 Then
        Else
            ' PrimaryKeyExist receives the expected key columns as an array. Only when it reports
            ' false is the key rebuilt, so repeated calls leave a correct table untouched.
            If Me.PrimaryKeyExist(DbName, tbName, {"gh_saup", "gh_ymd", "gh_movesu"}) = False Then
                ' gh_movesu is made NOT NULL with default '0' in the same statement that rebuilds
                ' the key, because MySQL will not put a nullable column into a primary key. This
                ' ALTER names tbName without the DbName prefix used by the CREATE below.
                SelectQuery = $"
                            ALTER TABLE {tbName}
                            MODIFY gh_movesu VARCHAR(5) NOT NULL DEFAULT '0',
                            DROP PRIMARY KEY,
                            ADD PRIMARY KEY ( gh_saup, gh_ymd, gh_movesu )"
                Me.DB_EXECUTE(myCon, SelectQuery, DbName)
            End If
            ' An existing table never reaches the CREATE, whether or not its key needed
            ' rebuilding.
            Exit Sub
        End If

        ' A new table gets gh_movesu as NOT NULL with default '0' from the start, so it matches
        ' the upgraded layout above.
        SelectQuery = " CREATE TABLE IF NOT EXISTS " + DbName + "." + tbName + " ( "
        SelectQuery = SelectQuery + " gh_saup VARCHAR(2) NOT NULL , "
        SelectQuery = SelectQuery + " gh_ymd VARCHAR(8) NOT NULL , "
        SelectQuery = SelectQuery + " gh_doctor VARCHAR(5) DEFAULT '0', "
        SelectQuery = SelectQuery + " gh_movesu VARCHAR(5) NOT NULL DEFAULT '0', "
        SelectQuery = SelectQuery + " gh_jinsu VARCHAR(5) DEFAULT '0', "
        SelectQuery = SelectQuery + " gh_username VARCHAR(20) DEFAULT '', "
        SelectQuery = SelectQuery + " PRIMARY KEY ( gh_saup, gh_ymd, gh_movesu ))   "

        If Me.WSREC.DBEtc = "4" Then Me._dbEngineService.AppendEngineQuery(SelectQuery)
        Me.DB_EXECUTE(myCon, SelectQuery, DbName)
    End Sub
    ''' <summary>
    ''' Public, unlike its siblings, but it follows the same create-only rule. A table already in
    ''' the listing is left unchanged.
    ''' </summary>
    Public Sub JhCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SelectQuery As String = ""

        If Me._dataTable Is Nothing Then Exit Sub

        Dim foundRows() As DataRow = Me._dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))

        If foundRows.Length = 0 Then
        Else
            Exit Sub
        End If

        SelectQuery = " CREATE TABLE IF NOT EXISTS " + DbName + "." + tbName + " ( "
        SelectQuery = SelectQuery + " jh_saupkiho VARCHAR(11) NOT NULL, "
        SelectQuery = SelectQuery + " jh_saupmyung VARCHAR(120) DEFAULT '', "
        SelectQuery = SelectQuery + " jh_yuhyung VARCHAR(2) DEFAULT '', "
        SelectQuery = SelectQuery + " jh_hal VARCHAR(3) DEFAULT '0', "
        SelectQuery = SelectQuery + " jh_username VARCHAR(20) DEFAULT '', "
        SelectQuery = SelectQuery + " jh_fax VARCHAR(20) DEFAULT '', "
        SelectQuery = SelectQuery + " jh_etc1 VARCHAR(60) DEFAULT '', "
        SelectQuery = SelectQuery + " jh_etc2 VARCHAR(60) DEFAULT '', "
        SelectQuery = SelectQuery + " jh_etc3 VARCHAR(60) DEFAULT '', "
        SelectQuery = SelectQuery + " PRIMARY KEY ( jh_saupkiho ), "
        ' JhIndex leads with jh_yuhyung, so queries that filter by that column and then by
        ' jh_saupkiho or jh_saupmyung can use it. The primary key covers lookups by jh_saupkiho
        ' alone.
        SelectQuery = SelectQuery + " INDEX JhIndex (jh_yuhyung, jh_saupkiho, jh_saupmyung ))  "

        If Me.WSREC.DBEtc = "4" Then Me._dbEngineService.AppendEngineQuery(SelectQuery)
        Me.DB_EXECUTE(myCon, SelectQuery, DbName)
    End Sub
    ''' <summary>
    ''' Creates the ed table, or upgrades an older one to the five-column key that starts with
    ''' ed_site.
    ''' </summary>
    Private Sub EdCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SelectQuery As String = ""

        If Me._dataTable Is Nothing Then Exit Sub

        Dim foundRows() As DataRow = Me._dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))

        If foundRows.Length = 0 Then
        Else
            ' The absence of ed_site is the only signal for the whole upgrade. Once ed_site
            ' exists, none of the three ALTERs below runs again, even if a later one failed.
            If Me.FieldExist(DbName, tbName, "ed_site") = False Then
                ' The old key is dropped first, in its own statement, so the key columns can be
                ' changed and the new key built without conflicting with it.
                SelectQuery = " ALTER TABLE " + DbName + "." + tbName + " "
                SelectQuery = SelectQuery + " DROP PRIMARY KEY "
                Me.DB_EXECUTE(myCon, SelectQuery, DbName)

                SelectQuery = " ALTER TABLE " + DbName + "." + tbName + " "
                ' The new NOT NULL columns carry default '0', which fills them on every existing
                ' row. The new key therefore has values in ed_site and ed_index for all of the old
                ' data.
                SelectQuery = SelectQuery + " ADD ed_site VARCHAR(1) NOT NULL DEFAULT '0' FIRST, "
                ' AFTER ed_gubun and AFTER ed_myung place the new columns where the fresh CREATE
                ' layout below has them, so upgraded and new tables share one column order.
                SelectQuery = SelectQuery + " ADD ed_index VARCHAR(1) NOT NULL DEFAULT '0' AFTER ed_gubun, "
                SelectQuery = SelectQuery + " ADD ed_ex VARCHAR(255) DEFAULT ''  AFTER ed_myung, "
                ' ed_gubun, ed_code and ed_sebucode become NOT NULL here because they are about to
                ' join the primary key.
                SelectQuery = SelectQuery + " MODIFY ed_gubun VARCHAR(2) NOT NULL, "
                SelectQuery = SelectQuery + " MODIFY ed_code VARCHAR(8) NOT NULL, "
                SelectQuery = SelectQuery + " MODIFY ed_sebucode VARCHAR(8) NOT NULL, "
                SelectQuery = SelectQuery + " MODIFY ed_myung VARCHAR(255) DEFAULT '' "
                Me.DB_EXECUTE(myCon, SelectQuery, DbName)

                ' The key is added last because it names ed_site and ed_index, which exist only
                ' after the previous statement.
                SelectQuery = " ALTER TABLE " + DbName + "." + tbName + " "
                SelectQuery = SelectQuery + " ADD PRIMARY KEY ( ed_site, ed_gubun, ed_index, ed_code, ed_sebucode ) "
                Me.DB_EXECUTE(myCon, SelectQuery, DbName)
            End If
            ' Returns after the upgrade check so an existing table is never sent a CREATE.
            Exit Sub
        End If

        ' A new ed table gets the same columns and key as an upgraded one, with ed_yuhyung after
        ' ed_ex.
        SelectQuery = " CREATE TABLE IF NOT EXISTS " + DbName + "." + tbName + " ( "
        SelectQuery = SelectQuery + " ed_site VARCHAR(1) NOT NULL DEFAULT '0', "
        SelectQuery = SelectQuery + " ed_gubun VARCHAR(2) NOT NULL, "
        SelectQuery = SelectQuery + " ed_index VARCHAR(1) NOT NULL DEFAULT '0', "
        SelectQuery = SelectQuery + " ed_code VARCHAR(8) NOT NULL, "
        SelectQuery = SelectQuery + " ed_sebucode VARCHAR(8) NOT NULL, "
        SelectQuery = SelectQuery + " ed_myung VARCHAR(255) DEFAULT '', "
        SelectQuery = SelectQuery + " ed_ex VARCHAR(255) DEFAULT '', "
        SelectQuery = SelectQuery + " ed_yuhyung VARCHAR(50) DEFAULT '', "
        SelectQuery = SelectQuery + " PRIMARY KEY ( ed_site, ed_gubun, ed_index, ed_code, ed_sebucode ))  "

        If Me.WSREC.DBEtc = "4" Then Me._dbEngineService.AppendEngineQuery(SelectQuery)
        Me.DB_EXECUTE(myCon, SelectQuery, DbName)
    End Sub
    ''' <summary>
    ''' Create-only routine for the dr table. An existing table returns without any column checks.
    ''' </summary>
    Private Sub DrCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SelectQuery As String = ""

        If Me._dataTable Is Nothing Then Exit Sub

        Dim foundRows() As DataRow = Me._dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))

        If foundRows.Length = 0 Then
        Else
            Exit Sub
        End If

        SelectQuery = " CREATE TABLE IF NOT EXISTS " + DbName + "." + tbName + " ( "
        SelectQuery = SelectQuery + " dr_code VARCHAR(8) NOT NULL ,  "
        SelectQuery = SelectQuery + " dr_ymd VARCHAR(8) NOT NULL  , "
        SelectQuery = SelectQuery + " dr_ycode VARCHAR(9) DEFAULT '', "
        SelectQuery = SelectQuery + " dr_skcode VARCHAR(100) DEFAULT '', "
        SelectQuery = SelectQuery + " dr_myung VARCHAR(255) DEFAULT '', "
        SelectQuery = SelectQuery + " dr_ibsu VARCHAR(3) DEFAULT '', "
        SelectQuery = SelectQuery + " dr_sjumsu DOUBLE DEFAULT 0, "
        SelectQuery = SelectQuery + " dr_jjumsu DOUBLE DEFAULT 0, "
        ' The columns after this one come in two sets. This first set is unprefixed, and a second
        ' set prefixed with "o" repeats the average, high, low, price, ratio and yul columns.
        SelectQuery = SelectQuery + " dr_pcent DOUBLE DEFAULT 0, "
        '업종평균점수
        SelectQuery = SelectQuery + " dr_avg DOUBLE DEFAULT 0, "
        '최고점
        SelectQuery = SelectQuery + " dr_down DOUBLE DEFAULT 0, "
        '최저점
        SelectQuery = SelectQuery + " dr_up DOUBLE DEFAULT 0, "
        '단가
        SelectQuery = SelectQuery + " dr_jumdanga DOUBLE DEFAULT 0, "
        '대비점수 단가 
        SelectQuery = SelectQuery + " dr_ljumdanga DOUBLE DEFAULT 0, "
        '보건기관 단가
        SelectQuery = SelectQuery + " dr_bokumak DOUBLE DEFAULT 0, "
        '보건기관 단가 대비 ,본인부담율
        SelectQuery = SelectQuery + " dr_boninkumak DOUBLE DEFAULT 0, "
        '최종수정자 **
        SelectQuery = SelectQuery + " dr_username VARCHAR(20) DEFAULT '', "
        '예치율 반영
        SelectQuery = SelectQuery + " dr_yul INTEGER DEFAULT 0, "
        ' Start of the "o"-prefixed set. Its Korean labels repeat those of the first set.
        SelectQuery = SelectQuery + " dr_ojumsu DOUBLE DEFAULT 0, "
        SelectQuery = SelectQuery + " dr_opcent DOUBLE DEFAULT 0, "
        SelectQuery = SelectQuery + " dr_oavg DOUBLE DEFAULT 0, "
        SelectQuery = SelectQuery + " dr_odown DOUBLE DEFAULT 0, "
        '최저점
        SelectQuery = SelectQuery + " dr_oup DOUBLE DEFAULT 0, "
        '단가
        SelectQuery = SelectQuery + " dr_ojumdanga DOUBLE DEFAULT 0, "
        '대비점수 단가 
        SelectQuery = SelectQuery + " dr_oljumdanga DOUBLE DEFAULT 0, "
        '보건기관 단가
        SelectQuery = SelectQuery + " dr_obokumak DOUBLE DEFAULT 0, "
        '보건기관 단가 대비 ,본인부담율
        SelectQuery = SelectQuery + " dr_oboninkumak DOUBLE DEFAULT 0, "
        '예치율 반영
        SelectQuery = SelectQuery + " dr_oyul INTEGER DEFAULT 0, "
        ' The key allows one row per dr_code and dr_ymd pair.
        SelectQuery = SelectQuery + " PRIMARY KEY ( dr_code, dr_ymd )) "

        If Me.WSREC.DBEtc = "4" Then Me._dbEngineService.AppendEngineQuery(SelectQuery)
        Me.DB_EXECUTE(myCon, SelectQuery, DbName)
    End Sub
    ''' <summary>
    ''' Creates the sdr table, or adds the three later four-column groups (ajumsu, gjumsu and
    ''' jdanga) to an existing one.
    ''' </summary>
    Private Sub SdrCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SelectQuery As String = ""

        If Me._dataTable Is Nothing Then Exit Sub

        Dim foundRows() As DataRow = Me._dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))

        If foundRows.Length = 0 Then
        Else
            ' Each group is checked only by its first column and added as a whole. A table that
            ' has sdr_ajumsu1 is assumed to have sdr_ajumsu2 to sdr_ajumsu4 as well.
            If Me.FieldExist(DbName, tbName, "sdr_ajumsu1") = False Then
                SelectQuery = " ALTER TABLE " + DbName + "." + tbName + " "
                SelectQuery = SelectQuery + " ADD sdr_ajumsu1 DOUBLE DEFAULT 0, "
                SelectQuery = SelectQuery + " ADD sdr_ajumsu2 DOUBLE DEFAULT 0, "
                SelectQuery = SelectQuery + " ADD sdr_ajumsu3 DOUBLE DEFAULT 0, "
                SelectQuery = SelectQuery + " ADD sdr_ajumsu4 DOUBLE DEFAULT 0 "

                Me.DB_EXECUTE(myCon, SelectQuery, DbName)
            End If

            ' The three checks are independent, so a table missing two groups gets two ALTERs in
            ' this order. This statement and the next one name the table sdr literally, while the
            ' first uses DbName and tbName.
            If Me.FieldExist(DbName, tbName, "sdr_gjumsu1") = False Then
                SelectQuery = " ALTER TABLE sdr "
                SelectQuery = SelectQuery + " ADD sdr_gjumsu1 DOUBLE DEFAULT 0, "
                SelectQuery = SelectQuery + " ADD sdr_gjumsu2 DOUBLE DEFAULT 0, "
                SelectQuery = SelectQuery + " ADD sdr_gjumsu3 DOUBLE DEFAULT 0, "
                SelectQuery = SelectQuery + " ADD sdr_gjumsu4 DOUBLE DEFAULT 0 "
                Me.DB_EXECUTE(myCon, SelectQuery, DbName)
            End If

            ' New columns are DOUBLE with default 0, so existing rows read 0 in them after the
            ' ALTER.
            If Me.FieldExist(DbName, tbName, "sdr_jdanga1") = False Then
                SelectQuery = " ALTER TABLE sdr "
                SelectQuery = SelectQuery + " ADD sdr_jdanga1 DOUBLE DEFAULT 0, "
                SelectQuery = SelectQuery + " ADD sdr_jdanga2 DOUBLE DEFAULT 0, "
                SelectQuery = SelectQuery + " ADD sdr_jdanga3 DOUBLE DEFAULT 0, "
                SelectQuery = SelectQuery + " ADD sdr_jdanga4 DOUBLE DEFAULT 0 "
                Me.DB_EXECUTE(myCon, SelectQuery, DbName)
            End If

            ' Returns after the group checks, so an existing table never reaches the CREATE.
            Exit Sub
        End If
        ' A fresh table already includes all three groups, so none of the ALTERs above is needed
        ' for it later.
        SelectQuery = " CREATE TABLE IF NOT EXISTS " + DbName + "." + tbName + " ( "
        SelectQuery = SelectQuery + " sdr_ycode VARCHAR(8) NOT NULL, "
        SelectQuery = SelectQuery + " sdr_ymd VARCHAR(8) NOT NULL, "
        SelectQuery = SelectQuery + " sdr_avg DOUBLE DEFAULT 0, "
        SelectQuery = SelectQuery + " sdr_down DOUBLE DEFAULT 0, "
        SelectQuery = SelectQuery + " sdr_up DOUBLE DEFAULT 0, "
        SelectQuery = SelectQuery + " sdr_pcent DOUBLE DEFAULT 0, "
        SelectQuery = SelectQuery + " sdr_sjumsu1 DOUBLE DEFAULT 0, "
        SelectQuery = SelectQuery + " sdr_sjumsu2 DOUBLE DEFAULT 0, "
        SelectQuery = SelectQuery + " sdr_sjumsu3 DOUBLE DEFAULT 0, "
        SelectQuery = SelectQuery + " sdr_sjumsu4 DOUBLE DEFAULT 0, "
        SelectQuery = SelectQuery + " sdr_jjumsu1 DOUBLE DEFAULT 0, "
        SelectQuery = SelectQuery + " sdr_jjumsu2 DOUBLE DEFAULT 0, "
        SelectQuery = SelectQuery + " sdr_jjumsu3 DOUBLE DEFAULT 0, "
        SelectQuery = SelectQuery + " sdr_jjumsu4 DOUBLE DEFAULT 0, "
        SelectQuery = SelectQuery + " sdr_myung VARCHAR(255) DEFAULT '', "
        SelectQuery = SelectQuery + " sdr_jumdanga DOUBLE DEFAULT 0, "
        SelectQuery = SelectQuery + " sdr_ljumdanga DOUBLE DEFAULT 0, "
        SelectQuery = SelectQuery + " sdr_mdc DOUBLE DEFAULT 0, "
        SelectQuery = SelectQuery + " sdr_hyung VARCHAR(10) DEFAULT '', "
        SelectQuery = SelectQuery + " sdr_oycode VARCHAR(8) DEFAULT '', "
        SelectQuery = SelectQuery + " sdr_omyung VARCHAR(255) DEFAULT '', "
        SelectQuery = SelectQuery + " sdr_yul INTEGER DEFAULT 0, "
        '업종평균점수
        SelectQuery = SelectQuery + " sdr_oavg DOUBLE DEFAULT 0, "
        '최고점
        SelectQuery = SelectQuery + " sdr_odown DOUBLE DEFAULT 0, "
        '최저점
        SelectQuery = SelectQuery + " sdr_oup DOUBLE DEFAULT 0, "
        SelectQuery = SelectQuery + " sdr_opcent DOUBLE DEFAULT 0, "
        SelectQuery = SelectQuery + " sdr_osjumsu1 DOUBLE DEFAULT 0, "
        SelectQuery = SelectQuery + " sdr_osjumsu2 DOUBLE DEFAULT 0, "
        SelectQuery = SelectQuery + " sdr_osjumsu3 DOUBLE DEFAULT 0, "
        SelectQuery = SelectQuery + " sdr_osjumsu4 DOUBLE DEFAULT 0, "
        SelectQuery = SelectQuery + " sdr_ojumdanga DOUBLE DEFAULT 0, "
        SelectQuery = SelectQuery + " sdr_oljumdanga DOUBLE DEFAULT 0, "
        SelectQuery = SelectQuery + " sdr_oyul INTEGER DEFAULT 0, "

        '같은질병 조회
        SelectQuery = SelectQuery + " sdr_ajumsu1 DOUBLE DEFAULT 0, "
        SelectQuery = SelectQuery + " sdr_ajumsu2 DOUBLE DEFAULT 0, "
        SelectQuery = SelectQuery + " sdr_ajumsu3 DOUBLE DEFAULT 0, "
        SelectQuery = SelectQuery + " sdr_ajumsu4 DOUBLE DEFAULT 0, "
        '같은지점
        SelectQuery = SelectQuery + " sdr_gjumsu1 DOUBLE DEFAULT 0, "
        SelectQuery = SelectQuery + " sdr_gjumsu2 DOUBLE DEFAULT 0, "
        SelectQuery = SelectQuery + " sdr_gjumsu3 DOUBLE DEFAULT 0, "
        SelectQuery = SelectQuery + " sdr_gjumsu4 DOUBLE DEFAULT 0, "
        '단가평균
        SelectQuery = SelectQuery + " sdr_jdanga1 DOUBLE DEFAULT 0, "
        SelectQuery = SelectQuery + " sdr_jdanga2 DOUBLE DEFAULT 0, "
        SelectQuery = SelectQuery + " sdr_jdanga3 DOUBLE DEFAULT 0, "
        SelectQuery = SelectQuery + " sdr_jdanga4 DOUBLE DEFAULT 0, "
        ' The key allows one row per sdr_ycode and sdr_ymd pair.
        SelectQuery = SelectQuery + " PRIMARY KEY ( sdr_ycode, sdr_ymd ))   "

        If Me.WSREC.DBEtc = "4" Then Me._dbEngineService.AppendEngineQuery(SelectQuery)
        Me.DB_EXECUTE(myCon, SelectQuery, DbName)
    End Sub

    ''' <summary>
    ''' Creates the group base table, or applies three independent upgrades to an existing one: the
    ''' gb_section key column, a wider gb_gubun, and the emrgbindex index.
    ''' </summary>
    Private Sub GROUPBASECreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SelectQuery As String = ""

        If Me._dataTable Is Nothing Then Exit Sub

        Dim foundRows() As DataRow = Me._dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))

        If foundRows.Length = 0 Then
        Else
            ' A table without gb_section has its key rebuilt in one statement. The old key is
            ' dropped, gb_section is added first with default '00' so every existing row gets that
            ' value, the name columns become NOT NULL, and the new six-column key is added.
            If Me.FieldExist(DbName, tbName, "gb_section") = False Then
                SelectQuery = " ALTER TABLE " + DbName + "." + tbName + " "
                SelectQuery = SelectQuery + " DROP PRIMARY KEY, "
                SelectQuery = SelectQuery + " ADD gb_section VARCHAR(2) NOT NULL DEFAULT '00' FIRST, "
                SelectQuery = SelectQuery + " MODIFY gb_groupname VARCHAR(255) NOT NULL, "
                SelectQuery = SelectQuery + " MODIFY gb_lgroupname VARCHAR(255) NOT NULL, "
                SelectQuery = SelectQuery + " MODIFY gb_mgroupname VARCHAR(255) NOT NULL, "
                SelectQuery = SelectQuery + " ADD PRIMARY KEY ( gb_section, gb_gubun, gb_index, gb_group, gb_lgroup, gb_mgroup ) "
                Me.DB_EXECUTE(myCon, SelectQuery, DbName)
            End If
            ' This check runs whether or not the step above ran. FieldTypeExist compares gb_gubun
            ' against the text "VARCHAR(10)", and on a mismatch the column is changed to
            ' VARCHAR(10) NOT NULL.
            If Me.FieldTypeExist(DbName, tbName, "gb_gubun", "VARCHAR(10)") = False Then
                SelectQuery = " ALTER TABLE " + DbName + "." + tbName + " "
                SelectQuery = SelectQuery + " MODIFY gb_gubun VARCHAR(10) NOT NULL "
                Me.DB_EXECUTE(myCon, SelectQuery, DbName)
            End If
            ' If emrgbindex is missing, the key is dropped and then re-added in the same statement
            ' as the index. For a table that had neither gb_section nor the index, all three
            ' ALTERs run in turn.
            If Me.IndexExist(DbName, tbName, "emrgbindex") = False Then
                SelectQuery = " ALTER TABLE " + DbName + "." + tbName + " "
                SelectQuery = SelectQuery + " DROP PRIMARY KEY, "
                SelectQuery = SelectQuery + " ADD INDEX emrgbindex ( gb_section, gb_gubun, gb_index, gb_group, gb_lgroup, gb_mgroup ), "
                SelectQuery = SelectQuery + " ADD PRIMARY KEY ( gb_section, gb_gubun, gb_index, gb_group, gb_lgroup, gb_mgroup ) "
                Me.DB_EXECUTE(myCon, SelectQuery, DbName)
            End If
            ' Returns after the upgrades, so the CREATE below runs only for tables missing from
            ' the listing.
            Exit Sub
        End If
        ' Every column in the fresh layout is NOT NULL.
        SelectQuery = " CREATE TABLE IF NOT EXISTS " + DbName + "." + tbName + " ( "
        SelectQuery = SelectQuery + " gb_section VARCHAR(2) NOT NULL, "
        SelectQuery = SelectQuery + " gb_gubun VARCHAR(10) NOT NULL, "
        SelectQuery = SelectQuery + " gb_index VARCHAR(1) NOT NULL, "
        SelectQuery = SelectQuery + " gb_group VARCHAR(10) NOT NULL, "
        SelectQuery = SelectQuery + " gb_lgroup VARCHAR(10) NOT NULL, "
        SelectQuery = SelectQuery + " gb_mgroup VARCHAR(10) NOT NULL, "
        SelectQuery = SelectQuery + " gb_groupname VARCHAR(255) NOT NULL, "
        SelectQuery = SelectQuery + " gb_lgroupname VARCHAR(255) NOT NULL, "
        SelectQuery = SelectQuery + " gb_mgroupname VARCHAR(255) NOT NULL, "
        SelectQuery = SelectQuery + " gb_username VARCHAR(20) NOT NULL, "
        ' The etc columns have no DEFAULT. Whether an insert that leaves them out fails or stores
        ' an empty value depends on the server's SQL mode.
        SelectQuery = SelectQuery + " gb_etc1 VARCHAR(255) NOT NULL, "
        SelectQuery = SelectQuery + " gb_etc2 VARCHAR(255) NOT NULL, "
        SelectQuery = SelectQuery + " gb_etc3 VARCHAR(255) NOT NULL, "
        SelectQuery = SelectQuery + " PRIMARY KEY ( gb_section, gb_gubun, gb_index, gb_group, gb_lgroup, gb_mgroup ), "
        ' The fresh table gets emrgbindex at once, so the IndexExist upgrade never fires for it.
        SelectQuery = SelectQuery + " INDEX emrgbindex ( gb_section, gb_gubun, gb_index, gb_group, gb_lgroup, gb_mgroup )) "

        If Me.WSREC.DBEtc = "4" Then Me._dbEngineService.AppendEngineQuery(SelectQuery)
        Me.DB_EXECUTE(myCon, SelectQuery, DbName)
    End Sub

    ''' <summary>
    ''' Creates the mc table, or upgrades an existing one with grouping columns, a wider mc_code and
    ''' an index on mc_hmcode.
    ''' </summary>
    Private Sub McCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SelectQuery As String = ""

        If Me._dataTable Is Nothing Then Exit Sub

        Dim foundRows() As DataRow = Me._dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))

        If foundRows.Length = 0 Then
        Else
            ' mc_grpcheck stands in for all fourteen columns added here. If it exists, the group
            ' and etc4 to etc10 columns are taken as present.
            If Me.FieldExist(DbName, tbName, "mc_grpcheck") = False Then
                SelectQuery = " ALTER TABLE " + DbName + "." + tbName + " "
                SelectQuery = SelectQuery + " ADD mc_grpcheck VARCHAR(1) DEFAULT '0', "
                SelectQuery = SelectQuery + " ADD mc_lgroup VARCHAR(10) DEFAULT '', "
                SelectQuery = SelectQuery + " ADD mc_lgroupname VARCHAR(100) DEFAULT '', "
                SelectQuery = SelectQuery + " ADD mc_mgroup VARCHAR(10) DEFAULT '', "
                SelectQuery = SelectQuery + " ADD mc_mgroupname VARCHAR(100) DEFAULT '', "
                SelectQuery = SelectQuery + " ADD mc_sgroup VARCHAR(10) DEFAULT '', "
                SelectQuery = SelectQuery + " ADD mc_sgroupname VARCHAR(100) DEFAULT '', "
                SelectQuery = SelectQuery + " ADD mc_etc4 VARCHAR(255) DEFAULT '', "
                SelectQuery = SelectQuery + " ADD mc_etc5 VARCHAR(255) DEFAULT '', "
                SelectQuery = SelectQuery + " ADD mc_etc6 VARCHAR(255) DEFAULT '', "
                SelectQuery = SelectQuery + " ADD mc_etc7 VARCHAR(255) DEFAULT '', "
                SelectQuery = SelectQuery + " ADD mc_etc8 VARCHAR(255) DEFAULT '', "
                SelectQuery = SelectQuery + " ADD mc_etc9 VARCHAR(255) DEFAULT '', "
                SelectQuery = SelectQuery + " ADD mc_etc10 VARCHAR(255) DEFAULT '' "
                Me.DB_EXECUTE(myCon, SelectQuery, DbName)
            End If

            ' mc_code is widened to VARCHAR(20) NOT NULL when its type does not match. This ALTER
            ' and the index one below name tbName without DbName.
            If Me.FieldTypeExist(DbName, tbName, "mc_code", "VARCHAR(20)") = False Then
                SelectQuery = " ALTER TABLE " + tbName + " "
                SelectQuery = SelectQuery + " MODIFY mc_code VARCHAR(20) NOT NULL "
                Me.DB_EXECUTE(myCon, SelectQuery, DbName)
            End If

            ' Runs independently of the two checks above and adds the single-column mcindex01 only
            ' if an index by that name is missing.
            If Me.IndexExist(DbName, tbName, "mcindex01") = False Then
                SelectQuery = $" ALTER TABLE {tbName}
                                       ADD INDEX mcindex01(mc_hmcode) "
                Me.DB_EXECUTE(myCon, SelectQuery, DbName)
            End If

            ' Returns after the upgrade checks so an existing table never reaches the CREATE.
            Exit Sub
        End If
        ' A new table gets mc_code at VARCHAR(20) and all the grouping columns, so none of the
        ' upgrades above applies to it.
        SelectQuery = " CREATE TABLE IF NOT EXISTS " + DbName + "." + tbName + " ( "
        SelectQuery = SelectQuery + " mc_code VARCHAR(20) NOT NULL , "
        SelectQuery = SelectQuery + " mc_jinchal VARCHAR(2) NOT NULL  , "
        SelectQuery = SelectQuery + " mc_hmcode VARCHAR(6) DEFAULT '', "
        SelectQuery = SelectQuery + " mc_jungji VARCHAR(8) DEFAULT '', "
        SelectQuery = SelectQuery + " mc_myung VARCHAR(255) DEFAULT '', "
        SelectQuery = SelectQuery + " mc_username VARCHAR(20) DEFAULT '', "
        SelectQuery = SelectQuery + " mc_chk VARCHAR(1) DEFAULT '', "
        SelectQuery = SelectQuery + " mc_bu VARCHAR(2) DEFAULT '', "
        SelectQuery = SelectQuery + " mc_etc1 VARCHAR(255) DEFAULT '', "
        SelectQuery = SelectQuery + " mc_etc2 VARCHAR(255) DEFAULT '', "
        SelectQuery = SelectQuery + " mc_etc3 VARCHAR(255) DEFAULT '', "
        SelectQuery = SelectQuery + " mc_grpcheck VARCHAR(1) DEFAULT '0', "
        SelectQuery = SelectQuery + " mc_lgroup VARCHAR(10) DEFAULT '', "
        SelectQuery = SelectQuery + " mc_lgroupname VARCHAR(100) DEFAULT '', "
        SelectQuery = SelectQuery + " mc_mgroup VARCHAR(10) DEFAULT '', "
        SelectQuery = SelectQuery + " mc_mgroupname VARCHAR(100) DEFAULT '', "
        SelectQuery = SelectQuery + " mc_sgroup VARCHAR(10) DEFAULT '', "
        SelectQuery = SelectQuery + " mc_sgroupname VARCHAR(100) DEFAULT '', "
        SelectQuery = SelectQuery + " mc_etc4 VARCHAR(255) DEFAULT '', "
        SelectQuery = SelectQuery + " mc_etc5 VARCHAR(255) DEFAULT '', "
        SelectQuery = SelectQuery + " mc_etc6 VARCHAR(255) DEFAULT '', "
        SelectQuery = SelectQuery + " mc_etc7 VARCHAR(255) DEFAULT '', "
        SelectQuery = SelectQuery + " mc_etc8 VARCHAR(255) DEFAULT '', "
        SelectQuery = SelectQuery + " mc_etc9 VARCHAR(255) DEFAULT '', "
        SelectQuery = SelectQuery + " mc_etc10 VARCHAR(255) DEFAULT '', "
        ' The key allows one row per mc_code and mc_jinchal pair. mcindex01 is created here as
        ' well, matching what the upgrade adds.
        SelectQuery = SelectQuery + $" PRIMARY KEY ( mc_code, mc_jinchal ),
                                 INDEX mcindex01(mc_hmcode))  "

        ' As in the other routines, the CREATE is passed to the engine service before execution
        ' only when DBEtc is "4".
        If Me.WSREC.DBEtc = "4" Then Me._dbEngineService.AppendEngineQuery(SelectQuery)
        Me.DB_EXECUTE(myCon, SelectQuery, DbName)
    End Sub

End Class
