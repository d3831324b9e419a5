' Builds and runs the MySQL statements that create a set of tables, and for three of them brings
' an already existing table's columns up to date. Each method stops when _dataTable is Nothing,
' then looks up DbName and tbName in _dataTable with a Select filter. All but OpticWorkCreate
' return early or upgrade when a row matches. When no row matches, the method assembles a CREATE
' TABLE string, hands it to _dbEngineService.AppendEngineQuery and then runs it through DB_EXECUTE
' on the given connection. KioskCreate, HosBackupLogCreate and HosBackupCheckCreate probe columns
' with FieldExist or FieldTypeExist and send ALTER TABLE statements through DB_EXECUTE alone.
' _dataTable must be filled before any of these run; if it holds no rows, every table is treated
' as absent and its CREATE is attempted.
Imports MySql.Data.MySqlClient
Imports pelnodexVarSetup.xVarSetup
Imports System.Data
Imports System.Windows

Partial Public Class clsConnection

    ''' <summary>
    ''' Creates the kiosk settings table on first run, or adds the later kiosk columns to a table
    ''' that is already listed. The upgrade path works in groups, and one FieldExist probe per group
    ''' decides whether every column of that group is added. A table that holds KioskVisit but lacks
    ''' KioskBwday is therefore left as it is. The last two groups place their columns AFTER columns
    ''' added by the group before them, so the steps must keep this order.
    ''' </summary>
    Private Sub KioskCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Str As String = ""
        ' Without the list of existing tables nothing can be decided, so no statement at all is
        ' sent.
        If _dataTable Is Nothing Then Exit Sub
        ' Select returns the rows whose database and table-name columns equal DbName and tbName.
        ' An empty result means the table counts as missing, and control skips the Else and falls
        ' to the CREATE further down. Any match runs the column upgrades instead.
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            ' KioskVisit stands for the whole first group: if it is present none of the six
            ' columns are added, and if it is absent all six are added in one statement.
            If Not FieldExist(DbName, tbName, "KioskVisit") Then
                Str = "ALTER TABLE " & DbName & "." & tbName & " "
                ' Later clauses refer to columns added by earlier clauses of the same statement,
                ' so the clause order cannot be shuffled freely. For example, KioskBtlocation is
                ' placed after kioskBweight, which matches KioskBweight because MySQL column names
                ' are not case sensitive.
                Str = Str & " ADD COLUMN KioskVisit CHAR(1) NOT NULL DEFAULT '0' AFTER KioskResetTime,
                                     ADD COLUMN KioskBtemp CHAR(1) NOT NULL DEFAULT '0' AFTER KioskVisit,
                                     ADD COLUMN KioskBweight CHAR(1) NOT NULL DEFAULT '0' AFTER KioskBtemp,
                                     ADD COLUMN KioskBtlocation CHAR(1) NOT NULL AFTER kioskBweight,
                                     ADD COLUMN KioskBwlocation CHAR(1) NOT NULL AFTER KioskBtlocation,
                                     ADD COLUMN KioskBwday CHAR(3) NOT NULL AFTER KioskBweight "
                ' ALTER statements go straight to DB_EXECUTE; unlike the CREATE path they are not
                ' passed to _dbEngineService.AppendEngineQuery.
                DB_EXECUTE(myCon, Str, DbName)
            End If

            ' KioskDetailPrint is placed after KioskYoungsuPAll, a column the CREATE statement
            ' already includes, so this step needs only the base table.
            If Not FieldExist(DbName, tbName, "KioskDetailPrint") Then
                Str = String.Format("ALTER TABLE {0}.{1}
              ADD COLUMN KioskDetailPrint CHAR(1) NOT NULL DEFAULT '0' AFTER KioskYoungsuPAll", DbName, tbName)
                DB_EXECUTE(myCon, Str, DbName)
            End If

            ' Must run after the KioskDetailPrint step, because KioskTaxExcept is positioned after
            ' that column; KioskMisuExcept then follows KioskTaxExcept within the same statement.
            If Not FieldExist(DbName, tbName, "KioskTaxExcept") Then
                Str = String.Format(" ALTER TABLE {0}.{1}
              ADD COLUMN KioskTaxExcept CHAR(1) NOT NULL DEFAULT '0' AFTER KioskDetailPrint,
              ADD COLUMN KioskMisuExcept CHAR(1) NOT NULL DEFAULT '0' AFTER KioskTaxExcept ", DbName, tbName)
                DB_EXECUTE(myCon, Str, DbName)
            End If

            ' Last upgrade step, anchored on KioskMisuExcept from the previous group. A further
            ' column would need its own FieldExist probe placed after the step that adds the
            ' column it follows.
            If Not FieldExist(DbName, tbName, "KioskIlbanExcept") Then
                Str = String.Format(" ALTER TABLE {0}.{1}
                 ADD COLUMN KioskIlbanExcept CHAR(1) NOT NULL DEFAULT '0' AFTER KioskMisuExcept ", DbName, tbName)
                DB_EXECUTE(myCon, Str, DbName)
            End If
            ' Returning here means a listed table never reaches the CREATE statement.
            Exit Sub
        End If

        ' The table name is written as Kiosk directly, so tbName only affects the lookup and the
        ' ALTER statements. IF NOT EXISTS leaves a present table as it is when _dataTable did not
        ' list it.
        Str = " CREATE TABLE IF NOT EXISTS Kiosk ( "
        Str = Str & " KioskCOM VARCHAR(50) NOT NULL, "
        Str = Str & " KioskHpName VARCHAR(50) NOT NULL, "
        Str = Str & " KioskHpLogo MEDIUMBLOB NOT NULL, "
        Str = Str & " KioskMphone VARCHAR(255) NOT NULL, "
        Str = Str & " KioskMtime VARCHAR(255) NOT NULL, "
        Str = Str & " KioskAnneMent TEXT NOT NULL, "
        Str = Str & " KioskAnneSpeed VARCHAR(20) NOT NULL, "
        Str = Str & " KioskPnameBoho VARCHAR(1) NOT NULL DEFAULT '0', "
        Str = Str & " KioskResetTime VARCHAR(20) NOT NULL, "
        ' KioskVisit through KioskBwday, together with the DetailPrint and three Except columns
        ' further down, are the same columns the upgrade path adds. A new table and an upgraded
        ' one therefore end up with the same set of columns.
        Str = Str & " KioskVisit CHAR(1) NOT NULL DEFAULT '0', "
        Str = Str & " KioskBtemp CHAR(1) NOT NULL DEFAULT '0', "
        Str = Str & " KioskBweight CHAR(1) NOT NULL DEFAULT '0', "
        Str = Str & " KioskBtlocation CHAR(1) NOT NULL, "
        Str = Str & " KioskBwlocation CHAR(1) NOT NULL, "
        Str = Str & " KioskBwday CHAR(3) NOT NULL, "
        Str = Str & " KioskMainAD VARCHAR(1) NOT NULL DEFAULT '0', "
        Str = Str & " KioskADtime VARCHAR(20) NOT NULL, "
        Str = Str & " KioskMainADAll_Path01 MEDIUMBLOB NOT NULL, "
        Str = Str & " KioskMainADAll_Path02 MEDIUMBLOB NOT NULL, "
        Str = Str & " KioskMainADAll_Path03 MEDIUMBLOB NOT NULL, "
        Str = Str & " KioskMainADAll_Path04 MEDIUMBLOB NOT NULL, "
        Str = Str & " KioskMainADAll_Path05 MEDIUMBLOB NOT NULL, "
        Str = Str & " KioskMainADHalf_Path01 MEDIUMBLOB NOT NULL, "
        Str = Str & " KioskMainADHalf_Path02 MEDIUMBLOB NOT NULL, "
        Str = Str & " KioskMainADHalf_Path03 MEDIUMBLOB NOT NULL, "
        Str = Str & " KioskMainADHalf_Path04 MEDIUMBLOB NOT NULL, "
        Str = Str & " KioskMainADHalf_Path05 MEDIUMBLOB NOT NULL, "
        Str = Str & " KioskJupsuPrint VARCHAR(1) NOT NULL DEFAULT '0', "             '//접수증을 프린트할건지 Y
        Str = Str & " KioskSunapPrint VARCHAR(1) NOT NULL DEFAULT '0', "             '//수납증을 프린트할건지 Y
        Str = Str & " KioskJprinterPort VARCHAR(10) NOT NULL,  "                     '//접수증 프린터 포트 
        Str = Str & " KioskJportSpeed VARCHAR(20) NOT NULL, "                     ' ''//접수증 프린터 포트 속도
        Str = Str & " KioskPrintCode VARCHAR(10) NOT NULL, "
        Str = Str & " KioskYoungsuPAll VARCHAR(10) NOT NULL, "
        Str = Str & " KioskDetailPrint CHAR(1) NOT NULL DEFAULT '0', "
        Str = Str & " KioskTaxExcept CHAR(1) NOT NULL DEFAULT '0', "
        Str = Str & " KioskMisuExcept CHAR(1) NOT NULL DEFAULT '0', "
        Str = Str & " KioskIlbanExcept CHAR(1) NOT NULL DEFAULT '0', "
        Str = Str & " KioskEtc1 VARCHAR(255), "
        Str = Str & " KioskEtc2 VARCHAR(255), "
        Str = Str & " KioskEtc3 VARCHAR(255), "
        Str = Str & " KioskEtc4 VARCHAR(255), "
        Str = Str & " KioskEtc5 VARCHAR(255), "
        ' KioskCOM is the only key column, so the table holds at most one settings row per
        ' KioskCOM value.
        Str = Str & " PRIMARY KEY(KioskCOM)) "
        ' The CREATE text reaches _dbEngineService.AppendEngineQuery before DB_EXECUTE runs it;
        ' every creating method in this class repeats this pair in the same order.
        _dbEngineService.AppendEngineQuery(Str)
        DB_EXECUTE(myCon, Str, DbName)

    End Sub

    ''' <summary>
    ''' Creates the kioskvisit table only when the lookup finds no entry; unlike KioskCreate there
    ''' is no upgrade path, so a listed table is left untouched.
    ''' </summary>
    Private Sub KioskVisitCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Str As String = ""
        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            Exit Sub
        End If

        ' The name is fixed to kioskvisit with no DbName prefix, so tbName matters only to the
        ' lookup.
        Str = " CREATE TABLE IF NOT EXISTS kioskvisit ( "
        Str = Str & " kv_jin VARCHAR(2) NOT NULL, "
        Str = Str & " kv_code VARCHAR(6) NOT NULL, "
        Str = Str & " kv_bunryu01 VARCHAR(255) NOT NULL, "
        Str = Str & " kv_bunryu02 VARCHAR(255) NOT NULL, "
        Str = Str & " kv_b01seq CHAR(2) NOT NULL, "
        Str = Str & " kv_b02seq CHAR(2) NOT NULL, "
        Str = Str & " kv_etc1 VARCHAR(255), "
        Str = Str & " kv_etc2 VARCHAR(255), "
        Str = Str & " kv_etc3 VARCHAR(255), "
        ' Rows are keyed by the pair kv_jin and kv_code, so the same kv_code may appear once under
        ' each kv_jin value.
        Str = Str & " PRIMARY KEY(kv_jin, kv_code)) "
        _dbEngineService.AppendEngineQuery(Str)
        DB_EXECUTE(myCon, Str, DbName)

    End Sub

    ''' <summary>
    ''' Creates initjego when it is not listed. The statement has neither IF NOT EXISTS nor a
    ''' database prefix, so the lookup is its only guard. If the table exists but the lookup misses
    ''' it, the server rejects the CREATE, and how that surfaces depends on DB_EXECUTE.
    ''' </summary>
    Private Sub initJegoCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Str As String = ""
        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            Exit Sub
        End If

        ' ij_yscode alone is the primary key, giving one row per code; ij_ymd is kept as
        ' 8-character text rather than a DATE.
        Str = " CREATE TABLE initjego(
                                ij_yscode VARCHAR(20) NOT NULL,
                                ij_ysmyung VARCHAR(50) NOT NULL,
                                ij_ymd VARCHAR(8) NOT NULL,
                                ij_su DOUBLE NOT NULL,
                                PRIMARY KEY (ij_yscode))"
        _dbEngineService.AppendEngineQuery(Str)
        DB_EXECUTE(myCon, Str, DbName)

    End Sub

    ''' <summary>
    ''' Builds one of two layouts from a single column list. With Log False it makes a working table
    ''' whose odto_auto is an AUTO_INCREMENT primary key. With Log True it makes a history table
    ''' that prepends five log columns and keeps odto_auto as a plain BIGINT with no primary key, so
    ''' many log rows can share one odto_auto value.
    ''' </summary>
    Private Sub onDutyToCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String, Log As Boolean)
        Dim Str As String = ""
        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            Exit Sub
        End If
        ' tbName is used without a DbName prefix, which lets the same builder create both the
        ' working table and its log table under different names.
        Str = String.Format("CREATE TABLE {0} (", tbName)
        If Log = True Then
            ' odto_logdatetime fills itself from CURRENT_TIMESTAMP and odto_logsign defaults to
            ' empty text; the other three log columns must be given on insert.
            Str = Str & "odto_logdatetime DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP,
                                    odto_loggubun VARCHAR(1) NOT NULL,
                                    odto_loguser VARCHAR(20) NOT NULL,
                                    odto_logcomputer VARCHAR(30) NOT NULL,
                                    odto_logsign VARCHAR(20) NOT NULL DEFAULT '',
                                    odto_auto BIGINT NOT NULL, "
        Else
            ' MySQL requires an AUTO_INCREMENT column to be part of a key, which is why this
            ' branch is paired with the PRIMARY KEY clause added under the later Log = False test.
            Str = Str & "odto_auto BIGINT(20) NOT NULL AUTO_INCREMENT, "
        End If
        ' The list ends with a comma on purpose. What follows, the optional PRIMARY KEY item and
        ' then the KEY items, always starts a new list entry, so both Log values give valid SQL.
        Str = Str & "odto_id VARCHAR(20) NOT NULL,
                                odto_name VARCHAR(50) NOT NULL,
                                odto_ymd VARCHAR(8) NOT NULL,
                                odto_ingye TEXT NOT NULL,
                                odto_indate varchar(14) NOT NULL,
                                odto_dc varchar(1) NOT NULL DEFAULT '0',
                                odto_etc1 varchar(20) NOT NULL,
                                odto_etc2 varchar(20) NOT NULL,
                                odto_etc3 varchar(20) NOT NULL,
                                odto_etc4 varchar(20) NOT NULL,
                                odto_etc5 varchar(20) NOT NULL,"
        If Log = False Then
            Str = Str & "PRIMARY KEY (odto_auto),"
        End If
        ' For tbName x and Log False the text reads CREATE TABLE x (odto_auto BIGINT(20) NOT NULL
        ' AUTO_INCREMENT, odto_id ..., odto_etc5 varchar(20) NOT NULL,PRIMARY KEY (odto_auto),KEY
        ' odtoindex01 (...), KEY odtoindex02 (...) ). With Log True the PRIMARY KEY item is absent
        ' and the list begins with odto_logdatetime.
        Str = Str & "KEY odtoindex01 (odto_id,odto_ymd,odto_dc),
                                KEY odtoindex02 (odto_ymd,odto_dc) ) "

        _dbEngineService.AppendEngineQuery(Str)
        DB_EXECUTE(myCon, Str, DbName)

    End Sub

    ''' <summary>
    ''' Same two-layout scheme as onDutyToCreate with od_ columns, adding od_time, od_eymd, od_etime
    ''' and od_tki to the shared fields.
    ''' </summary>
    Private Sub onDutyCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String, Log As Boolean)
        Dim Str As String = ""
        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            Exit Sub
        End If
        Str = String.Format("CREATE TABLE {0} (", tbName)
        If Log = True Then
            Str = Str & "od_logdatetime DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP,
                                    od_loggubun VARCHAR(1) NOT NULL,
                                    od_loguser VARCHAR(20) NOT NULL,
                                    od_logcomputer VARCHAR(30) NOT NULL,
                                    od_logsign VARCHAR(20) NOT NULL DEFAULT '',
                                    od_auto BIGINT NOT NULL, "
        Else
            ' od_auto stays AUTO_INCREMENT only here, and the matching PRIMARY KEY (od_auto) is
            ' added at the later Log = False check; changing one without the other makes the
            ' CREATE fail.
            Str = Str & "od_auto BIGINT(20) NOT NULL AUTO_INCREMENT, "
        End If
        Str = Str & "od_id varchar(20) NOT NULL,
                                od_name varchar(50) NOT NULL,
                                od_ymd varchar(8) NOT NULL,
                                od_time varchar(4) NOT NULL,
                                od_eymd varchar(8) NOT NULL,
                                od_etime varchar(4) NOT NULL,
                                od_tki text NOT NULL,
                                od_ingye text NOT NULL,
                                od_dc varchar(1) NOT NULL DEFAULT '0',
                                od_etc1 varchar(20) NOT NULL,
                                od_etc2 varchar(20) NOT NULL,
                                od_etc3 varchar(20) NOT NULL,
                                od_etc4 varchar(20) NOT NULL,
                                od_etc5 varchar(20) NOT NULL,"
        If Log = False Then
            Str = Str & "PRIMARY KEY (od_auto),"
        End If
        ' odindex01 leads with od_id, then od_ymd and od_dc, while odindex02 covers od_ymd and
        ' od_dc for queries that do not filter by id.
        Str = Str & "KEY odindex01 (od_id,od_ymd,od_dc),
                                KEY odindex02 (od_ymd,od_dc) ) "
        _dbEngineService.AppendEngineQuery(Str)
        DB_EXECUTE(myCon, Str, DbName)

    End Sub

    ''' <summary>
    ''' Third builder in the same scheme, for odl_ rows. Each row carries odl_odauto, a bigint(20)
    ''' value with its own index odlindex01 so rows can be found by it.
    ''' </summary>
    Private Sub onDutyListCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String, Log As Boolean)
        Dim Str As String = ""
        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            Exit Sub
        End If
        Str = String.Format("CREATE TABLE {0} (", tbName)
        If Log = True Then
            Str = Str & "odl_logdatetime DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP,
                                    odl_loggubun VARCHAR(1) NOT NULL,
                                    odl_loguser VARCHAR(20) NOT NULL,
                                    odl_logcomputer VARCHAR(30) NOT NULL,
                                    odl_logsign VARCHAR(20) NOT NULL DEFAULT '',
                                    odl_auto BIGINT NOT NULL, "
        Else
            ' As in the other two builders, AUTO_INCREMENT here depends on the PRIMARY KEY
            ' (odl_auto) item added under the later Log = False test.
            Str = Str & "odl_auto BIGINT(20) NOT NULL AUTO_INCREMENT, "
        End If
        Str = Str & "odl_odauto bigint(20) NOT NULL,
                                odl_gubun varchar(2) NOT NULL,
                                odl_chart varchar(8) NOT NULL,
                                odl_ymd varchar(8) NOT NULL,
                                odl_time varchar(4) NOT NULL,
                                odl_weibgu varchar(1) NOT NULL,
                                odl_ibymd varchar(8) NOT NULL,
                                odl_text text NOT NULL,
                                odl_dc varchar(1) NOT NULL DEFAULT '0',
                                odl_etc1 varchar(20) NOT NULL,
                                odl_etc2 varchar(20) NOT NULL,
                                odl_etc3 varchar(20) NOT NULL,
                                odl_etc4 varchar(20) NOT NULL,
                                odl_etc5 varchar(20) NOT NULL,"
        If Log = False Then
            Str = Str & "PRIMARY KEY (odl_auto),"
        End If
        ' The last KEY closes the column list, so it takes no trailing comma; odlindex03 leads
        ' with odl_chart, so filters on the chart value alone can use it.
        Str = Str & "KEY odlindex01 (odl_odauto),
                                KEY odlindex02 (odl_ymd,odl_dc), 
                                KEY odlindex03 (odl_chart, odl_ymd, odl_dc) )"
        _dbEngineService.AppendEngineQuery(Str)
        DB_EXECUTE(myCon, Str, DbName)

    End Sub

    ''' <summary>
    ''' Creates the memo table under DbName.tbName when the lookup finds no entry; me_auto numbers
    ''' each memo and is its only key.
    ''' </summary>
    Private Sub MemoCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Str As String = ""
        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            Exit Sub
        End If

        ' Qualifying with DbName makes the statement target that database whatever the
        ' connection's current one is. me_memo and me_rtf have no default and accept NULL, while
        ' the text columns default to empty.
        Str = String.Format(" CREATE TABLE IF NOT EXISTS {0}.{1} ( 
                                 me_auto INTEGER NOT NULL AUTO_INCREMENT, 
                                 me_userid VARCHAR(20) NOT NULL, 
                                 me_title VARCHAR(50) DEFAULT '', 
                                 me_memo TEXT, 
                                 me_rtf LONGBLOB, 
                                 me_headerbackcolor VARCHAR(11) DEFAULT '', 
                                 me_headerforecolor VARCHAR(11) DEFAULT '', 
                                 me_height VARCHAR(10) DEFAULT '', 
                                 me_width VARCHAR(10) DEFAULT '', 
                                 me_ontop VARCHAR(1) NOT NULL DEFAULT '0', 
                                 me_minimal VARCHAR(1) NOT NULL DEFAULT '0', 
                                 me_dc VARCHAR(1) NOT NULL DEFAULT '0', 
                                 me_indate VARCHAR(14) DEFAULT '', 
                                 me_update VARCHAR(14) DEFAULT '', 
                                 me_dcdate VARCHAR(14) DEFAULT '', 
                                 me_etc1 VARCHAR(50) DEFAULT '', 
                                 me_etc2 VARCHAR(50) DEFAULT '', 
                                 me_etc3 VARCHAR(50) DEFAULT '', 
                                 me_etc4 VARCHAR(50) DEFAULT '', 
                                 me_etc5 VARCHAR(50) DEFAULT '', 
                                 PRIMARY KEY (me_auto) ) ", DbName, tbName)
        _dbEngineService.AppendEngineQuery(Str)
        DB_EXECUTE(myCon, Str, DbName)
    End Sub

    ''' <summary>
    ''' Creates the memo position table. The key (mep_meauto, mep_computername) allows one row per
    ''' mep_meauto value on each computer name, so storing a position again for the same pair needs
    ''' an update rather than a second insert.
    ''' </summary>
    Private Sub MemoPositionCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim Str As String = ""
        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            Exit Sub
        End If

        ' Coordinates are stored as VARCHAR(10) text in both pairs, mep_xpoint/mep_ypoint and
        ' mep_foldxpoint/mep_foldypoint, so callers convert them to and from numbers.
        Str = String.Format(" CREATE TABLE IF NOT EXISTS {0}.{1} ( 
                                 mep_meauto INTEGER NOT NULL, 
                                 mep_computername VARCHAR(30) NOT NULL, 
                                 mep_xpoint VARCHAR(10) DEFAULT '', 
                                 mep_ypoint VARCHAR(10) DEFAULT '', 
                                 mep_foldxpoint VARCHAR(10) DEFAULT '', 
                                 mep_foldypoint VARCHAR(10) DEFAULT '', 
                                 mep_dc VARCHAR(1) NOT NULL DEFAULT '0', 
                                 mep_indate VARCHAR(14) DEFAULT '', 
                                 mep_update VARCHAR(14) DEFAULT '', 
                                 mep_dcdate VARCHAR(14) DEFAULT '', 
                                 mep_etc1 VARCHAR(50) DEFAULT '', 
                                 mep_etc2 VARCHAR(50) DEFAULT '', 
                                 mep_etc3 VARCHAR(50) DEFAULT '', 
                                 mep_etc4 VARCHAR(50) DEFAULT '', 
                                 mep_etc5 VARCHAR(50) DEFAULT '', 
                                 PRIMARY KEY (mep_meauto, mep_computername) ) ", DbName, tbName)
        _dbEngineService.AppendEngineQuery(Str)
        DB_EXECUTE(myCon, Str, DbName)
    End Sub

    ''' <summary>
    ''' Creates the backup log table, or, when it is already listed, redefines its five hbl_etc
    ''' columns as VARCHAR(255). FieldTypeExist is asked only about hbl_etc1, so the other four are
    ''' reset together whenever that one column does not match.
    ''' </summary>
    Private Sub HosBackupLogCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Str As String = ""
        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            If Not FieldTypeExist(DbName, tbName, "hbl_etc1",
                                  "VARCHAR(255)") Then
                ' MODIFY restates each column in full, so these five end up nullable with an empty
                ' default exactly as written. The table is named by tbName alone, so the database
                ' it acts on is whichever one DB_EXECUTE runs it against.
                Str = String.Format(" ALTER TABLE {0}
                                     MODIFY hbl_etc1 VARCHAR(255) DEFAULT '',
                                     MODIFY hbl_etc2 VARCHAR(255) DEFAULT '',
                                     MODIFY hbl_etc3 VARCHAR(255) DEFAULT '',
                                     MODIFY hbl_etc4 VARCHAR(255) DEFAULT '',
                                     MODIFY hbl_etc5 VARCHAR(255) DEFAULT '' ", tbName)

                DB_EXECUTE(myCon, Str, DbName)
            End If
            Exit Sub
        End If

        ' There is no primary key, only two indexes, so duplicate log rows are accepted;
        ' backupindex leads with hbl_code and hbl_myung, and backupindex2 covers hbl_sendgubun
        ' alone.
        Str = String.Format(" CREATE TABLE IF NOT EXISTS {0}.{1} ( 
                                 hbl_code VARCHAR(8) NOT NULL,
                                 hbl_sendgubun VARCHAR(1) NOT NULL,
                                 hbl_myung VARCHAR(50) NOT NULL,
                                 hbl_pathgubun VARCHAR(1) NOT NULL,
                                 hbl_backuppath VARCHAR(255) NOT NULL,
                                 hbl_symd VARCHAR(8) NOT NULL,
                                 hbl_stime VARCHAR(6) NOT NULL,
                                 hbl_eymd VARCHAR(8) NOT NULL,
                                 hbl_etime VARCHAR(6) NOT NULL,
                                 hbl_gubun VARCHAR(2) NOT NULL,
                                 hbl_dblist VARCHAR(255) NULL DEFAULT '',
                                 hbl_completedblist VARCHAR(255) NULL DEFAULT '',
                                 hbl_filecopypath TEXT,
                                 hbl_errormsg TEXT,
                                 hbl_settings TEXT,
                                 hbl_etc1 VARCHAR(255) DEFAULT '', 
                                 hbl_etc2 VARCHAR(255) DEFAULT '', 
                                 hbl_etc3 VARCHAR(255) DEFAULT '', 
                                 hbl_etc4 VARCHAR(255) DEFAULT '', 
                                 hbl_etc5 VARCHAR(255) DEFAULT '',
                                 INDEX backupindex (hbl_code, hbl_myung, hbl_symd, hbl_stime, hbl_eymd, hbl_etime),
                                 INDEX backupindex2 (hbl_sendgubun))", DbName, tbName)
        _dbEngineService.AppendEngineQuery(Str)
        DB_EXECUTE(myCon, Str, DbName)
    End Sub

    ''' <summary>
    ''' Creates the backup check table, or upgrades a listed one in two independent steps. First
    ''' hbc_databasename is set to VARCHAR(64); then, if hbc_setting is missing, the key is rebuilt
    ''' with two new leading columns.
    ''' </summary>
    Private Sub HosBackupCheckCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Str As String = ""
        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            ' The column is restated as NOT NULL with no default, and the ALTER names the table by
            ' tbName only, as in HosBackupLogCreate.
            If Not FieldTypeExist(DbName, tbName, "hbc_databasename", "VARCHAR(64)") Then
                Str = " ALTER TABLE " & tbName & " "
                Str = Str & " MODIFY hbc_databasename VARCHAR(64) NOT NULL "
                DB_EXECUTE(myCon, Str, DbName)
            End If

            ' The ALTER below runs whenever FieldExist reports no field named hbc_setting.
            If Not FieldExist(DbName, tbName, "hbc_setting") Then
                ' hbc_setting goes FIRST and hbc_port right after it, matching the CREATE order.
                ' Existing rows all receive '1' and '3106', so for them the new five-column key is
                ' unique only if hbc_databasename, hbc_tablename and hbc_weekday already were. For
                ' example, two rows both holding db1, t1 and an empty weekday would make this
                ' ALTER fail.
                Str = String.Format("
                ALTER TABLE {0}
                DROP PRIMARY KEY, 
                ADD hbc_setting CHAR(1) NOT NULL DEFAULT '1' FIRST,
                ADD hbc_port CHAR(4) NOT NULL DEFAULT '3106' AFTER hbc_setting,
                ADD PRIMARY KEY (hbc_setting, hbc_port, hbc_databasename, hbc_tablename, hbc_weekday) ", tbName)
                DB_EXECUTE(myCon, Str, DbName)
            End If
            Exit Sub
        End If

        ' A new table gets the same five-column key and the same '1' and '3106' defaults as the
        ' upgrade path; hbc_updatetime fills itself from CURRENT_TIMESTAMP on insert.
        Str = String.Format(" CREATE TABLE IF NOT EXISTS {0}.{1} ( 
                                 hbc_setting CHAR(1) NOT NULL DEFAULT '1',
                                 hbc_port CHAR(4) NOT NULL DEFAULT '3106',
                                 hbc_databasename VARCHAR(64) NOT NULL,
                                 hbc_tablename VARCHAR(64) NOT NULL,
                                 hbc_weekday VARCHAR(3) NOT NULL DEFAULT '',
                                 hbc_updatetime DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP,
                                 PRIMARY KEY (hbc_setting, hbc_port, hbc_databasename, hbc_tablename, hbc_weekday))", DbName, tbName)
        _dbEngineService.AppendEngineQuery(Str)
        DB_EXECUTE(myCon, Str, DbName)
    End Sub

    ''' <summary>
    ''' Creates the check-result table when it is not listed. A row is unique only by the full
    ''' combination of cl_no, dtl_seq, dtl_cls, ord_no, line_no, ck_id and msg_numb, so several
    ''' messages can share one line_no as long as msg_numb differs.
    ''' </summary>
    Private Sub PCHECKRSLTCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Str As String = ""
        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            Exit Sub
        End If

        ' Every column is NOT NULL, and all except msg_desc and msg_lvl belong to the key.
        Str = String.Format(" CREATE TABLE IF NOT EXISTS {0}.{1} ( 
                                 cl_no VARCHAR(10) NOT NULL,              
                                 dtl_seq VARCHAR(5) NOT NULL,             
                                 dtl_cls VARCHAR(1) NOT NULL,             
                                 ord_no VARCHAR(13) NOT NULL,             
                                 line_no VARCHAR(5) NOT NULL,             
                                 ck_id VARCHAR(10) NOT NULL,              
                                 msg_numb VARCHAR(2) NOT NULL,            
                                 msg_desc VARCHAR(300) NOT NULL,          
                                 msg_lvl VARCHAR(1) NOT NULL,             
                                 PRIMARY KEY ( cl_no, dtl_seq, dtl_cls, ord_no, line_no, ck_id, msg_numb )) ", DbName, tbName)
        _dbEngineService.AppendEngineQuery(Str)
        DB_EXECUTE(myCon, Str, DbName)
    End Sub

    ''' <summary>
    ''' Creates this result table when unlisted; the key spans seven of the fourteen columns,
    ''' leaving rcr_msgname through rcr_comment as the row's data.
    ''' </summary>
    Private Sub ROICheckResultCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Str As String = ""
        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            Exit Sub
        End If

        ' All fourteen columns are declared NOT NULL and none has a default; rcr_comment allows up
        ' to 500 characters, the widest of them.
        Str = String.Format(" CREATE TABLE IF NOT EXISTS {0}.{1} ( 
                                 rcr_chungno VARCHAR(10) NOT NULL,              
                                 rcr_ilyun VARCHAR(5) NOT NULL,             
                                 rcr_gyobu VARCHAR(13) NOT NULL,              
                                 rcr_lineno VARCHAR(5) NOT NULL,             
                                 rcr_msggubun VARCHAR(1) NOT NULL,             
                                 rcr_msgtype VARCHAR(1) NOT NULL,             
                                 rcr_msgcode VARCHAR(20) NOT NULL,             
                                 rcr_msgname VARCHAR(255) NOT NULL,
                                 rcr_samgubun VARCHAR(1) NOT NULL,
                                 rcr_yakgu VARCHAR(3) NOT NULL,
                                 rcr_ycode VARCHAR(9) NOT NULL,
                                 rcr_except VARCHAR(10) NOT NULL,              
                                 rcr_completion VARCHAR(10) NOT NULL,            
                                 rcr_comment VARCHAR(500) NOT NULL,          
                                 PRIMARY KEY ( rcr_chungno, rcr_ilyun, rcr_gyobu, rcr_lineno, rcr_msggubun, rcr_msgtype, rcr_msgcode )) ", DbName, tbName)
        _dbEngineService.AppendEngineQuery(Str)
        DB_EXECUTE(myCon, Str, DbName)
    End Sub

    ''' <summary>
    ''' Creates tempwj when not listed. Like initJegoCreate the statement has no IF NOT EXISTS and
    ''' no database prefix, so the lookup is its only guard against an existing table.
    ''' </summary>
    Private Sub tempwjCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            Exit Sub
        End If

        ' tw_auto is the AUTO_INCREMENT primary key; every other column is NOT NULL with no
        ' default, and tw_ymd and tw_time are text of 8 and 6 characters.
        Dim Str As String = " CREATE TABLE tempwj (
                                 tw_auto INT NOT NULL AUTO_INCREMENT,
                                 tw_name VARCHAR(50) NOT NULL, 
                                 tw_hp VARCHAR(15) NOT NULL, 
                                 tw_sex VARCHAR(1) NOT NULL, 
                                 tw_birth VARCHAR(8) NOT NULL, 
                                 tw_ymd VARCHAR(8) NOT NULL,
	                             tw_time VARCHAR(6) NOT NULL,
                                 tw_jinryo VARCHAR(10) NOT NULL,
                                 tw_sayu VARCHAR(255) NOT NULL,
	                             tw_jupsuid VARCHAR(255) NOT NULL,
                                 tw_ddocdocid VARCHAR(255) NOT NULL,
                                 tw_etc1 VARCHAR(255) NOT NULL, 
                                 tw_etc2 VARCHAR(255) NOT NULL,
                                 tw_etc3 VARCHAR(255) NOT NULL,
                                 tw_etc4 VARCHAR(255) NOT NULL,
                                 tw_etc5 VARCHAR(255) NOT NULL,	
	                             PRIMARY KEY(tw_auto)) "
        _dbEngineService.AppendEngineQuery(Str)
        DB_EXECUTE(myCon, Str, DbName)

    End Sub

    ''' <summary>
    ''' Creates smcrmwj when not listed, with IF NOT EXISTS as a second guard; only smc_auto and
    ''' smc_save are NOT NULL, and the other columns accept NULL.
    ''' </summary>
    Private Sub smcrmwjCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            Exit Sub
        End If

        ' smcindex1 and smcindex2 index smc_clicknum and smc_smnum separately while smc_auto stays
        ' the sole primary key, so neither of those two values is forced to be unique.
        Dim Str As String = " CREATE TABLE IF NOT EXISTS smcrmwj(
                                 smc_auto INT NOT NULL AUTO_INCREMENT,
                                 smc_clicknum VARCHAR(10),
                                 smc_smnum VARCHAR(20),
                                 smc_suname VARCHAR(50),
                                 smc_jumin VARCHAR(14),
                                 smc_tel VARCHAR(20),
                                 smc_hptel VARCHAR(20),
                                 smc_email VARCHAR(50),
                                 smc_birth CHAR(10),
                                 smc_zip CHAR(7),
                                 smc_addr VARCHAR(100),
                                 smc_addrdetail VARCHAR(100),
                                 smc_save VARCHAR(1) NOT NULL DEFAULT '0',    
                                 smc_ymd VARCHAR(10),
                                 PRIMARY KEY (smc_auto),
                                 INDEX smcindex1(smc_clicknum),
                                 INDEX smcindex2(smc_smnum))"
        _dbEngineService.AppendEngineQuery(Str)
        DB_EXECUTE(myCon, Str, DbName)
    End Sub

    ''' <summary>
    ''' Creates the table named by tbName, with no DbName prefix.
    ''' </summary>
    Private Sub OpticWorkCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Str As String = ""
        If _dataTable Is Nothing Then Exit Sub
        ' Both branches of this test are empty, so execution continues to the CREATE whether or
        ' not the table is listed; IF NOT EXISTS is what leaves a present table unchanged.
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
        End If

        ' owindex0 and owindex1 hold the same two columns in opposite order, so lookups can start
        ' from either the chart or the date, and owindex2 serves filters on ow_gubun, ow_state and
        ' ow_dc. ow_gubun is the only column that accepts NULL.
        Str = String.Format("
                CREATE TABLE IF NOT EXISTS {0}(
                  ow_auto BIGINT NOT NULL AUTO_INCREMENT,
                  ow_gubun VARCHAR(2),
                  ow_state VARCHAR(14) NOT NULL,
                  ow_ymd VARCHAR(8) NOT NULL,
                  ow_chart VARCHAR(8) NOT NULL,
                  ow_suname VARCHAR(8) NOT NULL,
                  ow_sex VARCHAR(1) NOT NULL,
                  ow_age VARCHAR(3) NOT NULL,
                  ow_birthday VARCHAR(8) NOT NULL,
                  ow_jinchal VARCHAR(2) NOT NULL,
                  ow_bscode VARCHAR(9) NOT NULL,
                  ow_dc VARCHAR(1) NOT NULL,
                  ow_inuser VARCHAR(20) NOT NULL,
                  ow_indate VARCHAR(14) NOT NULL,
                  ow_dcuser VARCHAR(20) NOT NULL,
                  ow_dcdate VARCHAR(14) NOT NULL,
                PRIMARY KEY (ow_auto),
                INDEX owindex0(ow_chart, ow_ymd),
                INDEX owindex1(ow_ymd, ow_chart),
                INDEX owindex2(ow_gubun, ow_state, ow_dc))", tbName)
        _dbEngineService.AppendEngineQuery(Str)
        DB_EXECUTE(myCon, Str, DbName)

    End Sub

End Class
