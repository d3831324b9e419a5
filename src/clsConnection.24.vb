' Creates or upgrades the MySQL tables behind several record types, one method per table, each
' given an open MySqlConnection, a database name and a table name. Each method looks the name pair
' up in the shared _dataTable catalog and issues CREATE TABLE IF NOT EXISTS when no row matches.
' Several methods instead upgrade a table already listed: they check columns, column types,
' indexes or auto-increment with FieldExist, FieldTypeExist, IndexExist and isAutoIncrementField,
' and send ALTER TABLE only for what is absent. Every statement runs through DB_EXECUTE; create
' statements also go to _dbEngineService.AppendEngineQuery when WSREC.DBEtc is "4", and always in
' MeCreate. TsValueCreate's foreign keys point at ts_base and ts_head in the same database, so
' those two must be created first.
Imports MySql.Data.MySqlClient
Imports pelnodexVarSetup.pelnodexVarSetup
Imports System.Security.Cryptography
Imports ConvenientLib.ConvenientLib

Partial Public Class clsConnection

#Region " 초진 테이블 "

    ''' <summary>
    ''' Builds or upgrades the kc table. A fresh table gets a surrogate key, kc_auto, plus three
    ''' lookup indexes: by chart, by date and time, and by kc_yuhyung.
    ''' </summary>
    Public Sub KcCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Sql As String = ""
        ' Without the catalog, the method cannot tell create from upgrade, so it does nothing.
        If _dataTable Is Nothing Then Exit Sub
        ' The catalog is filtered by database and table name together. For example, DbName
        ' "cs2002" and tbName "kc" give the filter "데이터베이스 = 'cs2002' AND 테이블명 = 'kc'". An empty
        ' result means the table is treated as new.
        Dim dr As DataRow() = _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'")
        If dr.Length = 0 Then
            Sql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Sql &= " kc_auto BIGINT NOT NULL AUTO_INCREMENT, "
            Sql &= " kc_chart VARCHAR(8) NOT NULL, "
            Sql &= " kc_yuhyung VARCHAR(2) DEFAULT '', "
            Sql &= " kc_ymd VARCHAR(8) NOT NULL, "
            Sql &= " kc_kctime VARCHAR(8) NOT NULL, "
            Sql &= " kc_1 VARCHAR(120) NOT NULL, "
            Sql &= " kc_2 VARCHAR(120) NOT NULL, "
            Sql &= " kc_3 VARCHAR(120) NOT NULL, "
            Sql &= " kc_4 VARCHAR(120) NOT NULL, "
            Sql &= " kc_5 VARCHAR(120) NOT NULL, "
            Sql &= " kc_6 VARCHAR(120) NOT NULL, "
            Sql &= " kc_7 VARCHAR(120) NOT NULL, "
            Sql &= " kc_8 VARCHAR(120) NOT NULL, "
            Sql &= " kc_9 VARCHAR(120) NOT NULL, "
            Sql &= " kc_10 VARCHAR(120) NOT NULL, "
            Sql &= " kc_username VARCHAR(20) NOT NULL, "
            Sql &= " PRIMARY KEY (kc_auto), "
            Sql &= " INDEX kcindex01(kc_chart), "
            Sql &= " INDEX kcindex02(kc_ymd, kc_kctime), "
            Sql &= " INDEX kcindex03(kc_yuhyung)) "

            ' Only the create statement is handed to the engine service, and only when DBEtc is
            ' "4". The upgrade ALTERs below are executed but never appended.
            If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(Sql)
            Call DB_EXECUTE(myCon, Sql, DbName)
        Else
            ' An older table without kc_auto is rebuilt in one statement. Its old primary key is
            ' dropped, kc_auto is added as the first column and becomes the new key, and the three
            ' indexes are added alongside. MySQL needs an AUTO_INCREMENT column to be a key, which
            ' this single combined ALTER satisfies. Unlike the CREATE above, this statement names
            ' the table without its database.
            If FieldExist(DbName, tbName, "kc_auto") = False Then
                Sql = " ALTER TABLE " & tbName
                Sql &= " DROP PRIMARY KEY, "
                Sql &= " ADD COLUMN kc_auto BIGINT NOT NULL AUTO_INCREMENT FIRST, "
                Sql &= " ADD PRIMARY KEY (kc_auto), "
                Sql &= " ADD INDEX kcindex01(kc_chart), "
                Sql &= " ADD INDEX kcindex02(kc_ymd, kc_kctime), "
                Sql &= " ADD INDEX kcindex03(kc_yuhyung) "
                Call DB_EXECUTE(myCon, Sql, DbName)
            End If

            ' The type of kc_1 is the only thing checked, and it stands for all ten text columns.
            ' If kc_1 is not VARCHAR(120), kc_1 through kc_10 and kc_username are all re-declared
            ' at once.
            If FieldTypeExist(DbName, tbName, "kc_1", "VARCHAR(120)") = False Then
                Sql = $"
                ALTER TABLE {tbName}
                MODIFY COLUMN kc_1 VARCHAR(120) NOT NULL, 
                MODIFY COLUMN kc_2 VARCHAR(120) NOT NULL, 
                MODIFY COLUMN kc_3 VARCHAR(120) NOT NULL, 
                MODIFY COLUMN kc_4 VARCHAR(120) NOT NULL, 
                MODIFY COLUMN kc_5 VARCHAR(120) NOT NULL, 
                MODIFY COLUMN kc_6 VARCHAR(120) NOT NULL, 
                MODIFY COLUMN kc_7 VARCHAR(120) NOT NULL, 
                MODIFY COLUMN kc_8 VARCHAR(120) NOT NULL, 
                MODIFY COLUMN kc_9 VARCHAR(120) NOT NULL, 
                MODIFY COLUMN kc_10 VARCHAR(120) NOT NULL, 
                MODIFY COLUMN kc_username VARCHAR(20) NOT NULL"
                Call DB_EXECUTE(myCon, Sql, DbName)
            End If
        End If
    End Sub

#End Region

#Region " 활력 징후 TABLE "

    ''' <summary>
    ''' Base 테이블 생성
    ''' </summary>
    Public Sub TsBaseCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Sql As String = ""
        ' The table is treated as a log table when its name ends in "log". For example,
        ' "ts_baselog" gives True and "ts_base" gives False. Log tables get a plain index instead
        ' of a unique key and receive no seed rows.
        Dim isLogTable As Boolean = (Microsoft.VisualBasic.Right(tbName, 3) = "log")

        ' This column check runs before the catalog check, so it is attempted even when _dataTable
        ' is Nothing. tb_dc is placed after tb_seq, so tb_seq must already exist.
        If FieldExist(DbName, tbName, "tb_dc") = False Then
            Sql = $"ALTER TABLE {DbName}.{tbName}
             ADD COLUMN tb_dc VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '기초 데이터 블라인드' AFTER tb_seq"
            Call DB_EXECUTE(myCon, Sql, DbName)
        End If

        If _dataTable Is Nothing Then Exit Sub
        Dim dr As DataRow() = _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'")

        If dr.Length = 0 Then
            ' syviRex.Logs supplies the "tb"-prefixed field and primary-key fragments, chosen by
            ' isLogTable. They are spliced in ahead of the named columns and ahead of the key
            ' clause.
            Dim LOG As New syviRex.Logs("tb", isLogTable)
            Sql = $" CREATE TABLE IF NOT EXISTS {DbName}.{tbName} ( 
             {LOG.GetField}  
             tb_name VARCHAR(50) NOT NULL COMMENT '명칭', 
             tb_seq INT NOT NULL DEFAULT 0 COMMENT '정렬 순서',
             tb_dc VARCHAR(1) NOT NULL DEFAULT '0' COMMENT '기초 데이터 블라인드',
             {LOG.GetPrimary}
             {If(isLogTable, "INDEX thindex01(tb_name)", "UNIQUE KEY unique_Name (tb_name)")}
            )"

            If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(Sql)
            Call DB_EXECUTE(myCon, Sql, DbName)

            ' 기본 데이터 INSERT
            If Not isLogTable Then
                ' Nine fixed names are seeded with tb_seq 1 through 9 to set their display order.
                ' tb_dc takes its default of '0'. This runs only right after a create from an
                ' empty catalog match, and the unique key on tb_name rejects a second copy of any
                ' seeded name.
                Dim Sql2 As String = $"INSERT INTO {DbName}.{tbName} (tb_name, tb_seq) VALUES 
        ('혈압(저)', 1),
        ('혈압(고)', 2),
        ('맥박', 3),
        ('체온', 4),
        ('BFR', 5),
        ('DFR', 6),
        ('UFR', 7),
        ('AP', 8),
        ('VP', 9)"
                Call DB_EXECUTE(myCon, Sql2, DbName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Head 테이블 생성
    ''' </summary>
    Public Sub TsHeadCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Sql As String = ""
        ' The log-table test works the same way here: a name ending in "log" is a log table. For
        ' log tables, the (chart, date, time) index is not unique, so repeated entries for the
        ' same moment are allowed.
        Dim isLogTable As Boolean = (Microsoft.VisualBasic.Right(tbName, 3) = "log")

        ' This column check runs ahead of the catalog check, as in TsBaseCreate. It places
        ' th_username after th_time.
        If FieldExist(DbName, tbName, "th_username") = False Then
            Sql = $"ALTER TABLE {DbName}.{tbName}
             ADD COLUMN th_username VARCHAR(20) NOT NULL DEFAULT '' COMMENT '유저 이름' AFTER th_time"
            Call DB_EXECUTE(myCon, Sql, DbName)
        End If

        If _dataTable Is Nothing Then Exit Sub
        Dim dr As DataRow() = _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'")

        If dr.Length = 0 Then
            ' On a normal table, the unique key on th_chart, th_ymd and th_time allows one head
            ' row per chart per date and time, where th_ymd is YYYYMMDD and th_time is HHmm.
            Dim LOG As New syviRex.Logs("th", isLogTable)
            Sql = $" CREATE TABLE IF NOT EXISTS {DbName}.{tbName} ( 
             {LOG.GetField}  
             th_chart VARCHAR(8) NOT NULL DEFAULT '' COMMENT '차트 값', 
             th_ymd VARCHAR(8) NOT NULL DEFAULT '' COMMENT '날짜 (YYYYMMDD)', 
             th_time VARCHAR(4) NOT NULL DEFAULT '' COMMENT '시간 값 (HHmm)', 
             th_username VARCHAR(20) NOT NULL DEFAULT '' COMMENT '유저 이름', 
             {LOG.GetPrimary}
             {If(isLogTable, " INDEX thindex01(th_chart, th_ymd, th_time)", " UNIQUE KEY unique_chart_ymd_time (th_chart, th_ymd, th_time)")}
            )"

            If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(Sql)
            Call DB_EXECUTE(myCon, Sql, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Value 테이블 생성
    ''' </summary>
    Public Sub TsValueCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Sql As String = ""
        ' A table counts as a log table when its name ends in "log". Log tables receive neither
        ' the unique pair key nor the foreign keys.
        Dim isLogTable As Boolean = (Microsoft.VisualBasic.Right(tbName, 3) = "log")

        ' The index and key upgrades are nested inside this check, so they run only in the same
        ' call that adds tv_tbauto. A table that already has the column is not re-checked for
        ' them.
        If FieldExist(DbName, tbName, "tv_tbauto") = False Then
            Sql = $"ALTER TABLE {DbName}.{tbName}
             ADD COLUMN tv_tbauto BIGINT NOT NULL COMMENT 'ts_base 참조 ID' AFTER tv_auto"
            Call DB_EXECUTE(myCon, Sql, DbName)

            ' On an upgraded log table, the index name thindex01 is checked before it is added, so
            ' an existing index of that name is left alone.
            If isLogTable Then
                If IndexExist(DbName, tbName, "thindex01") = False Then
                    Sql = $"ALTER TABLE {DbName}.{tbName}
                 ADD INDEX thindex01(tv_tbauto, tv_thauto)"
                    Call DB_EXECUTE(myCon, Sql, DbName)
                End If
            Else
                ' On a normal table, this adds the unique (tv_tbauto, tv_thauto) pair and both
                ' foreign keys. The foreign keys require ts_base.tb_auto and ts_head.th_auto to
                ' exist. Because of ON DELETE CASCADE, deleting a head row also removes its value
                ' rows. The tv_tbauto key has no cascade, so a base row that is still referenced
                ' cannot be deleted.
                If IndexExist(DbName, tbName, "unique_Name") = False Then
                    Sql = $"ALTER TABLE {DbName}.{tbName}
                 ADD UNIQUE KEY unique_Name (tv_tbauto, tv_thauto),
                 ADD FOREIGN KEY (tv_tbauto) REFERENCES {DbName}.ts_base(tb_auto),
                 ADD FOREIGN KEY (tv_thauto) REFERENCES {DbName}.ts_head(th_auto) ON DELETE CASCADE"
                    Call DB_EXECUTE(myCon, Sql, DbName)
                End If
            End If
        End If

        ' Table creation depends on the catalog, but the column upgrade above does not.
        If _dataTable Is Nothing Then Exit Sub
        Dim dr As DataRow() = _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'")

        If dr.Length = 0 Then
            Dim LOG As New syviRex.Logs("tv", isLogTable)
            Sql = $" CREATE TABLE IF NOT EXISTS {DbName}.{tbName} ( 
             {LOG.GetField}  
             tv_tbauto BIGINT NOT NULL COMMENT 'ts_base 참조 ID', 
             tv_thauto BIGINT NOT NULL COMMENT 'ts_head 참조 ID', 
             tv_value VARCHAR(10) NOT NULL DEFAULT '' COMMENT '기초 데이터', 
             {LOG.GetPrimary} "

            ' The statement is left open after the primary-key fragment, and each branch supplies
            ' the final key clause and the closing parenthesis.
            If isLogTable Then
                Sql &= "INDEX thindex01(tv_tbauto, tv_thauto) ) "
            Else
                ' A normal table holds one value per base item per head row. For example,
                ' tv_tbauto 3 with tv_thauto 10 can appear only once.
                Sql &= $"UNIQUE KEY unique_Name (tv_tbauto, tv_thauto),
             FOREIGN KEY (tv_tbauto) REFERENCES {DbName}.ts_base(tb_auto),
             FOREIGN KEY (tv_thauto) REFERENCES {DbName}.ts_head(th_auto) ON DELETE CASCADE )"
            End If

            If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(Sql)
            Call DB_EXECUTE(myCon, Sql, DbName)
        End If
    End Sub

#End Region

#Region " 수진 스케줄 NOW "

    ''' <summary>
    ''' Builds or upgrades the me table. Its unique key allows only one row per date, sender,
    ''' receiver and time.
    ''' </summary>
    Public Sub MeCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Sql As String = ""

        ' The catalog check comes first here, so nothing runs when _dataTable is Nothing.
        If _dataTable Is Nothing Then Exit Sub
        Dim dr As DataRow() = _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'")
        If dr.Length = 0 Then
            ' The table name is not qualified with DbName here, so it is created in whatever
            ' schema DB_EXECUTE runs against. me_auto is a DOUBLE with AUTO_INCREMENT.
            Sql = $"CREATE TABLE IF NOT EXISTS {tbName} ( 
                                me_auto DOUBLE NOT NULL AUTO_INCREMENT, 
                                me_ymd VARCHAR(8) NOT NULL, 
                                me_gubun VARCHAR(2) DEFAULT '', 
                                me_songsin VARCHAR(30) NOT NULL, 
                                me_susin VARCHAR(30) NOT NULL, 
                                me_time VARCHAR(20) NOT NULL, 
                                me_neyong TEXT, 
                                me_chk VARCHAR(1) DEFAULT '', 
                                me_datagubun VARCHAR(2) NOT NULL,
                                me_etc1 VARCHAR(20) NOT NULL,
                                me_etc2 VARCHAR(20) NOT NULL,
                                me_etc3 VARCHAR(20) NOT NULL,
                                me_etc4 VARCHAR(20) NOT NULL,
                                me_etc5 VARCHAR(20) NOT NULL,
                                PRIMARY KEY ( me_auto ), 
                                UNIQUE KEY me_unique_key  ( me_ymd, me_songsin, me_susin, me_time ), 
                                INDEX meindex01 ( me_susin, me_chk, me_gubun), 
                                INDEX meindex02(me_ymd, me_songsin, me_datagubun),
                                INDEX meindex04 ( me_susin, me_ymd, me_chk, me_gubun, me_datagubun )
                                ) "
            ' This create statement is appended for the engine service unconditionally, without
            ' the DBEtc test used by the other methods.
            _dbEngineService.AppendEngineQuery(Sql)
            Call DB_EXECUTE(myCon, Sql, DbName)
        Else
            ' me_gubun is added directly after me_ymd. On a table with existing rows, MySQL fills
            ' this NOT NULL column with an empty string.
            If FieldExist(DbName, tbName, "me_gubun") = False Then
                Sql = "ALTER TABLE " & tbName & vbCrLf
                Sql &= "                                    ADD COLUMN me_gubun VARCHAR(2) NOT NULL AFTER me_ymd "
                Call DB_EXECUTE(myCon, Sql, DbName)
            End If

            ' The presence of me_datagubun stands for the whole block, so me_etc1 to me_etc5 and
            ' meindex02 are added only when me_datagubun is missing.
            If FieldExist(DbName, tbName, "me_datagubun") = False Then
                Sql = "ALTER TABLE " & tbName & vbCrLf
                Sql &= "                                    ADD COLUMN me_datagubun VARCHAR(2) NOT NULL," & vbCrLf
                Sql &= "                                    ADD COLUMN me_etc1 VARCHAR(20) NOT NULL," & vbCrLf
                Sql &= "                                    ADD COLUMN me_etc2 VARCHAR(20) NOT NULL," & vbCrLf
                Sql &= "                                    ADD COLUMN me_etc3 VARCHAR(20) NOT NULL," & vbCrLf
                Sql &= "                                    ADD COLUMN me_etc4 VARCHAR(20) NOT NULL," & vbCrLf
                Sql &= "                                    ADD COLUMN me_etc5 VARCHAR(20) NOT NULL," & vbCrLf
                ' On an upgraded table, meindex02 covers me_datagubun alone. A freshly created
                ' table instead indexes me_ymd, me_songsin and me_datagubun under that name.
                Sql &= "                                    ADD INDEX meindex02(me_datagubun) "
                Call DB_EXECUTE(myCon, Sql, DbName)
            End If

            ' meindex04 is checked on its own, so it is added even to tables that already passed
            ' the column upgrades.
            If IndexExist(DbName, tbName, "meindex04") = False Then
                Sql = " ALTER TABLE " & tbName & " "
                Sql &= " ADD INDEX meindex04 ( me_susin, me_ymd, me_chk, me_gubun, me_datagubun ) "
                Call DB_EXECUTE(myCon, Sql, DbName)
            End If

            ' When me_auto is not auto-increment, the primary key is rebuilt around me_auto and
            ' the unique key is added again. This all happens in one statement so the table never
            ' lacks a key.
            If isAutoIncrementField(DbName, tbName, "me_auto") = False Then
                Sql = " 
        ALTER TABLE " & tbName & "
        DROP PRIMARY KEY,
        ADD me_auto DOUBLE NOT NULL AUTO_INCREMENT FIRST,
        ADD PRIMARY KEY ( me_auto ),
        ADD UNIQUE KEY me_unique_key  ( me_ymd, me_songsin, me_susin, me_time ) "
                Call DB_EXECUTE(myCon, Sql, DbName)
            End If
        End If
    End Sub

#End Region

#Region " SC "

    ''' <summary>
    ''' Creates the sc table only; there is no upgrade path for an existing table. The composite key
    ''' allows one row per sc_jinchal, date and time.
    ''' </summary>
    Private Sub scCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Sql As String = ""

        If _dataTable Is Nothing Then Exit Sub
        Dim dr As DataRow() = _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'")
        If dr.Length = 0 Then
            Sql = " CREATE TABLE IF NOT EXISTS  " & DbName & "." & tbName & " ( "
            Sql &= " sc_jinchal VARCHAR(2) NOT NULL, "
            Sql &= " sc_ymd VARCHAR(8) NOT NULL, "
            Sql &= " sc_time VARCHAR(5) NOT NULL, "
            Sql &= " sc_chart VARCHAR(8) DEFAULT '', "
            Sql &= " sc_sayucode VARCHAR(6) DEFAULT '', "
            Sql &= " sc_sayu TEXT, "
            Sql &= " sc_keysc VARCHAR(1) DEFAULT '', "
            Sql &= " sc_suname VARCHAR(50) DEFAULT '', "
            ' sc_time is VARCHAR(5), and together with sc_jinchal and sc_ymd it forms the primary
            ' key.
            Sql &= " PRIMARY KEY( sc_jinchal, sc_ymd, sc_time )) "
            If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(Sql)
            Call DB_EXECUTE(myCon, Sql, DbName)
        End If
    End Sub

#End Region

#Region " Tj "

    ''' <summary>
    ''' Creates the tj table only; there is no upgrade path. The key allows one row per site, chart,
    ''' tj_ibymd and tj_ymd, so a second entry for the same day replaces nothing and is rejected.
    ''' </summary>
    Private Sub TjCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Sql As String = ""

        If _dataTable Is Nothing Then Exit Sub
        Dim dr As DataRow() = _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'")
        If dr.Length = 0 Then
            Sql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Sql &= " tj_saup VARCHAR(2) NOT NULL, "
            Sql &= " tj_chart VARCHAR(8) NOT NULL, "
            Sql &= " tj_ibymd VARCHAR(8) NOT NULL, "
            Sql &= " tj_ymd VARCHAR(8) NOT NULL, "
            Sql &= " tj_teymd VARCHAR(8) DEFAULT '', "
            Sql &= " tj_yuhyung VARCHAR(2) DEFAULT '', "
            Sql &= " tj_bscode VARCHAR(9) DEFAULT '', "
            Sql &= " tj_jinchal VARCHAR(2) DEFAULT '', "
            Sql &= " tj_suname VARCHAR(50) DEFAULT '', "
            Sql &= " tj_jumin VARCHAR(48) DEFAULT '', "
            Sql &= " tj_nurse VARCHAR(10) DEFAULT '', "
            Sql &= " tj_weymd VARCHAR(8) DEFAULT '', "
            Sql &= " tj_jindanmyung VARCHAR(60) DEFAULT '', "
            Sql &= " tj_susulmyung VARCHAR(60) DEFAULT '', "
            Sql &= " tj_ibkwajang  VARCHAR(60) DEFAULT '', "
            Sql &= " tj_ibmain VARCHAR(10) DEFAULT '', "
            Sql &= " tj_ibnurse VARCHAR(10) DEFAULT '', "
            Sql &= " tj_ibwon VARCHAR(10) DEFAULT '', "
            Sql &= " tj_ibtime VARCHAR(10) DEFAULT '', "
            Sql &= " tj_tekwajang VARCHAR(10) DEFAULT '', "
            Sql &= " tj_temain VARCHAR(10) DEFAULT '', "
            Sql &= " tj_tenurse VARCHAR(10) DEFAULT '', "
            Sql &= " tj_tewon VARCHAR(10) DEFAULT '', "
            Sql &= " tj_teteymd VARCHAR(8) DEFAULT '', "
            Sql &= " tj_tetime VARCHAR(4) DEFAULT '', "
            Sql &= " tj_username VARCHAR(20) DEFAULT '', "
            Sql &= " PRIMARY KEY ( tj_saup, tj_chart, tj_ibymd, tj_ymd ))  "
            If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(Sql)
            Call DB_EXECUTE(myCon, Sql, DbName)
        End If
    End Sub

#End Region

#Region " Vs "

    Private Sub VsCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Sql As String = ""
        ' Unlike the ts tables, log status here depends on the database name and not the table
        ' name. Only the database "cs2002log" gets the log variant.
        Dim isLogTable As Boolean = (DbName = "cs2002log")

        If _dataTable Is Nothing Then Exit Sub
        Dim dr As DataRow() = _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'")

        If dr.Length = 0 Then
            ' The "vs" log fragments provide the leading fields and the primary key. The four
            ' composite indexes all end with vs_dc, so queries can filter on that flag inside each
            ' index.
            Dim LOG As New syviRex.Logs("vs", isLogTable)
            Sql = $" 
CREATE TABLE IF NOT EXISTS {DbName}.{tbName} (
{LOG.GetField}
vs_saup VARCHAR(2) NOT NULL, 
vs_chart VARCHAR(8) NOT NULL, 
vs_ibymd VARCHAR(8) NOT NULL, 
vs_ymd VARCHAR(8) NOT NULL, 
vs_time VARCHAR(6) NOT NULL, 
vs_teymd VARCHAR(8) DEFAULT '', 
vs_yuhyung VARCHAR(2) DEFAULT '', 
vs_bscode VARCHAR(9) DEFAULT '', 
vs_jinchal VARCHAR(2) DEFAULT '', 
vs_suname VARCHAR(50) DEFAULT '', 
vs_jumin VARCHAR(48) DEFAULT '', 
vs_nurse VARCHAR(10) DEFAULT '', 
vs_weymd VARCHAR(8) DEFAULT '', 
vs_hulap1 VARCHAR(10) DEFAULT '', 
vs_hulap2 VARCHAR(10) DEFAULT '', 
vs_maekbak VARCHAR(10) DEFAULT '', 
vs_cheon VARCHAR(10) DEFAULT '', 
vs_hohup VARCHAR(10) DEFAULT '', 
vs_weight VARCHAR(10) DEFAULT '', 
vs_height VARCHAR(10) DEFAULT '', 
vs_bmi VARCHAR(10) DEFAULT '', 
vs_intake VARCHAR(10) DEFAULT '', 
vs_urine VARCHAR(16) DEFAULT '', 
vs_stools VARCHAR(16) DEFAULT '', 
vs_fluids VARCHAR(16) DEFAULT '', 
vs_blood VARCHAR(16) DEFAULT '', 
vs_aspiration VARCHAR(16) DEFAULT '', 
vs_drainage VARCHAR(16) DEFAULT '', 
vs_vomitus VARCHAR(16) DEFAULT '', 
vs_username VARCHAR(20) DEFAULT '', 
vs_glucose VARCHAR(20) DEFAULT '', 
vs_spo2 VARCHAR(20) DEFAULT '', 
vs_etc1 VARCHAR(255) DEFAULT '', 
vs_etc2 VARCHAR(255) DEFAULT '', 
vs_etc3 VARCHAR(255) DEFAULT '', 
vs_etc4 VARCHAR(255) DEFAULT '', 
vs_etc5 VARCHAR(255) DEFAULT '', 
vs_dc VARCHAR(1) NOT NULL DEFAULT '0', 
vs_indate VARCHAR(20) DEFAULT '', 
vs_update VARCHAR(20) DEFAULT '', 
vs_dcdate VARCHAR(20) DEFAULT '', 
vs_upuser VARCHAR(20) DEFAULT '', 
vs_dcuser VARCHAR(20) DEFAULT '', 
vs_insign MEDIUMBLOB, 
vs_upsign MEDIUMBLOB, 
vs_dcsign MEDIUMBLOB, 
vs_incert TEXT, 
vs_upcert TEXT, 
vs_dccert TEXT, 
vs_etc6 VARCHAR(255) DEFAULT '', 
vs_etc7 VARCHAR(255) DEFAULT '', 
vs_etc8 VARCHAR(255) DEFAULT '', 
vs_etc9 VARCHAR(255) DEFAULT '', 
vs_etc10 VARCHAR(255) DEFAULT '', 
vs_shift VARCHAR(1) DEFAULT 'D', 
{LOG.GetPrimary}
INDEX emrvsindex ( vs_saup, vs_chart, vs_ibymd, vs_ymd, vs_time, vs_dc ), 
INDEX emrvsindex2 ( vs_chart, vs_ibymd, vs_ymd, vs_time, vs_dc ), 
INDEX emrvsindex3 ( vs_ymd, vs_bscode, vs_time, vs_etc1, vs_dc ), 
INDEX emrvsindex4 ( vs_chart, vs_ymd, vs_time, vs_dc ) ) "
            If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(Sql)
            Call DB_EXECUTE(myCon, Sql, DbName)

        Else
            ' A table without vs_dc gets its whole extension in one statement: a new
            ' auto-increment vs_auto key replaces the old primary key, and the audit, signature,
            ' certificate, extra and shift columns are added. vs_shift defaults to 'D'. This must
            ' run before the index checks below because those indexes include vs_dc.
            If FieldExist(DbName, tbName, "vs_dc") = False Then
                Sql = " ALTER TABLE " & DbName & "." & tbName & " "
                Sql &= " DROP PRIMARY KEY,"
                Sql &= " ADD vs_auto BIGINT NOT NULL AUTO_INCREMENT FIRST, "
                Sql &= " ADD vs_dc VARCHAR(1) NOT NULL DEFAULT '0', "
                Sql &= " ADD vs_indate VARCHAR(20) DEFAULT '', "
                Sql &= " ADD vs_update VARCHAR(20) DEFAULT '', "
                Sql &= " ADD vs_dcdate VARCHAR(20) DEFAULT '', "
                Sql &= " ADD vs_upuser VARCHAR(20) DEFAULT '', "
                Sql &= " ADD vs_dcuser VARCHAR(20) DEFAULT '', "
                Sql &= " ADD vs_insign MEDIUMBLOB, "
                Sql &= " ADD vs_upsign MEDIUMBLOB, "
                Sql &= " ADD vs_dcsign MEDIUMBLOB, "
                Sql &= " ADD vs_incert TEXT, "
                Sql &= " ADD vs_upcert TEXT, "
                Sql &= " ADD vs_dccert TEXT, "
                Sql &= " ADD vs_etc6 VARCHAR(255) DEFAULT '', "
                Sql &= " ADD vs_etc7 VARCHAR(255) DEFAULT '', "
                Sql &= " ADD vs_etc8 VARCHAR(255) DEFAULT '', "
                Sql &= " ADD vs_etc9 VARCHAR(255) DEFAULT '', "
                Sql &= " ADD vs_etc10 VARCHAR(255) DEFAULT '', "
                Sql &= " ADD vs_shift VARCHAR(1) DEFAULT 'D', "
                Sql &= " ADD PRIMARY KEY ( vs_auto ), "
                ' The index added here is named emrnsindex, while fresh tables name the same
                ' columns emrvsindex. Any later check by name treats them as different indexes.
                Sql &= " ADD INDEX emrnsindex ( vs_saup, vs_chart, vs_ibymd, vs_ymd, vs_time, vs_dc ) "
                Call DB_EXECUTE(myCon, Sql, DbName)
            End If

            ' emrvsindex2 and emrvsindex3 are checked separately, so each is added even to tables
            ' already extended by the block above.
            If IndexExist(DbName, tbName, "emrvsindex2") = False Then
                Sql = " ALTER TABLE " & DbName & "." & tbName & " "
                Sql &= " ADD INDEX emrvsindex2 ( vs_chart, vs_ibymd, vs_ymd, vs_time, vs_dc ) "
                Call DB_EXECUTE(myCon, Sql, DbName)
            End If

            If IndexExist(DbName, tbName, "emrvsindex3") = False Then
                Sql = " ALTER TABLE " & DbName & "." & tbName & " "
                Sql &= " ADD INDEX emrvsindex3 ( vs_ymd, vs_bscode, vs_time, vs_etc1, vs_dc ) "
                Call DB_EXECUTE(myCon, Sql, DbName)
            End If

            ' The presence of vs_bmi stands for three changes made together: vs_bmi after
            ' vs_height, vs_spo2 after vs_glucose, and emrvsindex4. vs_height and vs_glucose must
            ' already exist for the AFTER clauses to work.
            If FieldExist(DbName, tbName, "vs_bmi") = False Then
                Sql = " ALTER TABLE " & DbName & "." & tbName & " "
                Sql &= " ADD vs_bmi VARCHAR(10) DEFAULT '' AFTER vs_height, "
                Sql &= " ADD vs_spo2 VARCHAR(20) DEFAULT '' AFTER vs_glucose, "
                Sql &= " ADD INDEX emrvsindex4 ( vs_chart, vs_ymd, vs_time, vs_dc ) "
                Call DB_EXECUTE(myCon, Sql, DbName)
            End If
        End If

    End Sub

#End Region

End Class
