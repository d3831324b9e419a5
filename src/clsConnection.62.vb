' Creates or upgrades four MySQL tables: a DUR list, its reason-detail table, a medicine list and
' a login log. Each routine first looks up the database and table name in the schema listing
' cached in _dataTable. If no row matches, it issues one CREATE TABLE with the full current
' layout. Otherwise it runs a chain of ALTER TABLE steps, each guarded by a probe for a missing
' column, index or column type. _dataTable must be loaded before any routine is called, or every
' routine returns without touching the database. All statements go through DB_EXECUTE with the
' caller's connection and database name.
Imports ConvenientLib
Imports pelnodexVarSetup

Imports MySql.Data.MySqlClient

Partial Public Class clsConnection

    ''' <summary>
    ''' Brings tbName to the current DUR list layout. In the upgrade branch the steps must keep
    ''' their order, because later ALTERs position new columns AFTER columns that earlier steps add.
    ''' For example, dl_pmname goes after dl_pmno from the first step, dl_pmreasoncd goes after
    ''' dl_pmtime from the second step, and dl_orgprscpresdt goes after dl_pmreason from the third
    ''' step. On a table missing all of them, the steps run one after another in a single call.
    ''' </summary>
    Private Sub DURListCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim MyQuery As String = ""

        ' Without the cached listing there is no way to tell a missing table from an existing one,
        ' so the method does nothing rather than risk a CREATE on an existing table.
        If _dataTable Is Nothing Then Exit Sub

        ' Zero matching rows means the table is treated as absent. One or more matches take the
        ' upgrade branch.
        Dim dR() As DataRow = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))
        If dR.Length = 0 Then
            ' The fresh layout already contains every column the upgrade branch probes for, so a
            ' table created here skips all later ALTER steps.
            MyQuery = " CREATE TABLE " & tbName & " ( "
            ' dl_auto is a DOUBLE auto-increment key, the same type as drl_dlauto in the reason
            ' table.
            MyQuery += " dl_auto DOUBLE NOT NULL AUTO_INCREMENT, "
            MyQuery += " dl_jrauto DOUBLE NOT NULL, "
            MyQuery += " dl_saup VARCHAR(2) NOT NULL, "
            MyQuery += " dl_weibgu VARCHAR(1) NOT NULL, "
            MyQuery += " dl_chart VARCHAR(8) NOT NULL, "
            MyQuery += " dl_yuhyung VARCHAR(2) NOT NULL, "
            MyQuery += " dl_jinchal VARCHAR(2) NOT NULL, "
            MyQuery += " dl_ymd VARCHAR(8) NOT NULL, "
            MyQuery += " dl_send VARCHAR(1) NOT NULL DEFAULT '1', "
            MyQuery += " dl_inout VARCHAR(1) NOT NULL DEFAULT '0', "
            MyQuery += " dl_tewonday VARCHAR(1) NOT NULL DEFAULT '0', "
            MyQuery += " dl_gyobu INTEGER NOT NULL, "
            MyQuery += " dl_admintype VARCHAR(1) DEFAULT '', "
            MyQuery += " dl_jumin VARCHAR(13) NOT NULL, "
            MyQuery += " dl_suname VARCHAR(50) DEFAULT '', "
            MyQuery += " dl_tel VARCHAR(20) DEFAULT '', "
            MyQuery += " dl_pregnant VARCHAR(1) DEFAULT '0', "
            MyQuery += " dl_yoyangkiho VARCHAR(8) DEFAULT '', "
            MyQuery += " dl_hospital VARCHAR(100) DEFAULT '', "
            MyQuery += " dl_time VARCHAR(6) DEFAULT '', "
            MyQuery += " dl_docname VARCHAR(50) DEFAULT '', "
            MyQuery += " dl_doctype VARCHAR(10) DEFAULT '', "
            MyQuery += " dl_meonheo VARCHAR(10) DEFAULT '', "
            MyQuery += " dl_vcode VARCHAR(10) DEFAULT '', "
            MyQuery += " dl_kwamok VARCHAR(2) DEFAULT '', "
            MyQuery += " dl_skcode VARCHAR(6) DEFAULT '', "
            MyQuery += " dl_type VARCHAR(2) DEFAULT '', "
            MyQuery += " dl_jojechamgo TEXT, "
            MyQuery += " dl_ilsu INTEGER DEFAULT 0, "
            MyQuery += " dl_swcode VARCHAR(10) DEFAULT '', "
            MyQuery += " dl_swlicense VARCHAR(50) DEFAULT '', "
            MyQuery += " dl_prscyn VARCHAR(1) DEFAULT '', "
            MyQuery += " dl_medcount INTEGER DEFAULT 0, "
            ' dl_dc and dl_pmchk are NOT NULL flags defaulting to '0', and each also gets its own
            ' single-column index below.
            MyQuery += " dl_dc VARCHAR(1) NOT NULL DEFAULT '0', "
            MyQuery += " dl_dreasoncd VARCHAR(10) DEFAULT '', "
            MyQuery += " dl_dreason TEXT, "
            MyQuery += " dl_pmchk VARCHAR(1) NOT NULL DEFAULT '0', "
            MyQuery += " dl_pmno VARCHAR(20) DEFAULT '', "
            MyQuery += " dl_pmname VARCHAR(50) NOT NULL DEFAULT '', "
            MyQuery += " dl_pmmeonheo VARCHAR(10) DEFAULT '', "
            MyQuery += " dl_pmymd VARCHAR(8) NOT NULL DEFAULT '', "
            MyQuery += " dl_pmtime VARCHAR(6) NOT NULL DEFAULT '', "
            MyQuery += " dl_pmreasoncd VARCHAR(50) NOT NULL DEFAULT '', "
            MyQuery += " dl_pmreason TEXT, "
            MyQuery += " dl_orgprscpresdt VARCHAR(20) DEFAULT '', "
            MyQuery += " dl_orgmprscgrantno VARCHAR(20) DEFAULT '', "
            MyQuery += " dl_orgmrgno VARCHAR(20) NOT NULL DEFAULT '', "
            MyQuery += " dl_indate VARCHAR(20) DEFAULT '', "
            MyQuery += " dl_update VARCHAR(20) DEFAULT '', "
            MyQuery += " dl_dcdate VARCHAR(20) DEFAULT '', "
            MyQuery += " dl_pmdate VARCHAR(20) DEFAULT '', "
            MyQuery += " dl_cadate VARCHAR(20) DEFAULT '', "
            MyQuery += " dl_inuser VARCHAR(20) DEFAULT '', "
            MyQuery += " dl_upuser VARCHAR(20) DEFAULT '', "
            MyQuery += " dl_dcuser VARCHAR(20) DEFAULT '', "
            MyQuery += " dl_pmuser VARCHAR(20) DEFAULT '', "
            MyQuery += " dl_causer VARCHAR(20) DEFAULT '', "
            MyQuery += " dl_insign MEDIUMBLOB, "
            MyQuery += " dl_upsign MEDIUMBLOB, "
            MyQuery += " dl_dcsign MEDIUMBLOB, "
            MyQuery += " dl_pmsign MEDIUMBLOB, "
            MyQuery += " dl_casign MEDIUMBLOB, "
            MyQuery += " dl_incert TEXT, "
            MyQuery += " dl_upcert TEXT, "
            MyQuery += " dl_dccert TEXT, "
            MyQuery += " dl_pmcert TEXT, "
            MyQuery += " dl_cacert TEXT, "
            MyQuery += " dl_etc1 VARCHAR(255) DEFAULT '', "
            MyQuery += " dl_etc2 VARCHAR(255) DEFAULT '', "
            MyQuery += " dl_etc3 VARCHAR(255) DEFAULT '', "
            MyQuery += " dl_etc4 VARCHAR(255) DEFAULT '', "
            MyQuery += " dl_etc5 VARCHAR(255) DEFAULT '', "
            MyQuery += " dl_computer VARCHAR(100) NOT NULL, "
            MyQuery += " dl_etc6 VARCHAR(10) DEFAULT '', "
            MyQuery += " dl_etc7 VARCHAR(255) DEFAULT '', "
            MyQuery += " dl_etc8 VARCHAR(255) DEFAULT '', "
            MyQuery += " dl_etc9 VARCHAR(255) DEFAULT '', "
            MyQuery += " dl_etc10 VARCHAR(255) DEFAULT '', "
            ' The dlindex1 through dlindex11 definitions match the ones the dl_send upgrade step
            ' adds, so an upgraded table ends with the same single-column indexes as a new one.
            MyQuery += " PRIMARY KEY ( dl_auto ), "
            MyQuery += " INDEX dlindex1 ( dl_jrauto ), "
            MyQuery += " INDEX dlindex2 ( dl_saup ), "
            MyQuery += " INDEX dlindex3 ( dl_weibgu ), "
            MyQuery += " INDEX dlindex4 ( dl_chart ), "
            MyQuery += " INDEX dlindex5 ( dl_yuhyung ), "
            MyQuery += " INDEX dlindex6 ( dl_jinchal ), "
            MyQuery += " INDEX dlindex7 ( dl_ymd ), "
            MyQuery += " INDEX dlindex8 ( dl_send ), "
            MyQuery += " INDEX dlindex9 ( dl_type ), "
            MyQuery += " INDEX dlindex10 ( dl_pmchk ), "
            MyQuery += " INDEX dlindex11 ( dl_dc ), "
            MyQuery += " INDEX dlindex_00 ( dl_etc7, dl_ymd ), "
            ' In this composite index dl_send leads, then dl_computer, then dl_ymd, so it serves
            ' lookups that filter on dl_send first. The doubled parenthesis closes both the index
            ' and the column list.
            MyQuery += " INDEX emrdlindex_00 ( dl_send, dl_computer, dl_ymd, dl_etc6 )) "
            ' The hook receives the finished CREATE text. Nothing is appended after it here, so
            ' the hook sees exactly what is executed.
            If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(MyQuery)
            DB_EXECUTE(myCon, MyQuery, DbName)
        Else
            ' A missing dl_tewonday marks the oldest layout. This single ALTER also drops
            ' emrhdindex1, so that index must still exist; otherwise MySQL rejects the whole
            ' statement and none of its columns are added.
            If FieldExist(DbName, tbName, "dl_tewonday") = False Then 'DURList
                MyQuery = " ALTER TABLE " & tbName & " "
                MyQuery += " DROP INDEX emrhdindex1, "
                MyQuery += " ADD dl_tewonday VARCHAR(1) NOT NULL DEFAULT '0' AFTER dl_ymd, "
                MyQuery += " ADD dl_pmchk VARCHAR(1) NOT NULL DEFAULT '0' AFTER dl_dreason, "
                ' dl_pmno is added here as VARCHAR(2). The next step's MODIFY widens it to
                ' VARCHAR(20), so after both steps it matches the CREATE layout.
                MyQuery += " ADD dl_pmno VARCHAR(2) DEFAULT '' AFTER dl_pmchk, "
                MyQuery += " ADD dl_pmdate VARCHAR(20) DEFAULT '' AFTER dl_dcdate, "
                MyQuery += " ADD dl_pmuser VARCHAR(20) DEFAULT '' AFTER dl_dcuser, "
                MyQuery += " ADD dl_pmsign MEDIUMBLOB AFTER dl_dcsign, "
                MyQuery += " ADD dl_pmcert TEXT AFTER dl_dccert, "
                MyQuery += " ADD INDEX emrdlindex1 ( dl_saup, dl_weibgu, dl_chart, dl_yuhyung, dl_jinchal, dl_ymd, dl_tewonday, dl_gyobu, dl_dc ) "
                DB_EXECUTE(myCon, MyQuery, DbName)
            End If

            ' MySQL applies ADD clauses in order within one ALTER. That lets dl_pmmeonheo,
            ' dl_pmymd and dl_pmtime each be placed AFTER a column added earlier in the same
            ' statement.
            If FieldExist(DbName, tbName, "dl_pmname") = False Then 'DURList
                MyQuery = " ALTER TABLE " & tbName & " "
                MyQuery += " MODIFY dl_pmno VARCHAR(20) DEFAULT '', "
                MyQuery += " ADD dl_pmname VARCHAR(50) NOT NULL DEFAULT '' AFTER dl_pmno, "
                MyQuery += " ADD dl_pmmeonheo VARCHAR(10) DEFAULT '' AFTER dl_pmname, "
                MyQuery += " ADD dl_pmymd VARCHAR(8) NOT NULL DEFAULT '' AFTER dl_pmmeonheo, "
                MyQuery += " ADD dl_pmtime VARCHAR(6) NOT NULL DEFAULT '' AFTER dl_pmymd "

                DB_EXECUTE(myCon, MyQuery, DbName)
            End If

            ' This step relies on dl_pmtime, dl_pmdate, dl_pmuser, dl_pmsign and dl_pmcert
            ' existing, and the two earlier steps provide them.
            If FieldExist(DbName, tbName, "dl_pmreasoncd") = False Then '20231023 DURList
                MyQuery = " ALTER TABLE " & tbName & " "
                MyQuery += " ADD dl_pmreasoncd VARCHAR(50) NOT NULL DEFAULT '' AFTER dl_pmtime, "
                MyQuery += " ADD dl_pmreason TEXT AFTER dl_pmreasoncd, "
                MyQuery += " ADD dl_cadate VARCHAR(20) DEFAULT '' AFTER dl_pmdate, "
                MyQuery += " ADD dl_causer VARCHAR(20) DEFAULT '' AFTER dl_pmuser, "
                MyQuery += " ADD dl_casign MEDIUMBLOB AFTER dl_pmsign, "
                MyQuery += " ADD dl_cacert TEXT AFTER dl_pmcert "

                DB_EXECUTE(myCon, MyQuery, DbName)
            End If

            ' Adding dl_inout with DEFAULT '0' fills every existing row with '0'. The following
            ' UPDATE then backfills '1' for the listed dl_type codes. For example, a row with
            ' dl_type '05' ends with '1', while one with '02' keeps '0'.
            If FieldExist(DbName, tbName, "dl_inout") = False Then '20231023 DURList
                MyQuery = " ALTER TABLE " & tbName & " "
                MyQuery += " ADD dl_inout VARCHAR(1) NOT NULL DEFAULT '0' AFTER dl_ymd "

                DB_EXECUTE(myCon, MyQuery, DbName)
                MyQuery = " UPDATE durlist SET "
                MyQuery += " dl_inout = '1' "
                MyQuery += " WHERE dl_type IN ( '01', '05', '06', '08' )"
                DB_EXECUTE(myCon, MyQuery, DbName)
            End If

            ' These columns are positioned after dl_pmreason, which the dl_pmreasoncd step adds,
            ' so they cannot be added before that step has run.
            If FieldExist(DbName, tbName, "dl_orgprscpresdt") = False Then 'DURList
                MyQuery = " ALTER TABLE " & tbName & " "
                MyQuery += " ADD dl_orgprscpresdt VARCHAR(20) DEFAULT '' AFTER dl_pmreason, "
                MyQuery += " ADD dl_orgmprscgrantno VARCHAR(20) DEFAULT '' AFTER dl_orgprscpresdt, "
                MyQuery += " ADD dl_orgmrgno VARCHAR(20) DEFAULT '' AFTER dl_orgmprscgrantno "
                DB_EXECUTE(myCon, MyQuery, DbName)
            End If

            ' The old emr indexes are dropped only when IndexExist reports them, because a DROP
            ' INDEX on a missing index would make MySQL reject the whole ALTER. dl_computer has no
            ' AFTER clause, so it is appended at the end of the table. Being NOT NULL without a
            ' default, it takes the empty string in existing rows.
            If FieldExist(DbName, tbName, "dl_send") = False Then 'DURList
                MyQuery = " ALTER TABLE " & tbName & " "
                If IndexExist(DbName, tbName, "emrdlindex1 ") = True Then
                    MyQuery += " DROP INDEX emrdlindex1, "
                End If
                If IndexExist(DbName, tbName, "emrdlindex2 ") = True Then
                    MyQuery += " DROP INDEX emrdlindex2, "
                End If
                MyQuery += " ADD dl_send VARCHAR(1) NOT NULL DEFAULT '1' AFTER dl_ymd, "
                MyQuery += " ADD dl_computer VARCHAR(100) NOT NULL, "
                MyQuery += " ADD dl_etc6 VARCHAR(10) DEFAULT '', "
                MyQuery += " ADD dl_etc7 VARCHAR(255) DEFAULT '', "
                MyQuery += " ADD dl_etc8 VARCHAR(255) DEFAULT '', "
                MyQuery += " ADD dl_etc9 VARCHAR(255) DEFAULT '', "
                MyQuery += " ADD dl_etc10 VARCHAR(255) DEFAULT '', "
                MyQuery += " ADD INDEX dlindex1 ( dl_jrauto ), "
                MyQuery += " ADD INDEX dlindex2 ( dl_saup ), "
                MyQuery += " ADD INDEX dlindex3 ( dl_weibgu ), "
                MyQuery += " ADD INDEX dlindex4 ( dl_chart ), "
                MyQuery += " ADD INDEX dlindex5 ( dl_yuhyung ), "
                MyQuery += " ADD INDEX dlindex6 ( dl_jinchal ), "
                MyQuery += " ADD INDEX dlindex7 ( dl_ymd ), "
                MyQuery += " ADD INDEX dlindex8 ( dl_send ), "
                MyQuery += " ADD INDEX dlindex9 ( dl_type ), "
                MyQuery += " ADD INDEX dlindex10 ( dl_pmchk ), "
                MyQuery += " ADD INDEX dlindex11 ( dl_dc ) "
                DB_EXECUTE(myCon, MyQuery, DbName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same create-or-upgrade pattern for the reason-detail table. Its primary key pairs drl_dlauto
    ''' with drl_auto, so one drl_auto value may repeat under different drl_dlauto values but not
    ''' under the same one.
    ''' </summary>
    Private Sub DURReasonListCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim MyQuery As String = ""

        If _dataTable Is Nothing Then Exit Sub

        Dim dR() As DataRow = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))
        If dR.Length = 0 Then 'DURReasonList
            MyQuery = " CREATE TABLE " & tbName & " ( "
            ' drl_auto carries no AUTO_INCREMENT in the new layout, and the last upgrade step
            ' strips it from older tables. Inserting code must therefore supply the value itself.
            MyQuery += " drl_dlauto DOUBLE NOT NULL, "
            MyQuery += " drl_auto DOUBLE NOT NULL, "
            MyQuery += " drl_jyauto DOUBLE NOT NULL, "
            MyQuery += " drl_saup VARCHAR(2) NOT NULL, "
            MyQuery += " drl_weibgu VARCHAR(1) NOT NULL, "
            MyQuery += " drl_chart VARCHAR(8) NOT NULL, "
            MyQuery += " drl_yuhyung VARCHAR(2) NOT NULL, "
            MyQuery += " drl_jinchal VARCHAR(2) NOT NULL, "
            MyQuery += " drl_ymd VARCHAR(8) NOT NULL, "
            MyQuery += " drl_index INTEGER NOT NULL, "
            MyQuery += " drl_seq INTEGER NOT NULL, "
            MyQuery += " drl_ordernumber VARCHAR(30) NOT NULL, "
            MyQuery += " drl_yscode VARCHAR(20) NOT NULL, "
            MyQuery += " drl_ycode VARCHAR(9) NOT NULL, "
            MyQuery += " drl_ysmyung VARCHAR(255) DEFAULT '', "
            MyQuery += " drl_sungbun VARCHAR(9) NOT NULL, "
            MyQuery += " drl_sungname VARCHAR(255) DEFAULT '', "
            MyQuery += " drl_htoyak DOUBLE DEFAULT 0, "
            MyQuery += " drl_haesu INTEGER DEFAULT 0, "
            MyQuery += " drl_chongto INTEGER DEFAULT 0, "
            MyQuery += " drl_bigup VARCHAR(1) NOT NULL, "
            MyQuery += " drl_inout VARCHAR(1) NOT NULL, "
            MyQuery += " drl_type VARCHAR(2) DEFAULT '', "
            MyQuery += " drl_examtype VARCHAR(1) DEFAULT '', "
            MyQuery += " drl_level VARCHAR(1) DEFAULT '', "
            MyQuery += " drl_message TEXT, "
            MyQuery += " drl_notice TEXT, "
            MyQuery += " drl_reasoncd VARCHAR(10) DEFAULT '', "
            MyQuery += " drl_reason TEXT, "
            MyQuery += " drl_creasoncd VARCHAR(10) DEFAULT '', "
            MyQuery += " drl_creason TEXT, "
            MyQuery += " drl_cspcode VARCHAR(10) DEFAULT '', "
            MyQuery += " drl_dymd VARCHAR(8) DEFAULT '', "
            MyQuery += " drl_dtime VARCHAR(6) DEFAULT '', "
            MyQuery += " drl_dgyobu VARCHAR(20) DEFAULT '', "
            MyQuery += " drl_dyoyangkiho VARCHAR(8) DEFAULT '', "
            MyQuery += " drl_dhospital VARCHAR(100) DEFAULT '', "
            MyQuery += " drl_dhostel VARCHAR(20) DEFAULT '', "
            MyQuery += " drl_ddocname VARCHAR(50) DEFAULT '', "
            MyQuery += " drl_dmeonheo VARCHAR(10) DEFAULT '', "
            MyQuery += " drl_pymd VARCHAR(8) DEFAULT '', "
            MyQuery += " drl_ptime VARCHAR(6) DEFAULT '', "
            MyQuery += " drl_pyoyangkiho VARCHAR(8) DEFAULT '', "
            MyQuery += " drl_phospital VARCHAR(100) DEFAULT '', "
            MyQuery += " drl_phostel VARCHAR(20) DEFAULT '', "
            MyQuery += " drl_pdocname VARCHAR(50) DEFAULT '', "
            MyQuery += " drl_pmeonheo VARCHAR(10) DEFAULT '', "
            MyQuery += " drl_dyscode VARCHAR(9) NOT NULL, "
            MyQuery += " drl_dycode VARCHAR(9) NOT NULL, "
            MyQuery += " drl_dysmyung VARCHAR(255) DEFAULT '', "
            MyQuery += " drl_dsungbun VARCHAR(9) NOT NULL, "
            MyQuery += " drl_dsungname VARCHAR(255) DEFAULT '', "
            MyQuery += " drl_dhtoyak DOUBLE DEFAULT 0, "
            MyQuery += " drl_dhaesu INTEGER DEFAULT 0, "
            MyQuery += " drl_dchongto INTEGER DEFAULT 0, "
            MyQuery += " drl_dc VARCHAR(1) NOT NULL DEFAULT '0', "
            MyQuery += " drl_indate VARCHAR(20) DEFAULT '', "
            MyQuery += " drl_update VARCHAR(20) DEFAULT '', "
            MyQuery += " drl_dcdate VARCHAR(20) DEFAULT '', "
            MyQuery += " drl_inuser VARCHAR(20) DEFAULT '', "
            MyQuery += " drl_upuser VARCHAR(20) DEFAULT '', "
            MyQuery += " drl_dcuser VARCHAR(20) DEFAULT '', "
            MyQuery += " drl_insign MEDIUMBLOB, "
            MyQuery += " drl_upsign MEDIUMBLOB, "
            MyQuery += " drl_dcsign MEDIUMBLOB, "
            MyQuery += " drl_incert TEXT, "
            MyQuery += " drl_upcert TEXT, "
            MyQuery += " drl_dccert TEXT, "
            MyQuery += " drl_etc1 VARCHAR(255) DEFAULT '', "
            MyQuery += " drl_etc2 VARCHAR(255) DEFAULT '', "
            MyQuery += " drl_etc3 VARCHAR(255) DEFAULT '', "
            MyQuery += " drl_etc4 VARCHAR(255) DEFAULT '', "
            MyQuery += " drl_etc5 VARCHAR(255) DEFAULT '', "
            MyQuery += " PRIMARY KEY ( drl_dlauto, drl_auto ), "
            ' This eleven-column index covers the lookup columns from drl_saup through drl_dc. The
            ' drl_ordernumber upgrade adds the same index, so old and new tables end up with the
            ' same definition.
            MyQuery += " INDEX emrdrlindex1 ( drl_saup, drl_weibgu, drl_chart, drl_yuhyung, drl_jinchal, drl_ymd, drl_index, drl_seq, drl_ordernumber, drl_yscode, drl_dc ), "
            MyQuery += " INDEX emrdrlindex3 (drl_chart, drl_ordernumber, drl_yscode, drl_type, drl_level, drl_dc, drl_ymd), "
            MyQuery += " INDEX emrdrlindex04 ( drl_level, drl_reasoncd, drl_ymd ) ) "
            If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(MyQuery)
            DB_EXECUTE(myCon, MyQuery, DbName)
        Else
            ' This step names the table as DbName.tbName, while the other steps in this method use
            ' the bare tbName.
            If FieldExist(DbName, tbName, "drl_cspcode") = False Then 'DURReasonList
                MyQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                MyQuery += " ADD drl_cspcode VARCHAR(10) DEFAULT '' AFTER drl_creason "
                DB_EXECUTE(myCon, MyQuery, DbName)
            End If

            ' A missing drl_ordernumber marks the older layout. The ALTER swaps emrhdlindex1 for
            ' emrdrlindex1 and adds three NOT NULL columns without defaults, which take the empty
            ' string in existing rows. The statement needs emrhdlindex1 to exist, or it fails as a
            ' whole.
            If FieldExist(DbName, tbName, "drl_ordernumber") = False Then
                MyQuery = " ALTER TABLE " & tbName & " "
                MyQuery += " DROP INDEX emrhdlindex1, "
                MyQuery += " ADD drl_ordernumber VARCHAR(30) NOT NULL AFTER drl_seq, "
                MyQuery += " ADD drl_bigup VARCHAR(1) NOT NULL AFTER drl_chongto, "
                MyQuery += " ADD drl_inout VARCHAR(1) NOT NULL AFTER drl_bigup, "
                MyQuery += " ADD INDEX emrdrlindex1 ( drl_saup, drl_weibgu, drl_chart, drl_yuhyung, drl_jinchal, drl_ymd, drl_index, drl_seq, drl_ordernumber, drl_yscode, drl_dc ) "

                DB_EXECUTE(myCon, MyQuery, DbName)
            End If
            ' Any column type other than the one FieldTypeExist is asked about triggers the
            ' MODIFY. The check therefore re-fires on each call until drl_yscode reports as
            ' VARCHAR(20).
            If FieldTypeExist(DbName, tbName, "drl_yscode", "VARCHAR(20)") = False Then
                MyQuery = " ALTER TABLE " & tbName & " "
                MyQuery += " MODIFY drl_yscode VARCHAR(20) NOT NULL "
                DB_EXECUTE(myCon, MyQuery, DbName)
            End If

            '이상없음 2024-03-05
            If IndexExist(DbName, tbName, "emrdrlindex3") = False Then
                ' The next two steps add indexes that are part of the CREATE layout but may be
                ' absent on tables created earlier. Each runs only while its index is missing, so
                ' repeated calls do not try to add a duplicate.
                MyQuery = String.Format(" ALTER TABLE {0}", tbName)
                MyQuery += " ADD INDEX emrdrlindex3(drl_chart, drl_ordernumber, drl_yscode, drl_type, drl_level, drl_dc, drl_ymd) "
                DB_EXECUTE(myCon, MyQuery, DbName)
            End If

            If IndexExist(DbName, tbName, "emrdrlindex04  ") = False Then
                MyQuery = " ALTER TABLE " & tbName & " "
                MyQuery += " ADD INDEX emrdrlindex04 ( drl_level, drl_reasoncd, drl_ymd ) "
                DB_EXECUTE(myCon, MyQuery, DbName)
            End If

            ' MODIFY re-declares drl_auto as DOUBLE NOT NULL without AUTO_INCREMENT, which removes
            ' auto-increment while keeping the column type and its place in the primary key.
            If isAutoIncrementField(DbName, tbName, "drl_auto") = True Then '2024-09-26
                MyQuery = " 
      ALTER TABLE durreasonlist
      MODIFY drl_auto DOUBLE NOT NULL "
                DB_EXECUTE(myCon, MyQuery, DbName)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Creates or upgrades the medicine list table. Its primary key is ml_index plus ml_ycode plus
    ''' ml_ymd, so the same code can appear once per index value and date.
    ''' </summary>
    Private Sub MediListCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim MyQuery As String = ""

        If _dataTable Is Nothing Then Exit Sub

        Dim dR() As DataRow = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))
        If dR.Length = 0 Then 'MediList
            'ml_index 0-향정신성 1-수술일자기재수술, 2-완화의료특정항목, 3-치매결과기재약품
            MyQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            MyQuery += " ml_index VARCHAR(1) NOT NULL DEFAULT '0', "
            MyQuery += " ml_ycode VARCHAR(9) NOT NULL, "
            MyQuery += " ml_ymd VARCHAR(8) NOT NULL, "
            MyQuery += " ml_name VARCHAR(255) NOT NULL, "
            MyQuery += " ml_bunryu VARCHAR(3) NOT NULL, "
            MyQuery += " ml_bunryuname VARCHAR(255) NOT NULL, "
            MyQuery += " ml_sungbun VARCHAR(9) NOT NULL, "
            MyQuery += " ml_sungbunname VARCHAR(255) NOT NULL, "
            ' ml_eymd defaults to '99991231', both for new rows and for existing rows when the
            ' upgrade step adds the column.
            MyQuery += " ml_eymd VARCHAR(8) NOT NULL DEFAULT '99991231', "
            ' The etc columns are NOT NULL with no default. Under strict SQL mode, an INSERT that
            ' omits any of them fails.
            MyQuery += " ml_etc1 VARCHAR(255) NOT NULL, "
            MyQuery += " ml_etc2 VARCHAR(255) NOT NULL, "
            MyQuery += " ml_etc3 VARCHAR(255) NOT NULL, "
            MyQuery += " ml_etc4 VARCHAR(255) NOT NULL, "
            MyQuery += " ml_etc5 VARCHAR(255) NOT NULL, "
            MyQuery += " PRIMARY KEY ( ml_index, ml_ycode, ml_ymd )) "
            ' The hook runs before the COMMENT clause is appended, so it receives the CREATE text
            ' without the table comment.
            If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(MyQuery)
            MyQuery += " COMMENT = 'ml_index 0-향정신성 1-수술일자기재수술, 2-완화의료특정항목, 3-치매결과기재약품' "
            DB_EXECUTE(myCon, MyQuery, DbName)
        Else
            If FieldExist(DbName, tbName, "ml_eymd") = False Then 'MediList
                MyQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                MyQuery += " ADD ml_eymd VARCHAR(8) NOT NULL DEFAULT '99991231' AFTER ml_sungbunname "
                DB_EXECUTE(myCon, MyQuery, DbName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates or upgrades the login log table. Older tables go through up to three ALTER steps in
    ''' a fixed order, because the ll_status step rebuilds the primary key on ll_auto, which only
    ''' the step before it adds. A table lacking ll_aselect, ll_auto and ll_status gets all three
    ''' ALTERs in one call and ends with ll_auto as its only key column.
    ''' </summary>
    Private Sub LogInLogCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim MyQuery As String = ""

        If _dataTable Is Nothing Then Exit Sub

        Dim dR() As DataRow = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))
        If dR.Length = 0 Then
            MyQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            ' The vbLf prefixes only split the statement into lines; MySQL ignores the extra
            ' whitespace.
            MyQuery += vbLf + " ll_auto BIGINT NOT NULL AUTO_INCREMENT,  "
            MyQuery += vbLf + " ll_date VARCHAR(20) NOT NULL, "
            MyQuery += vbLf + " ll_user VARCHAR(20) NOT NULL, "
            MyQuery += vbLf + " ll_status VARCHAR(1) NOT NULL DEFAULT '0',  "
            MyQuery += vbLf + " ll_username VARCHAR(50) NOT NULL, "
            MyQuery += vbLf + " ll_password VARCHAR(50) NOT NULL, "
            MyQuery += vbLf + " ll_computer VARCHAR(100) NOT NULL, "
            MyQuery += vbLf + " ll_computerip VARCHAR(30) NOT NULL, "
            MyQuery += vbLf + " ll_program VARCHAR(255) NOT NULL, "
            MyQuery += vbLf + " ll_endDate VARCHAR(20) DEFAULT '', "
            MyQuery += vbLf + " ll_all VARCHAR(1) NOT NULL DEFAULT '0', "
            MyQuery += vbLf + " ll_aselect VARCHAR(1) NOT NULL DEFAULT '0', "
            MyQuery += vbLf + " ll_ainsert VARCHAR(1) NOT NULL DEFAULT '0', "
            MyQuery += vbLf + " ll_adelete VARCHAR(1) NOT NULL DEFAULT '0', "
            MyQuery += vbLf + " ll_aupdate VARCHAR(1) NOT NULL DEFAULT '0', "
            MyQuery += vbLf + " ll_aprint VARCHAR(1) NOT NULL DEFAULT '0', "
            MyQuery += vbLf + " ll_etc1 VARCHAR(255) NOT NULL, "
            MyQuery += vbLf + " ll_etc2 VARCHAR(255) NOT NULL, "
            MyQuery += vbLf + " ll_etc3 VARCHAR(255) NOT NULL, "
            MyQuery += vbLf + " ll_etc4 VARCHAR(255) NOT NULL, "
            MyQuery += vbLf + " ll_etc5 VARCHAR(255) NOT NULL, "
            MyQuery += vbLf + " PRIMARY KEY ( ll_auto ), "
            MyQuery += vbLf + " INDEX llindex1 ( ll_date ), "
            MyQuery += vbLf + " INDEX llindex2 ( ll_user ), "
            MyQuery += vbLf + " INDEX llindex3 ( ll_status ))  "
            ' As in the medicine list, the hook receives the statement before the COMMENT clause
            ' is appended.
            If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(MyQuery)
            MyQuery += " COMMENT = '로그인 로그' "
            DB_EXECUTE(myCon, MyQuery, DbName)
        Else
            ' This step needs ll_computer, ll_all, ll_ainsert, ll_adelete and ll_aupdate to exist
            ' already. The MODIFY clauses re-declare the existing flag columns as VARCHAR(1) NOT
            ' NULL DEFAULT '0', so they match the new ll_aselect and ll_aprint.
            If FieldExist(DbName, tbName, "ll_aselect") = False Then
                MyQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                MyQuery += vbLf + " ADD ll_computerip VARCHAR(30) NOT NULL AFTER ll_computer, "
                MyQuery += vbLf + " ADD ll_aselect VARCHAR(1) NOT NULL DEFAULT '0' AFTER ll_all, "
                MyQuery += vbLf + " ADD ll_aprint VARCHAR(1) NOT NULL DEFAULT '0' AFTER ll_aupdate, "
                MyQuery += vbLf + " MODIFY ll_all VARCHAR(1) NOT NULL DEFAULT '0', "
                MyQuery += vbLf + " MODIFY ll_ainsert VARCHAR(1) NOT NULL DEFAULT '0', "
                MyQuery += vbLf + " MODIFY ll_adelete VARCHAR(1) NOT NULL DEFAULT '0', "
                MyQuery += vbLf + " MODIFY ll_aupdate VARCHAR(1) NOT NULL DEFAULT '0' "
                DB_EXECUTE(myCon, MyQuery, DbName)
            End If

            ' MySQL requires an AUTO_INCREMENT column to be part of a key. Adding ll_auto and the
            ' new primary key that contains it in the same statement satisfies that rule. The DROP
            ' PRIMARY KEY clause needs the table to already have a primary key.
            If FieldExist(DbName, tbName, "ll_auto") = False Then '2021-10-06 LogInLog
                MyQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                MyQuery += vbLf + " DROP PRIMARY KEY, "
                MyQuery += vbLf + " ADD ll_auto DOUBLE NOT NULL AUTO_INCREMENT  FIRST, "
                MyQuery += vbLf + " ADD ll_endDate VARCHAR(20) DEFAULT '' AFTER ll_program, "
                MyQuery += vbLf + " ADD PRIMARY KEY( ll_auto, ll_date, ll_user) "
                DB_EXECUTE(myCon, MyQuery, DbName)
            End If

            ' The primary key is dropped and re-added within one statement, so ll_auto is never
            ' left unkeyed. Afterwards the key narrows from (ll_auto, ll_date, ll_user) to ll_auto
            ' alone, and ll_date and ll_user get their own indexes instead.
            If FieldExist(DbName, tbName, "ll_status") = False Then '2021-10-06 LogInLog
                MyQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                MyQuery += vbLf + " DROP PRIMARY KEY, "
                MyQuery += vbLf + " ADD ll_status VARCHAR(1) NOT NULL DEFAULT '0' AFTER ll_user, "
                MyQuery += vbLf + " ADD PRIMARY KEY( ll_auto), "
                MyQuery += vbLf + " ADD INDEX llindex1 ( ll_date ), "
                MyQuery += vbLf + " ADD INDEX llindex2 ( ll_user ), "
                MyQuery += vbLf + " ADD INDEX llindex3 ( ll_status )  "
                DB_EXECUTE(myCon, MyQuery, DbName)
            End If
        End If
    End Sub
End Class
