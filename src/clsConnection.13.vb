' Creates or upgrades four MySQL tables (tr, gm, dm and it style schemas) on a given connection,
' one method per table. Each method first looks up the database and table pair in `_dataTable`. If
' there is no matching row, it jumps to a `CREATE TABLE IF NOT EXISTS` that builds the latest full
' schema. If there is a row, it runs a series of `ALTER` steps, each guarded by `FieldExist`,
' `FieldTypeExist`, `PrimaryKeyExist` or `IndexExist`, so an older table is brought step by step
' to the same shape the `CREATE` statement would produce. When `WSREC.DBEtc` is "4", each `CREATE`
' text is also passed to `_dbEngineService.AppendEngineQuery` before it is executed through
' `DB_EXECUTE`.
Option Strict Off
Option Explicit On

Imports syviRex.ModuleDB
Imports syviRex.clsConnection
Imports System.Data.SqlClient
Imports ConvenientLib
Imports System.Data.Odbc
Imports MySql.Data.MySqlClient

Partial Public Class clsConnection

	'환경 설정

	Private Shared Function QuoteSchemaName(ByVal name As String) As String
		' Wraps the name in MySQL backticks and doubles any backtick already inside it, so the
		' result is always read as one identifier; for example a`b becomes `a``b`.
		Return "`" & Replace(name, "`", "``") & "`"
	End Function

	''' <summary>
	''' Ensures the tr table exists in DbName with the current column set and the four-column
	''' primary key. If `_dataTable` has not been loaded, it returns without doing anything.
	''' </summary>
	Private Sub TrCreate(myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
		Dim sqlQuery As String = ""

		' [Table Definition]
		If _dataTable Is Nothing Then Exit Sub
		' `DataTable.Select` filter strings mark literals with single quotes, so each quote in the
		' names is doubled; O'Brien becomes 'O''Brien'. Zero matching rows is taken to mean the
		' table is absent, which sends control to the `CREATE` label. If the table really exists
		' but is missing from `_dataTable`, the `CREATE IF NOT EXISTS` does nothing and none of
		' the upgrades below run.
		If _dataTable.Select($"데이터베이스 = '{Replace(DbName, "'", "''")}' AND 테이블명 = '{Replace(tbName, "'", "''")}'").Length = 0 Then
			GoTo Tbl_Create
		Else
			' Only tr_check is tested, yet all ten columns are added in one statement. A table
			' that already has tr_check is therefore assumed to have the other nine, and a table
			' that has any of the nine but lacks tr_check makes the whole `ALTER` fail on a
			' duplicate column.
			If FieldExist(DbName, tbName, "tr_check") = False Then
				' This `ALTER` names only the table, without the database prefix that the `CREATE`
				' below uses.
				sqlQuery = " ALTER TABLE " & QuoteSchemaName(tbName) & " "
				sqlQuery = sqlQuery & " ADD tr_check VARCHAR(1) DEFAULT '0', "
				sqlQuery = sqlQuery & " ADD tr_simsa VARCHAR(1) DEFAULT '0', "
				sqlQuery = sqlQuery & " ADD tr_upuser VARCHAR(20) DEFAULT '', "
				sqlQuery = sqlQuery & " ADD tr_indate VARCHAR(20) DEFAULT '', "
				sqlQuery = sqlQuery & " ADD tr_update VARCHAR(20) DEFAULT '', "
				sqlQuery = sqlQuery & " ADD tr_etc1 VARCHAR(255) DEFAULT '', "
				sqlQuery = sqlQuery & " ADD tr_etc2 VARCHAR(255) DEFAULT '', "
				sqlQuery = sqlQuery & " ADD tr_etc3 VARCHAR(255) DEFAULT '', "
				sqlQuery = sqlQuery & " ADD tr_etc4 VARCHAR(255) DEFAULT '', "
				sqlQuery = sqlQuery & " ADD tr_etc5 VARCHAR(255) DEFAULT '' "

				DB_EXECUTE(myCon, sqlQuery, DbName)
			End If

			' The `AFTER tr_username` clause requires tr_username to exist already. tr_enctype is
			' added with a separate check, so tables that gained the tr_check batch earlier still
			' get it.
			If FieldExist(DbName, tbName, "tr_enctype") = False Then
				sqlQuery = " ALTER TABLE " & QuoteSchemaName(tbName) & " "
				sqlQuery = sqlQuery & " ADD tr_enctype VARCHAR(1) DEFAULT 'Y' AFTER tr_username "
				DB_EXECUTE(myCon, sqlQuery, DbName)
			End If

			Exit Sub
		End If

Tbl_Create:
		' The definition here already contains every column that the upgrade branch adds, so a
		' freshly created table passes all the `FieldExist` checks on later calls. The key
		' (tr_saup, tr_yuhyung, tr_chart, tr_startymd) means each row is unique by that
		' combination, and the four key columns are NOT NULL.
		sqlQuery = " CREATE TABLE IF NOT EXISTS " & QuoteSchemaName(DbName) & "." & QuoteSchemaName(tbName) & " ( "
		sqlQuery = sqlQuery & " tr_saup VARCHAR(2) NOT NULL, "
		sqlQuery = sqlQuery & " tr_yuhyung VARCHAR(2) NOT NULL, "
		sqlQuery = sqlQuery & " tr_chart VARCHAR(8) NOT NULL, "
		sqlQuery = sqlQuery & " tr_startymd VARCHAR(8) NOT NULL, "
		sqlQuery = sqlQuery & " tr_endymd VARCHAR(8) DEFAULT '', "
		sqlQuery = sqlQuery & " tr_suname VARCHAR(50) DEFAULT '', "
		sqlQuery = sqlQuery & " tr_jumin VARCHAR(48) DEFAULT '', "
		sqlQuery = sqlQuery & " tr_username VARCHAR(20) DEFAULT '', "
		sqlQuery = sqlQuery & " tr_enctype VARCHAR(1) DEFAULT 'Y', "
		sqlQuery = sqlQuery & " tr_check VARCHAR(1) DEFAULT '0', "
		sqlQuery = sqlQuery & " tr_simsa VARCHAR(1) DEFAULT '0', "
		sqlQuery = sqlQuery & " tr_upuser VARCHAR(20) DEFAULT '', "
		sqlQuery = sqlQuery & " tr_indate VARCHAR(20) DEFAULT '', "
		sqlQuery = sqlQuery & " tr_update VARCHAR(20) DEFAULT '', "
		sqlQuery = sqlQuery & " tr_etc1 VARCHAR(255) DEFAULT '', "
		sqlQuery = sqlQuery & " tr_etc2 VARCHAR(255) DEFAULT '', "
		sqlQuery = sqlQuery & " tr_etc3 VARCHAR(255) DEFAULT '', "
		sqlQuery = sqlQuery & " tr_etc4 VARCHAR(255) DEFAULT '', "
		sqlQuery = sqlQuery & " tr_etc5 VARCHAR(255) DEFAULT '', "
		sqlQuery = sqlQuery & " PRIMARY KEY ( tr_saup, tr_yuhyung, tr_chart, tr_startymd )) "
		' Only when `DBEtc` is "4" is the `CREATE` text also handed to the engine service. The
		' statement is executed in every case on the next line.
		If WSREC.DBEtc = "4" Then
			_dbEngineService.AppendEngineQuery(sqlQuery)
		End If

		DB_EXECUTE(myCon, sqlQuery, DbName)
	End Sub

    ''' <summary>
    ''' Ensures the gm table exists, adds missing columns in a fixed order, and moves the primary
    ''' key to (gm_code, gm_yanghan).
    ''' </summary>
    Private Sub GmCreate(myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim sqlQuery As String = ""

        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select($"데이터베이스 = '{Replace(DbName, "'", "''")}' AND 테이블명 = '{Replace(tbName, "'", "''")}'").Length = 0 Then
            GoTo Tbl_Create
        Else
            If FieldExist(DbName, tbName, "gm_juso") = False Then
                sqlQuery = " ALTER TABLE " & QuoteSchemaName(tbName) & " "
                ' The column is placed after gm_post, so gm_post must already exist or the
                ' statement fails.
                sqlQuery = sqlQuery & " ADD gm_juso VARCHAR(80) DEFAULT '' AFTER gm_post "
                DB_EXECUTE(myCon, sqlQuery, DbName)
            End If

            ' gm_induty_cd acts as the marker for all eight columns in this batch, in the same way
            ' tr_check does in TrCreate.
            If FieldExist(DbName, tbName, "gm_induty_cd") = False Then

                sqlQuery = " ALTER TABLE " & QuoteSchemaName(tbName) & " "
                sqlQuery = sqlQuery & " ADD gm_induty_cd VARCHAR(10) DEFAULT '', "
                sqlQuery = sqlQuery & " ADD gm_bssh_seq_no VARCHAR(10) DEFAULT '', "
                sqlQuery = sqlQuery & " ADD gm_hptl_no VARCHAR(20) DEFAULT '', "
                sqlQuery = sqlQuery & " ADD gm_etc1 VARCHAR(255) DEFAULT '', "
                sqlQuery = sqlQuery & " ADD gm_etc2 VARCHAR(255) DEFAULT '', "
                sqlQuery = sqlQuery & " ADD gm_etc3 VARCHAR(255) DEFAULT '', "
                sqlQuery = sqlQuery & " ADD gm_etc4 VARCHAR(255) DEFAULT '', "
                sqlQuery = sqlQuery & " ADD gm_etc5 VARCHAR(255) DEFAULT '' "
                DB_EXECUTE(myCon, sqlQuery, DbName)
            End If

            ' gm_yanghan must be added before the primary key step below, because the new key
            ' includes it. Running the key change first would fail on the missing column.
            If FieldExist(DbName, tbName, "gm_yanghan") = False Then

                sqlQuery = " ALTER TABLE " & QuoteSchemaName(tbName) & " "
                sqlQuery = sqlQuery & " ADD gm_yanghan VARCHAR(1) DEFAULT 'Y' AFTER gm_myung; "
                DB_EXECUTE(myCon, sqlQuery, DbName)

                ' This statement names the table gm directly instead of using tbName. It sets any
                ' empty gm_yanghan value to 'Y'.
                sqlQuery = " UPDATE gm SET gm_yanghan = 'Y' WHERE gm_yanghan = ''"
                '한방 부분 추가
                DB_EXECUTE(myCon, sqlQuery, DbName)
            End If

            ' `DROP PRIMARY KEY` and `ADD PRIMARY KEY` sit in one `ALTER`, so MySQL applies them
            ' together and the table is never left without a key. The add fails if existing rows
            ' share a (gm_code, gm_yanghan) pair, and the drop fails if the table has no primary
            ' key at all.
            If PrimaryKeyExist(DbName, tbName, {"gm_code", "gm_yanghan"}) = False Then
                sqlQuery = " ALTER TABLE " & QuoteSchemaName(DbName) & "." & QuoteSchemaName(tbName) & " "
                sqlQuery = sqlQuery & " DROP PRIMARY KEY,"
                sqlQuery = sqlQuery & " ADD PRIMARY KEY ( gm_code, gm_yanghan ) "
                DB_EXECUTE(myCon, sqlQuery, DbName)
            End If
            Exit Sub
        End If

Tbl_Create:
        ' Unlike the other `CREATE` statements in this class, this one does not prefix the table
        ' with DbName. It already holds every column and the composite key produced by the upgrade
        ' path, so a fresh table skips all of those steps.
        sqlQuery = " CREATE TABLE IF NOT EXISTS " & QuoteSchemaName(tbName) & " ( "
        sqlQuery = sqlQuery & " gm_code VARCHAR(5) NOT NULL, "
        sqlQuery = sqlQuery & " gm_myung VARCHAR(100) DEFAULT '', "
        sqlQuery = sqlQuery & " gm_yanghan VARCHAR(1) DEFAULT 'Y', "
        sqlQuery = sqlQuery & " gm_onername VARCHAR(10) DEFAULT '', "
        sqlQuery = sqlQuery & " gm_sanum VARCHAR(10) DEFAULT '', "
        sqlQuery = sqlQuery & " gm_upte VARCHAR(16) DEFAULT '',  "
        sqlQuery = sqlQuery & " gm_upjong VARCHAR(16) DEFAULT '', "
        sqlQuery = sqlQuery & " gm_tel VARCHAR(15) DEFAULT '', "
        sqlQuery = sqlQuery & " gm_fax VARCHAR(15) DEFAULT '', "
        sqlQuery = sqlQuery & " gm_post VARCHAR (15) DEFAULT '', "
        sqlQuery = sqlQuery & " gm_juso VARCHAR(80) DEFAULT '', "
        sqlQuery = sqlQuery & " gm_bunji VARCHAR(40) DEFAULT '', "
        sqlQuery = sqlQuery & " gm_damdang VARCHAR(20) DEFAULT '', "
        sqlQuery = sqlQuery & " gm_fymd  VARCHAR(8) DEFAULT '', "
        sqlQuery = sqlQuery & " gm_lymd VARCHAR(8) DEFAULT '', "
        sqlQuery = sqlQuery & " gm_chungmyung VARCHAR(30) DEFAULT '', "
        sqlQuery = sqlQuery & " gm_memo VARCHAR(255) DEFAULT '', "
        sqlQuery = sqlQuery & " gm_username VARCHAR(20) DEFAULT '', "
        sqlQuery = sqlQuery & " gm_induty_cd VARCHAR(10) DEFAULT '', "
        sqlQuery = sqlQuery & " gm_bssh_seq_no VARCHAR(10) DEFAULT '', "
        sqlQuery = sqlQuery & " gm_hptl_no VARCHAR(20) DEFAULT '', "
        sqlQuery = sqlQuery & " gm_etc1 VARCHAR(255) DEFAULT '', "
        sqlQuery = sqlQuery & " gm_etc2 VARCHAR(255) DEFAULT '', "
        sqlQuery = sqlQuery & " gm_etc3 VARCHAR(255) DEFAULT '', "
        sqlQuery = sqlQuery & " gm_etc4 VARCHAR(255) DEFAULT '', "
        sqlQuery = sqlQuery & " gm_etc5 VARCHAR(255) DEFAULT '', "
        sqlQuery = sqlQuery & " PRIMARY KEY ( gm_code, gm_yanghan ))  "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(sqlQuery)
        End If

        DB_EXECUTE(myCon, sqlQuery, DbName)
    End Sub

    ''' <summary>
    ''' Ensures the dm table exists. It has no upgrade path: if `_dataTable` lists the table, the
    ''' method returns at once and never alters its columns.
    ''' </summary>
    Private Sub DmCreate(myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim sqlQuery As String = ""

        ' [Table Definition]
        If _dataTable Is Nothing Then Exit Sub
        If _dataTable.Select($"데이터베이스 = '{Replace(DbName, "'", "''")}' AND 테이블명 = '{Replace(tbName, "'", "''")}'").Length = 0 Then
            GoTo Tbl_Create
        Else
            Exit Sub
        End If

Tbl_Create:
        ' dm_code alone is the primary key and is the only NOT NULL column. Every other column
        ' defaults to an empty string.
        sqlQuery = " CREATE TABLE IF NOT EXISTS " & QuoteSchemaName(DbName) & "." & QuoteSchemaName(tbName) & " ( "
        sqlQuery = sqlQuery & " dm_code VARCHAR(10)  NOT NULL , "
        sqlQuery = sqlQuery & " dm_name VARCHAR(50) DEFAULT '', "
        sqlQuery = sqlQuery & " dm_birth VARCHAR(8) DEFAULT '', "
        sqlQuery = sqlQuery & " dm_jikmyung VARCHAR(100) DEFAULT '', "                                                                 '근무기관
        sqlQuery = sqlQuery & " dm_jiktel VARCHAR(20) DEFAULT '', "                                                                    '근무기관 전화
        sqlQuery = sqlQuery & " dm_jikfax VARCHAR(20) DEFAULT '', "                                                                    '근무기관 팩스
        sqlQuery = sqlQuery & " dm_jikpost VARCHAR(6) DEFAULT '', "
        sqlQuery = sqlQuery & " dm_jikjuso VARCHAR(200) DEFAULT '', "
        sqlQuery = sqlQuery & " dm_jikbunji VARCHAR(100) DEFAULT '', "
        sqlQuery = sqlQuery & " dm_hometel VARCHAR(20) DEFAULT '', "
        sqlQuery = sqlQuery & " dm_homepost VARCHAR(6) DEFAULT '', "
        sqlQuery = sqlQuery & " dm_homejuso VARCHAR(200) DEFAULT '', "
        sqlQuery = sqlQuery & " dm_homebunji VARCHAR(100) DEFAULT '', "
        sqlQuery = sqlQuery & " dm_hoching VARCHAR(10) DEFAULT '', "
        sqlQuery = sqlQuery & " dm_balgubun VARCHAR(1) DEFAULT '', "
        sqlQuery = sqlQuery & " dm_chamgo VARCHAR(255) DEFAULT '', "
        sqlQuery = sqlQuery & " dm_user VARCHAR(20) DEFAULT '', "
        sqlQuery = sqlQuery & " dm_hptel VARCHAR(20) DEFAULT '', "                                                                     '휴대폰번호
        sqlQuery = sqlQuery & " dm_email VARCHAR(60) DEFAULT '', "
        '-- ETC --
        sqlQuery = sqlQuery & " dm_etc1 VARCHAR(255) DEFAULT '', "
        sqlQuery = sqlQuery & " dm_etc2 VARCHAR(255) DEFAULT '', "
        sqlQuery = sqlQuery & " dm_etc3 VARCHAR(255) DEFAULT '', "
        sqlQuery = sqlQuery & " PRIMARY KEY ( dm_code ))  "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(sqlQuery)
        End If

        DB_EXECUTE(myCon, sqlQuery, DbName)
    End Sub

	''' <summary>
	''' Ensures the it table exists and upgrades older layouts. The upgrades cover the
	''' auto-increment key, the encryption and birthday columns, the high-risk and guardian fields,
	''' the it_group width, and the final set of seven single-column indexes.
	''' </summary>
	Private Sub ItCreate(myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
		Dim sqlQuery As String = ""

		' [Table Definition]
		If _dataTable Is Nothing Then Exit Sub
		If _dataTable.Select($"데이터베이스 = '{Replace(DbName, "'", "''")}' AND 테이블명 = '{Replace(tbName, "'", "''")}'").Length = 0 Then
			GoTo Tbl_Create
		Else
			' A missing it_auto marks the oldest layout. The old primary key and itindex are
			' dropped, and it_auto is added as the first column and made the new primary key in
			' the same statement. MySQL requires an AUTO_INCREMENT column to be part of a key, so
			' the two cannot be split. The statement assumes the old primary key and itindex both
			' exist; if either is missing, the whole `ALTER` fails.
			If FieldExist(DbName, tbName, "it_auto") = False Then
				sqlQuery = " ALTER TABLE " & QuoteSchemaName(DbName) & "." & QuoteSchemaName(tbName) & " "
				sqlQuery = sqlQuery & " DROP PRIMARY KEY, "
				sqlQuery = sqlQuery & " DROP INDEX itindex, "
				sqlQuery = sqlQuery & " ADD it_auto BIGINT NOT NULL AUTO_INCREMENT FIRST, "
				sqlQuery = sqlQuery & " ADD it_dc VARCHAR(1) NOT NULL DEFAULT '0', "
				sqlQuery = sqlQuery & " ADD it_indate VARCHAR(20) DEFAULT '', "
				sqlQuery = sqlQuery & " ADD it_update VARCHAR(20) DEFAULT '', "
				sqlQuery = sqlQuery & " ADD it_dcdate VARCHAR(20) DEFAULT '', "
				sqlQuery = sqlQuery & " ADD it_upuser VARCHAR(20) DEFAULT '', "
				sqlQuery = sqlQuery & " ADD it_dcuser VARCHAR(20) DEFAULT '', "
				sqlQuery = sqlQuery & " ADD it_insign MEDIUMBLOB, "
				sqlQuery = sqlQuery & " ADD it_upsign MEDIUMBLOB, "                             'update_sign
				sqlQuery = sqlQuery & " ADD it_dcsign MEDIUMBLOB, "
				sqlQuery = sqlQuery & " ADD it_incert TEXT, "
				sqlQuery = sqlQuery & " ADD it_upcert TEXT, "
				sqlQuery = sqlQuery & " ADD it_dccert TEXT, "
				sqlQuery = sqlQuery & " ADD it_etc11 VARCHAR(255) DEFAULT '', "
				sqlQuery = sqlQuery & " ADD it_etc12 VARCHAR(255) DEFAULT '', "
				sqlQuery = sqlQuery & " ADD it_etc13 VARCHAR(255) DEFAULT '', "
				sqlQuery = sqlQuery & " ADD it_etc14 VARCHAR(255) DEFAULT '', "
				sqlQuery = sqlQuery & " ADD it_etc15 VARCHAR(255) DEFAULT '', "
				sqlQuery = sqlQuery & " ADD PRIMARY KEY ( it_auto ), "
				' itindex is dropped and recreated here with five columns. Both emritindex and
				' this new itindex are removed again by the itindex1 step further down when that
				' step runs.
				sqlQuery = sqlQuery & " ADD INDEX emritindex ( it_chart, it_ibymd, it_dc ), "
				sqlQuery = sqlQuery & " ADD INDEX itindex ( it_chart, it_ibymd, it_saup, it_fymd, it_dc ) "
				DB_EXECUTE(myCon, sqlQuery, DbName)
			End If

			' Alongside tr_enctype-style flagging, it_jumin is widened to VARCHAR(48) and made NOT
			' NULL, matching the 48-character width used in the `CREATE` below. Existing NULL
			' values in it_jumin can make this `MODIFY` fail, depending on the server's SQL mode.
			If FieldExist(DbName, tbName, "it_enctype") = False Then
                sqlQuery = " ALTER TABLE " & QuoteSchemaName(tbName) & " "
                sqlQuery = sqlQuery & " ADD it_enctype VARCHAR(1) DEFAULT 'Y', "
                sqlQuery = sqlQuery & " MODIFY it_jumin VARCHAR(48) NOT NULL "
                DB_EXECUTE(myCon, sqlQuery, DbName)
            End If

			' it_birthday is the only column tested, but it_sex is added with it in one statement.
			If FieldExist(DbName, tbName, "it_birthday") = False Then
				sqlQuery = " ALTER TABLE " & QuoteSchemaName(tbName) & " "
				sqlQuery = sqlQuery & " ADD it_birthday VARCHAR(8) DEFAULT '', "
				sqlQuery = sqlQuery & " ADD it_sex VARCHAR(1) DEFAULT '' "
				DB_EXECUTE(myCon, sqlQuery, DbName)
			End If

			' it_highrisk is tested on behalf of the five it_etc16 to it_etc20 columns added in
			' the same statement.
			If FieldExist(DbName, tbName, "it_highrisk") = False Then
				sqlQuery = " ALTER TABLE " & QuoteSchemaName(tbName) & " "
				sqlQuery = sqlQuery & " ADD it_highrisk VARCHAR(1) DEFAULT '0', "
				sqlQuery = sqlQuery & " ADD it_etc16 VARCHAR(255) DEFAULT '', "
				sqlQuery = sqlQuery & " ADD it_etc17 VARCHAR(255) DEFAULT '', "
				sqlQuery = sqlQuery & " ADD it_etc18 VARCHAR(255) DEFAULT '', "
				sqlQuery = sqlQuery & " ADD it_etc19 VARCHAR(255) DEFAULT '', "
				sqlQuery = sqlQuery & " ADD it_etc20 VARCHAR(255) DEFAULT '' "
				DB_EXECUTE(myCon, sqlQuery, DbName)
			End If

			If FieldExist(DbName, tbName, "it_guardianname") = False Then
				sqlQuery = " ALTER TABLE " & QuoteSchemaName(DbName) & "." & QuoteSchemaName(tbName) & " "
				sqlQuery = sqlQuery & " ADD it_guardianname VARCHAR(50) DEFAULT '', "
				sqlQuery = sqlQuery & " ADD it_guardiantel VARCHAR(30) DEFAULT '', "
				sqlQuery = sqlQuery & " ADD it_guardianname2 VARCHAR(50) DEFAULT '', "
				sqlQuery = sqlQuery & " ADD it_guardiantel2 VARCHAR(30) DEFAULT '' "
				DB_EXECUTE(myCon, sqlQuery, DbName)
			End If

			' `FieldTypeExist` checks the declared type rather than presence. Any it_group not
			' reported as VARCHAR(10) is rewritten with `MODIFY`, which also resets its default to
			' an empty string.
			If FieldTypeExist(DbName, tbName, "it_group", "VARCHAR(10)") = False Then
				sqlQuery = " ALTER TABLE " & QuoteSchemaName(DbName) & "." & QuoteSchemaName(tbName) & " "
				sqlQuery = sqlQuery & " MODIFY it_group VARCHAR(10) DEFAULT '' "
				DB_EXECUTE(myCon, sqlQuery, DbName)
			End If

			If FieldExist(DbName, tbName, "it_etc21") = False Then
				sqlQuery = " ALTER TABLE " & QuoteSchemaName(DbName) & "." & QuoteSchemaName(tbName) & " "
				sqlQuery = sqlQuery & " ADD it_etc21 VARCHAR(255) DEFAULT '' "
				DB_EXECUTE(myCon, sqlQuery, DbName)
			End If


			' The presence of itindex1 is taken to mean the newer index layout is already in
			' place. When it is missing, each older index is dropped in its own statement, and
			' only if `IndexExist` reports it, because `DROP INDEX` on an absent index is an
			' error.
			If IndexExist(DbName, tbName, "itindex1") = False Then
				If IndexExist(DbName, tbName, "emritindex") Then
					sqlQuery = " ALTER TABLE " & QuoteSchemaName(DbName) & "." & QuoteSchemaName(tbName)
					sqlQuery = sqlQuery & " DROP INDEX emritindex "
					DB_EXECUTE(myCon, sqlQuery, DbName)
				End If

				' MySQL index names are not case sensitive, so this check also matches the
				' lowercase itindex created by the it_auto step above.
				If IndexExist(DbName, tbName, "ITINDEX") Then
					sqlQuery = " ALTER TABLE " & QuoteSchemaName(DbName) & "." & QuoteSchemaName(tbName)
					sqlQuery = sqlQuery & " DROP INDEX ITINDEX "
					DB_EXECUTE(myCon, sqlQuery, DbName)
				End If

				If IndexExist(DbName, tbName, "itjuminindex") Then
					sqlQuery = " ALTER TABLE " & QuoteSchemaName(DbName) & "." & QuoteSchemaName(tbName)
					sqlQuery = sqlQuery & " DROP INDEX itjuminindex "
					DB_EXECUTE(myCon, sqlQuery, DbName)
				End If

				' All seven single-column indexes are added in one statement, so they appear
				' together or not at all. These are the same names and columns the `CREATE` below
				' declares.
				sqlQuery = " ALTER TABLE " & QuoteSchemaName(DbName) & "." & QuoteSchemaName(tbName)
                sqlQuery = sqlQuery & " ADD INDEX itindex1(it_chart), "
                sqlQuery = sqlQuery & " ADD INDEX itindex2(it_ibymd), "
                sqlQuery = sqlQuery & " ADD INDEX itindex3(it_dc), "
                sqlQuery = sqlQuery & " ADD INDEX itindex4(it_saup), "
                sqlQuery = sqlQuery & " ADD INDEX itindex5(it_fymd), "
                sqlQuery = sqlQuery & " ADD INDEX itindex6(it_jumin), "
                sqlQuery = sqlQuery & " ADD INDEX itindex7(it_gubun) "
                DB_EXECUTE(myCon, sqlQuery, DbName)
            End If

            Exit Sub
        End If

Tbl_Create:
        ' The full current layout: it_auto as the AUTO_INCREMENT primary key, every column added
        ' by the upgrade steps, and itindex1 to itindex7. A fresh table therefore matches every
        ' guard above and needs no `ALTER` on later runs. it_chart, it_ibymd, it_saup and it_dc
        ' are NOT NULL. it_sangkumak is the only numeric column besides it_auto. The sign columns
        ' are MEDIUMBLOB and the cert columns are TEXT, and both have no default.
        sqlQuery = " CREATE TABLE IF NOT EXISTS " & QuoteSchemaName(DbName) & "." & QuoteSchemaName(tbName) & " ( "
        sqlQuery = sqlQuery & " it_auto BIGINT NOT NULL AUTO_INCREMENT, "
        sqlQuery = sqlQuery & " it_chart VARCHAR(8) NOT NULL, "
        sqlQuery = sqlQuery & " it_ibymd VARCHAR(8) NOT NULL, "
        sqlQuery = sqlQuery & " it_ibtime VARCHAR(8) DEFAULT '', "
        sqlQuery = sqlQuery & " it_saup VARCHAR(2) NOT NULL, "
        sqlQuery = sqlQuery & " it_fymd VARCHAR(8) DEFAULT '', "
        sqlQuery = sqlQuery & " it_jinchal VARCHAR(2) DEFAULT '', "
        sqlQuery = sqlQuery & " it_chojae VARCHAR(2) DEFAULT '', "
        sqlQuery = sqlQuery & " it_gubun VARCHAR(1) DEFAULT '', "
        sqlQuery = sqlQuery & " it_suname VARCHAR(50) DEFAULT '', "
        sqlQuery = sqlQuery & " it_jumin VARCHAR(48) DEFAULT '', "
        sqlQuery = sqlQuery & " it_teymd VARCHAR(8) DEFAULT '', "
        sqlQuery = sqlQuery & " it_tetime VARCHAR(9) DEFAULT '', "
        sqlQuery = sqlQuery & " it_bscode VARCHAR(9) DEFAULT '', "
        sqlQuery = sqlQuery & " it_chamoney VARCHAR(8) DEFAULT '', "
        sqlQuery = sqlQuery & " it_sikdae VARCHAR(8) DEFAULT '', "
        sqlQuery = sqlQuery & " it_doload VARCHAR(1) DEFAULT '', "
        sqlQuery = sqlQuery & " it_ibload VARCHAR(1) DEFAULT '', "
        sqlQuery = sqlQuery & " it_chamgo VARCHAR(255) DEFAULT '', "
        sqlQuery = sqlQuery & " it_gongsang VARCHAR(1) DEFAULT '', "
        sqlQuery = sqlQuery & " it_gongje VARCHAR(1) DEFAULT '', "
        sqlQuery = sqlQuery & " it_drgcode VARCHAR(8) DEFAULT '', "
        sqlQuery = sqlQuery & " it_tedaegi VARCHAR(1) DEFAULT '', "
        sqlQuery = sqlQuery & " it_username VARCHAR(20) DEFAULT '', "
        sqlQuery = sqlQuery & " it_etc1 VARCHAR(50) DEFAULT '', "
        sqlQuery = sqlQuery & " it_etc2 VARCHAR(50) DEFAULT '', "
        sqlQuery = sqlQuery & " it_etc3 VARCHAR(50) DEFAULT '', "
        sqlQuery = sqlQuery & " it_etc4 VARCHAR(50) DEFAULT '', "
        sqlQuery = sqlQuery & " it_etc5 VARCHAR(50) DEFAULT '', "
        sqlQuery = sqlQuery & " it_ing VARCHAR(1) DEFAULT '0', "
        sqlQuery = sqlQuery & " it_np VARCHAR(1) DEFAULT '0', "
        sqlQuery = sqlQuery & " it_group VARCHAR(10) DEFAULT '', "
        sqlQuery = sqlQuery & " it_sanggubun VARCHAR(1) DEFAULT '0', "
        sqlQuery = sqlQuery & " it_sangkumak DOUBLE DEFAULT 0, "
        sqlQuery = sqlQuery & " it_etc6 VARCHAR(255) DEFAULT '', "
        sqlQuery = sqlQuery & " it_etc7 VARCHAR(255) DEFAULT '', "
        sqlQuery = sqlQuery & " it_etc8 VARCHAR(255) DEFAULT '', "
        sqlQuery = sqlQuery & " it_etc9 VARCHAR(255) DEFAULT '', "
        sqlQuery = sqlQuery & " it_etc10 VARCHAR(255) DEFAULT '', "
        sqlQuery = sqlQuery & " it_dc VARCHAR(1) NOT NULL DEFAULT '0', "
        sqlQuery = sqlQuery & " it_indate VARCHAR(20) DEFAULT '', "
        sqlQuery = sqlQuery & " it_update VARCHAR(20) DEFAULT '', "
        sqlQuery = sqlQuery & " it_dcdate VARCHAR(20) DEFAULT '', "
        sqlQuery = sqlQuery & " it_upuser VARCHAR(20) DEFAULT '', "
        sqlQuery = sqlQuery & " it_dcuser VARCHAR(20) DEFAULT '', "
        sqlQuery = sqlQuery & " it_insign MEDIUMBLOB, "
        sqlQuery = sqlQuery & " it_upsign MEDIUMBLOB, "                           'update_sign
        sqlQuery = sqlQuery & " it_dcsign MEDIUMBLOB, "
        sqlQuery = sqlQuery & " it_incert TEXT, "
        sqlQuery = sqlQuery & " it_upcert TEXT, "
        sqlQuery = sqlQuery & " it_dccert TEXT, "
        sqlQuery = sqlQuery & " it_etc11 VARCHAR(255) DEFAULT '', "
        sqlQuery = sqlQuery & " it_etc12 VARCHAR(255) DEFAULT '', "
        sqlQuery = sqlQuery & " it_etc13 VARCHAR(255) DEFAULT '', "
        sqlQuery = sqlQuery & " it_etc14 VARCHAR(255) DEFAULT '', "
        sqlQuery = sqlQuery & " it_etc15 VARCHAR(255) DEFAULT '', "
        sqlQuery = sqlQuery & " it_enctype VARCHAR(1) DEFAULT 'Y', "
        sqlQuery = sqlQuery & " it_birthday VARCHAR(8) DEFAULT '', "
        sqlQuery = sqlQuery & " it_sex VARCHAR(1) DEFAULT '', "
        sqlQuery = sqlQuery & " it_highrisk VARCHAR(1) DEFAULT '0', "
        sqlQuery = sqlQuery & " it_etc16 VARCHAR(255) DEFAULT '', "
        sqlQuery = sqlQuery & " it_etc17 VARCHAR(255) DEFAULT '', "
        sqlQuery = sqlQuery & " it_etc18 VARCHAR(255) DEFAULT '', "
        sqlQuery = sqlQuery & " it_etc19 VARCHAR(255) DEFAULT '', "
        sqlQuery = sqlQuery & " it_etc20 VARCHAR(255) DEFAULT '', "
        sqlQuery = sqlQuery & " it_guardianname VARCHAR(50) DEFAULT '', "
        sqlQuery = sqlQuery & " it_guardiantel VARCHAR(30) DEFAULT '', "
        sqlQuery = sqlQuery & " it_guardianname2 VARCHAR(50) DEFAULT '', "
        sqlQuery = sqlQuery & " it_guardiantel2 VARCHAR(30) DEFAULT '', "
        sqlQuery = sqlQuery & " it_etc21 VARCHAR(255) DEFAULT '', "
        sqlQuery = sqlQuery & " PRIMARY KEY ( it_auto ), "
        sqlQuery = sqlQuery & " INDEX itindex1(it_chart), "
        sqlQuery = sqlQuery & " INDEX itindex2(it_ibymd), "
        sqlQuery = sqlQuery & " INDEX itindex3(it_dc), "
        sqlQuery = sqlQuery & " INDEX itindex4(it_saup), "
        sqlQuery = sqlQuery & " INDEX itindex5(it_fymd), "
        sqlQuery = sqlQuery & " INDEX itindex6(it_jumin), "
        sqlQuery = sqlQuery & " INDEX itindex7(it_gubun)) "

        ' As in the other methods, the engine service receives the `CREATE` text only when `DBEtc`
        ' equals "4", before the statement is executed.
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(sqlQuery)
        End If

        DB_EXECUTE(myCon, sqlQuery, DbName)
    End Sub

End Class
