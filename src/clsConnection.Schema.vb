' Creates or upgrades MySQL tables for EMR certificate records, Silver patient data and pham
' prescription records. Each method first looks in _dataTable for a row matching the database and
' table name. With no match, it builds a CREATE TABLE IF NOT EXISTS statement. With a match, it
' applies column and index changes guarded by FieldExist, FieldTypeExist or IndexExist, then
' returns. When WSREC.DBEtc is "4", the CREATE text is passed to
' _dbEngineService.AppendEngineQuery before it runs. Every statement runs through DB_EXECUTE with
' the caller's connection and database name.
Imports ConvenientLib
Imports MySql.Data.MySqlClient


Partial Public Class clsConnection
	''' <summary>
	''' Upgrades an existing EMR certificate table step by step, or creates it with the final
	''' layout. Each upgrade block is keyed on one sentinel column, so when that column exists the
	''' whole block is treated as already applied.
	''' </summary>
	Private Sub EMRCertCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
		Dim Query As String = ""
		' Without the table list, nothing can tell a new table from an existing one, so no
		' statement is run.
		If _dataTable Is Nothing Then Exit Sub
		' The empty Then branch falls through to the CREATE below; the Else branch holds the
		' upgrades and ends with Exit Sub.
		If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
		Else
			' ec_code stands for this first batch. The ADD clauses naming ec_chart and
			' ec_encryption require those columns to exist already. MySQL fills the new NOT NULL
			' columns without defaults with empty strings on existing rows.
			If FieldExist(DbName, tbName, "ec_code") = False Then
				Query = " ALTER TABLE " & DbName & "." & tbName & " "
				Query &= " ADD ec_code VARCHAR(20) NOT NULL AFTER ec_index, "
				Query &= " ADD ec_check VARCHAR(1) NOT NULL DEFAULT '0' AFTER ec_chart, "
				' Clauses run left to right, and each "AFTER ec_encryption" inserts directly after
				' that column. So ec_dccert, ec_dcdate, ec_dcuser and ec_dc end up ordered as
				' ec_dc, ec_dcuser, ec_dcdate, ec_dccert, which is the same order the CREATE uses.
				Query &= " ADD ec_dccert TEXT AFTER ec_encryption, "
				Query &= " ADD ec_dcdate VARCHAR(20) NOT NULL AFTER ec_encryption, "
				Query &= " ADD ec_dcuser VARCHAR(20) NOT NULL AFTER ec_encryption, "
				Query &= " ADD ec_dc VARCHAR(1) NOT NULL DEFAULT '0' AFTER ec_encryption, "
				Query &= " MODIFY ec_index VARCHAR(10) NOT NULL "
				DB_EXECUTE(myCon, Query, DbName)
				' The index is dropped and re-added in one statement so it can include the new
				' ec_code column. The DROP fails if emrsignindex is absent.
				Query = " ALTER TABLE " & DbName & "." & tbName & ""
				Query &= " DROP INDEX emrsignindex, "
				Query &= " ADD INDEX emrsignindex ( ec_saup, ec_index, ec_code, ec_ymd, ec_chart, ec_eauto, ec_user, ec_computer ) "
				DB_EXECUTE(myCon, Query, DbName)
			End If

			' ADD clauses applied in turn, each after ec_eauto, leave the columns ordered
			' ec_suname, ec_sex, ec_age, ec_bscode, which matches the CREATE.
			If FieldExist(DbName, tbName, "ec_suname") = False Then
				Query = " ALTER TABLE " & DbName & "." & tbName & " "
				Query &= " ADD ec_bscode VARCHAR(20) NOT NULL AFTER ec_eauto, "
				Query &= " ADD ec_age VARCHAR(3) NOT NULL AFTER ec_eauto, "
				Query &= " ADD ec_sex VARCHAR(1) NOT NULL AFTER ec_eauto, "
				Query &= " ADD ec_suname VARCHAR(50) NOT NULL AFTER ec_eauto "
				DB_EXECUTE(myCon, Query, DbName)
			End If

			' This must precede the ec_weibgu block, because that block's rebuilt index lists
			' ec_jinchal.
			If FieldExist(DbName, tbName, "ec_jinchal") = False Then
				Query = " ALTER TABLE " & DbName & "." & tbName & " "
				Query &= " ADD ec_jinchal VARCHAR(20) NOT NULL AFTER ec_chart "
				DB_EXECUTE(myCon, Query, DbName)
			End If

			If FieldExist(DbName, tbName, "ec_weibgu") = False Then
				Query = " ALTER TABLE " & DbName & "." & tbName & " "
				Query &= " ADD ec_weibgu VARCHAR(1) NOT NULL AFTER ec_saup, "
				' Renames the existing ec_usernmae column to ec_username. The statement fails
				' unless a column with the old name is present, and the later ec_type step places
				' its column after ec_username.
				Query &= " CHANGE ec_usernmae ec_username VARCHAR(50) NOT NULL "
				DB_EXECUTE(myCon, Query, DbName)
				' Rebuilds emrsignindex again to add ec_weibgu and ec_jinchal, which both exist by
				' now.
				Query = " ALTER TABLE " & DbName & "." & tbName & ""
				Query &= " DROP INDEX emrsignindex, "
				Query &= " ADD INDEX emrsignindex ( ec_saup, ec_weibgu, ec_index, ec_code, ec_ymd, ec_chart, ec_jinchal, ec_eauto, ec_user, ec_computer ) "
				DB_EXECUTE(myCon, Query, DbName)
			End If

			' ec_ecuser, ec_ecdate and ec_eccert land after ec_encryption in reverse listing
			' order. They therefore sit before ec_dc, as in the CREATE. The MODIFY clauses require
			' ec_dcdate and ec_dcuser from the first block.
			If FieldExist(DbName, tbName, "ec_ecuser") = False Then
				Query = " ALTER TABLE " & DbName & "." & tbName & " "
				Query &= " ADD ec_eccert TEXT AFTER ec_encryption, "
				Query &= " ADD ec_ecdate VARCHAR(20) NOT NULL AFTER ec_encryption, "
				Query &= " ADD ec_ecuser VARCHAR(20) NOT NULL AFTER ec_encryption, "
				Query &= " MODIFY ec_dcdate VARCHAR(20) NOT NULL, "
				Query &= " MODIFY ec_dcuser VARCHAR(20) NOT NULL "
				DB_EXECUTE(myCon, Query, DbName)
			End If


			' Swaps emrsignindex for emrcertindex, which has a different column order and includes
			' ec_dc. The DROP requires emrsignindex to still exist. Once emrcertindex is present,
			' this block is skipped on later runs.
			If IndexExist(DbName, tbName, "emrcertindex") = False Then
				Query = " ALTER TABLE " & DbName & "." & tbName & ""
				Query &= " DROP INDEX emrsignindex, "
				Query &= " ADD INDEX emrcertindex ( ec_index, ec_code, ec_chart, ec_ymd, ec_saup, ec_weibgu, ec_jinchal, ec_eauto, ec_dc ) "
				DB_EXECUTE(myCon, Query, DbName)
			End If

			If FieldExist(DbName, tbName, "ec_type") = False Then
				Query = " ALTER TABLE " & DbName & "." & tbName & " "
				' ec_type goes after ec_username and ec_status after the new ec_type in the same
				' statement. Existing rows receive the defaults '01' and '1'.
				Query &= " ADD ec_type VARCHAR(2) NOT NULL DEFAULT '01' AFTER ec_username, "
				Query &= " ADD ec_status VARCHAR(1) NOT NULL DEFAULT '1' AFTER ec_type, "
				' ec_cert must already exist for the AFTER clause to work.
				Query &= " ADD ec_decryption MEDIUMBLOB AFTER ec_cert "
				DB_EXECUTE(myCon, Query, DbName)
			End If
			Exit Sub
		End If

		' IF NOT EXISTS keeps this from failing when the table exists but is missing from
		' _dataTable. In that case no upgrades are applied.
		Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
		' ec_auto is the primary key, so it meets MySQL's rule that an AUTO_INCREMENT column must
		' be indexed.
		Query &= " ec_auto DOUBLE NOT NULL AUTO_INCREMENT, "
		Query &= " ec_date VARCHAR(20) NOT NULL, "
		Query &= " ec_saup VARCHAR(2) NOT NULL, "
		Query &= " ec_weibgu VARCHAR(1) NOT NULL, "
		Query &= " ec_index VARCHAR(10) NOT NULL, "
		Query &= " ec_code VARCHAR(20) NOT NULL, "
		Query &= " ec_ymd VARCHAR(8) NOT NULL, "
		Query &= " ec_chart VARCHAR(8) NOT NULL, "
		Query &= " ec_jinchal VARCHAR(8) NOT NULL, "
		Query &= " ec_check VARCHAR(1) NOT NULL DEFAULT '0', "
		Query &= " ec_eauto DOUBLE NOT NULL, "
		Query &= " ec_suname VARCHAR(50) NOT NULL, "
		Query &= " ec_sex VARCHAR(1) NOT NULL, "
		Query &= " ec_age VARCHAR(3) NOT NULL, "
		Query &= " ec_bscode VARCHAR(20) NOT NULL, "
		Query &= " ec_program VARCHAR(30) NOT NULL, "
		Query &= " ec_user VARCHAR(20) NOT NULL, "
		Query &= " ec_computer VARCHAR(50) NOT NULL, "
		Query &= " ec_username VARCHAR(50) NOT NULL, "
		Query &= " ec_type VARCHAR(2) NOT NULL DEFAULT '01', "
		Query &= " ec_status VARCHAR(1) NOT NULL DEFAULT '1', "
		Query &= " ec_cert TEXT, "
		Query &= " ec_decryption MEDIUMBLOB, "
		Query &= " ec_encryption TEXT, "
		Query &= " ec_ecuser VARCHAR(20) NOT NULL, "
		Query &= " ec_ecdate VARCHAR(20) NOT NULL, "
		Query &= " ec_eccert TEXT, "
		Query &= " ec_dc VARCHAR(1) NOT NULL DEFAULT '0', "
		Query &= " ec_dcuser VARCHAR(20) NOT NULL, "
		Query &= " ec_dcdate VARCHAR(20) NOT NULL, "
		Query &= " ec_dccert TEXT, "
		Query &= " ec_etc1 VARCHAR(255) NOT NULL, "
		Query &= " ec_etc2 VARCHAR(255) NOT NULL, "
		Query &= " ec_etc3 VARCHAR(255) NOT NULL, "
		Query &= " ec_etc4 VARCHAR(255) NOT NULL, "
		Query &= " ec_etc5 VARCHAR(255) NOT NULL, "
		Query &= " PRIMARY KEY ( ec_auto ), "
		Query &= " INDEX emrcertindex ( ec_index, ec_code, ec_chart, ec_ymd, ec_saup, ec_weibgu, ec_jinchal, ec_eauto, ec_dc )) "
		' AppendEngineQuery is called only when WSREC.DBEtc is "4", and it is called before the
		' COMMENT table option is added below.
		If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(Query)

		Query &= " COMMENT = 'EMR공인인증저장테이블(emrcertyyyy)' "
		DB_EXECUTE(myCon, Query, DbName)
	End Sub

	''' <summary>
	''' Creates the Silver patient index table only when _dataTable lists no such table. An existing
	''' table is never altered here.
	''' </summary>
	Private Sub SilverPatientIndexCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
		Dim Query As String = ""

		If _dataTable Is Nothing Then Exit Sub
		If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
		Else
			Exit Sub
		End If

		' The four-column primary key means one row per chart number and combination of indat,
		' yodat and endat. Inserting a duplicate combination fails.
		Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
		Query &= " chartno VARCHAR(8) NOT NULL, "
		Query &= " indat VARCHAR(8) NOT NULL, "
		Query &= " yodat VARCHAR(8) NOT NULL, "
		Query &= " endat VARCHAR(8) NOT NULL, "
		Query &= " drgcls VARCHAR(20) DEFAULT '', "
		Query &= " drginfo TEXT , "
		Query &= " subdrgcls VARCHAR(20) DEFAULT '', "
		Query &= " subdrginfo TEXT , "
		' The _num/_den columns are single CHAR(1) values defaulting to '0', while adl is an
		' integer.
		Query &= " adl INTEGER(4) DEFAULT '0', "
		Query &= " adl_dw_num CHAR(1) DEFAULT '0', "
		Query &= " adl_dw_den CHAR(1) DEFAULT '0', "
		Query &= " adl_dw_ext_num CHAR(1) DEFAULT '0', "
		Query &= " adl_dw_ext_den CHAR(1) DEFAULT '0', "
		Query &= " adl_up_num CHAR(1) DEFAULT '0', "
		Query &= " adl_up_den CHAR(1) DEFAULT '0', "
		Query &= " mmse_num CHAR(1) DEFAULT '0', "
		Query &= " mmse_den CHAR(1) DEFAULT '0', "
		Query &= " yosil_num CHAR(1) DEFAULT '0', "
		Query &= " yosil_den CHAR(1) DEFAULT '0', "
		Query &= " dn_high_num CHAR(1) DEFAULT '0', "
		Query &= " dn_high_den CHAR(1) DEFAULT '0', "
		Query &= " dn_low_num CHAR(1) DEFAULT '0', "
		Query &= " dn_low_den CHAR(1) DEFAULT '0', "
		Query &= " yc_high_num CHAR(1) DEFAULT '0', "
		Query &= " yc_high_den CHAR(1) DEFAULT '0', "
		Query &= " nyc_low_num CHAR(1) DEFAULT '0', "
		Query &= " nyc_low_den CHAR(1) DEFAULT '0', "
		Query &= " nyc_high_num CHAR(1) DEFAULT '0', "
		Query &= " nyc_high_den CHAR(1) DEFAULT '0', "
		Query &= " hba1c_num CHAR(1) DEFAULT '0', "
		Query &= " hba1c_den CHAR(1) DEFAULT '0', "
		Query &= " bw_num CHAR(1) DEFAULT '0', "
		Query &= " bw_den CHAR(1) DEFAULT '0', "
		Query &= " out_dw_num CHAR(1) DEFAULT '0', "
		Query &= " out_dw_den CHAR(1) DEFAULT '0', "
		Query &= " out_dw_ext_num CHAR(1) DEFAULT '0', "
		Query &= " out_dw_ext_den CHAR(1) DEFAULT '0', "
		Query &= " okyc_num CHAR(1) DEFAULT '0', "
		Query &= " okyc_den CHAR(1) DEFAULT '0', "
		Query &= " date_hba1c VARCHAR(8) DEFAULT '', "
		Query &= " date_mmse VARCHAR(8) DEFAULT '', "
		Query &= " lastupdat VARCHAR(8) DEFAULT '', "
		Query &= " jsdstdat VARCHAR(8) DEFAULT '', "
		Query &= " jsdfndat VARCHAR(8) DEFAULT '', "
		Query &= " nurseid VARCHAR(20) DEFAULT '', "
		Query &= " nurflg CHAR(1) DEFAULT '', "
		Query &= " simflg CHAR(1) DEFAULT '', "
		Query &= " chgflg CHAR(1) DEFAULT '', "
		Query &= " PRIMARY KEY ( chartno, indat, yodat, endat )) "

		If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(Query)

		DB_EXECUTE(myCon, Query, DbName)
	End Sub
	''' <summary>
	''' Creates the Silver patient info table, or, for an existing table, makes sure jumin has type
	''' TEXT.
	''' </summary>
	Private Sub SilverPatientInfoCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
		Dim Query As String = ""

		If _dataTable Is Nothing Then Exit Sub
		If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
		Else
			' Runs only when FieldTypeExist reports that jumin is not already TEXT, so repeated
			' calls skip the MODIFY.
			If FieldTypeExist(DbName, tbName, "jumin", "TEXT") = False Then
				Query = " ALTER TABLE " & DbName & "." & tbName & " "
				Query &= " MODIFY jumin TEXT "
				DB_EXECUTE(myCon, Query, DbName)
			End If

			Exit Sub
		End If

		Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
		Query &= " silverid VARCHAR(8) NOT NULL, "
		Query &= " chartno VARCHAR(8) NOT NULL, "
		Query &= " indat VARCHAR(8) NOT NULL, "
		Query &= " patname VARCHAR(30) DEFAULT '', "
		Query &= " jumin TEXT, "
		Query &= " insucls CHAR(2) DEFAULT '', "
		Query &= " insusub CHAR(3) DEFAULT '', "
		Query &= " diagcd CHAR(3) DEFAULT '', "
		Query &= " doct VARCHAR(20) DEFAULT '', "
		Query &= " ward VARCHAR(20) DEFAULT '', "
		Query &= " room VARCHAR(20) DEFAULT '', "
		Query &= " outdat VARCHAR(8) DEFAULT '', "
		Query &= " outkind CHAR(2) DEFAULT '', "
		' The key allows the same chart number and indat under different silverid values.
		Query &= " PRIMARY KEY ( silverid, chartno, indat )) "

		If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(Query)

		DB_EXECUTE(myCon, Query, DbName)
	End Sub
	''' <summary>
	''' Creates the Silver patient test table, or widens item6 on an existing table and reshapes its
	''' stored values.
	''' </summary>
	Private Sub SilverPatientTestCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
		Dim Query As String = ""

		If _dataTable Is Nothing Then Exit Sub
		If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
		Else
			' The guard turns true after the MODIFY, so the UPDATE below runs at most once. If the
			' UPDATE fails after the MODIFY succeeds, it is not retried.
			If FieldTypeExist(DbName, tbName, "item6", "VARCHAR(50)") = False Then
				Query = " ALTER TABLE " & DbName & "." & tbName & ""
				' Widening must come first, otherwise the one extra character the UPDATE inserts
				' would not fit.
				Query &= " MODIFY item6 VARCHAR(50) DEFAULT '' "
				DB_EXECUTE(myCon, Query, DbName)

				' Inserts '0' before position 49. A 49-character value becomes its first 48
				' characters, then '0', then the old 49th character, giving 50 characters.
				' Anything past character 49 is dropped. A value of 48 characters or fewer, such
				' as "ABCDEFGHIJ", becomes "ABCDEFGHIJ0".
				Query = " UPDATE " & DbName & "." & tbName & " SET item6 = concat(left(item6,48) ,'0',mid(item6,49,1)) "
				DB_EXECUTE(myCon, Query, DbName)

			End If

			Exit Sub
		End If

		Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
		Query &= " chartno VARCHAR(8) NOT NULL, "
		Query &= " indat VARCHAR(8) NOT NULL, "
		Query &= " yodat VARCHAR(8) NOT NULL, "
		Query &= " endat VARCHAR(8) NOT NULL, "
		Query &= " item1a VARCHAR(8) DEFAULT '', "
		Query &= " item1b VARCHAR(12) DEFAULT '', "
		Query &= " item1c VARCHAR(46) DEFAULT '', "
		Query &= " item2 CHAR(2) DEFAULT '', "
		Query &= " item3 VARCHAR(29) DEFAULT '', "
		Query &= " item4 VARCHAR(14) DEFAULT '', "
		Query &= " item5 VARCHAR(10) DEFAULT '', "
		Query &= " item6 VARCHAR(50) DEFAULT '', "
		Query &= " item7 VARCHAR(11) DEFAULT '', "
		Query &= " item8 VARCHAR(19) DEFAULT '', "
		Query &= " item9 VARCHAR(44) DEFAULT '', "
		Query &= " item10 CHAR(1) DEFAULT '', "
		Query &= " item11 VARCHAR(13) DEFAULT '', "
		Query &= " nurseid VARCHAR(20) DEFAULT '', "
		Query &= " nurflg CHAR(1) DEFAULT 'F', "
		Query &= " simflg CHAR(1) DEFAULT 'F', "
		Query &= " chgflg CHAR(1) DEFAULT 'F', "
		Query &= " fcode CHAR(5) DEFAULT '', "
		Query &= " delflg CHAR(1) DEFAULT 'F', "
		' yodat is part of the key but endat is not, so two rows differing only in endat collide.
		Query &= " PRIMARY KEY ( chartno, indat,  yodat )) "

		If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(Query)

		DB_EXECUTE(myCon, Query, DbName)
	End Sub
	''' <summary>
	''' Creates the Silver special info table only if _dataTable does not list it. Existing tables
	''' are left unchanged.
	''' </summary>
	Private Sub SilverSpecialInfoCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
		Dim Query As String = ""

		If _dataTable Is Nothing Then Exit Sub
		If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
		Else
			Exit Sub
		End If

		Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
		Query &= " chartno VARCHAR(8) NOT NULL, "
		Query &= " indat VARCHAR(8) NOT NULL, "
		Query &= " spitem CHAR(1) DEFAULT '', "
		Query &= " frdat VARCHAR(8) NOT NULL, "
		Query &= " todat VARCHAR(8) DEFAULT '', "
		' frdat is in the key and is NOT NULL, while todat may stay empty.
		Query &= " PRIMARY KEY ( chartno, indat, frdat )) "

		If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(Query)

		DB_EXECUTE(myCon, Query, DbName)
	End Sub
	''' <summary>
	''' Creates the pham chart table, or adds pc_enctype and adjusts pc_jumin and pc_yscode on an
	''' existing one.
	''' </summary>
	Private Sub PhamChartCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
		Dim Query As String = ""

		If _dataTable Is Nothing Then Exit Sub
		If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
		Else
			If FieldExist(DbName, tbName, "pc_enctype") = False Then
				' Unlike the CREATE, these ALTERs name the table without the database prefix. They
				' resolve against the connection's current default database when DB_EXECUTE runs
				' them.
				Query = " ALTER TABLE " & tbName & " "
				' Existing rows get 'Y' for pc_enctype through the column default.
				Query &= " ADD pc_enctype VARCHAR(1) DEFAULT 'Y', "
				Query &= " MODIFY pc_jumin VARCHAR(48) NOT NULL "
				DB_EXECUTE(myCon, Query, DbName)
			End If

			' Checked independently of pc_enctype, so a table that already has pc_enctype can
			' still get pc_yscode widened.
			If FieldTypeExist(DbName, tbName, "pc_yscode", "VARCHAR(20)") = False Then
				Query = " ALTER TABLE " & tbName & " "
				Query &= " MODIFY pc_yscode VARCHAR(20) NOT NULL "
				DB_EXECUTE(myCon, Query, DbName)
			End If

			Exit Sub
		End If

		Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
		Query &= " pc_auto BIGINT NOT NULL AUTO_INCREMENT,  "
		Query &= " pc_phamauto BIGINT(20) NOT NULL, "
		Query &= " pc_gdauto BIGINT(20) NOT NULL, "
		Query &= " pc_saup VARCHAR(2) DEFAULT '', "
		Query &= " pc_symd VARCHAR(8) NOT NULL, "
		Query &= " pc_eymd VARCHAR(8) NOT NULL, "
		Query &= " pc_weibgu VARCHAR(1) NOT NULL, "
		Query &= " pc_chart VARCHAR(8) NOT NULL, "
		Query &= " pc_suname VARCHAR(50) DEFAULT '', "
		Query &= " pc_yuhyung VARCHAR(2) NOT NULL, "
		Query &= " pc_jinchal VARCHAR(2) DEFAULT '', "
		Query &= " pc_bscode VARCHAR(9) DEFAULT '', "
		Query &= " pc_jumin VARCHAR(48) DEFAULT ' ', "	'// 20210426 String.Empty 를 공백열러로 변경
		Query &= " pc_sex VARCHAR(2) DEFAULT ' ', "
		Query &= " pc_nai VARCHAR(10) DEFAULT ' ', "
		Query &= " pc_post VARCHAR(6) DEFAULT ' ', "
		Query &= " pc_juso VARCHAR(255) DEFAULT ' ', "
		Query &= " pc_skcode VARCHAR(6) DEFAULT ' ', "
		Query &= " pc_skmyung VARCHAR(255) DEFAULT ' ', "
		Query &= " pc_jinmyung VARCHAR(100) DEFAULT ' ', "
		Query &= " pc_kwamok VARCHAR(2) DEFAULT ' ', "
		Query &= " pc_kwamyung VARCHAR(100) DEFAULT ' ', "
		Query &= " pc_yscode VARCHAR(20) DEFAULT '', "
		Query &= " pc_ysmyung VARCHAR(255) DEFAULT '', "
		Query &= " pc_hyang VARCHAR(1) DEFAULT '0', "
		Query &= " pc_dc CHAR(1) DEFAULT '0', "
		Query &= " pc_dcymd VARCHAR(8) DEFAULT '', "
		Query &= " pc_somo DOUBLE DEFAULT 0, "
		Query &= " pc_printgubun CHAR(2) DEFAULT '', "
		Query &= " pc_gubun CHAR(2) DEFAULT '', "	'// 20211207 약품변경기록을 위한 필드추가(02:변경)
		Query &= " pc_enctype VARCHAR(1) DEFAULT 'Y', "	'// 20210427 EMR_ENCYTPE 설정에 따라 전자처방 생성시 인합여부저장
		Query &= " PRIMARY KEY ( pc_auto ), "
		' The AUTO_INCREMENT pc_auto is the primary key. phamchartIndex covers lookups by site,
		' weibgu, chart, yuhyung, jinchal and dc flag.
		Query &= " INDEX phamchartIndex ( pc_saup, pc_weibgu, pc_chart, pc_yuhyung, pc_jinchal, pc_dc )) "

		If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(Query)

		DB_EXECUTE(myCon, Query, DbName)
	End Sub
	''' <summary>
	''' Creates the pham table, or brings an existing one up to date with three independent checks:
	''' the pham_jojeymd column, the pham_phamcnt type and the phamIndex1 index.
	''' </summary>
	Private Sub PhamCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
		Dim Query As String = ""

		If _dataTable Is Nothing Then Exit Sub
		If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then
		Else
			If FieldExist(DbName, tbName, "pham_jojeymd") = False Then
				Query = " ALTER TABLE " & DbName & "." & tbName & ""
				' A NOT NULL VARCHAR added without a default gets an empty string on existing
				' rows.
				Query &= " ADD pham_jojeymd VARCHAR(8) NOT NULL AFTER pham_auto "
				DB_EXECUTE(myCon, Query, DbName)
			End If

			' Converts pham_phamcnt to DOUBLE only when FieldTypeExist reports another type.
			' Stored values are converted by MySQL during the MODIFY.
			If FieldTypeExist(DbName, tbName, "pham_phamcnt", "DOUBLE") = False Then
				Query = " ALTER TABLE " & DbName & "." & tbName & " "
				Query &= " MODIFY pham_phamcnt DOUBLE DEFAULT 0 "
				DB_EXECUTE(myCon, Query, DbName)
			End If

			' Adding the index only when absent avoids the duplicate-key-name error that a second
			' ADD INDEX would raise.
			If IndexExist(DbName, tbName, "phamIndex1") = False Then
				Query = " ALTER TABLE " & DbName & "." & tbName & ""
				Query &= " ADD INDEX phamIndex1 (pham_symd, pham_eymd )  "
				DB_EXECUTE(myCon, Query, DbName)
			End If

			Exit Sub
		End If

		Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
		Query &= " pham_auto BIGINT NOT NULL AUTO_INCREMENT, "
		Query &= " pham_jojeymd VARCHAR(8) NOT NULL DEFAULT '', "
		Query &= " pham_num VARCHAR(13) DEFAULT '', "
		Query &= " pham_jogun VARCHAR(255) NOT NULL DEFAULT '', "
		Query &= " pham_symd VARCHAR(8) NOT NULL DEFAULT '', "
		Query &= " pham_eymd VARCHAR(8) NOT NULL DEFAULT '', "
		' TINYINT(4) is signed, so pham_personcnt holds -128 to 127, and MySQL rejects or clips
		' larger counts depending on its SQL mode.
		Query &= " pham_personcnt TINYINT(4) NOT NULL DEFAULT 0, "
		Query &= " pham_phamcnt DOUBLE DEFAULT 0, "
		Query &= " pham_gubun CHAR(1) NOT NULL DEFAULT '', "
		Query &= " pham_indate VARCHAR(20) NOT NULL DEFAULT '', "
		Query &= " pham_dcdate VARCHAR(20) DEFAULT '', "
		Query &= " pham_inuser VARCHAR(20) DEFAULT '', "
		Query &= " pham_dcuser VARCHAR(20) DEFAULT '', "
		Query &= " pham_insign MEDIUMBLOB , "
		Query &= " pham_dcsign MEDIUMBLOB , "
		Query &= " pham_jegonum VARCHAR(5) DEFAULT '', "		'// 전송번호
		Query &= " pham_jegotrandte VARCHAR(14) DEFAULT '', "	'// 전송일자
		Query &= " pham_jegodcnum VARCHAR(5) DEFAULT '', "	'// DC전송번호
		Query &= " pham_jegodctrandte VARCHAR(14) DEFAULT '', "	'// DC전송일자
		Query &= " PRIMARY KEY ( pham_auto ), "
		' Creating phamIndex1 here means new tables never need the IndexExist step above.
		Query &= " INDEX phamIndex1 (pham_symd, pham_eymd ))"

		If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(Query)

		DB_EXECUTE(myCon, Query, DbName)
	End Sub
End Class
