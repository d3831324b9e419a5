' Builds and runs MySQL DDL that creates or upgrades four tables of the clsConnection partial
' class, one method per table: gum, yk, endo and jd. Each method first looks up the database and
' table pair in the shared _dataTable. With no matching row it issues a full CREATE TABLE;
' otherwise it runs a fixed sequence of ALTER TABLE steps, each guarded by FieldExist,
' FieldTypeExist or IndexExist so that a step already applied is skipped. Every statement goes
' through DB_EXECUTE on the caller's connection together with DbName. The yk and jd create paths
' take their leading key column and primary key text from a Logs object.
Imports MySql.Data.MySqlClient

Partial Public Class clsConnection

    ''' <summary>
    ''' Creates the gum table when _dataTable has no entry for it; otherwise brings an existing
    ''' table up to the current column set through two independent guarded ALTER steps.
    ''' </summary>
    Private Sub GumHisCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim strSQL As String = ""

        ' Without the catalog table nothing can be decided, so the method issues no DDL at all and
        ' raises no error.
        If _dataTable Is Nothing Then
            Return
        End If

        ' The Then branch is empty on purpose. Zero matching rows means the table is not
        ' catalogued and control falls through to CREATE TABLE below; one or more rows selects the
        ' upgrade path.
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
        Else
            ' gum_auto stands for the whole batch: if it exists, every column in this statement is
            ' assumed present. The old primary key is dropped in the same statement because MySQL
            ' only accepts an AUTO_INCREMENT column that is a key, so gum_auto must become the
            ' primary key at once. This also means the existing table must already have a primary
            ' key to drop.
            If FieldExist(DbName, tbName, "gum_auto") = False Then
                strSQL = " ALTER TABLE " & DbName & "." & tbName & " "
                strSQL += " DROP PRIMARY KEY, "
                strSQL += " ADD gum_auto DOUBLE NOT NULL AUTO_INCREMENT FIRST, "
                strSQL += " ADD gum_sdate VARCHAR(25) DEFAULT '', "
                strSQL += " ADD gum_edate VARCHAR(25) DEFAULT '', "
                strSQL += " ADD gum_username VARCHAR(20) DEFAULT '', "
                strSQL += " ADD gum_etc4 VARCHAR(255) DEFAULT '', "
                strSQL += " ADD gum_etc5 VARCHAR(255) DEFAULT '', "
                strSQL += " ADD PRIMARY KEY ( gum_auto ), "
                ' Of the indexed columns, none are added by this statement, so gum_ym, gum_sde,
                ' gum_saup and the rest must already exist on the old table.
                strSQL += " ADD INDEX gumindex ( gum_ym, gum_sde, gum_saup, gum_weibgu, gum_gubun, gum_chasu, gum_chunggu ) "
                DB_EXECUTE(myCon, strSQL, DbName)
            End If

            ' This step is independent of the gum_auto step and runs on every call until
            ' FieldTypeExist reports gum_etc3 as Text, turning the column into TEXT.
            If FieldTypeExist(DbName, tbName, "gum_etc3", "Text") = False Then
                strSQL = " ALTER TABLE " & DbName & "." & tbName & " "
                strSQL += " MODIFY gum_etc3 TEXT "
                DB_EXECUTE(myCon, strSQL, DbName)
            End If
            ' Return keeps an already catalogued table from ever reaching the CREATE statement.
            Return
        End If

        ' IF NOT EXISTS makes this a no-op when the table exists but _dataTable did not list it;
        ' in that case none of the upgrade steps run on this call either.
        strSQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        strSQL += " gum_auto DOUBLE NOT NULL AUTO_INCREMENT, "
        strSQL += " gum_week VARCHAR(6) NOT NULL, "
        strSQL += " gum_ym VARCHAR(6) NOT NULL, "
        strSQL += " gum_sde VARCHAR(1) NOT NULL, "
        strSQL += " gum_weibgu VARCHAR(1) NOT NULL, "
        strSQL += " gum_gubun VARCHAR(1) NOT NULL, "
        strSQL += " gum_chasu VARCHAR(1) NOT NULL, "
        strSQL += " gum_chunggu VARCHAR(1) DEFAULT '', "
        strSQL += " gum_saup VARCHAR(2) DEFAULT '', "
        strSQL += " gum_yuhyung VARCHAR(2) DEFAULT '', "
        strSQL += " gum_symd VARCHAR(8) DEFAULT '', "
        strSQL += " gum_eymd VARCHAR(8) DEFAULT '', "
        strSQL += " gum_schart VARCHAR(8) DEFAULT '', "
        strSQL += " gum_echart VARCHAR(8) DEFAULT '', "
        strSQL += " gum_cnt INTEGER DEFAULT 0, "
        strSQL += " gum_ccnt INTEGER DEFAULT 0, "
        strSQL += " gum_rcnt INTEGER DEFAULT 0, "
        strSQL += " gum_ecnt INTEGER DEFAULT 0, "
        strSQL += " gum_juminchk VARCHAR(1) DEFAULT '', "
        strSQL += " gum_simchk VARCHAR(1) DEFAULT '', "
        strSQL += " gum_delchk VARCHAR(1) DEFAULT '', "
        strSQL += " gum_skchk VARCHAR(1) DEFAULT '', "
        strSQL += " gum_ymd VARCHAR(8) DEFAULT '', "
        strSQL += " gum_etc1 VARCHAR(255) DEFAULT '', "
        strSQL += " gum_etc2 VARCHAR(255) DEFAULT '', "
        strSQL += " gum_sdate VARCHAR(25) DEFAULT '', "
        strSQL += " gum_edate VARCHAR(25) DEFAULT '', "
        strSQL += " gum_username VARCHAR(20) DEFAULT '', "
        ' gum_etc3 is declared TEXT from the start, the same type the upgrade step converts older
        ' tables to.
        strSQL += " gum_etc3 TEXT, "
        strSQL += " gum_etc4 VARCHAR(255) DEFAULT '', "
        strSQL += " gum_etc5 VARCHAR(255) DEFAULT '', "
        strSQL += " PRIMARY KEY ( gum_auto ), "
        strSQL += " INDEX gumindex ( gum_ym, gum_sde, gum_weibgu, gum_gubun, gum_chasu, gum_chunggu, gum_saup )) "
        ' Only the create path passes its statement to AppendEngineQuery, and only when
        ' WSREC.DBEtc equals "4"; the ALTER statements above are executed without it.
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(strSQL)
        DB_EXECUTE(myCon, strSQL, DbName)
    End Sub

    ''' <summary>
    ''' Public entry for the yk table. Log reaches Logs only on the create path and has no effect on
    ''' the upgrade steps.
    ''' </summary>
    Public Sub YkCreate(myCon As MySqlConnection, DbName As String, tbName As String, Optional Log As Boolean = False)

        Dim strSQL As String = ""
        If _dataTable Is Nothing Then
            Return
        End If

        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
        Else
            ' yk_auto is the sentinel for this batch. yk_gubun is placed AFTER yk_auto within the
            ' same statement, which works because the clauses apply in order. As with the other
            ' tables, the existing primary key is dropped so the new AUTO_INCREMENT column can be
            ' the key.
            If FieldExist(DbName, tbName, "yk_auto") = False Then
                strSQL = " ALTER TABLE " & DbName & "." & tbName & " "
                strSQL += " DROP PRIMARY KEY,"
                strSQL += " ADD yk_auto BIGINT NOT NULL AUTO_INCREMENT FIRST, "
                strSQL += " ADD yk_gubun CHAR(1) NOT NULL AFTER yk_auto, "
                strSQL += " ADD yk_dc CHAR(1) DEFAULT '0', "
                strSQL += " ADD yk_canceldate VARCHAR(20) DEFAULT '', "
                strSQL += " ADD yk_dcdate VARCHAR(20) DEFAULT '', "
                strSQL += " ADD yk_canceluser VARCHAR(20) DEFAULT '', "
                strSQL += " ADD yk_dcuser VARCHAR(20) DEFAULT '', "
                strSQL += " ADD yk_incert TEXT, "
                strSQL += " ADD yk_cancelcert TEXT, "
                strSQL += " ADD yk_dccert TEXT, "
                strSQL += " ADD yk_etc4 VARCHAR(255) DEFAULT '', "
                strSQL += " ADD yk_etc5 VARCHAR(255) DEFAULT '', "
                strSQL += " ADD yk_etc6 VARCHAR(255) DEFAULT '', "
                strSQL += " ADD yk_etc7 VARCHAR(255) DEFAULT '', "
                strSQL += " ADD yk_etc8 VARCHAR(255) DEFAULT '', "
                strSQL += " ADD yk_etc9 VARCHAR(255) DEFAULT '', "
                strSQL += " ADD yk_etc10 VARCHAR(255) DEFAULT '', "
                strSQL += " ADD PRIMARY KEY ( yk_auto ), "
                ' ykindex names yk_chart, yk_yuhyung, yk_ykymd and yk_yktime, none of which this
                ' statement adds, so they must exist already.
                strSQL += " ADD INDEX ykindex ( yk_chart, yk_yuhyung, yk_ykymd, yk_yktime ) "

                DB_EXECUTE(myCon, strSQL, DbName)
            End If

            ' This step must follow the yk_auto step because the new column is positioned AFTER
            ' yk_auto.
            If FieldExist(DbName, tbName, "yk_chojin") = False Then
                strSQL = $" ALTER TABLE {DbName}.{tbName}
                                     ADD yk_chojin CHAR(1) DEFAULT '0' AFTER yk_auto "
                DB_EXECUTE(myCon, strSQL, DbName)
            End If

            ' One sentinel guards three contact columns, chained in clause order: yk_hptel after
            ' yk_yuhyung, yk_juso after yk_hptel, then yk_sebujuso after yk_juso.
            If FieldExist(DbName, tbName, "yk_hptel") = False Then
                strSQL = $" ALTER TABLE {DbName}.{tbName}
                                     ADD yk_hptel VARCHAR(15) NOT NULL AFTER yk_yuhyung,
                                     ADD yk_juso VARCHAR(255) NOT NULL AFTER yk_hptel,
                                     ADD yk_sebujuso VARCHAR(255) NOT NULL AFTER yk_juso "
                DB_EXECUTE(myCon, strSQL, DbName)
            End If

            ' Adds yk_rtf after yk_sayu and, in the same statement, changes yk_sayu to TEXT NOT
            ' NULL. A table that already has yk_rtf keeps whatever type yk_sayu currently has.
            If FieldExist(DbName, tbName, "yk_rtf") = False Then
                strSQL = $"
                ALTER TABLE {tbName}
                ADD COLUMN yk_rtf TEXT NOT NULL AFTER yk_sayu, 
                MODIFY COLUMN yk_sayu TEXT NOT NULL "
                DB_EXECUTE(myCon, strSQL, DbName)
            End If

            ' This step relies on the first yk step, since yk_dcuser and yk_etc10 are its anchors.
            ' Each following column is placed after the one before it: yk_upuser, yk_update, then
            ' yk_etc11 through yk_etc15.
            If FieldExist(DbName, tbName, "yk_upuser") = False Then
                strSQL = $" ALTER TABLE {DbName}.{tbName}
                                     ADD yk_upuser VARCHAR(20) DEFAULT '' AFTER yk_dcuser,
                                     ADD yk_update VARCHAR(20) DEFAULT '' AFTER yk_upuser,
                                     ADD yk_etc11 VARCHAR(255) AFTER yk_etc10, 
                                     ADD yk_etc12 VARCHAR(255) AFTER yk_etc11,
                                     ADD yk_etc13 VARCHAR(255) AFTER yk_etc12,
                                     ADD yk_etc14 VARCHAR(255) AFTER yk_etc13,
                                     ADD yk_etc15 VARCHAR(255) AFTER yk_etc14 "
                DB_EXECUTE(myCon, strSQL, DbName)
            End If

            ' This step is guarded by an index check rather than a column check, so ykindex2 is
            ' added even to tables that already have every column.
            If IndexExist(DbName, tbName, "ykindex2") = False Then
                strSQL = " ALTER TABLE " & DbName & "." & tbName & " "
                strSQL += " ADD INDEX ykindex2 ( yk_ykymd, yk_gubun ) "
                DB_EXECUTE(myCon, strSQL, DbName)
            End If
            Return
        End If

        ' The create path builds its column list around text from Logs. GetField comes first and
        ' is followed directly by yk_chojin, so its text must end with a comma. Unlike the other
        ' create paths, this statement has no IF NOT EXISTS, so MySQL rejects it when the table
        ' already exists.
        Dim logInfo As New Logs("yk", Log)
        strSQL = $"
        CREATE TABLE {tbName}( 
        {logInfo.GetField} "
        strSQL += " yk_chojin CHAR(1) DEFAULT '0', "
        strSQL += " yk_gubun CHAR(1) NOT NULL, "
        strSQL += " yk_chart VARCHAR(8) NOT NULL, "
        strSQL += " yk_yuhyung VARCHAR(2) NOT NULL, "
        strSQL += " yk_hptel VARCHAR(15) NOT NULL, "
        strSQL += " yk_juso VARCHAR(255) NOT NULL, "
        strSQL += " yk_sebujuso VARCHAR(255) NOT NULL, "
        strSQL += " yk_ykymd VARCHAR(8) NOT NULL, "
        strSQL += " yk_yktime VARCHAR(8) NOT NULL, "
        strSQL += " yk_suname VARCHAR(50) DEFAULT '', "
        strSQL += " yk_jumin VARCHAR(48) DEFAULT '', "
        strSQL += " yk_dymd VARCHAR(8) DEFAULT '', "
        strSQL += " yk_dtime VARCHAR(8) DEFAULT '', "
        strSQL += " yk_jinchal VARCHAR(2) DEFAULT '', "
        strSQL += " yk_ykname VARCHAR(10) DEFAULT '', "
        strSQL += " yk_sayucode VARCHAR(2) DEFAULT '', "
        strSQL += " yk_sayu TEXT NOT NULL, "
        strSQL += " yk_rtf TEXT NOT NULL, "
        strSQL += " yk_check VARCHAR(1) DEFAULT '', "
        strSQL += " yk_username VARCHAR(20) DEFAULT '', "
        strSQL += " yk_sayugubun VARCHAR(1) DEFAULT '', "
        strSQL += " yk_etc1 VARCHAR(100) DEFAULT '', "
        strSQL += " yk_etc2 VARCHAR(100) DEFAULT '', "
        strSQL += " yk_etc3 VARCHAR(100) DEFAULT '', "
        strSQL += " yk_dc CHAR(1) DEFAULT '0', "
        strSQL += " yk_canceldate VARCHAR(20) DEFAULT '', "
        strSQL += " yk_dcdate VARCHAR(20) DEFAULT '', "
        strSQL += " yk_canceluser VARCHAR(20) DEFAULT '', "
        strSQL += " yk_dcuser VARCHAR(20) DEFAULT '', "
        strSQL += " yk_upuser VARCHAR(20) DEFAULT '', "
        strSQL += " yk_update VARCHAR(20) DEFAULT '', "
        strSQL += " yk_incert TEXT, "
        strSQL += " yk_cancelcert TEXT, "
        strSQL += " yk_dccert TEXT, "
        strSQL += " yk_etc4 VARCHAR(255) DEFAULT '', "
        strSQL += " yk_etc5 VARCHAR(255) DEFAULT '', "
        strSQL += " yk_etc6 VARCHAR(255) DEFAULT '', "
        strSQL += " yk_etc7 VARCHAR(255) DEFAULT '', "
        strSQL += " yk_etc8 VARCHAR(255) DEFAULT '', "
        strSQL += " yk_etc9 VARCHAR(255) DEFAULT '', "
        strSQL += " yk_etc10 VARCHAR(255) DEFAULT '', "
        strSQL += " yk_etc11 VARCHAR(255) DEFAULT '', "
        strSQL += " yk_etc12 VARCHAR(255) DEFAULT '', "
        strSQL += " yk_etc13 VARCHAR(255) DEFAULT '', "
        strSQL += " yk_etc14 VARCHAR(255) DEFAULT '', "
        strSQL += " yk_etc15 VARCHAR(255) DEFAULT '', "
        ' GetPrimary is followed directly by an INDEX clause, so its text must also end with a
        ' separator.
        strSQL += $" {logInfo.GetPrimary} "
        strSQL += " INDEX ykindex ( yk_chart, yk_yuhyung, yk_ykymd, yk_yktime ), "
        ' A fresh table gets both ykindex and ykindex2 here, the same two indexes the upgrade path
        ' adds separately.
        strSQL += " INDEX ykindex2 ( yk_ykymd, yk_gubun ) ) "
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(strSQL)
        DB_EXECUTE(myCon, strSQL, DbName)
    End Sub

    ''' <summary>
    ''' Creates or upgrades the endo table. The keying pattern matches the gum table: a fixed
    ''' endo_auto primary key rather than text from Logs.
    ''' </summary>
    Private Sub ENDOCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim strSQL As String = ""
        If _dataTable Is Nothing Then
            Return
        End If

        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
        Else
            ' endo_auto is the sentinel for the batch. The primary key is replaced in the same
            ' statement because the new AUTO_INCREMENT column has to be a key. endo_ykauto is
            ' positioned right after endo_auto.
            If FieldExist(DbName, tbName, "endo_auto") = False Then
                strSQL = " ALTER TABLE " & DbName & "." & tbName & " "
                strSQL += " DROP PRIMARY KEY,"
                strSQL += " ADD endo_auto BIGINT NOT NULL AUTO_INCREMENT FIRST, "
                strSQL += " ADD endo_ykauto BIGINT NOT NULL AFTER endo_auto, "
                strSQL += " ADD endo_canceldate VARCHAR(20) DEFAULT '', "
                strSQL += " ADD endo_dcdate VARCHAR(20) DEFAULT '', "
                strSQL += " ADD endo_canceluser VARCHAR(20) DEFAULT '', "
                strSQL += " ADD endo_dcuser VARCHAR(20) DEFAULT '', "
                strSQL += " ADD endo_incert TEXT, "
                strSQL += " ADD endo_cancelcert TEXT, "
                strSQL += " ADD endo_dccert TEXT, "
                strSQL += " ADD endo_etc3 VARCHAR(255) DEFAULT '', "
                strSQL += " ADD endo_etc4 VARCHAR(255) DEFAULT '', "
                strSQL += " ADD endo_etc5 VARCHAR(255) DEFAULT '', "
                strSQL += " ADD endo_etc6 VARCHAR(255) DEFAULT '', "
                strSQL += " ADD endo_etc7 VARCHAR(255) DEFAULT '', "
                strSQL += " ADD endo_etc8 VARCHAR(255) DEFAULT '', "
                strSQL += " ADD endo_etc9 VARCHAR(255) DEFAULT '', "
                strSQL += " ADD endo_etc10 VARCHAR(255) DEFAULT '', "
                strSQL += " ADD PRIMARY KEY ( endo_auto ), "
                strSQL += " ADD INDEX enodindex ( endo_chart, endo_yuhyung, endo_ykymd, endo_yktime ) "
                DB_EXECUTE(myCon, strSQL, DbName)
            End If

            ' This step depends on the endo_auto step because endo_gubun is placed AFTER
            ' endo_ykauto, which that step adds.
            If FieldExist(DbName, tbName, "endo_gubun") = False Then
                strSQL = " ALTER TABLE " & DbName & "." & tbName & " "
                strSQL += " ADD endo_gubun VARCHAR(10) AFTER endo_ykauto "
                DB_EXECUTE(myCon, strSQL, DbName)
            End If
            Return
        End If

        ' The create statement already declares endo_gubun and the other upgrade columns, so a
        ' newly created table needs none of the ALTER steps once it is catalogued.
        strSQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        strSQL += " endo_auto BIGINT NOT NULL AUTO_INCREMENT, "
        strSQL += " endo_ykauto BIGINT NOT NULL, "
        strSQL += " endo_gubun VARCHAR(10), "
        strSQL += " endo_chart VARCHAR(8) NOT NULL, "
        strSQL += " endo_yuhyung VARCHAR(2) NOT NULL, "
        strSQL += " endo_ykymd VARCHAR(8) NOT NULL, "
        strSQL += " endo_yktime VARCHAR(8) NOT NULL, "
        strSQL += " endo_suname VARCHAR(50) DEFAULT '', "
        strSQL += " endo_jumin VARCHAR(48) DEFAULT '', "
        strSQL += " endo_dymd VARCHAR(8) DEFAULT '', "
        strSQL += " endo_dtime VARCHAR(8) DEFAULT '', "
        strSQL += " endo_jinchal VARCHAR(2) DEFAULT '', "
        strSQL += " endo_ykname VARCHAR(10) DEFAULT '', "
        strSQL += " endo_sayu VARCHAR(50) DEFAULT '', "
        strSQL += " endo_check VARCHAR(1) DEFAULT '', "
        strSQL += " endo_weibgu VARCHAR(1) DEFAULT '', "
        strSQL += " endo_username VARCHAR(20) DEFAULT '', "
        strSQL += " endo_etc1 VARCHAR(60) DEFAULT '', "
        strSQL += " endo_etc2 VARCHAR(60) DEFAULT '', "
        strSQL += " endo_canceldate VARCHAR(20) DEFAULT '', "
        strSQL += " endo_dcdate VARCHAR(20) DEFAULT '', "
        strSQL += " endo_canceluser VARCHAR(20) DEFAULT '', "
        strSQL += " endo_dcuser VARCHAR(20) DEFAULT '', "
        strSQL += " endo_incert TEXT, "
        strSQL += " endo_cancelcert TEXT, "
        strSQL += " endo_dccert TEXT, "
        strSQL += " endo_etc3 VARCHAR(255) DEFAULT '', "
        strSQL += " endo_etc4 VARCHAR(255) DEFAULT '', "
        strSQL += " endo_etc5 VARCHAR(255) DEFAULT '', "
        strSQL += " endo_etc6 VARCHAR(255) DEFAULT '', "
        strSQL += " endo_etc7 VARCHAR(255) DEFAULT '', "
        strSQL += " endo_etc8 VARCHAR(255) DEFAULT '', "
        strSQL += " endo_etc9 VARCHAR(255) DEFAULT '', "
        strSQL += " endo_etc10 VARCHAR(255) DEFAULT '', "
        strSQL += " PRIMARY KEY ( endo_auto ), "
        strSQL += " INDEX endoindex  ( endo_chart, endo_yuhyung, endo_ykymd, endo_yktime )) "
        ' As in the other methods, only the CREATE text is handed to AppendEngineQuery, and only
        ' when WSREC.DBEtc equals "4".
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(strSQL)
        DB_EXECUTE(myCon, strSQL, DbName)
    End Sub

    ''' <summary>
    ''' Public entry for the jd table. It has the longest upgrade chain: the column steps build on
    ''' each other in order through AFTER anchors, and the primary key is swapped near the end.
    ''' </summary>
    Public Sub JdCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim strSQL As String = ""
        If _dataTable Is Nothing Then
            Return
        End If

        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
        Else
            ' jd_indate stands for this whole batch of 17 columns. Unlike the other tables, this
            ' first step leaves the primary key untouched.
            If FieldExist(DbName, tbName, "jd_indate") = False Then
                strSQL = " ALTER TABLE " & DbName & "." & tbName & " "
                strSQL += " ADD jd_med VARCHAR(1) DEFAULT '0', "
                strSQL += " ADD jd_inj VARCHAR(1) DEFAULT '0', "
                strSQL += " ADD jd_lab VARCHAR(1) DEFAULT '0', "
                strSQL += " ADD jd_pt VARCHAR(1) DEFAULT '0', "
                strSQL += " ADD jd_xray VARCHAR(1) DEFAULT '0', "
                strSQL += " ADD jd_indate VARCHAR(20) DEFAULT '', "
                strSQL += " ADD jd_update VARCHAR(20) DEFAULT '', "
                strSQL += " ADD jd_dcdate VARCHAR(20) DEFAULT '', "
                strSQL += " ADD jd_upuser VARCHAR(20) DEFAULT '', "
                strSQL += " ADD jd_dcuser VARCHAR(20) DEFAULT '', "
                strSQL += " ADD jd_etc4 VARCHAR(25) DEFAULT '', "
                strSQL += " ADD jd_etc5 VARCHAR(25) DEFAULT '', "
                strSQL += " ADD jd_etc6 VARCHAR(25) DEFAULT '', "
                strSQL += " ADD jd_etc7 VARCHAR(25) DEFAULT '', "
                strSQL += " ADD jd_etc8 VARCHAR(25) DEFAULT '', "
                strSQL += " ADD jd_etc9 VARCHAR(25) DEFAULT '', "
                strSQL += " ADD jd_etc10 VARCHAR(25) DEFAULT '' "
                DB_EXECUTE(myCon, strSQL, DbName)
            End If

            ' This step depends on the previous one, which supplies the jd_dcuser and jd_etc10
            ' anchors. jd_etc12 to jd_etc15 have no AFTER clause and go to the end of the table.
            If FieldExist(DbName, tbName, "jd_qualify") = False Then
                strSQL = " ALTER TABLE " & DbName & "." & tbName & " "
                strSQL += " ADD COLUMN jd_qualify VARCHAR(1) NOT NULL AFTER jd_dcuser, "
                strSQL += " ADD COLUMN jd_revisit VARCHAR(1) NOT NULL AFTER jd_qualify, "
                strSQL += " ADD COLUMN jd_etc11 VARCHAR(25) NOT NULL AFTER jd_etc10, "
                strSQL += " ADD COLUMN jd_etc12 VARCHAR(25) NOT NULL, "
                strSQL += " ADD COLUMN jd_etc13 VARCHAR(25) NOT NULL, "
                strSQL += " ADD COLUMN jd_etc14 VARCHAR(25) NOT NULL, "
                strSQL += " ADD COLUMN jd_etc15 VARCHAR(25) NOT NULL "
                DB_EXECUTE(myCon, strSQL, DbName)
            End If

            ' Widens jd_etc9 from the 25 characters used in the first step to 50. The step repeats
            ' on every call until FieldTypeExist matches VARCHAR(50).
            If FieldTypeExist(DbName, tbName, "jd_etc9", "VARCHAR(50)") = False Then
                strSQL = " ALTER TABLE " & DbName & "." & tbName & " "
                strSQL += " MODIFY jd_etc9 VARCHAR(50) NOT NULL "
                DB_EXECUTE(myCon, strSQL, DbName)
            End If

            ' Besides the five consultation columns, this statement adds two indexes. Both start
            ' with jd_consultation and jd_ymd and differ only in the third column, jd_jinchal
            ' versus jd_fromjinchal.
            If FieldExist(DbName, tbName, "jd_consultation") = False Then
                strSQL = $"
                            ALTER TABLE {tbName}            
                            ADD COLUMN jd_consultation VARCHAR(1) NOT NULL,
                            ADD COLUMN jd_status VARCHAR(1) NOT NULL,
                            ADD COLUMN jd_fromjinchal VARCHAR(2) NOT NULL,
                            ADD COLUMN jd_request TEXT NOT NULL,
                            ADD COLUMN jd_consult TEXT NOT NULL,            
                            ADD INDEX jdconsultindex01(jd_consultation, jd_ymd, jd_jinchal),
                            ADD INDEX jdconsultindex02(jd_consultation, jd_ymd, jd_fromjinchal)"

                DB_EXECUTE(myCon, strSQL, DbName)
            End If

            ' jd_etc16 is anchored AFTER jd_consult, so the consultation step must have run first.
            If FieldExist(DbName, tbName, "jd_etc16") = False Then
                strSQL = " ALTER TABLE " & DbName & "." & tbName & " "
                strSQL += " ADD COLUMN jd_etc16 VARCHAR(25) NOT NULL AFTER jd_consult, "
                strSQL += " ADD COLUMN jd_etc17 VARCHAR(25) NOT NULL, "
                strSQL += " ADD COLUMN jd_etc18 VARCHAR(25) NOT NULL, "
                strSQL += " ADD COLUMN jd_etc19 VARCHAR(25) NOT NULL, "
                strSQL += " ADD COLUMN jd_etc20 VARCHAR(25) NOT NULL "
                DB_EXECUTE(myCon, strSQL, DbName)
            End If

            ' jd_ddnonftf is anchored AFTER jd_etc20 from the preceding step; the other two
            ' columns are appended at the end.
            If FieldExist(DbName, tbName, "jd_ddnonftf") = False Then
                strSQL = " ALTER TABLE " & DbName & "." & tbName & " "
                strSQL += " ADD COLUMN jd_ddnonftf VARCHAR(1) NOT NULL AFTER jd_etc20, "
                strSQL += " ADD COLUMN jd_ddpay VARCHAR(20) NOT NULL, "
                strSQL += " ADD COLUMN jd_ddjincomplete VARCHAR(1) NOT NULL "
                DB_EXECUTE(myCon, strSQL, DbName)
            End If

            ' Continues the chain from jd_ddjincomplete. Each added column is placed after the
            ' previous one: jd_chojae1, then jd_etc21 through jd_etc25.
            If FieldExist(DbName, tbName, "jd_chojae1") = False Then
                strSQL = $" ALTER TABLE {DbName & "." & tbName} 
                         ADD jd_chojae1 VARCHAR(2) DEFAULT '' AFTER jd_ddjincomplete, 
                         ADD jd_etc21 VARCHAR(25) NOT NULL AFTER jd_chojae1,
                         ADD jd_etc22 VARCHAR(25) NOT NULL AFTER jd_etc21,
                         ADD jd_etc23 VARCHAR(25) NOT NULL AFTER jd_etc22,
                         ADD jd_etc24 VARCHAR(25) NOT NULL AFTER jd_etc23,
                         ADD jd_etc25 VARCHAR(25) NOT NULL AFTER jd_etc24 "
                DB_EXECUTE(myCon, strSQL, DbName)
            End If

            ' This step runs after all the column steps above. It adds jd_auto as the first
            ' column, drops the old primary key and makes jd_auto the key in one statement,
            ' because MySQL will not accept an AUTO_INCREMENT column that is not a key.
            If FieldExist(DbName, tbName, "jd_auto") = False Then
                strSQL = $" 
                ALTER TABLE {tbName} 
                ADD COLUMN jd_auto BIGINT NOT NULL AUTO_INCREMENT FIRST,
                DROP PRIMARY KEY,
                ADD PRIMARY KEY (jd_auto),
                ADD INDEX jdindex01(jd_ymd, jd_time, jd_chart, jd_jinchal) "
                DB_EXECUTE(myCon, strSQL, DbName)
            End If

            ' jd_gubun is anchored after jd_chymd, a column of the original table rather than of
            ' any step above.
            If FieldExist(DbName, tbName, "jd_gubun") = False Then
                strSQL = $"
                ALTER TABLE {tbName}
                ADD COLUMN jd_gubun VARCHAR(20) NOT NULL AFTER jd_chymd"
                DB_EXECUTE(myCon, strSQL, DbName)
            End If
            Return
        End If

        ' The null-conditional call makes a Nothing DbName compare as False instead of throwing.
        ' Lowering first means, for example, "CS2002LOG" also gives True.
        Dim isLogDb As Boolean = DbName?.ToLower() = "cs2002log"
        ' Logs receives the jd prefix and the flag computed above, and supplies the leading key
        ' column and primary key text for the statement below.
        Dim logInfo As New Logs("jd", isLogDb)
        ' Every column the ALTER steps add, from jd_med through jd_etc25, is declared here
        ' directly, so a fresh table skips those steps once it is catalogued. The GetField and
        ' GetPrimary text must each end with a comma, since a column and an INDEX clause follow
        ' them.
        strSQL = $" 
                CREATE TABLE IF NOT EXISTS {DbName}.{tbName} (
                {logInfo.GetField}                
                jd_ymd VARCHAR(8) NOT NULL,
                jd_time VARCHAR(8) NOT NULL,
                jd_chart VARCHAR(8) NOT NULL,
                jd_jinchal VARCHAR(2) NOT NULL,
                jd_saup VARCHAR(2) DEFAULT '',
                jd_check VARCHAR(1) DEFAULT '',
                jd_suname VARCHAR(50) DEFAULT '',
                jd_jumin VARCHAR(48) DEFAULT '',
                jd_sex VARCHAR(1) DEFAULT '',
                jd_nai VARCHAR(6) DEFAULT '',
                jd_boryu VARCHAR(1) DEFAULT '',
                jd_yuhyung VARCHAR(2) DEFAULT '',
                jd_chymd VARCHAR(8) DEFAULT '',
                jd_gubun VARCHAR(20) NOT NULL,
                jd_sayu VARCHAR(50) DEFAULT '',
                jd_username VARCHAR(20) DEFAULT '',
                jd_er VARCHAR(1) DEFAULT '',
                jd_chojae VARCHAR(2) DEFAULT '',
                jd_gongsang VARCHAR(1) DEFAULT '',
                jd_yewe VARCHAR(2) DEFAULT '',
                jd_etc1 VARCHAR(100) DEFAULT '',
                jd_etc2 VARCHAR(100) DEFAULT '',
                jd_etc3 VARCHAR(100) DEFAULT '',
                jd_med VARCHAR(1) DEFAULT '0',
                jd_inj VARCHAR(1) DEFAULT '0',
                jd_lab VARCHAR(1) DEFAULT '0',
                jd_pt VARCHAR(1) DEFAULT '0',
                jd_xray VARCHAR(1) DEFAULT '0',
                jd_indate VARCHAR(20) DEFAULT '',
                jd_update VARCHAR(20) DEFAULT '',
                jd_dcdate VARCHAR(20) DEFAULT '',
                jd_upuser VARCHAR(20) DEFAULT '',
                jd_dcuser VARCHAR(20) DEFAULT '',
                jd_qualify VARCHAR(1) NOT NULL,
                jd_revisit VARCHAR(1) NOT NULL,
                jd_etc4 VARCHAR(25) DEFAULT '',
                jd_etc5 VARCHAR(25) DEFAULT '',
                jd_etc6 VARCHAR(25) DEFAULT '',
                jd_etc7 VARCHAR(25) DEFAULT '',
                jd_etc8 VARCHAR(25) DEFAULT '',
                jd_etc9 VARCHAR(50) DEFAULT '',
                jd_etc10 VARCHAR(25) DEFAULT '',
                jd_etc11 VARCHAR(25) DEFAULT '',
                jd_etc12 VARCHAR(25) DEFAULT '',
                jd_etc13 VARCHAR(25) DEFAULT '',
                jd_etc14 VARCHAR(25) DEFAULT '',
                jd_etc15 VARCHAR(25) DEFAULT '', 
                jd_consultation VARCHAR(1) NOT NULL,
                jd_status VARCHAR(1) NOT NULL,
                jd_fromjinchal VARCHAR(2) NOT NULL,
                jd_request TEXT NOT NULL,
                jd_consult TEXT NOT NULL,
                jd_etc16 VARCHAR(25) NOT NULL,
                jd_etc17 VARCHAR(25) NOT NULL,
                jd_etc18 VARCHAR(25) NOT NULL,
                jd_etc19 VARCHAR(25) NOT NULL,
                jd_etc20 VARCHAR(25) NOT NULL,
                jd_ddnonftf VARCHAR(1) NOT NULL,
                jd_ddpay VARCHAR(20) NOT NULL,
                jd_ddjincomplete VARCHAR(1),
                jd_chojae1 VARCHAR(2) DEFAULT '', 
                jd_etc21 VARCHAR(25) NOT NULL,
                jd_etc22 VARCHAR(25) NOT NULL,
                jd_etc23 VARCHAR(25) NOT NULL,
                jd_etc24 VARCHAR(25) NOT NULL,
                jd_etc25 VARCHAR(25) NOT NULL,
                {logInfo.GetPrimary}
                INDEX JdIndex ( jd_chart, jd_ymd, jd_time ),
                INDEX jdindex01(jd_ymd, jd_time, jd_chart, jd_jinchal),
                INDEX jdconsultindex01(jd_consultation, jd_ymd, jd_jinchal),
                INDEX jdconsultindex02(jd_consultation, jd_ymd, jd_fromjinchal)
                                 ) "
        ' AppendEngineQuery is applied only to this CREATE text; none of the jd ALTER statements
        ' are passed to it.
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(strSQL)
        DB_EXECUTE(myCon, strSQL, DbName)
    End Sub


End Class
