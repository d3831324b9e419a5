' Keeps three MySQL table layouts in step with the program: a wide jy_ order-line table and two
' versions of a kb_ table keyed by the same visit fields. Each create method first looks for the
' database and table name in the in-memory catalog _dataTable. A table found there is brought
' forward with guarded ALTER statements and the method returns. A table not found there is built
' whole with CREATE TABLE IF NOT EXISTS. The kb_ upgrade adds a kb_jrauto column and then calls
' kbAlter, which fills that column for each visit group with the jr_auto value that jrAutoSeek
' finds in the matching jr table.
Imports MySql.Data.MySqlClient
Imports pelnodexVarSetup

Partial Public Class clsConnection


    '2010.09.13
    ''' <summary>
    ''' TM_JUMSU [test]
    ''' </summary>
    Public Sub JiCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SQL As String = ""

        ' With no catalog loaded the method cannot tell whether to create or upgrade, so it does
        ' nothing at all.
        If _dataTable Is Nothing Then Exit Sub

        ' The filter matches the database column against DbName and the table-name column against
        ' tbName exactly. Any row found means the table already exists, and the method takes the
        ' upgrade branch.
        Dim dr() As DataRow = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))
        '2010.09.13
        If dr.Length = 0 Then

        Else

            ' Each upgrade block below tests one marker column. When that column is absent, the
            ' block adds its whole batch in one ALTER, so a batch is applied together or not at
            ' all, and rerunning the method on an upgraded table issues nothing. This batch also
            ' drops emrjyindex1 and re-adds it under the same name with the column list the create
            ' path uses.
            If FieldExist(DbName, tbName, "jy_dc") = False Then
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                SQL = SQL & " DROP INDEX emrjyindex1, "
                SQL = SQL & " ADD jy_dc VARCHAR(1) NOT NULL DEFAULT '0', "

                SQL = SQL & " ADD jy_orderday VARCHAR(20) DEFAULT '', "
                SQL = SQL & " ADD jy_orderchongto INTEGER DEFAULT 0, "

                SQL = SQL & " ADD jy_tewonyak VARCHAR(1) DEFAULT '0', "

                SQL = SQL & " ADD jy_docdate VARCHAR(20) DEFAULT '', "
                SQL = SQL & " ADD jy_dcdate VARCHAR(20) DEFAULT '', "
                SQL = SQL & " ADD jy_pudate VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD jy_actdate VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD jy_docuser VARCHAR(20) DEFAULT '', "
                SQL = SQL & " ADD jy_upuser VARCHAR(20) DEFAULT '', "
                SQL = SQL & " ADD jy_dcuser VARCHAR(20) DEFAULT '', "
                SQL = SQL & " ADD jy_puuser VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD jy_actuser VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD jy_insign MEDIUMBLOB, "
                SQL = SQL & " ADD jy_docsign MEDIUMBLOB, "
                SQL = SQL & " ADD jy_upsign MEDIUMBLOB, "
                SQL = SQL & " ADD jy_dcsign MEDIUMBLOB, "
                SQL = SQL & " ADD jy_pusign MEDIUMBLOB, "
                SQL = SQL & " ADD jy_actsign MEDIUMBLOB, "
                SQL = SQL & " ADD jy_incert TEXT, "
                SQL = SQL & " ADD jy_doccert TEXT, "
                SQL = SQL & " ADD jy_upcert TEXT, "
                SQL = SQL & " ADD jy_dccert TEXT, "
                SQL = SQL & " ADD jy_pucert TEXT, "
                SQL = SQL & " ADD jy_actcert TEXT, "
                SQL = SQL & " ADD INDEX emrjyindex1 ( jy_yscode, jy_chart, jy_ymd, jy_dd, jy_jrauto, jy_hcode, jy_mcode, jy_gu, jy_wecode ) "

                DB_EXECUTE(myCon, SQL, DbName)
            End If

            ' This check is by index name rather than by column, so a table that already has
            ' jy_milto but lacks the index still gets emrjyindex3.
            If IndexExist(DbName, tbName, "emrjyindex3") = False Then
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                SQL = SQL & " ADD INDEX emrjyindex3 ( jy_jrauto, jy_milto ) "

                DB_EXECUTE(myCon, SQL, DbName)
            End If

            ' Only jy_ordernumber is probed here; jy_durnumber is added in the same statement and
            ' is not checked on its own.
            If FieldExist(DbName, tbName, "jy_ordernumber") = False Then
                SQL = " ALTER TABLE " & tbName & " "
                SQL = SQL & " ADD jy_ordernumber VARCHAR(30) DEFAULT '', "
                SQL = SQL & " ADD jy_durnumber VARCHAR(20) DEFAULT '' "

                DB_EXECUTE(myCon, SQL, DbName)
            End If

            ' Rows already in the table receive the declared default 0 when this column is added.
            If FieldExist(DbName, tbName, "jy_daycnt") = False Then
                SQL = " ALTER TABLE " & tbName & " "
                SQL = SQL & " ADD COLUMN jy_daycnt int(11) NOT NULL DEFAULT 0 "

                DB_EXECUTE(myCon, SQL, DbName)
            End If

            ' jy_changeorder stands for all eight columns of this batch; none of the others is
            ' checked separately.
            If FieldExist(DbName, tbName, "jy_changeorder") = False Then
                SQL = " ALTER TABLE " & tbName & " "
                SQL = SQL & " ADD jy_changeorder CHAR(1) DEFAULT '0', "
                SQL = SQL & " ADD jy_notpulv CHAR(1) DEFAULT '0', "
                SQL = SQL & " ADD jy_onotpulv CHAR(1) DEFAULT '0', "
                SQL = SQL & " ADD jy_etc21 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD jy_etc22 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD jy_etc23 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD jy_etc24 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD jy_etc25 VARCHAR(255) DEFAULT '' "

                DB_EXECUTE(myCon, SQL, DbName)
            End If

            ' FieldTypeExist compares jy_dpcode against VARCHAR(5). When they differ, CHANGE keeps
            ' each column name and resets the type of both jy_dpcode and jy_odpcode, so jy_odpcode
            ' follows whatever state jy_dpcode is in.
            If FieldTypeExist(DbName, tbName, "jy_dpcode", "VARCHAR(5)") = False Then
                SQL = " ALTER TABLE " & tbName
                SQL = SQL & " CHANGE jy_dpcode jy_dpcode VARCHAR(5) DEFAULT '', "
                SQL = SQL & " CHANGE jy_odpcode jy_odpcode VARCHAR(5) DEFAULT '' "

                DB_EXECUTE(myCon, SQL, DbName)
            End If

            ' This runs whenever the stored type is anything other than VARCHAR(20), whether
            ' narrower or wider.
            If FieldTypeExist(DbName, tbName, "jy_yscode", "VARCHAR(20)") = False Then
                SQL = " ALTER TABLE " & tbName & " "
                SQL &= " MODIFY jy_yscode VARCHAR(20) NOT NULL "

                DB_EXECUTE(myCon, SQL, DbName)
            End If

            If FieldExist(DbName, tbName, "jy_bubcode") = False Then
                ' AFTER jy_jcode places jy_bubcode where the create statement lists it, right
                ' behind jy_jcode, so upgraded and new tables share that column order. jy_jcode
                ' must already exist for this statement to succeed.
                SQL = $"
                            ALTER TABLE {tbName}
                            ADD COLUMN jy_bubcode VARCHAR(2) NOT NULL AFTER jy_jcode,
                            ADD COLUMN jy_etc26 VARCHAR(50) NOT NULL,
                            ADD COLUMN jy_etc27 VARCHAR(50) NOT NULL,
                            ADD COLUMN jy_etc28 VARCHAR(50) NOT NULL,
                            ADD COLUMN jy_etc29 VARCHAR(50) NOT NULL,
                            ADD COLUMN jy_etc30 VARCHAR(50) NOT NULL"

                DB_EXECUTE(myCon, SQL, DbName)
            End If

            ' jy_jgubun has its own block, so tables that already had jy_bubcode still get this
            ' column.
            If FieldExist(DbName, tbName, "jy_jgubun") = False Then
                SQL = $"
                            ALTER TABLE {tbName}
                            ADD COLUMN jy_jgubun VARCHAR(10) NOT NULL"

                DB_EXECUTE(myCon, SQL, DbName)
            End If

            ' AFTER jy_orderchongto depends on the jy_dc batch above having run first, because
            ' that batch adds jy_orderchongto. Moving this block ahead of it would fail on tables
            ' that still lack both columns.
            If FieldExist(DbName, tbName, "jy_ordercount") = False Then
                SQL = $"
                ALTER TABLE {tbName}
                ADD COLUMN jy_ordercount INTEGER NOT NULL AFTER jy_orderchongto "

                DB_EXECUTE(myCon, SQL, DbName)
            End If

            ' jy_kind marks the batch that also adds ten time, check and user column triples,
            ' jy_time1 through jy_user10, all in one statement.
            If FieldExist(DbName, tbName, "jy_kind") = False Then
                SQL = $"
                ALTER TABLE {tbName}
                ADD COLUMN jy_kind VARCHAR(1) NOT NULL,
                ADD COLUMN jy_time1 VARCHAR(4) NOT NULL,
                ADD COLUMN jy_chk1 VARCHAR(1) NOT NULL,
                ADD COLUMN jy_user1 VARCHAR(10) NOT NULL,
                ADD COLUMN jy_time2 VARCHAR(4) NOT NULL,
                ADD COLUMN jy_chk2 VARCHAR(1) NOT NULL,
                ADD COLUMN jy_user2 VARCHAR(10) NOT NULL,
                ADD COLUMN jy_time3 VARCHAR(4) NOT NULL,
                ADD COLUMN jy_chk3 VARCHAR(1) NOT NULL,
                ADD COLUMN jy_user3 VARCHAR(10) NOT NULL,
                ADD COLUMN jy_time4 VARCHAR(4) NOT NULL,
                ADD COLUMN jy_chk4 VARCHAR(1) NOT NULL,
                ADD COLUMN jy_user4 VARCHAR(10) NOT NULL,
                ADD COLUMN jy_time5 VARCHAR(4) NOT NULL,
                ADD COLUMN jy_chk5 VARCHAR(1) NOT NULL,
                ADD COLUMN jy_user5 VARCHAR(10) NOT NULL,
                ADD COLUMN jy_time6 VARCHAR(4) NOT NULL,
                ADD COLUMN jy_chk6 VARCHAR(1) NOT NULL,
                ADD COLUMN jy_user6 VARCHAR(10) NOT NULL,
                ADD COLUMN jy_time7 VARCHAR(4) NOT NULL,
                ADD COLUMN jy_chk7 VARCHAR(1) NOT NULL,
                ADD COLUMN jy_user7 VARCHAR(10) NOT NULL,
                ADD COLUMN jy_time8 VARCHAR(4) NOT NULL,
                ADD COLUMN jy_chk8 VARCHAR(1) NOT NULL,
                ADD COLUMN jy_user8 VARCHAR(10) NOT NULL,
                ADD COLUMN jy_time9 VARCHAR(4) NOT NULL,
                ADD COLUMN jy_chk9 VARCHAR(1) NOT NULL,
                ADD COLUMN jy_user9 VARCHAR(10) NOT NULL,
                ADD COLUMN jy_time10 VARCHAR(4) NOT NULL,
                ADD COLUMN jy_chk10 VARCHAR(1) NOT NULL,
                ADD COLUMN jy_user10 VARCHAR(10) NOT NULL"

                DB_EXECUTE(myCon, SQL, DbName)

            End If

            ' The upgrade path ends here and never falls through to CREATE TABLE.
            Exit Sub
        End If

        ' Reached only when the catalog has no row for this table. The column list already holds
        ' every column the upgrade blocks add, with jy_ordercount after jy_orderchongto and
        ' jy_bubcode after jy_jcode, so a new table needs none of the ALTERs above.
        SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        SQL = SQL & " jy_auto BIGINT NOT NULL AUTO_INCREMENT, "
        SQL = SQL & " jy_oauto BIGINT DEFAULT 0, "
        SQL = SQL & " jy_jrauto BIGINT DEFAULT 0, "
        SQL = SQL & " jy_saup VARCHAR(2) NOT NULL, "
        SQL = SQL & " jy_weibgu VARCHAR(1) NOT NULL, "
        SQL = SQL & " jy_chart VARCHAR(8) NOT NULL, "
        SQL = SQL & " jy_yuhyung VARCHAR(2) NOT NULL, "
        SQL = SQL & " jy_jinchal VARCHAR(2) NOT NULL, "
        SQL = SQL & " jy_dd VARCHAR(2) NOT NULL, "
        SQL = SQL & " jy_ymd VARCHAR(8) NOT NULL, "
        SQL = SQL & " jy_dup INTEGER NOT NULL, "
        SQL = SQL & " jy_mcauto BIGINT DEFAULT 0, "
        SQL = SQL & " jy_yscode VARCHAR(20) DEFAULT '', "
        SQL = SQL & " jy_myung VARCHAR(255) DEFAULT '', "
        SQL = SQL & " jy_gu VARCHAR(1) DEFAULT '', "
        SQL = SQL & " jy_wecode VARCHAR(2) DEFAULT '', "
        SQL = SQL & " jy_hcode VARCHAR(2) DEFAULT '', "
        SQL = SQL & " jy_mcode VARCHAR(2) DEFAULT '', "
        SQL = SQL & " jy_danga DOUBLE DEFAULT 0, "
        SQL = SQL & " jy_jumsu DOUBLE DEFAULT 0, "
        SQL = SQL & " jy_ilto DOUBLE DEFAULT 0, "
        SQL = SQL & " jy_haesu INTEGER DEFAULT 0, "
        SQL = SQL & " jy_chongto INTEGER DEFAULT 0, "
        SQL = SQL & " jy_htoyak DOUBLE DEFAULT 0, "
        SQL = SQL & " jy_yongbup VARCHAR(100) DEFAULT '', "
        SQL = SQL & " jy_simya VARCHAR(1) DEFAULT '', "
        SQL = SQL & " jy_extendcode VARCHAR(150) DEFAULT '', "
        SQL = SQL & " jy_gyobu INTEGER DEFAULT 0, "
        SQL = SQL & " jy_kumak DOUBLE DEFAULT 0, "
        SQL = SQL & " jy_gumymd VARCHAR(8) DEFAULT '', "
        SQL = SQL & " jy_changeymd VARCHAR(8) DEFAULT '', "
        SQL = SQL & " jy_gschk VARCHAR(1) DEFAULT '', "
        SQL = SQL & " jy_username VARCHAR(20) DEFAULT '', "
        SQL = SQL & " jy_giwang VARCHAR(1) DEFAULT '0', "
        SQL = SQL & " jy_dpgubun VARCHAR(2) DEFAULT '', "
        SQL = SQL & " jy_dpcode VARCHAR(5) DEFAULT '', "
        SQL = SQL & " jy_sutakkiho VARCHAR(8) DEFAULT '', "
        SQL = SQL & " jy_send VARCHAR(1) DEFAULT '', "
        SQL = SQL & " jy_bcode VARCHAR(2) DEFAULT '', "
        SQL = SQL & " jy_jcode VARCHAR(2) DEFAULT '', "
        SQL = SQL & " jy_bubcode VARCHAR(2) NOT NULL, "
        SQL = SQL & " jy_chamgo VARCHAR(255) DEFAULT '', "
        SQL = SQL & " jy_bs VARCHAR(1) DEFAULT '0', "
        SQL = SQL & " jy_rilto DOUBLE DEFAULT 0, "
        SQL = SQL & " jy_milto DOUBLE DEFAULT 0, "
        SQL = SQL & " jy_lilto DOUBLE DEFAULT 0, "
        SQL = SQL & " jy_dilto DOUBLE DEFAULT 0, "
        SQL = SQL & " jy_bilto DOUBLE DEFAULT 0, "
        SQL = SQL & " jy_ybchasu VARCHAR(20) DEFAULT '', "
        SQL = SQL & " jy_etc1 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " jy_etc2 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " jy_etc3 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " jy_etc4 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " jy_etc5 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " jy_ogu VARCHAR(1) DEFAULT '', "
        SQL = SQL & " jy_owecode VARCHAR(2) DEFAULT '', "
        SQL = SQL & " jy_oilto DOUBLE DEFAULT 0, "
        SQL = SQL & " jy_ohaesu INTEGER DEFAULT 0, "
        SQL = SQL & " jy_ochongto INTEGER DEFAULT 0, "
        SQL = SQL & " jy_oyongbup VARCHAR(100) DEFAULT '', "
        SQL = SQL & " jy_osimya VARCHAR(1) DEFAULT '', "
        SQL = SQL & " jy_ogonghyu VARCHAR(1) DEFAULT '', "
        SQL = SQL & " jy_ostat VARCHAR(1) DEFAULT '', "
        SQL = SQL & " jy_ogschk VARCHAR(1) DEFAULT '', "
        SQL = SQL & " jy_oextendcode VARCHAR(150) DEFAULT '', "
        SQL = SQL & " jy_ochamgo VARCHAR(255) DEFAULT '', "
        SQL = SQL & " jy_ogiwang VARCHAR(1) DEFAULT '0', "
        SQL = SQL & " jy_odpgubun VARCHAR(2) DEFAULT '', "
        SQL = SQL & " jy_odpcode VARCHAR(5) DEFAULT '', "
        SQL = SQL & " jy_osend VARCHAR(1) DEFAULT '', "
        SQL = SQL & " jy_changed VARCHAR(1) DEFAULT '', "
        SQL = SQL & " jy_etc6 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " jy_etc7 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " jy_etc8 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " jy_etc9 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " jy_etc10 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " jy_etc11 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " jy_etc12 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " jy_etc13 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " jy_etc14 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " jy_etc15 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " jy_etc16 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " jy_etc17 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " jy_etc18 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " jy_etc19 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " jy_etc20 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " jy_daycnt int(11) NOT NULL DEFAULT 0, "
        SQL = SQL & " jy_dc VARCHAR(1) NOT NULL DEFAULT '0', "
        SQL = SQL & " jy_orderday VARCHAR(20) DEFAULT '', "
        ' vbCrLf only splits the text; MySQL reads it as whitespace between the two column
        ' definitions.
        SQL = SQL & " jy_orderchongto INTEGER DEFAULT 0, " & vbCrLf & "jy_ordercount INTEGER NOT NULL, "
        SQL = SQL & " jy_tewonyak VARCHAR(1) DEFAULT '0', "
        SQL = SQL & " jy_docdate VARCHAR(20) DEFAULT '', "
        SQL = SQL & " jy_dcdate VARCHAR(20) DEFAULT '', "
        SQL = SQL & " jy_pudate VARCHAR(255) DEFAULT '', "
        SQL = SQL & " jy_actdate VARCHAR(255) DEFAULT '', "
        SQL = SQL & " jy_docuser VARCHAR(20) DEFAULT '', "
        SQL = SQL & " jy_upuser VARCHAR(20) DEFAULT '', "
        SQL = SQL & " jy_dcuser VARCHAR(20) DEFAULT '', "
        SQL = SQL & " jy_puuser VARCHAR(255) DEFAULT '', "
        SQL = SQL & " jy_actuser VARCHAR(255) DEFAULT '', "
        SQL = SQL & " jy_insign MEDIUMBLOB, "
        SQL = SQL & " jy_docsign MEDIUMBLOB, "
        SQL = SQL & " jy_upsign MEDIUMBLOB, "
        SQL = SQL & " jy_dcsign MEDIUMBLOB, "
        SQL = SQL & " jy_pusign MEDIUMBLOB, "
        SQL = SQL & " jy_actsign MEDIUMBLOB, "
        SQL = SQL & " jy_incert TEXT, "
        SQL = SQL & " jy_doccert TEXT, "
        SQL = SQL & " jy_upcert TEXT, "
        SQL = SQL & " jy_dccert TEXT, "
        SQL = SQL & " jy_pucert TEXT, "
        SQL = SQL & " jy_actcert TEXT, "
        SQL = SQL & " jy_ordernumber VARCHAR(30) DEFAULT '', "
        SQL = SQL & " jy_durnumber VARCHAR(20) DEFAULT '', "
        SQL = SQL & " jy_changeorder CHAR(1) DEFAULT '0', "
        SQL = SQL & " jy_notpulv CHAR(1) DEFAULT '0', "
        SQL = SQL & " jy_onotpulv CHAR(1) DEFAULT '0', "
        SQL = SQL & " jy_etc21 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " jy_etc22 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " jy_etc23 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " jy_etc24 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " jy_etc25 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " jy_etc26 VARCHAR(50) NOT NULL, "
        SQL = SQL & " jy_etc27 VARCHAR(50) NOT NULL, "
        SQL = SQL & " jy_etc28 VARCHAR(50) NOT NULL, "
        SQL = SQL & " jy_etc29 VARCHAR(50) NOT NULL, "
        ' The last piece ends with a comma so that the key and index clauses appended next
        ' complete the column list.
        SQL = SQL & " jy_etc30 VARCHAR(50) NOT NULL," & vbCrLf &
            "jy_jgubun VARCHAR(10) NOT NULL," & vbCrLf &
            "jy_kind VARCHAR(1) NOT NULL," & vbCrLf &
            "jy_time1 VARCHAR(4) NOT NULL," & vbCrLf &
            "jy_chk1 VARCHAR(1) NOT NULL," & vbCrLf &
            "jy_user1 VARCHAR(10) NOT NULL," & vbCrLf &
            "jy_time2 VARCHAR(4) NOT NULL," & vbCrLf &
            "jy_chk2 VARCHAR(1) NOT NULL," & vbCrLf &
            "jy_user2 VARCHAR(10) NOT NULL," & vbCrLf &
            "jy_time3 VARCHAR(4) NOT NULL," & vbCrLf &
            "jy_chk3 VARCHAR(1) NOT NULL," & vbCrLf &
            "jy_user3 VARCHAR(10) NOT NULL," & vbCrLf &
            "jy_time4 VARCHAR(4) NOT NULL," & vbCrLf &
            "jy_chk4 VARCHAR(1) NOT NULL," & vbCrLf &
            "jy_user4 VARCHAR(10) NOT NULL," & vbCrLf &
            "jy_time5 VARCHAR(4) NOT NULL," & vbCrLf &
            "jy_chk5 VARCHAR(1) NOT NULL," & vbCrLf &
            "jy_user5 VARCHAR(10) NOT NULL," & vbCrLf &
            "jy_time6 VARCHAR(4) NOT NULL," & vbCrLf &
            "jy_chk6 VARCHAR(1) NOT NULL," & vbCrLf &
            "jy_user6 VARCHAR(10) NOT NULL," & vbCrLf &
            "jy_time7 VARCHAR(4) NOT NULL," & vbCrLf &
            "jy_chk7 VARCHAR(1) NOT NULL," & vbCrLf &
            "jy_user7 VARCHAR(10) NOT NULL," & vbCrLf &
            "jy_time8 VARCHAR(4) NOT NULL," & vbCrLf &
            "jy_chk8 VARCHAR(1) NOT NULL," & vbCrLf &
            "jy_user8 VARCHAR(10) NOT NULL," & vbCrLf &
            "jy_time9 VARCHAR(4) NOT NULL," & vbCrLf &
            "jy_chk9 VARCHAR(1) NOT NULL," & vbCrLf &
            "jy_user9 VARCHAR(10) NOT NULL," & vbCrLf &
            "jy_time10 VARCHAR(4) NOT NULL," & vbCrLf &
            "jy_chk10 VARCHAR(1) NOT NULL," & vbCrLf &
            "jy_user10 VARCHAR(10) NOT NULL,"
        ' jy_auto, filled by AUTO_INCREMENT, is the only primary-key column.
        SQL = SQL & " PRIMARY KEY ( jy_auto ), "
        ' emrjyindex leads with jy_chart and jy_ymd, while emrjyindex1 leads with jy_yscode and
        ' emrjyindex3 with jy_jrauto. The last two carry the same names the upgrade branch checks
        ' for or rebuilds.
        SQL = SQL & " INDEX emrjyindex  ( jy_chart, jy_ymd, jy_dd, jy_jrauto, jy_saup, jy_weibgu, jy_yuhyung, jy_jinchal, jy_auto, jy_oauto, jy_dup, jy_yscode, jy_dc ), "
        SQL = SQL & " INDEX emrjyindex1 ( jy_yscode, jy_chart, jy_ymd, jy_dd, jy_jrauto, jy_hcode, jy_mcode, jy_gu, jy_wecode ), "
        SQL = SQL & " INDEX emrjyindex3 ( jy_jrauto, jy_milto )) "

        ' When WSREC.DBEtc is "4", the CREATE text is also passed to
        ' _dbEngineService.AppendEngineQuery before it runs here. The ALTER statements of the
        ' upgrade path are not passed on this way.
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(SQL)

        DB_EXECUTE(myCon, SQL, DbName)
    End Sub


    ''' <summary>
    ''' Creates a kb_ table only. When the catalog already lists the table, the method returns
    ''' without any upgrade, unlike KbCreate. The isLog flag goes straight to the Logs helper.
    ''' </summary>
    Public Sub NewKbCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String, Optional ByVal isLog As Boolean = False)

        Dim SQL As String = ""

        If _dataTable Is Nothing Then Exit Sub

        Dim dr() As DataRow = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))
        '2010.09.13
        If dr.Length = 0 Then

        Else
            ' An existing table is left exactly as it is.
            Exit Sub
        End If

        ' Logs is built with the kb prefix. Its GetField_NonText text is placed before kb_jrauto
        ' and its GetPrimary text before the index clause, so this table's key is supplied there
        ' rather than written in this method.
        Dim DbLog = New Logs("kb", isLog)


        ' Compared with KbCreate, kb_jrauto is not named in any key here, and several code columns
        ' are CHAR(2) instead of VARCHAR(2). The index is called kbindex and covers seven columns
        ' rather than kb_ymd alone.
        SQL = $" 
            CREATE TABLE IF NOT EXISTS {DbName}.{tbName} (  
            {DbLog.GetField_NonText}       
            kb_jrauto DOUBLE NOT NULL,
            kb_saup VARCHAR(2) NOT NULL,
            kb_weibgu CHAR(2) NOT NULL,
            kb_chart VARCHAR(8) NOT NULL,
            kb_yuhyung CHAR(2) NOT NULL,
            kb_jinchal CHAR(2) NOT NULL,
            kb_dd CHAR(2) NOT NULL,
            kb_ymd VARCHAR(8) NOT NULL,
            kb_gyobu INTEGER NOT NULL,
            kb_gigan INTEGER DEFAULT 0,
            kb_chongto INTEGER DEFAULT 0,
            kb_indate VARCHAR(20) DEFAULT '',
            kb_etc1 VARCHAR(255) DEFAULT '',
            kb_etc2 VARCHAR(255) DEFAULT '',
            kb_etc3 VARCHAR(255) DEFAULT '',
            kb_etc4 VARCHAR(255) DEFAULT '',
            kb_etc5 VARCHAR(255) DEFAULT '',
           {DbLog.GetPrimary}    
            INDEX kbindex (kb_saup, kb_weibgu, kb_chart, kb_yuhyung, kb_jinchal, kb_ymd, kb_gyobu)) "

        ' The same DBEtc "4" rule applies: the CREATE text is handed on before it runs.
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(SQL)

        DB_EXECUTE(myCon, SQL, DbName)


    End Sub
    ''' <summary>
    ''' Creates or upgrades a kb_ table whose primary key spans kb_jrauto plus seven visit fields.
    ''' An existing table is upgraded only when it lacks kb_jrauto. In that case the old primary key
    ''' is replaced by the wider one, and kbAlter then fills the new column.
    ''' </summary>
    Public Sub KbCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim SQL As String = ""

        If _dataTable Is Nothing Then Exit Sub

        Dim dr() As DataRow = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))
        '2010.09.13
        If dr.Length = 0 Then

        Else


            ' kb_jrauto is the only marker here; once it is present, the table counts as current
            ' and nothing else is checked.
            If FieldExist(DbName, tbName, "kb_jrauto") = False Then
                SQL = " ALTER TABLE " & tbName & " "
                ' Dropping and re-adding the primary key inside one ALTER lets the key change
                ' shape in a single statement.
                SQL = SQL & " DROP PRIMARY KEY, "

                ' FIRST puts kb_jrauto at the front of the column list, where the create statement
                ' also declares it. The column is NOT NULL with no default, so pre-existing rows
                ' hold 0, which is the value kbAlter searches for.
                SQL = SQL & " ADD kb_jrauto DOUBLE NOT NULL FIRST, "

                SQL = SQL & " ADD kb_indate VARCHAR(20) DEFAULT '', "
                SQL = SQL & " ADD kb_etc1 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD kb_etc2 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD kb_etc3 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD kb_etc4 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD kb_etc5 VARCHAR(255) DEFAULT '', "

                ' Right after this statement every old row has kb_jrauto 0, so until kbAlter runs,
                ' rows are told apart only by the seven older key columns.
                SQL = SQL & " ADD PRIMARY KEY ( kb_jrauto, kb_saup, kb_weibgu, kb_chart, kb_yuhyung, kb_jinchal, kb_ymd, kb_gyobu ) "

                ' The ALTER runs first and kbAlter second; kbAlter reads and writes the kb_jrauto
                ' column that this statement creates.
                DB_EXECUTE(myCon, SQL, DbName)

                '2015.05.07
                kbAlter(myCon, tbName, DbName)
            End If

            ' An existing table never reaches CREATE TABLE.
            Exit Sub
        End If

        ' A table created here keys on the same columns as a table upgraded above.
        SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "

        ' kb_jrauto is declared first here too, matching the FIRST placement used by the upgrade.
        SQL = SQL & " kb_jrauto DOUBLE NOT NULL, "

        SQL = SQL & " kb_saup VARCHAR(2) NOT NULL, "
        SQL = SQL & " kb_weibgu VARCHAR(2) NOT NULL, "
        SQL = SQL & " kb_chart VARCHAR(8) NOT NULL, "
        SQL = SQL & " kb_yuhyung VARCHAR(2) NOT NULL, "
        SQL = SQL & " kb_jinchal VARCHAR(2) NOT NULL, "
        SQL = SQL & " kb_dd VARCHAR(2) NOT NULL, "
        SQL = SQL & " kb_ymd VARCHAR(8) NOT NULL, "
        SQL = SQL & " kb_gyobu INTEGER NOT NULL, "
        SQL = SQL & " kb_gigan INTEGER DEFAULT 0, "
        SQL = SQL & " kb_chongto INTEGER DEFAULT 0, "

        SQL = SQL & " kb_indate VARCHAR(20) DEFAULT '', "
        SQL = SQL & " kb_etc1 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " kb_etc2 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " kb_etc3 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " kb_etc4 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " kb_etc5 VARCHAR(255) DEFAULT '', "

        SQL = SQL & " PRIMARY KEY ( kb_jrauto, kb_saup, kb_weibgu, kb_chart, kb_yuhyung, kb_jinchal, kb_ymd, kb_gyobu ), "
        ' emrkbindex on kb_ymd is made only by this create path; the upgrade branch does not add
        ' it.
        SQL = SQL & " INDEX emrkbindex ( kb_ymd )) "

        ' As in the other create methods, the CREATE text is handed to the engine service only
        ' when DBEtc is "4".
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(SQL)


        DB_EXECUTE(myCon, SQL, DbName)

    End Sub

    '//2015.05.07
    Private Sub kbAlter(ByVal myCon As MySqlConnection, ByVal tbName As String, ByVal DbName As String)
        ' Back-fills kb_jrauto for rows still at 0. It reads each distinct visit group, looks up
        ' that group's jr_auto with jrAutoSeek, and writes the value into every row of the group.
        Dim dT As DataTable
        Dim strSQL As String
        Dim jrTbl As String
        ' The jr table name comes from the kb table name. An 8-character name keeps its characters
        ' from the third onward behind "jr", so kb202401 gives jr202401. Any other length keeps
        ' characters from the fourth onward behind "cjr", so ckb202401 gives cjr202401.
        If Len(tbName) = 8 Then
            jrTbl = "jr" & Mid(tbName, 3)
        Else
            jrTbl = "cjr" & Mid(tbName, 4)
        End If

        ' Grouping on the six fields returns one row per visit group, so the lookup and update
        ' below run once per group rather than once per row.
        strSQL = " SELECT kb_saup, kb_weibgu, kb_chart, kb_yuhyung, kb_jinchal, kb_ymd FROM " & tbName & " "
        strSQL = strSQL & " WHERE kb_jrauto = 0 "
        strSQL = strSQL & " GROUP BY kb_saup, kb_weibgu, kb_chart, kb_yuhyung, kb_jinchal, kb_ymd "

        dT = DB_SELECT(myCon, strSQL, DbName)
        ' With no rows left at 0, the method returns without running any lookup or update.
        If dT.Rows.Count = 0 Then
            dT = Nothing
            Exit Sub
        End If

        Dim dblJrAuto As Double
        Dim jSaup As String
        Dim jWeibgu As String
        Dim jChart As String
        Dim jYuhyung As String
        Dim jJinchal As String
        Dim jYmd As String
        Dim updSQL As String

        For Each ROW As DataRow In dT.Rows

            ' Concatenating with "" turns a DBNull field into an empty string before Trim, so a
            ' null value is looked up and matched as ''.
            jSaup = Trim(ROW.Item("kb_saup") & "")
            jWeibgu = Trim(ROW.Item("kb_weibgu") & "")
            jChart = Trim(ROW.Item("kb_chart") & "")
            jYuhyung = Trim(ROW.Item("kb_yuhyung") & "")
            jJinchal = Trim(ROW.Item("kb_jinchal") & "")
            jYmd = Trim(ROW.Item("kb_ymd") & "")

            ' A group with no matching jr row gets 0 back, so its rows keep kb_jrauto 0.
            dblJrAuto = jrAutoSeek(myCon, DbName, jrTbl, jSaup, jWeibgu, jChart, jYuhyung, jJinchal, jYmd)


            ' The update is limited only by the six group fields, so it sets kb_jrauto on every
            ' row of the group, whatever that row's current value. Field values are escaped with
            ' MySqlHelper.EscapeString, while the table name is inserted as given.
            updSQL = " UPDATE " & tbName & " SET "
            updSQL = updSQL & " kb_jrauto = " & dblJrAuto & " "
            updSQL = updSQL & " WHERE kb_saup = '" & MySqlHelper.EscapeString(jSaup) & "' "
            updSQL = updSQL & " AND kb_weibgu = '" & MySqlHelper.EscapeString(jWeibgu) & "' "
            updSQL = updSQL & " AND kb_chart = '" & MySqlHelper.EscapeString(jChart) & "' "
            updSQL = updSQL & " AND kb_yuhyung = '" & MySqlHelper.EscapeString(jYuhyung) & "' "
            updSQL = updSQL & " AND kb_jinchal = '" & MySqlHelper.EscapeString(jJinchal) & "' "
            updSQL = updSQL & " AND kb_ymd = '" & MySqlHelper.EscapeString(jYmd) & "' "

            DB_EXECUTE(myCon, updSQL, DbName)
        Next

    End Sub

    Private Function jrAutoSeek(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal jrTbl As String, ByVal Saup As String,
                                ByVal Weibgu As String, ByVal Chart As String, ByVal Yuhyung As String, ByVal Jinchal As String, ByVal Ymd As String) As Double

        ' Returns the jr_auto of a jrTbl row whose six visit fields equal the given values and
        ' whose jr_dc is not '1'. When several rows qualify, the first row MySQL returns is used,
        ' since the query has no ORDER BY. When none qualify, the result is 0.
        Dim dT As DataTable
        Dim strSQL As String

        strSQL = " SELECT jr_auto FROM " & jrTbl & " "
        strSQL = strSQL & " WHERE jr_saup = '" & MySqlHelper.EscapeString(Saup) & "' "
        strSQL = strSQL & " AND jr_weibgu = '" & MySqlHelper.EscapeString(Weibgu) & "' "
        strSQL = strSQL & " AND jr_chart = '" & MySqlHelper.EscapeString(Chart) & "' "
        strSQL = strSQL & " AND jr_yuhyung = '" & MySqlHelper.EscapeString(Yuhyung) & "' "
        strSQL = strSQL & " AND jr_jinchal = '" & MySqlHelper.EscapeString(Jinchal) & "' "
        strSQL = strSQL & " AND jr_ymd = '" & MySqlHelper.EscapeString(Ymd) & "' "
        ' Rows whose jr_dc is '1' are never chosen.
        strSQL &= " AND jr_dc <> '1' "

        dT = DB_SELECT(myCon, strSQL, DbName)
        ' An empty result maps to 0, the same value the unfilled kb_jrauto rows already hold.
        If dT.Rows.Count = 0 Then
            Return 0
        End If

        ' CDbl converts the first row's jr_auto, and kbAlter writes the result directly into its
        ' UPDATE text.
        Return CDbl(dT.Rows(0).Item("jr_auto"))

    End Function

End Class
