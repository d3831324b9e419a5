' Creates or upgrades seven MySQL tables, one Private Sub per table, identified by the column
' prefixes cap, ca, caso, caset, cd, cp and cj. Each method first looks up DbName and tbName in
' the shared _dataTable list of existing tables. If a row is found, it probes the live table with
' FieldExist, FieldTypeExist and PrimaryKeyExist, issues only the ALTER TABLE statements still
' needed, and returns. If no row is found, it builds a CREATE TABLE IF NOT EXISTS statement, which
' is also passed to _dbEngineService.AppendEngineQuery when WSREC.DBEtc is "4". Every statement
' runs through DB_EXECUTE on the caller's connection, and _dataTable must be loaded first or the
' methods do nothing.
Partial Public Class clsConnection

#Region " 캡 테이블 정의 "
    ''' <summary> cap 테이블 만들기 </summary>
    Private Sub CapCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        ' An existing cap table is upgraded in up to two ALTER steps. A new one is created
        ' directly in the final layout, with cap_auto as the only primary key plus three secondary
        ' indexes.
        Dim sQuery As String = ""

        ' Without the table list, neither the upgrade nor the create runs, so the caller has to
        ' fill _dataTable before calling.
        If (_dataTable Is Nothing) Then Exit Sub
        ' For example, DbName "clinic" and tbName "cap" give the filter 데이터베이스 = 'clinic' AND 테이블명
        ' = 'cap'. Zero rows means the table is not listed, so the empty Then branch falls through
        ' to the CREATE below. A match takes the Else branch and upgrades the table in place.
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            ' A missing cap_auto marks the oldest layout. The surrogate cap_auto, the cap_caauto
            ' column, and the dc, user, date and etc1 to etc5 columns are all added in one
            ' statement. The key is dropped and rebuilt in that same statement with cap_auto in
            ' front, because MySQL accepts an AUTO_INCREMENT column only when it is part of a key.
            If FieldExist(DbName, tbName, "cap_auto") = False Then
                sQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                sQuery += " DROP PRIMARY KEY, "

                ' MODIFY replaces the whole column definition, so only the type given here
                ' remains. As members of the rebuilt primary key, MySQL still holds these columns
                ' NOT NULL.
                sQuery += " MODIFY cap_yuhyung VARCHAR(2), "
                sQuery += " MODIFY cap_gubun VARCHAR(1), "
                sQuery += " MODIFY cap_no INT(11), "

                ' Adding an AUTO_INCREMENT column numbers the existing rows. cap_caauto, a NOT
                ' NULL BIGINT with no default, is placed right after it and receives 0 in those
                ' rows.
                sQuery += " ADD cap_auto BIGINT NOT NULL AUTO_INCREMENT FIRST, "
                sQuery += " ADD cap_caauto BIGINT NOT NULL AFTER cap_auto, "
                sQuery += " ADD cap_index VARCHAR(1) DEFAULT '0', "
                sQuery += " ADD cap_image MEDIUMBLOB, "
                sQuery += " ADD cap_dc VARCHAR(1) NOT NULL DEFAULT '0', "
                sQuery += " ADD cap_indate VARCHAR(20) DEFAULT '', "
                sQuery += " ADD cap_update VARCHAR(20) DEFAULT '', "
                sQuery += " ADD cap_dcdate VARCHAR(20) DEFAULT '', "
                sQuery += " ADD cap_inuser VARCHAR(20) DEFAULT '', "
                sQuery += " ADD cap_upuser VARCHAR(20) DEFAULT '', "
                sQuery += " ADD cap_dcuser VARCHAR(20) DEFAULT '', "
                sQuery += " ADD cap_etc1 VARCHAR(255) DEFAULT '', "
                sQuery += " ADD cap_etc2 VARCHAR(255) DEFAULT '', "
                sQuery += " ADD cap_etc3 VARCHAR(255) DEFAULT '', "
                sQuery += " ADD cap_etc4 VARCHAR(255) DEFAULT '', "
                sQuery += " ADD cap_etc5 VARCHAR(255) DEFAULT '', "
                sQuery += " ADD PRIMARY KEY ( cap_auto, cap_caauto, cap_chart, cap_yuhyung, cap_ymd, cap_gubun, cap_etc, cap_no )"


                DB_EXECUTE(myCon, sQuery, DbName)
            End If

            ' This is the second step, and it is also reached by tables that already had cap_auto.
            ' Whenever PrimaryKeyExist does not report cap_auto as the key, the composite key is
            ' replaced by cap_auto alone. The old lookup columns move to capindex02 and
            ' capindex03, which lead with cap_chart and cap_ymd respectively, so a search can
            ' start from either column.
            If PrimaryKeyExist(DbName, tbName, New String() {"cap_auto"}) = False Then
                sQuery = String.Format("
                            ALTER TABLE {0}
                            DROP PRIMARY KEY,
                            ADD PRIMARY KEY(cap_auto),
                            ADD INDEX capindex01(cap_caauto), 
                            ADD INDEX capindex02(cap_chart, cap_ymd, cap_gubun), 
                            ADD INDEX capindex03(cap_ymd, cap_chart, cap_gubun) ", tbName)

                DB_EXECUTE(myCon, sQuery, DbName)
            End If

            ' Returning here keeps an existing table from also receiving the CREATE statement and
            ' the AppendEngineQuery call.
            Exit Sub
        End If

        ' This layout equals the fully upgraded one: same key and same index names as the second
        ' ALTER step, so both paths end with identical keys.
        sQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        sQuery += " cap_auto BIGINT NOT NULL AUTO_INCREMENT, "
        sQuery += " cap_caauto BIGINT NOT NULL , "
        sQuery += " cap_chart VARCHAR(8) NOT NULL, "
        sQuery += " cap_yuhyung VARCHAR(2) NOT NULL, "
        sQuery += " cap_ymd VARCHAR(8) NOT NULL, "
        sQuery += " cap_gubun VARCHAR(1) NOT NULL, "
        sQuery += " cap_etc VARCHAR(20) NOT NULL, "
        sQuery += " cap_no INT(11) NOT NULL, "
        sQuery += " cap_path VARCHAR(100) NULL, "
        sQuery += " cap_index VARCHAR(1) DEFAULT '0', "
        sQuery += " cap_image MEDIUMBLOB, "
        sQuery += " cap_dc VARCHAR(1) NOT NULL DEFAULT '0', "
        sQuery += " cap_indate VARCHAR(20) DEFAULT '', "
        sQuery += " cap_update VARCHAR(20) DEFAULT '', "
        sQuery += " cap_dcdate VARCHAR(20) DEFAULT '', "
        sQuery += " cap_inuser VARCHAR(20) DEFAULT '', "
        sQuery += " cap_upuser VARCHAR(20) DEFAULT '', "
        sQuery += " cap_dcuser VARCHAR(20) DEFAULT '', "
        sQuery += " cap_etc1 VARCHAR(255) DEFAULT '', "
        sQuery += " cap_etc2 VARCHAR(255) DEFAULT '', "
        sQuery += " cap_etc3 VARCHAR(255) DEFAULT '', "
        sQuery += " cap_etc4 VARCHAR(255) DEFAULT '', "
        sQuery += " cap_etc5 VARCHAR(255) DEFAULT '', "
        sQuery += " PRIMARY KEY ( cap_auto ),
                        INDEX capindex01(cap_caauto), 
                        INDEX capindex02(cap_chart, cap_ymd, cap_gubun), 
                        INDEX capindex03(cap_ymd, cap_chart, cap_gubun)
                        )"

        ' The create statement goes to AppendEngineQuery only for DBEtc "4", and it is executed
        ' below in every case. ALTER statements from the upgrade branch are never handed to the
        ' engine service.
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(sQuery)
        End If

        ' IF NOT EXISTS turns this into a no-op when the table exists but is missing from
        ' _dataTable.
        DB_EXECUTE(myCon, sQuery, DbName)
    End Sub
#End Region

#Region " 차팅내역 테이블 정의 "
    ''' <summary> ca 테이블 만들기 </summary>
    Private Sub CaCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        ' This follows the same two-step pattern as CapCreate: ca_auto first enters inside a
        ' composite key, then becomes the sole key.
        Dim sQuery As String = ""

        If (_dataTable Is Nothing) Then Exit Sub
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            ' A missing ca_auto marks the old layout. ca_auto and the dc, user, date and etc1 to
            ' etc5 columns are added, and the key is rebuilt as ca_auto plus the five old key
            ' columns. This keeps the AUTO_INCREMENT column covered by a key from the moment it
            ' exists.
            If FieldExist(DbName, tbName, "ca_auto") = False Then
                sQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                sQuery += " DROP PRIMARY KEY, "

                sQuery += " MODIFY ca_yuhyung VARCHAR(2), "

                sQuery += " ADD ca_auto BIGINT NOT NULL AUTO_INCREMENT FIRST, "
                sQuery += " ADD ca_dc VARCHAR(1) NOT NULL DEFAULT '0', "
                sQuery += " ADD ca_indate VARCHAR(20) DEFAULT '',"
                sQuery += " ADD ca_update VARCHAR(20) DEFAULT '', "
                sQuery += " ADD ca_dcdate VARCHAR(20) DEFAULT '', "
                sQuery += " ADD ca_inuser VARCHAR(20) DEFAULT '', "
                sQuery += " ADD ca_upuser VARCHAR(20) DEFAULT '', "
                sQuery += " ADD ca_dcuser VARCHAR(20) DEFAULT '', "
                sQuery += " ADD ca_etc1 VARCHAR(255) DEFAULT '', "
                sQuery += " ADD ca_etc2 VARCHAR(255) DEFAULT '', "
                sQuery += " ADD ca_etc3 VARCHAR(255) DEFAULT '', "
                sQuery += " ADD ca_etc4 VARCHAR(255) DEFAULT '', "
                sQuery += " ADD ca_etc5 VARCHAR(255) DEFAULT '', "

                sQuery += " ADD PRIMARY KEY ( ca_auto, ca_chart, ca_yuhyung, ca_ymd, ca_gubun, ca_etc ) "

                DB_EXECUTE(myCon, sQuery, DbName)
            End If

            ' This runs right after the first step, or on its own for tables that already have
            ' ca_auto. The composite key is replaced by ca_auto alone, and lookups on ca_chart,
            ' ca_ymd and ca_gubun stay indexed through caindex02 and caindex03.
            If PrimaryKeyExist(DbName, tbName, New String() {"ca_auto"}) = False Then
                sQuery = String.Format("
                            ALTER TABLE {0}
                            DROP PRIMARY KEY,
                            ADD PRIMARY KEY(ca_auto),
                            ADD INDEX caindex01(ca_auto), 
                            ADD INDEX caindex02(ca_chart, ca_ymd, ca_gubun), 
                            ADD INDEX caindex03(ca_ymd, ca_chart, ca_gubun) ", tbName)

                DB_EXECUTE(myCon, sQuery, DbName)
            End If

            Exit Sub
        End If

        ' New tables get the finished layout directly, with the same key and index names the
        ' upgrade path produces.
        sQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        sQuery += " ca_auto BIGINT NOT NULL AUTO_INCREMENT, "
        sQuery += " ca_chart VARCHAR(8) NOT NULL, "
        sQuery += " ca_yuhyung VARCHAR(2) NOT NULL, "
        sQuery += " ca_ymd VARCHAR(8) NOT NULL, "
        sQuery += " ca_gubun VARCHAR(1) NOT NULL, "
        sQuery += " ca_etc VARCHAR(20) NOT NULL, "
        sQuery += " ca_chamgo TEXT, "
        sQuery += " ca_username VARCHAR(10) DEFAULT '', "
        sQuery += " ca_dc VARCHAR(1) NOT NULL DEFAULT '0', "
        sQuery += " ca_indate VARCHAR(20) DEFAULT '', "
        sQuery += " ca_update VARCHAR(20) DEFAULT '', "
        sQuery += " ca_dcdate VARCHAR(20) DEFAULT '', "
        sQuery += " ca_inuser VARCHAR(20) DEFAULT '', "
        sQuery += " ca_upuser VARCHAR(20) DEFAULT '', "
        sQuery += " ca_dcuser VARCHAR(20) DEFAULT '', "
        sQuery += " ca_etc1 VARCHAR(255) DEFAULT '', "
        sQuery += " ca_etc2 VARCHAR(255) DEFAULT '', "
        sQuery += " ca_etc3 VARCHAR(255) DEFAULT '', "
        sQuery += " ca_etc4 VARCHAR(255) DEFAULT '', "
        sQuery += " ca_etc5 VARCHAR(255) DEFAULT '', "
        sQuery += " PRIMARY KEY ( ca_auto ),
                        INDEX caindex01(ca_auto), 
                        INDEX caindex02(ca_chart, ca_ymd, ca_gubun), 
                        INDEX caindex03(ca_ymd, ca_chart, ca_gubun)
                        )"

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(sQuery)
        End If

        DB_EXECUTE(myCon, sQuery, DbName)
    End Sub
#End Region

#Region " 케이스 테이블 정의 "
    ''' <summary> caso 테이블 만들기 </summary>
    Private Sub CasoCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        ' The caso upgrade is a single step keyed on caso_dc. Tables lacking that column get the
        ' dc, user, date and etc columns, and the caso_yeonno primary key is dropped and re-added
        ' unchanged in the same statement.
        Dim sQuery As String = ""

        If (_dataTable Is Nothing) Then Exit Sub
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            ' Once caso_dc exists, nothing more is checked before Exit Sub. Any later change to
            ' this table therefore needs its own FieldExist or FieldTypeExist test placed inside
            ' this Else branch.
            If FieldExist(DbName, tbName, "caso_dc") = False Then
                sQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                sQuery += " DROP PRIMARY KEY, "

                sQuery += " ADD caso_dc VARCHAR(1) NOT NULL DEFAULT '0', "
                sQuery += " ADD caso_indate VARCHAR(20) DEFAULT '', "
                sQuery += " ADD caso_update VARCHAR(20) DEFAULT '', "
                sQuery += " ADD caso_dcdate VARCHAR(20) DEFAULT '', "
                sQuery += " ADD caso_inuser VARCHAR(20) DEFAULT '', "
                sQuery += " ADD caso_upuser VARCHAR(20) DEFAULT '', "
                sQuery += " ADD caso_dcuser VARCHAR(20) DEFAULT '', "
                sQuery += " ADD caso_etc1 VARCHAR(255) DEFAULT '', "
                sQuery += " ADD caso_etc2 VARCHAR(255) DEFAULT '', "
                sQuery += " ADD caso_etc3 VARCHAR(255) DEFAULT '', "
                sQuery += " ADD caso_etc4 VARCHAR(255) DEFAULT '', "
                sQuery += " ADD caso_etc5 VARCHAR(255) DEFAULT '', "
                sQuery += " ADD PRIMARY KEY ( caso_yeonno ) "

                DB_EXECUTE(myCon, sQuery, DbName)
            End If

            Exit Sub
        End If

        ' The text column caso_yeonno alone forms the key, so every row needs a distinct value.
        ' The other descriptive columns default to '' instead of being required.
        sQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        sQuery += " caso_yeonno VARCHAR(10) NOT NULL, "
        sQuery += " caso_chart VARCHAR(8) DEFAULT '', "
        sQuery += " caso_yuhyung VARCHAR(2) DEFAULT '', "
        sQuery += " caso_ymd VARCHAR(8) DEFAULT '', "
        sQuery += " caso_suname VARCHAR(50) DEFAULT '', "
        sQuery += " caso_jumin VARCHAR(48) DEFAULT '', "
        sQuery += " caso_jinchal VARCHAR(2) DEFAULT '', "
        sQuery += " caso_etc VARCHAR(20) DEFAULT '', "
        ' caso_no1 to caso_no6 are nullable INTEGER columns without a default, so rows that omit
        ' them hold NULL.
        sQuery += " caso_no1 INTEGER, "
        sQuery += " caso_no2 INTEGER, "
        sQuery += " caso_no3 INTEGER, "
        sQuery += " caso_no4 INTEGER, "
        sQuery += " caso_no5 INTEGER, "
        sQuery += " caso_no6 INTEGER, "
        sQuery += " caso_sogyon TEXT, "
        sQuery += " caso_bigo TEXT, "
        sQuery += " caso_balymd VARCHAR(8) DEFAULT '', "
        sQuery += " caso_myonheo VARCHAR(10) DEFAULT '', "
        sQuery += " caso_doctor VARCHAR(10) DEFAULT '', "
        sQuery += " caso_yoyangno VARCHAR(8) DEFAULT '', "
        sQuery += " caso_hospital VARCHAR(30) DEFAULT '', "
        sQuery += " caso_dc VARCHAR(1) NOT NULL DEFAULT '0', "
        sQuery += " caso_indate VARCHAR(20) DEFAULT '', "
        sQuery += " caso_update VARCHAR(20) DEFAULT '', "
        sQuery += " caso_dcdate VARCHAR(20) DEFAULT '', "
        sQuery += " caso_inuser VARCHAR(20) DEFAULT '', "
        sQuery += " caso_upuser VARCHAR(20) DEFAULT '', "
        sQuery += " caso_dcuser VARCHAR(20) DEFAULT '', "
        sQuery += " caso_etc1 VARCHAR(255) DEFAULT '', "
        sQuery += " caso_etc2 VARCHAR(255) DEFAULT '', "
        sQuery += " caso_etc3 VARCHAR(255) DEFAULT '', "
        sQuery += " caso_etc4 VARCHAR(255) DEFAULT '', "
        sQuery += " caso_etc5 VARCHAR(255) DEFAULT '', "
        sQuery += " PRIMARY KEY ( caso_yeonno )) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(sQuery)
        End If

        DB_EXECUTE(myCon, sQuery, DbName)
    End Sub
#End Region

#Region " 장치세팅 테이블 정의 "
    ''' <summary> caset 테이블 만들기 </summary>
    Private Sub CasetCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        ' This method has no upgrade branch: after the null guard, the create statement is built
        ' and run whatever the lookup finds.
        Dim sQuery As String = ""

        If (_dataTable Is Nothing) Then Exit Sub
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        End If


        ' IF NOT EXISTS leaves an existing caset table as it is, so editing this column list
        ' changes only newly created tables.
        sQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        sQuery += " caset_comname VARCHAR(30) NOT NULL, "
        sQuery += " caset_device VARCHAR(50) NOT NULL, "
        sQuery += " caset_etc VARCHAR(50) DEFAULT '', "
        sQuery += " caset_type VARCHAR(10) DEFAULT '', "
        sQuery += " caset_comport VARCHAR(10) DEFAULT '', "
        sQuery += " caset_size VARCHAR(20) DEFAULT '', "
        sQuery += " caset_color VARCHAR(20) DEFAULT '', "
        sQuery += " caset_sources VARCHAR(20) DEFAULT '', "
        sQuery += " caset_speed VARCHAR(20) DEFAULT '', "
        sQuery += " caset_hue VARCHAR(20) DEFAULT '', "
        sQuery += " caset_saturation VARCHAR(20) DEFAULT '', "
        sQuery += " caset_brightness VARCHAR(20) DEFAULT '', "
        sQuery += " caset_contrast VARCHAR(20) DEFAULT '', "
        sQuery += " caset_etc1 VARCHAR(255) DEFAULT '', "
        sQuery += " caset_etc2 VARCHAR(255) DEFAULT '', "
        sQuery += " caset_etc3 VARCHAR(255) DEFAULT '', "
        sQuery += " caset_etc4 VARCHAR(255) DEFAULT '', "
        sQuery += " caset_etc5 VARCHAR(255) DEFAULT '', "
        ' Uniqueness is per pair, so one caset_device value can appear once for each distinct
        ' caset_comname.
        sQuery += " PRIMARY KEY (caset_comname, caset_device)) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(sQuery)
        End If

        DB_EXECUTE(myCon, sQuery, DbName)
    End Sub
#End Region

#Region " 수가마스타 테이블 정의 "
    ''' <summary> cd 테이블 만들기 </summary>
    Private Sub CdCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String, ByVal Log As Boolean)
        ' Log selects a variant layout: four log columns go in front, and a plain index takes the
        ' place of the primary key.
        Dim sQuery As String = ""

        If (_dataTable Is Nothing) Then Exit Sub
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            ' A missing cd_yanghan triggers the main upgrade. It is added FIRST with default 'Y',
            ' so every existing row gets 'Y', and the key is rebuilt as (cd_yanghan, cd_gmgubun,
            ' cd_gmcode, cd_smcode). Because all old rows share 'Y', the new key is unique only
            ' where the other three columns already are.
            If FieldExist(DbName, tbName, "cd_yanghan") = False Then
                sQuery = "ALTER TABLE " & DbName & "." & tbName & " "
                sQuery += "DROP PRIMARY KEY, "

                sQuery += " ADD cd_yanghan VARCHAR(1) NOT NULL DEFAULT 'Y' FIRST, "
                ' Each new column is placed AFTER the one added just before it, starting from
                ' cd_danga. cd_danga must therefore already exist, or MySQL rejects the whole
                ' statement.
                sQuery += " ADD cd_dc VARCHAR(1) NOT NULL DEFAULT '0' AFTER cd_danga, "
                sQuery += " ADD cd_inuser VARCHAR(20) DEFAULT '' AFTER cd_dc, "
                sQuery += " ADD cd_upuser VARCHAR(20) DEFAULT '' AFTER cd_inuser, "
                sQuery += " ADD cd_dcuser VARCHAR(20) DEFAULT '' AFTER cd_upuser, "
                sQuery += " ADD cd_indate VARCHAR(20) DEFAULT '' AFTER cd_dcuser, "
                sQuery += " ADD cd_update VARCHAR(20) DEFAULT '' AFTER cd_indate, "
                sQuery += " ADD cd_dcdate VARCHAR(20) DEFAULT '' AFTER cd_update, "

                sQuery += " ADD PRIMARY KEY ( cd_yanghan, cd_gmgubun, cd_gmcode, cd_smcode ) "

                DB_EXECUTE(myCon, sQuery, DbName)
            End If

            ' This check is independent of the cd_yanghan step, so a table upgraded on an earlier
            ' run still loses cd_username on a later one.
            If FieldExist(DbName, tbName, "cd_username") = True Then
                sQuery = " ALTER TABLE " & DbName & "." & tbName & " DROP cd_username "
                DB_EXECUTE(myCon, sQuery, DbName)
            End If

            ' When cd_smcode is not reported as VARCHAR(20), it is redefined. MODIFY rewrites the
            ' full definition, which is why NOT NULL is stated again.
            If FieldTypeExist(DbName, tbName, "cd_smcode", "VARCHAR(20)") = False Then
                sQuery = " ALTER TABLE " & tbName
                sQuery &= " MODIFY cd_smcode VARCHAR(20) NOT NULL"

                DB_EXECUTE(myCon, sQuery, DbName)
            End If

            Exit Sub
        End If

        sQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        ' With Log true, each row starts with a timestamp defaulting to CURRENT_TIMESTAMP,
        ' followed by the log gubun, user and computer columns, all ahead of the data columns.
        If Log = True Then
            sQuery &= " cd_logdatetime DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP,"
            sQuery &= " cd_loggubun VARCHAR(1) NOT NULL,"
            sQuery &= " cd_loguser VARCHAR(20) NOT NULL,"
            sQuery &= " cd_logcomputer VARCHAR(30) NOT NULL,"
        End If
        sQuery += " cd_yanghan VARCHAR(1) NOT NULL DEFAULT 'Y', "
        sQuery += " cd_gmgubun VARCHAR(1) NOT NULL, "
        sQuery += " cd_gmcode VARCHAR(4) NOT NULL, "
        sQuery += " cd_smcode VARCHAR(20) NOT NULL, "
        sQuery += " cd_ymd VARCHAR(8) DEFAULT '', "
        sQuery += " cd_danga DOUBLE, "
        sQuery += " cd_dc VARCHAR(1) NOT NULL DEFAULT '0' , "
        sQuery += " cd_inuser VARCHAR(20) DEFAULT '' , "
        sQuery += " cd_upuser VARCHAR(20) DEFAULT '' , "
        sQuery += " cd_dcuser VARCHAR(20) DEFAULT '' , "
        sQuery += " cd_indate VARCHAR(20) DEFAULT '' , "
        sQuery += " cd_update VARCHAR(20) DEFAULT '' , "
        sQuery += " cd_dcdate VARCHAR(20) DEFAULT '' , "
        ' A log table has no primary key, so rows may repeat the same yanghan, gmgubun, gmcode and
        ' smcode values, and cdindex1 serves lookups by time, gubun and user. Log affects only
        ' this create statement; the upgrade branch above runs the same steps either way.
        If Log = True Then
            sQuery &= " INDEX cdindex1(cd_logdatetime, cd_loggubun, cd_loguser)) "
        Else
            sQuery += " PRIMARY KEY ( cd_yanghan, cd_gmgubun, cd_gmcode, cd_smcode )) "
        End If

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(sQuery)
        End If

        DB_EXECUTE(myCon, sQuery, DbName)

    End Sub
#End Region

#Region " 페이지마스타 테이블 정의 "
    ''' <summary> cp 테이블 만들기 </summary>
    Private Sub CpCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String, ByVal Log As Boolean)
        ' This has the same structure as CdCreate, but with one upgrade step and a key of
        ' cp_yanghan, cp_ymd, cp_ibgubun and cp_num.
        Dim sQuery As String = ""

        If (_dataTable Is Nothing) Then Exit Sub
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            ' Tables lacking cp_yanghan get it FIRST with default 'Y', and the new columns are
            ' chained after cp_gmmyung, which must already exist. Tables that already have
            ' cp_yanghan receive no changes at all.
            If FieldExist(DbName, tbName, "cp_yanghan") = False Then
                sQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                sQuery += " DROP PRIMARY KEY, "

                sQuery += " ADD cp_yanghan VARCHAR(1) NOT NULL DEFAULT 'Y' FIRST, "
                sQuery += " ADD cp_dc VARCHAR(1) NOT NULL DEFAULT '0' AFTER cp_gmmyung, "
                sQuery += " ADD cp_inuser VARCHAR(20) DEFAULT '' AFTER cp_dc, "
                sQuery += " ADD cp_upuser VARCHAR(20) DEFAULT '' AFTER cp_inuser, "
                sQuery += " ADD cp_dcuser VARCHAR(20) DEFAULT '' AFTER cp_upuser, "
                sQuery += " ADD cp_indate VARCHAR(20) DEFAULT '' AFTER cp_dcuser, "
                sQuery += " ADD cp_update VARCHAR(20) DEFAULT '' AFTER cp_indate, "
                sQuery += " ADD cp_dcdate VARCHAR(20) DEFAULT '' AFTER cp_update, "

                sQuery += " ADD PRIMARY KEY ( cp_yanghan, cp_ymd, cp_ibgubun, cp_num ) "

                DB_EXECUTE(myCon, sQuery, DbName)
            End If

            Exit Sub
        End If

        sQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        If Log = True Then
            sQuery &= " cp_logdatetime DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP,"
            sQuery &= " cp_loggubun VARCHAR(1) NOT NULL,"
            sQuery &= " cp_loguser VARCHAR(20) NOT NULL,"
            sQuery &= " cp_logcomputer VARCHAR(30) NOT NULL,"
        End If
        sQuery += " cp_yanghan VARCHAR(1) NOT NULL DEFAULT 'Y', "
        sQuery += " cp_ymd VARCHAR(8) NOT NULL, "
        sQuery += " cp_ibgubun VARCHAR(1) NOT NULL, "
        ' cp_num is text, so values compare as strings: '10' sorts before '9' unless both are
        ' written with the same width, such as '009' and '010'.
        sQuery += " cp_num VARCHAR(3) NOT NULL, "
        sQuery += " cp_gmgubun VARCHAR(1) DEFAULT '', "
        sQuery += " cp_gmcode VARCHAR(4) DEFAULT '', "
        sQuery += " cp_gmmyung VARCHAR(60) DEFAULT '', "
        sQuery += " cp_dc VARCHAR(1) NOT NULL DEFAULT '0', "
        sQuery += " cp_inuser VARCHAR(20) DEFAULT '', "
        sQuery += " cp_upuser VARCHAR(20) DEFAULT '', "
        sQuery += " cp_dcuser VARCHAR(20) DEFAULT '', "
        sQuery += " cp_indate VARCHAR(20) DEFAULT '', "
        sQuery += " cp_update VARCHAR(20) DEFAULT '', "
        sQuery += " cp_dcdate VARCHAR(20) DEFAULT '', "
        ' As in CdCreate, Log swaps the primary key for cpindex1, so key values may repeat in the
        ' log variant.
        If Log = True Then
            sQuery &= " INDEX cpindex1(cp_logdatetime, cp_loggubun, cp_loguser)) "
        Else
            sQuery += " PRIMARY KEY ( cp_yanghan, cp_ymd, cp_ibgubun, cp_num)) "
        End If

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(sQuery)
        End If

        DB_EXECUTE(myCon, sQuery, DbName)
    End Sub
#End Region

#Region " 처방내역 테이블 정의 "
    ''' <summary> cj 테이블 만들기 </summary>
    Private Sub CJCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String, ByVal Log As Boolean)
        ' For a listed cj table, five independent checks run in a fixed order on every call, each
        ' filling one gap, so an old table is brought up to date in a single pass.
        Dim sQuery As String = ""

        If (_dataTable Is Nothing) Then Exit Sub
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
        Else
            ' This step only adds a column and leaves the key alone; none of the later steps refer
            ' to cj_smmyung.
            If FieldExist(DbName, tbName, "cj_smmyung") = False Then
                sQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                sQuery += " ADD cj_smmyung VARCHAR(255) DEFAULT '' AFTER cj_smcode "

                DB_EXECUTE(myCon, sQuery, DbName)
            End If

            ' CHANGE COLUMN with an unchanged name only retypes cj_su, and it runs whenever
            ' FieldTypeExist does not report DOUBLE.
            If FieldTypeExist(DbName, tbName, "cj_su", "DOUBLE") = False Then
                sQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                sQuery += " CHANGE COLUMN cj_su cj_su DOUBLE "

                DB_EXECUTE(myCon, sQuery, DbName)
            End If

            If FieldExist(DbName, tbName, "cj_yanghan") = False Then
                sQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                sQuery += " DROP PRIMARY KEY, "

                sQuery += " ADD cj_yanghan VARCHAR(1) NOT NULL DEFAULT 'Y' FIRST, "
                ' The AFTER target is chosen while the statement is built. Trace a table lacking
                ' both cj_user and cj_yanghan: cj_dc lands after cj_kumak, then the next step
                ' inserts cj_user directly after cj_kumak, ahead of cj_dc. The resulting order,
                ' cj_kumak, cj_user, cj_dc, is the same as in a freshly created table.
                sQuery += " ADD cj_dc VARCHAR(1) NOT NULL DEFAULT '0' AFTER " & If(FieldExist(DbName, tbName, "cj_user"), "cj_user", "cj_kumak") & ", "
                sQuery += " ADD cj_inuser VARCHAR(20) DEFAULT '' AFTER cj_dc, "
                sQuery += " ADD cj_upuser VARCHAR(20) DEFAULT '' AFTER cj_inuser, "
                sQuery += " ADD cj_dcuser VARCHAR(20) DEFAULT '' AFTER cj_upuser, "
                sQuery += " ADD cj_indate VARCHAR(20) DEFAULT '' AFTER cj_dcuser, "
                sQuery += " ADD cj_update VARCHAR(20) DEFAULT '' AFTER cj_indate, "
                sQuery += " ADD cj_dcdate VARCHAR(20) DEFAULT '' AFTER cj_update, "

                ' cj_dc is part of the key, so two rows that differ only in cj_dc can coexist.
                sQuery += " ADD PRIMARY KEY ( cj_yanghan, cj_ymd, cj_num, cj_gmgubun, cj_gmcode, cj_dup, cj_smcode, cj_dc ) "

                DB_EXECUTE(myCon, sQuery, DbName)
            End If

            If FieldExist(DbName, tbName, "cj_user") = False Then
                sQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                sQuery += " ADD COLUMN cj_user VARCHAR(10) DEFAULT '' AFTER cj_kumak "

                DB_EXECUTE(myCon, sQuery, DbName)
            End If

            ' This covers tables that have all the columns but a different key. When
            ' PrimaryKeyExist does not confirm these eight columns, the key is rebuilt with the
            ' same eight columns used in the cj_yanghan step.
            If PrimaryKeyExist(DbName, tbName, New String() {"cj_yanghan", "cj_ymd", "cj_num", "cj_gmgubun", "cj_gmcode", "cj_dup", "cj_smcode", "cj_dc"}) = False Then
                sQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                sQuery += " DROP PRIMARY KEY, "

                sQuery += " ADD PRIMARY KEY (cj_yanghan, cj_ymd, cj_num, cj_gmgubun, cj_gmcode, cj_dup, cj_smcode, cj_dc) "

                DB_EXECUTE(myCon, sQuery, DbName)
            End If

            ' This runs last, after any key rebuild. Redefining cj_smcode as VARCHAR(20) NOT NULL
            ' keeps it in the existing primary key, because MODIFY does not remove indexes.
            If FieldTypeExist(DbName, tbName, "cj_smcode", "VARCHAR(20)") = False Then
                sQuery = " ALTER TABLE " & tbName
                sQuery &= " MODIFY cj_smcode VARCHAR(20) NOT NULL"

                DB_EXECUTE(myCon, sQuery, DbName)
            End If

            Exit Sub
        End If

        sQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        If Log = True Then
            sQuery &= " cj_logdatetime DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP,"
            sQuery &= " cj_loggubun VARCHAR(1) NOT NULL,"
            sQuery &= " cj_loguser VARCHAR(20) NOT NULL,"
            sQuery &= " cj_logcomputer VARCHAR(30) NOT NULL,"
        End If
        sQuery += " cj_yanghan VARCHAR(1) NOT NULL DEFAULT 'Y', "
        sQuery += " cj_ymd VARCHAR(8) NOT NULL, "
        sQuery += " cj_num VARCHAR(5) NOT NULL, "
        sQuery += " cj_gmgubun VARCHAR(1) NOT NULL, "
        sQuery += " cj_gmcode VARCHAR(4) NOT NULL, "
        ' cj_dup is a NOT NULL key column with no default, so every insert must supply it. Rows
        ' may share all the other key values as long as cj_dup differs.
        sQuery += " cj_dup INTEGER NOT NULL, "
        sQuery += " cj_smcode VARCHAR(20) NOT NULL, "
        sQuery += " cj_smmyung VARCHAR(255) DEFAULT '', "
        sQuery += " cj_gubun VARCHAR(1) DEFAULT '', "
        sQuery += " cj_danwigubun VARCHAR(1) DEFAULT '', "
        sQuery += " cj_danwi VARCHAR(10) DEFAULT '', "
        sQuery += " cj_su DOUBLE, "
        sQuery += " cj_danga DOUBLE, "
        sQuery += " cj_kumak DOUBLE, "
        sQuery += " cj_user VARCHAR(10) DEFAULT '', "
        sQuery += " cj_dc VARCHAR(1) NOT NULL DEFAULT '0', "
        sQuery += " cj_inuser VARCHAR(20) DEFAULT '', "
        sQuery += " cj_upuser VARCHAR(20) DEFAULT '', "
        sQuery += " cj_dcuser VARCHAR(20) DEFAULT '', "
        sQuery += " cj_indate VARCHAR(20) DEFAULT '', "
        sQuery += " cj_update VARCHAR(20) DEFAULT '', "
        sQuery += " cj_dcdate VARCHAR(20) DEFAULT '', "
        ' The etc columns of this table are VARCHAR(60), narrower than the 255 used for the etc
        ' columns in the other tables.
        sQuery += " cj_etc1 VARCHAR(60) DEFAULT '', "
        sQuery += " cj_etc2 VARCHAR(60) DEFAULT '', "
        sQuery += " cj_etc3 VARCHAR(60) DEFAULT '', "
        sQuery += " cj_etc4 VARCHAR(60) DEFAULT '', "
        sQuery += " cj_etc5 VARCHAR(60) DEFAULT '', "
        ' The log variant again replaces the eight-column key with cjindex1, allowing repeated
        ' prescription key values.
        If Log = True Then
            sQuery &= " INDEX cjindex1(cj_logdatetime, cj_loggubun, cj_loguser)) "
        Else
            sQuery += " PRIMARY KEY ( cj_yanghan, cj_ymd, cj_num, cj_gmgubun, cj_gmcode, cj_dup, cj_smcode, cj_dc )) "
        End If

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(sQuery)
        End If

        DB_EXECUTE(myCon, sQuery, DbName)
    End Sub
#End Region

End Class
