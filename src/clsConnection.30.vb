' Creates six related MySQL tables, numbered 0501 to 0506, whose primary keys grow from one table
' to the next. Each Create method first checks the shared _dataTable of known tables. If the table
' is not listed, the method builds a CREATE TABLE statement. If it is listed, the method either
' stops or, for 0502, 0503 and 0504, adds any columns that are missing. Before any statement is
' executed with DB_EXECUTE, it is also handed to _dbEngineService.AppendEngineQuery when
' WSREC.DBEtc is "4". Tables are created only when their creator runs, so the caller controls the
' order.
Imports MySql.Data.MySqlClient

Partial Public Class clsConnection


    ''' <summary>
    ''' Creates the 0501 table only. When the table is already listed, this method exits and runs no
    ''' schema changes, unlike the 0502 to 0504 creators.
    ''' </summary>
    Private Sub F0501Create(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim szSQL As String = ""
        ' With no table list loaded, nothing is created or altered. The same guard opens all six
        ' methods, so a missing list skips every schema step in this class.
        If _dataTable Is Nothing Then Exit Sub
        ' The filter is built by interpolation. For DbName "a" and tbName "b" it reads 데이터베이스 =
        ' 'a' AND 테이블명 = 'b'. Zero matching rows means the table is treated as new and the method
        ' falls through to CREATE. Any match goes to the Else branch, which here just exits.
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
        Else
            Exit Sub
        End If

        ' IF NOT EXISTS makes the statement a no-op when the table exists but the list did not
        ' show it. In that case nothing else in this method changes the table.
        szSQL = " CREATE TABLE IF NOT EXISTS " & DbName + "." & tbName + " ( "
        szSQL += " f0501_jchasu VARCHAR(8) NOT NULL, "
        szSQL += " f0501_tymd VARCHAR(8) NOT NULL, "
        szSQL += " f0501_jupsuno VARCHAR(8) NOT NULL, "
        szSQL += " f0501_chilyun VARCHAR(3) NOT NULL, "
        szSQL += " f0501_version VARCHAR(3) DEFAULT '', "
        szSQL += " f0501_seosik VARCHAR(4) DEFAULT '', "
        szSQL += " f0501_yoyangkiho VARCHAR(8) DEFAULT '', "
        szSQL += " f0501_jiwoncode VARCHAR(2) DEFAULT '', "
        szSQL += " f0501_simsachasu VARCHAR(8) DEFAULT '', "
        szSQL += " f0501_mcnumber VARCHAR(5) DEFAULT '', "
        szSQL += " f0501_chungdanwi VARCHAR(1) DEFAULT '', "
        szSQL += " f0501_chungguno VARCHAR(15) DEFAULT '', "
        ' The key is four columns. Tables 0502 to 0506 start their keys with these same four
        ' columns and then add more.
        szSQL += " PRIMARY KEY ( f0501_jchasu, f0501_tymd, f0501_jupsuno, f0501_chilyun )) ;"


        ' Only DBEtc "4" records the statement with the engine service. The statement is passed as
        ' built, before execution, whatever the execution later returns.
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(szSQL)
        End If
        ' Runs for every DBEtc value, so the table is created on myCon whether or not the engine
        ' service also got the text.
        DB_EXECUTE(myCon, szSQL, DbName)
    End Sub
    ''' <summary>
    ''' Creates the 0502 table, or upgrades an existing one by adding three groups of columns that
    ''' were missing.
    ''' </summary>
    Private Sub F0502Create(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim szSQL As String = ""
        If _dataTable Is Nothing Then Exit Sub
        ' A listed table takes the upgrade path, and an unlisted one skips it and is created
        ' complete. Both paths must end with the same column set.
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
        Else
            ' Only the first column of each group is checked. If f0502_sachongkumak exists,
            ' f0502_jachongkumak is assumed to exist too. The two columns are added in one
            ' statement, so they appear together or not at all.
            If Not FieldExist(DbName, tbName, "f0502_sachongkumak") Then
                szSQL = " ALTER TABLE  " & DbName + "." + tbName + " "
                szSQL += " ADD f0502_sachongkumak DOUBLE NOT NULL, "
                szSQL += " ADD f0502_jachongkumak DOUBLE NOT NULL "
                DB_EXECUTE(myCon, szSQL, DbName)
            End If
            ' f0502_sbhbonminus stands in for all six columns in this ALTER. A table that has it
            ' but lacks a later column in the group is not repaired here. Rows already in the
            ' table get MySQL's implicit zero for each new NOT NULL DOUBLE column.
            If Not FieldExist(DbName, tbName, "f0502_sbhbonminus") Then
                szSQL = " ALTER TABLE " & DbName + "." + tbName + " "
                szSQL += " ADD f0502_sbhbonminus DOUBLE NOT NULL, "
                szSQL += " ADD f0502_sbhbonadd DOUBLE NOT NULL, "
                szSQL += " ADD f0502_sbhbonkumak DOUBLE NOT NULL, "
                szSQL += " ADD f0502_jbhbonminus DOUBLE NOT NULL, "
                szSQL += " ADD f0502_jbhbonadd DOUBLE NOT NULL, "
                szSQL += " ADD f0502_jbhbonkumak DOUBLE NOT NULL " 'short Form 트위나인 추가(여성가족부)
                DB_EXECUTE(myCon, szSQL, DbName)

            End If
            ' One statement adds 16 columns: six sp, six jp, two ss and two js. The first of them,
            ' f0502_spbonminus, is the only one checked.
            If Not FieldExist(DbName, tbName, "f0502_spbonminus") Then
                szSQL = " ALTER TABLE " & DbName + "." + tbName + " "
                szSQL += " ADD f0502_spbonminus DOUBLE NOT NULL, "
                szSQL += " ADD f0502_spbonadd DOUBLE NOT NULL, "
                szSQL += " ADD f0502_spchongkumak DOUBLE NOT NULL, "
                szSQL += " ADD f0502_spbonkumak DOUBLE NOT NULL, "
                szSQL += " ADD f0502_spchungkumak DOUBLE NOT NULL, "
                szSQL += " ADD f0502_spbchungkumak DOUBLE NOT NULL, "

                szSQL += " ADD f0502_jpbonminus DOUBLE NOT NULL, "
                szSQL += " ADD f0502_jpbonadd DOUBLE NOT NULL, "
                szSQL += " ADD f0502_jpchongkumak DOUBLE NOT NULL, "
                szSQL += " ADD f0502_jpbonkumak DOUBLE NOT NULL, "
                szSQL += " ADD f0502_jpchungkumak DOUBLE NOT NULL, "
                szSQL += " ADD f0502_jpbchungkumak DOUBLE NOT NULL, "

                szSQL += " ADD f0502_ssbonminus DOUBLE NOT NULL, "
                szSQL += " ADD f0502_ssbonadd DOUBLE NOT NULL, "
                szSQL += " ADD f0502_jsbonminus DOUBLE NOT NULL, "
                szSQL += " ADD f0502_jsbonadd DOUBLE NOT NULL " 'short Form 트위나인 추가(여성가족부)
                DB_EXECUTE(myCon, szSQL, DbName)

            End If

            ' Exits whether or not any ALTER ran, so an existing table never reaches the CREATE
            ' below.
            Exit Sub

        End If

        ' This statement must list every column the ALTER groups above add. Otherwise a new table
        ' and an upgraded table would differ. Adding a column later means editing both places.
        szSQL = " CREATE TABLE IF NOT EXISTS " & DbName + "." + tbName + " ( "
        szSQL += " f0502_jchasu VARCHAR(8) NOT NULL, "
        szSQL += " f0502_tymd VARCHAR(8) NOT NULL, "
        szSQL += " f0502_jupsuno VARCHAR(8) NOT NULL, "
        szSQL += " f0502_chilyun VARCHAR(3) NOT NULL, "
        szSQL += " f0502_yeonno VARCHAR(10) NOT NULL, "
        szSQL += " f0502_simsagubun VARCHAR(3) DEFAULT '', "
        szSQL += " f0502_damdangbuseo VARCHAR(35) DEFAULT '', "
        szSQL += " f0502_damdangjo VARCHAR(35) DEFAULT '', "
        szSQL += " f0502_damdangja VARCHAR(35) DEFAULT '', "
        szSQL += " f0502_damdangnumber VARCHAR(2) DEFAULT '', "
        szSQL += " f0502_workname VARCHAR(50) DEFAULT '', "
        szSQL += " f0502_damdangtel VARCHAR(20) DEFAULT '', "
        szSQL += " f0502_swhankumak DOUBLE DEFAULT 0, "
        szSQL += " f0502_saddkumak DOUBLE DEFAULT 0, "
        szSQL += " f0502_schongkumak DOUBLE DEFAULT 0, "
        szSQL += " f0502_sbonkumak DOUBLE DEFAULT 0, "
        szSQL += " f0502_sdaebulkumak DOUBLE DEFAULT 0, "
        szSQL += " f0502_sjangkumak DOUBLE DEFAULT 0, "
        szSQL += " f0502_schungkumak DOUBLE DEFAULT 0, "
        szSQL += " f0502_sbchung DOUBLE DEFAULT 0, "
        szSQL += " f0502_ssimsakumak DOUBLE DEFAULT 0, "
        szSQL += " f0502_schong DOUBLE DEFAULT 0, "
        szSQL += " f0502_ssutakkumak DOUBLE DEFAULT 0, "
        szSQL += " f0502_swhakingunsu INTEGER DEFAULT 0, "
        szSQL += " f0502_sgunsu INTEGER DEFAULT 0, "
        szSQL += " f0502_jwhankumak DOUBLE DEFAULT 0, "
        szSQL += " f0502_jaddkumak DOUBLE DEFAULT 0, "
        szSQL += " f0502_jchongkumak DOUBLE DEFAULT 0, "
        szSQL += " f0502_jbonkumak DOUBLE DEFAULT 0, "
        szSQL += " f0502_jdaebulkumak DOUBLE DEFAULT 0, "
        szSQL += " f0502_jjangkumak DOUBLE DEFAULT 0, "
        szSQL += " f0502_jchungkumak DOUBLE DEFAULT 0, "
        szSQL += " f0502_jbchung DOUBLE DEFAULT 0, "
        szSQL += " f0502_jsimsakumak DOUBLE DEFAULT 0, "
        szSQL += " f0502_jchong DOUBLE DEFAULT 0, "
        szSQL += " f0502_jsutakkumak DOUBLE DEFAULT 0, "
        szSQL += " f0502_jungsanchaek DOUBLE DEFAULT 0, "
        szSQL += " f0502_jwhakingunsu INTEGER DEFAULT 0, "
        szSQL += " f0502_jgunsu INTEGER DEFAULT 0, "
        szSQL += " f0502_jungsankumak DOUBLE DEFAULT 0, "
        szSQL += " f0502_jungsangunsu INTEGER DEFAULT 0, "
        ' The TEXT column has no DEFAULT clause, unlike the VARCHAR and DOUBLE columns around it.
        szSQL += " f0502_chamgo TEXT, "
        szSQL += " f0502_chungguno VARCHAR(15) DEFAULT '', "
        szSQL += " f0502_workcode VARCHAR(2) DEFAULT '', "
        szSQL += " f0502_sdrugmargin DOUBLE DEFAULT 0, "
        szSQL += " f0502_sschong DOUBLE DEFAULT 0, "
        szSQL += " f0502_jdrugmargin DOUBLE DEFAULT 0, "
        szSQL += " f0502_jschong DOUBLE DEFAULT 0, "
        szSQL += " f0502_idrugmargin DOUBLE DEFAULT 0, "

        ' From here on, the columns are NOT NULL with no default, unlike the DEFAULT 0 amounts
        ' above. Whether an INSERT that leaves them out fails or stores zero depends on the
        ' server's SQL mode.
        szSQL += " f0502_sachongkumak DOUBLE NOT NULL, "
        szSQL += " f0502_jachongkumak DOUBLE NOT NULL, "

        szSQL += " f0502_sbhbonminus DOUBLE NOT NULL, "
        szSQL += " f0502_sbhbonadd DOUBLE NOT NULL, "
        szSQL += " f0502_sbhbonkumak DOUBLE NOT NULL, "
        szSQL += " f0502_jbhbonminus DOUBLE NOT NULL, "
        szSQL += " f0502_jbhbonadd DOUBLE NOT NULL, "
        szSQL += " f0502_jbhbonkumak DOUBLE NOT NULL, " 'short Form 트위나인 추가(여성가족부)

        szSQL += " f0502_spbonminus DOUBLE NOT NULL, "
        szSQL += " f0502_spbonadd DOUBLE NOT NULL, "
        szSQL += " f0502_spchongkumak DOUBLE NOT NULL, "
        szSQL += " f0502_spbonkumak DOUBLE NOT NULL, "
        szSQL += " f0502_spchungkumak DOUBLE NOT NULL, "
        szSQL += " f0502_spbchungkumak DOUBLE NOT NULL, "

        szSQL += " f0502_jpbonminus DOUBLE NOT NULL, "
        szSQL += " f0502_jpbonadd DOUBLE NOT NULL, "
        szSQL += " f0502_jpchongkumak DOUBLE NOT NULL, "
        szSQL += " f0502_jpbonkumak DOUBLE NOT NULL, "
        szSQL += " f0502_jpchungkumak DOUBLE NOT NULL, "
        szSQL += " f0502_jpbchungkumak DOUBLE NOT NULL, "

        szSQL += " f0502_ssbonminus DOUBLE NOT NULL, "
        szSQL += " f0502_ssbonadd DOUBLE NOT NULL, "
        szSQL += " f0502_jsbonminus DOUBLE NOT NULL, "
        szSQL += " f0502_jsbonadd DOUBLE NOT NULL, " 'short Form 트위나인 추가(여성가족부)
        ' The key has five columns: the four 0501 key columns plus f0502_yeonno.
        szSQL += " PRIMARY KEY ( f0502_jchasu, f0502_tymd, f0502_jupsuno, f0502_chilyun, f0502_yeonno )) "
        ' The same engine step as in F0501Create. Here the statement has no trailing semicolon.
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(szSQL)
        End If
        DB_EXECUTE(myCon, szSQL, DbName)
    End Sub
    ''' <summary>
    ''' Creates the 0503 table, or upgrades an existing one through four column checks that run in a
    ''' fixed order.
    ''' </summary>
    Private Sub F0503Create(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim szSQL As String = ""
        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
        Else

            ' The same sentinel approach as 0502. The first column of each group decides whether
            ' the whole group is added.
            If Not FieldExist(DbName, tbName, "f0503_sachongkumak") Then
                szSQL = " ALTER TABLE  " & DbName + "." + tbName + " "
                szSQL += " ADD f0503_sachongkumak DOUBLE NOT NULL, "
                szSQL += " ADD f0503_jachongkumak DOUBLE NOT NULL "
                DB_EXECUTE(myCon, szSQL, DbName)
            End If
            ' Adds the six bh columns when f0503_sbhbonminus is absent. Existing rows get zero in
            ' the new columns.
            If Not FieldExist(DbName, tbName, "f0503_sbhbonminus") Then
                szSQL = " ALTER TABLE " & DbName + "." + tbName + " "
                szSQL += " ADD f0503_sbhbonminus DOUBLE NOT NULL, "
                szSQL += " ADD f0503_sbhbonadd DOUBLE NOT NULL, "
                szSQL += " ADD f0503_sbhbonkumak DOUBLE NOT NULL, "
                szSQL += " ADD f0503_jbhbonminus DOUBLE NOT NULL, "
                szSQL += " ADD f0503_jbhbonadd DOUBLE NOT NULL, "
                szSQL += " ADD f0503_jbhbonkumak DOUBLE NOT NULL " 'short Form 트위나인 추가(여성가족부)
                DB_EXECUTE(myCon, szSQL, DbName)

            End If

            ' Adds the 16 sp, jp, ss and js columns in one statement, checked only through
            ' f0503_spbonminus.
            If Not FieldExist(DbName, tbName, "f0503_spbonminus") Then
                szSQL = " ALTER TABLE " & DbName + "." + tbName + " "
                szSQL += " ADD f0503_spbonminus DOUBLE NOT NULL, "
                szSQL += " ADD f0503_spbonadd DOUBLE NOT NULL, "
                szSQL += " ADD f0503_spchongkumak DOUBLE NOT NULL, "
                szSQL += " ADD f0503_spbonkumak DOUBLE NOT NULL, "
                szSQL += " ADD f0503_spchungkumak DOUBLE NOT NULL, "
                szSQL += " ADD f0503_spbchungkumak DOUBLE NOT NULL, "

                szSQL += " ADD f0503_jpbonminus DOUBLE NOT NULL, "
                szSQL += " ADD f0503_jpbonadd DOUBLE NOT NULL, "
                szSQL += " ADD f0503_jpchongkumak DOUBLE NOT NULL, "
                szSQL += " ADD f0503_jpbonkumak DOUBLE NOT NULL, "
                szSQL += " ADD f0503_jpchungkumak DOUBLE NOT NULL, "
                szSQL += " ADD f0503_jpbchungkumak DOUBLE NOT NULL, "

                szSQL += " ADD f0503_ssbonminus DOUBLE NOT NULL, "
                szSQL += " ADD f0503_ssbonadd DOUBLE NOT NULL, "
                szSQL += " ADD f0503_jsbonminus DOUBLE NOT NULL, "
                szSQL += " ADD f0503_jsbonadd DOUBLE NOT NULL " 'short Form 트위나인 추가(여성가족부)
                DB_EXECUTE(myCon, szSQL, DbName)
            End If

            ' A single statement adds f0503_enctype with default 'Y' and also changes f0503_jumin
            ' to VARCHAR(48) NOT NULL. Both changes happen only when f0503_enctype is missing.
            If Not FieldExist(DbName, tbName, "f0503_enctype") Then
                szSQL = " ALTER TABLE " & tbName + " "
                szSQL += " ADD f0503_enctype VARCHAR(1) DEFAULT 'Y', "
                szSQL += " MODIFY f0503_jumin VARCHAR(48) NOT NULL "
                DB_EXECUTE(myCon, szSQL, DbName)
            End If
            ' Reached after all four checks, so an existing table never runs the CREATE below.
            Exit Sub
        End If

        szSQL = " CREATE TABLE IF NOT EXISTS " & DbName + "." + tbName + " ( "
        szSQL += " f0503_jchasu VARCHAR(8) NOT NULL, "
        szSQL += " f0503_tymd VARCHAR(8) NOT NULL, "
        szSQL += " f0503_jupsuno VARCHAR(8) NOT NULL, "
        szSQL += " f0503_chilyun VARCHAR(3) NOT NULL, "
        szSQL += " f0503_yeonno VARCHAR(10) NOT NULL, "
        szSQL += " f0503_jilyun VARCHAR(6) NOT NULL, "
        szSQL += " f0503_milyun VARCHAR(5) NOT NULL, "
        szSQL += " f0503_suname VARCHAR(50) DEFAULT '', "
        ' Created at length 48, the same length the enctype upgrade gives existing tables.
        szSQL += " f0503_jumin VARCHAR(48) DEFAULT '', "
        szSQL += " f0503_piboname VARCHAR(50) DEFAULT '', "
        szSQL += " f0503_saupkiho VARCHAR(11) DEFAULT '', "
        szSQL += " f0503_hyungtae VARCHAR(2) DEFAULT '', "
        szSQL += " f0503_jongbl VARCHAR(1) DEFAULT '', "
        szSQL += " f0503_gubun VARCHAR(1) DEFAULT '', "
        szSQL += " f0503_sisulkiho VARCHAR(20) DEFAULT '', "
        szSQL += " f0503_jy VARCHAR(1) DEFAULT '', "
        szSQL += " f0503_gaesiil VARCHAR(8) DEFAULT '', "
        szSQL += " f0503_sspecailcode VARCHAR(4) DEFAULT '', "
        szSQL += " f0503_skcode VARCHAR(5) DEFAULT '', "
        szSQL += " f0503_jokumak1 DOUBLE DEFAULT 0, "
        szSQL += " f0503_jokumak2 DOUBLE DEFAULT 0, "
        szSQL += " f0503_swhankumak DOUBLE DEFAULT 0, "
        szSQL += " f0503_saddkumak DOUBLE DEFAULT 0, "
        szSQL += " f0503_schongkumak DOUBLE DEFAULT 0, "
        szSQL += " f0503_sbonkumak DOUBLE DEFAULT 0, "
        szSQL += " f0503_sdaebulkumak DOUBLE DEFAULT 0, "
        szSQL += " f0503_sjangkumak DOUBLE DEFAULT 0, "
        szSQL += " f0503_schungkumak DOUBLE DEFAULT 0, "
        szSQL += " f0503_schong DOUBLE DEFAULT 0, "
        szSQL += " f0503_sbchung DOUBLE DEFAULT 0, "
        szSQL += " f0503_ssimsakumak DOUBLE DEFAULT 0, "
        szSQL += " f0503_ssutakkumak DOUBLE DEFAULT 0, "
        ' These count columns are INTEGER, while the amount columns around them are DOUBLE.
        szSQL += " f0503_silsu INTEGER DEFAULT 0, "
        szSQL += " f0503_skigan INTEGER DEFAULT 0, "
        szSQL += " f0503_scherhaesu INTEGER DEFAULT 0, "
        szSQL += " f0503_jspecailcode VARCHAR(4) DEFAULT '', "
        szSQL += " f0503_jwhankumak DOUBLE DEFAULT 0, "
        szSQL += " f0503_jaddkumak DOUBLE DEFAULT 0, "
        szSQL += " f0503_jchongkumak DOUBLE DEFAULT 0, "
        szSQL += " f0503_jbonkumak DOUBLE DEFAULT 0, "
        szSQL += " f0503_jdaebulkumak DOUBLE DEFAULT 0, "
        szSQL += " f0503_jjangkumak DOUBLE DEFAULT 0, "
        szSQL += " f0503_jchungkumak DOUBLE DEFAULT 0, "
        szSQL += " f0503_jchong DOUBLE DEFAULT 0, "
        szSQL += " f0503_jbchung DOUBLE DEFAULT 0, "
        szSQL += " f0503_jungsankumak DOUBLE DEFAULT 0, "
        szSQL += " f0503_jsutakkumak DOUBLE DEFAULT 0, "
        szSQL += " f0503_jungsanchaek DOUBLE DEFAULT 0, "
        szSQL += " f0503_jilsu INTEGER DEFAULT 0, "
        szSQL += " f0503_jkigan INTEGER DEFAULT 0, "
        szSQL += " f0503_jcherhaesu INTEGER DEFAULT 0, "
        szSQL += " f0503_bigo TEXT, "
        szSQL += " f0503_sgongsang VARCHAR(1) DEFAULT '', "
        szSQL += " f0503_sbongubun VARCHAR(4) DEFAULT '', "
        szSQL += " f0503_sctkumak DOUBLE DEFAULT 0, "
        szSQL += " f0503_sachong DOUBLE DEFAULT 0, "
        szSQL += " f0503_sbchong DOUBLE DEFAULT 0, "

        szSQL += " f0503_jgongsang VARCHAR(1) DEFAULT '', "
        szSQL += " f0503_jbongubun VARCHAR(4) DEFAULT '', "
        szSQL += " f0503_jctkumak DOUBLE DEFAULT 0, "
        szSQL += " f0503_jachong DOUBLE DEFAULT 0, "
        szSQL += " f0503_jbchong DOUBLE DEFAULT 0, "
        szSQL += " f0503_sjohaesu INTEGER DEFAULT 0, "
        szSQL += " f0503_jjohaesu INTEGER DEFAULT 0, "
        szSQL += " f0503_sdrugmargin DOUBLE DEFAULT 0, "
        szSQL += " f0503_sschong DOUBLE DEFAULT 0, "
        szSQL += " f0503_jdrugmargin DOUBLE DEFAULT 0, "
        szSQL += " f0503_jschong DOUBLE DEFAULT 0, "

        ' These NOT NULL columns have no default and repeat the 0503 ALTER groups, so new and
        ' upgraded tables match.
        szSQL += " f0503_sachongkumak DOUBLE NOT NULL, "
        szSQL += " f0503_jachongkumak DOUBLE NOT NULL, "

        szSQL += " f0503_sbhbonminus DOUBLE NOT NULL, "
        szSQL += " f0503_sbhbonadd DOUBLE NOT NULL, "
        szSQL += " f0503_sbhbonkumak DOUBLE NOT NULL, "
        szSQL += " f0503_jbhbonminus DOUBLE NOT NULL, "
        szSQL += " f0503_jbhbonadd DOUBLE NOT NULL, "
        szSQL += " f0503_jbhbonkumak DOUBLE NOT NULL, " 'short Form 트위나인 추가(여성가족부)

        szSQL += " f0503_spbonminus DOUBLE NOT NULL, "
        szSQL += " f0503_spbonadd DOUBLE NOT NULL, "
        szSQL += " f0503_spchongkumak DOUBLE NOT NULL, "
        szSQL += " f0503_spbonkumak DOUBLE NOT NULL, "
        szSQL += " f0503_spchungkumak DOUBLE NOT NULL, "
        szSQL += " f0503_spbchungkumak DOUBLE NOT NULL, "

        szSQL += " f0503_jpbonminus DOUBLE NOT NULL, "
        szSQL += " f0503_jpbonadd DOUBLE NOT NULL, "
        szSQL += " f0503_jpchongkumak DOUBLE NOT NULL, "
        szSQL += " f0503_jpbonkumak DOUBLE NOT NULL, "
        szSQL += " f0503_jpchungkumak DOUBLE NOT NULL, "
        szSQL += " f0503_jpbchungkumak DOUBLE NOT NULL, "

        szSQL += " f0503_ssbonminus DOUBLE NOT NULL, "
        szSQL += " f0503_ssbonadd DOUBLE NOT NULL, "
        szSQL += " f0503_jsbonminus DOUBLE NOT NULL, "
        szSQL += " f0503_jsbonadd DOUBLE NOT NULL, " 'short Form 트위나인 추가(여성가족부)
        ' New tables get f0503_enctype with default 'Y', the same definition the upgrade path
        ' adds.
        szSQL += " f0503_enctype VARCHAR(1) DEFAULT 'Y', "
        ' The key has seven columns: the 0502 key plus f0503_jilyun and f0503_milyun.
        szSQL += " PRIMARY KEY ( f0503_jchasu, f0503_tymd, f0503_jupsuno, f0503_chilyun, f0503_yeonno, f0503_jilyun, f0503_milyun )) "
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(szSQL)
        End If
        DB_EXECUTE(myCon, szSQL, DbName)
    End Sub
    ''' <summary>
    ''' Creates the 0504 table. An existing table without f0504_hcode instead has its primary key
    ''' rebuilt around that new column.
    ''' </summary>
    Private Sub F0504Create(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim szSQL As String = ""
        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
        Else

            ' 진료명세서 진료내역테이블 PRIMARY KEY 수정
            If Not FieldExist(DbName, tbName, "f0504_hcode") Then
                ' The key is dropped, f0504_hcode is placed after f0504_milyun, and the key is
                ' re-added, all in one ALTER. Existing rows get the implicit empty string as their
                ' hcode value. Only f0504_hcode is checked, so a table that already has it is left
                ' alone.
                szSQL = " ALTER TABLE " & DbName + "." + tbName + " "
                szSQL += " DROP PRIMARY KEY, "
                szSQL += " ADD f0504_hcode VARCHAR(2) NOT NULL AFTER f0504_milyun, "
                szSQL += " ADD PRIMARY KEY ( f0504_jchasu, f0504_tymd, f0504_jupsuno, f0504_chilyun, f0504_yeonno, f0504_jilyun, f0504_milyun, f0504_hcode, f0504_julno, f0504_dup ) "
                DB_EXECUTE(myCon, szSQL, DbName)
            End If
            ' Exits after the possible key change, so an existing table never reaches the CREATE
            ' below.
            Exit Sub
        End If

        ' The new-table statement already includes f0504_hcode and the ten-column key, matching
        ' what the upgrade produces.
        szSQL = " CREATE TABLE IF NOT EXISTS " & DbName + "." + tbName + " ( "
        szSQL += " f0504_jchasu VARCHAR(8) NOT NULL, "
        szSQL += " f0504_tymd VARCHAR(8) NOT NULL, "
        szSQL += " f0504_jupsuno VARCHAR(8) NOT NULL, "
        szSQL += " f0504_chilyun VARCHAR(3) NOT NULL, "
        szSQL += " f0504_yeonno VARCHAR(10) NOT NULL, "
        szSQL += " f0504_jilyun VARCHAR(6) NOT NULL, "
        szSQL += " f0504_milyun VARCHAR(5) NOT NULL, "
        szSQL += " f0504_hcode VARCHAR(2) NOT NULL, "
        szSQL += " f0504_julno VARCHAR(4) NOT NULL, "
        ' f0504_dup is an INTEGER key column. Two rows that agree on the other nine key columns
        ' are told apart only by it.
        szSQL += " f0504_dup INTEGER NOT NULL, "
        szSQL += " f0504_ssayu VARCHAR(2) DEFAULT '', "
        szSQL += " f0504_sgasan VARCHAR(1) DEFAULT '', "
        szSQL += " f0504_sycode VARCHAR(9) DEFAULT '', "
        szSQL += " f0504_sdanga DOUBLE DEFAULT 0, "
        ' The silto, jilto and htoyak columns are FLOAT, while the amount columns in this table
        ' are DOUBLE.
        szSQL += " f0504_silto FLOAT DEFAULT 0, "
        szSQL += " f0504_schongto INTEGER DEFAULT 0, "
        szSQL += " f0504_sjokumak DOUBLE DEFAULT 0, "
        szSQL += " f0504_simsakumak DOUBLE DEFAULT 0, "
        szSQL += " f0504_sgungeo VARCHAR(2) DEFAULT '', "
        szSQL += " f0504_jsayu VARCHAR(2) DEFAULT '', "
        szSQL += " f0504_jycode VARCHAR(9) DEFAULT '', "
        szSQL += " f0504_jdanga DOUBLE DEFAULT 0, "
        szSQL += " f0504_jilto FLOAT DEFAULT 0, "
        szSQL += " f0504_jchongto INTEGER DEFAULT 0, "
        szSQL += " f0504_jjokumak DOUBLE DEFAULT 0, "
        szSQL += " f0504_jungsankumak DOUBLE DEFAULT 0, "
        szSQL += " f0504_bigo TEXT, "
        szSQL += " f0504_shtoyak FLOAT DEFAULT 0, "
        szSQL += " f0504_jhtoyak FLOAT DEFAULT 0, "
        szSQL += " f0504_ssebusayu VARCHAR(2) DEFAULT '', "
        szSQL += " f0504_jsebusayu VARCHAR(2) DEFAULT '', "
        szSQL += " f0504_smdanga DOUBLE DEFAULT 0, "
        szSQL += " f0504_sdrugmargin DOUBLE DEFAULT 0, "
        szSQL += " f0504_sjdrugmargin DOUBLE DEFAULT 0, "
        szSQL += " f0504_jmdanga DOUBLE DEFAULT 0, "
        szSQL += " f0504_jidrugmargin DOUBLE DEFAULT 0, "
        szSQL += " f0504_jjdrugmargin DOUBLE DEFAULT 0, "
        ' The ten-column key is the 0503 key plus f0504_hcode, f0504_julno and f0504_dup.
        szSQL += " PRIMARY KEY ( f0504_jchasu, f0504_tymd, f0504_jupsuno, f0504_chilyun, f0504_yeonno, f0504_jilyun, f0504_milyun, f0504_hcode, f0504_julno, f0504_dup )) "
        ' The same engine step. It runs only on the create path and never after the key-rebuild
        ' ALTER above.
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(szSQL)
        End If

        DB_EXECUTE(myCon, szSQL, DbName)

    End Sub
    ''' <summary>
    ''' Creates the 0505 table only. A listed table is left as it is, with no upgrade step.
    ''' </summary>
    Private Sub F0505Create(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim szSQL As String = ""
        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
        Else
            Exit Sub
        End If

        szSQL = " CREATE TABLE IF NOT EXISTS " & DbName + "." + tbName + " ( "
        szSQL += " f0505_jchasu VARCHAR(8) NOT NULL, "
        szSQL += " f0505_tymd VARCHAR(8) NOT NULL, "
        szSQL += " f0505_jupsuno VARCHAR(8) NOT NULL, "
        szSQL += " f0505_chilyun VARCHAR(3) NOT NULL, "
        szSQL += " f0505_yeonno VARCHAR(10) NOT NULL, "
        szSQL += " f0505_jilyun VARCHAR(6) NOT NULL, "
        szSQL += " f0505_milyun VARCHAR(5) NOT NULL, "
        szSQL += " f0505_julno VARCHAR(4) NOT NULL, "
        szSQL += " f0505_sutakkiho VARCHAR(8) DEFAULT '', "
        szSQL += " f0505_sutakkumak DOUBLE DEFAULT 0, "
        szSQL += " f0505_jcode VARCHAR(2) DEFAULT '', "
        szSQL += " f0505_bigo TEXT, "
        ' The eight-column key is the 0503 key plus f0505_julno. Unlike 0504, it has no hcode or
        ' dup column.
        szSQL += " PRIMARY KEY ( f0505_jchasu, f0505_tymd, f0505_jupsuno, f0505_chilyun, f0505_yeonno, f0505_jilyun, f0505_milyun, f0505_julno )) "
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(szSQL)
        End If
        DB_EXECUTE(myCon, szSQL, DbName)

    End Sub
    ''' <summary>
    ''' Creates the 0506 table only. A listed table is left unchanged.
    ''' </summary>
    Private Sub F0506Create(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim szSQL As String = ""
        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
        Else
            Exit Sub
        End If

        szSQL = " CREATE TABLE IF NOT EXISTS " & DbName + "." + tbName + " ( "
        szSQL += " f0506_jchasu VARCHAR(8) NOT NULL, "
        szSQL += " f0506_tymd VARCHAR(8) NOT NULL, "
        szSQL += " f0506_jupsuno VARCHAR(8) NOT NULL, "
        szSQL += " f0506_chilyun VARCHAR(3) NOT NULL, "
        szSQL += " f0506_yeonno VARCHAR(10) NOT NULL, "
        szSQL += " f0506_jilyun VARCHAR(6) NOT NULL, "
        szSQL += " f0506_milyun VARCHAR(5) NOT NULL, "
        szSQL += " f0506_julno VARCHAR(4) NOT NULL, "
        szSQL += " f0506_dup INTEGER NOT NULL, "
        szSQL += " f0506_ssayu VARCHAR(6) DEFAULT '', "
        ' f0506_shcode and f0506_jhcode are NOT NULL without a default, unlike the columns around
        ' them. Rows must supply both values, depending on the server's SQL mode.
        szSQL += " f0506_shcode VARCHAR(2) NOT NULL, "
        szSQL += " f0506_sycode VARCHAR(9) DEFAULT '', "
        szSQL += " f0506_sdanga DOUBLE DEFAULT 0, "
        ' In this table the htoyak and ilto columns are DOUBLE, while the matching 0504 columns
        ' are FLOAT.
        szSQL += " f0506_shtoyak DOUBLE DEFAULT 0, "
        szSQL += " f0506_silto DOUBLE DEFAULT 0, "
        szSQL += " f0506_schongto INTEGER DEFAULT 0, "
        szSQL += " f0506_skumak DOUBLE DEFAULT 0, "
        szSQL += " f0506_jsayu VARCHAR(6) DEFAULT '', "
        szSQL += " f0506_jhcode VARCHAR(2) NOT NULL, "
        szSQL += " f0506_jycode VARCHAR(9) DEFAULT '', "
        szSQL += " f0506_jdanga DOUBLE DEFAULT 0, "
        szSQL += " f0506_jhtoyak DOUBLE DEFAULT 0, "
        szSQL += " f0506_jilto DOUBLE DEFAULT 0, "
        szSQL += " f0506_jchongto INTEGER DEFAULT 0, "
        szSQL += " f0506_jkumak DOUBLE DEFAULT 0, "
        szSQL += " f0506_bigo TEXT, "
        ' The nine-column key is the 0503 key plus f0506_julno and f0506_dup.
        szSQL += " PRIMARY KEY ( f0506_jchasu, f0506_tymd, f0506_jupsuno, f0506_chilyun, f0506_yeonno, f0506_jilyun, f0506_milyun, f0506_julno, f0506_dup )) "
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(szSQL)
        End If
        ' Executed for every DBEtc value, after the optional engine-service step above.
        DB_EXECUTE(myCon, szSQL, DbName)

    End Sub

End Class
