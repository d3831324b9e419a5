' Brings one MySQL table of jy_ columns up to the current layout, either by creating it whole or
' by patching an existing one step by step. The single private method chooses its path by looking
' the database and table pair up in the shared _dataTable field. A matching row sends control
' through a chain of guarded ALTER TABLE statements. No matching row sends control to one CREATE
' TABLE statement holding every column and index. Each ALTER step first asks FieldExist,
' IndexExist or FieldTypeExist whether its change is already in place, so a step that has been
' applied is skipped on later calls, and every statement goes out through DB_EXECUTE with the same
' connection and database name.
Option Strict On

Partial Public Class clsConnection

    ''' <summary>
    ''' myCon is the connection passed to every DB_EXECUTE call. DbName and tbName serve both as the
    ''' lookup key in _dataTable and as names pasted directly into the SQL text. The method returns
    ''' nothing and reports nothing itself, so whether later steps still run after a failed
    ''' statement depends on what DB_EXECUTE does.
    ''' </summary>
    Private Sub hJyCreate(myCon As MySql.Data.MySqlClient.MySqlConnection, DbName As String, tbName As String)
        ' One string buffer is reused for every statement, and each block starts it afresh with a
        ' plain assignment rather than an append.
        Dim ss As String = ""

        ' Without _dataTable an existing table cannot be told apart from a new one, so the method
        ' does nothing at all: it neither creates nor alters anything.
        If _dataTable Is Nothing Then Return

        ' Builds a DataTable.Select filter that compares two columns with DbName and tbName, each
        ' placed inside single quotes as literal text. Only the number of returned rows is used
        ' afterwards.
        Dim oRows As DataRow() = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))

        ' This branch is empty on purpose. With no matching row, control falls past the End If
        ' into the CREATE TABLE code. With a match, the Else branch patches the table and returns
        ' before reaching that code.
        If oRows.Length = 0 Then

        Else

            ' Each upgrade block probes just one column, the first one it adds, and adds its whole
            ' group in a single ALTER statement. When editing, keep the probed column inside its
            ' group. Otherwise the block runs again on every call and MySQL rejects the duplicate
            ' column names.
            If FieldExist(DbName, tbName, "jy_dc") = False Then
                ss = " ALTER TABLE " & DbName & "." & tbName & " "
                ' This DROP INDEX and the ADD INDEX at the end of the same statement rebuild
                ' emrjyindex1 on the same nine columns the CREATE path uses. Because the drop
                ' comes first, this block expects emrjyindex1 to be present on the table.
                ss = ss & " DROP INDEX emrjyindex1, "
                ' Existing rows take the defaults given in these clauses, so every old row starts
                ' with jy_dc = '0' and jy_orderchongto = 0.
                ss = ss & " ADD jy_dc VARCHAR(1) NOT NULL DEFAULT '0', "
                ss = ss & " ADD jy_orderday VARCHAR(20) DEFAULT '', "
                ss = ss & " ADD jy_orderchongto INTEGER DEFAULT 0, "
                ss = ss & " ADD jy_tewonyak VARCHAR(1) DEFAULT '0', "
                ss = ss & " ADD jy_obasis VARCHAR(1) DEFAULT '', "
                ss = ss & " ADD jy_osecode VARCHAR(8) DEFAULT '', "
                ss = ss & " ADD jy_ogu VARCHAR(1) DEFAULT '', "
                ss = ss & " ADD jy_owecode VARCHAR(2) DEFAULT '', "
                ss = ss & " ADD jy_oilto DOUBLE DEFAULT 0, "
                ss = ss & " ADD jy_ohaesu INTEGER DEFAULT 0, "
                ss = ss & " ADD jy_ochongto INTEGER DEFAULT 0, "
                ss = ss & " ADD jy_oyongbup VARCHAR(100) DEFAULT '', "
                ss = ss & " ADD jy_ochim VARCHAR(1) DEFAULT '', "
                ss = ss & " ADD jy_ohyul1 VARCHAR(9) DEFAULT '', "
                ss = ss & " ADD jy_ohyul2 VARCHAR(9) DEFAULT '', "
                ss = ss & " ADD jy_ohyul3 VARCHAR(9) DEFAULT '', "
                ss = ss & " ADD jy_osimya VARCHAR(1) DEFAULT '', "
                ss = ss & " ADD jy_ogonghyu VARCHAR(1) DEFAULT '', "
                ss = ss & " ADD jy_ostat VARCHAR(1) DEFAULT '', "
                ss = ss & " ADD jy_ogschk VARCHAR(1) DEFAULT '', "
                ss = ss & " ADD jy_oextendcode VARCHAR(150) DEFAULT '', "
                ss = ss & " ADD jy_ochamgo VARCHAR(255) DEFAULT '', "
                ss = ss & " ADD jy_ogiwang VARCHAR(1) DEFAULT '0', "
                ss = ss & " ADD jy_odpgubun VARCHAR(2) DEFAULT '', "
                ' Here the column is added two characters wide, while the CREATE path uses five.
                ' The jy_dpcode type check further down widens it to VARCHAR(5) whenever jy_dpcode
                ' itself is not yet VARCHAR(5).
                ss = ss & " ADD jy_odpcode VARCHAR(2) DEFAULT '', "
                ss = ss & " ADD jy_osend VARCHAR(1) DEFAULT '', "

                ss = ss & " ADD jy_docdate VARCHAR(255) DEFAULT '', "
                ss = ss & " ADD jy_dcdate VARCHAR(255) DEFAULT '', "
                ss = ss & " ADD jy_pudate VARCHAR(255) DEFAULT '', "
                ss = ss & " ADD jy_actdate VARCHAR(20) DEFAULT '', "

                ss = ss & " ADD jy_docuser VARCHAR(20) DEFAULT '', "
                ss = ss & " ADD jy_upuser VARCHAR(20) DEFAULT '', "
                ss = ss & " ADD jy_dcuser VARCHAR(20) DEFAULT '', "
                ss = ss & " ADD jy_puuser VARCHAR(255) DEFAULT '', "
                ss = ss & " ADD jy_actuser VARCHAR(255) DEFAULT '', "
                ' The MEDIUMBLOB and TEXT columns have no DEFAULT clause, so rows that already
                ' exist hold NULL in them after the change.
                ss = ss & " ADD jy_insign MEDIUMBLOB, "
                ss = ss & " ADD jy_docsign MEDIUMBLOB, "
                ss = ss & " ADD jy_upsign MEDIUMBLOB, "
                ss = ss & " ADD jy_dcsign MEDIUMBLOB, "
                ss = ss & " ADD jy_pusign MEDIUMBLOB, "
                ss = ss & " ADD jy_actsign MEDIUMBLOB, "
                ss = ss & " ADD jy_incert TEXT, "
                ss = ss & " ADD jy_doccert TEXT, "
                ss = ss & " ADD jy_upcert TEXT, "
                ss = ss & " ADD jy_dccert TEXT, "
                ss = ss & " ADD jy_pucert TEXT, "
                ss = ss & " ADD jy_actcert TEXT, "

                ss = ss & " ADD jy_etc6 VARCHAR(255) DEFAULT '', "
                ss = ss & " ADD jy_etc7 VARCHAR(255) DEFAULT '', "
                ss = ss & " ADD jy_etc8 VARCHAR(255) DEFAULT '', "
                ss = ss & " ADD jy_etc9 VARCHAR(255) DEFAULT '', "
                ss = ss & " ADD jy_etc10 VARCHAR(255) DEFAULT '', "
                ss = ss & " ADD jy_etc11 VARCHAR(255) DEFAULT '', "
                ss = ss & " ADD jy_etc12 VARCHAR(255) DEFAULT '', "
                ss = ss & " ADD jy_etc13 VARCHAR(255) DEFAULT '', "
                ss = ss & " ADD jy_etc14 VARCHAR(255) DEFAULT '', "
                ss = ss & " ADD jy_etc15 VARCHAR(255) DEFAULT '', "

                ' The closing clause has no trailing comma, while every clause before it must end
                ' in one for the statement to parse. The indexed columns are not added by this
                ' statement, so they must already exist in the table being upgraded.
                ss = ss & " ADD INDEX emrjyindex1 ( jy_yscode, jy_chart, jy_ymd, jy_dd, jy_jrauto, jy_hcode, jy_mcode, jy_gu, jy_wecode )"

                DB_EXECUTE(myCon, ss, DbName)
            End If

            If FieldExist(DbName, tbName, "jy_ordernumber") = False Then '오더 의뢰번호와 오더의 결과를 매칭시키기 위한 컬럼을 추가
                ' From this block on, the ALTER statements name tbName without the DbName prefix
                ' used above. The table is therefore resolved in whichever database the statement
                ' runs against when DB_EXECUTE receives DbName.
                ss = " ALTER TABLE " & tbName & " "
                ss = ss & " ADD jy_ordernumber VARCHAR(30) DEFAULT '', "
                ss = ss & " ADD jy_durnumber VARCHAR(20) DEFAULT '', "
                ss = ss & " ADD jy_etc16 VARCHAR(255) DEFAULT '', "
                ss = ss & " ADD jy_etc17 VARCHAR(255) DEFAULT '', "
                ss = ss & " ADD jy_etc18 VARCHAR(255) DEFAULT '', "
                ss = ss & " ADD jy_etc19 VARCHAR(255) DEFAULT '', "
                ss = ss & " ADD jy_etc20 VARCHAR(255) DEFAULT '' "
                DB_EXECUTE(myCon, ss, DbName)
            End If

            ' NOT NULL DEFAULT 0 gives every existing row jy_daycnt = 0, which matches the
            ' definition in the CREATE path.
            If FieldExist(DbName, tbName, "jy_daycnt") = False Then
                ss = " ALTER TABLE " & tbName & " "
                ss = ss & " ADD COLUMN jy_daycnt int(11) NOT NULL DEFAULT 0 "
                DB_EXECUTE(myCon, ss, DbName)
            End If

            ' This step checks for the index, not for a column. It adds the same emrjyindex3 on
            ' jy_jrauto and jy_milto that the CREATE path declares.
            If IndexExist(DbName, tbName, "emrjyindex3") = False Then
                ss = " ALTER TABLE " & DbName & "." & tbName & " "
                ss = ss & " ADD INDEX emrjyindex3 ( jy_jrauto, jy_milto ) "

                DB_EXECUTE(myCon, ss, DbName)
            End If

            ' jy_changeorder guards a group of eight columns. The three CHAR(1) flags default to
            ' '0', and jy_etc21 to jy_etc25 default to an empty string.
            If FieldExist(DbName, tbName, "jy_changeorder") = False Then
                ss = " ALTER TABLE " & tbName & " "
                ss = ss & " ADD jy_changeorder CHAR(1) DEFAULT '0', "
                ss = ss & " ADD jy_notpulv CHAR(1) DEFAULT '0', "
                ss = ss & " ADD jy_onotpulv CHAR(1) DEFAULT '0', "
                ss = ss & " ADD jy_etc21 VARCHAR(255) DEFAULT '', "
                ss = ss & " ADD jy_etc22 VARCHAR(255) DEFAULT '', "
                ss = ss & " ADD jy_etc23 VARCHAR(255) DEFAULT '', "
                ss = ss & " ADD jy_etc24 VARCHAR(255) DEFAULT '', "
                ss = ss & " ADD jy_etc25 VARCHAR(255) DEFAULT '' "
                DB_EXECUTE(myCon, ss, DbName)
            End If

            ' Only the type of jy_dpcode is checked, yet both jy_dpcode and jy_odpcode are
            ' redefined. CHANGE repeats each name because it takes an old and a new name, and the
            ' definition it gives replaces the column's whole previous definition, including the
            ' DEFAULT.
            If FieldTypeExist(DbName, tbName, "jy_dpcode", "VARCHAR(5)") = False Then
                ss = " ALTER TABLE " & tbName
                ss = ss & " CHANGE jy_dpcode jy_dpcode VARCHAR(5)  DEFAULT '', "
                ss = ss & " CHANGE jy_odpcode jy_odpcode VARCHAR(5)  DEFAULT '' "
                DB_EXECUTE(myCon, ss, DbName)
            End If

            ' MODIFY leaves jy_yscode NOT NULL with no DEFAULT. The CREATE path instead declares
            ' it VARCHAR(20) DEFAULT '', so a table upgraded here and a table created below differ
            ' on this column.
            If FieldTypeExist(DbName, tbName, "jy_yscode", "VARCHAR(20)") = False Then
                ss = " ALTER TABLE " & tbName & " "
                ss = ss & " MODIFY jy_yscode VARCHAR(20) NOT NULL "
                DB_EXECUTE(myCon, ss, DbName)
            End If
            If FieldExist(DbName, tbName, "jy_bubcode") = False Then
                ' The interpolated string inserts tbName, and its line breaks are ordinary SQL
                ' whitespace. AFTER jy_jcode requires jy_jcode to exist. The NOT NULL columns
                ' without DEFAULT give existing rows MySQL's implicit empty string.
                ss = $"
                            ALTER TABLE {tbName}
                            ADD COLUMN jy_bubcode VARCHAR(2) NOT NULL AFTER jy_jcode,
                            ADD COLUMN jy_etc26 VARCHAR(50) NOT NULL,
                            ADD COLUMN jy_etc27 VARCHAR(50) NOT NULL,
                            ADD COLUMN jy_etc28 VARCHAR(50) NOT NULL,
                            ADD COLUMN jy_etc29 VARCHAR(50) NOT NULL,
                            ADD COLUMN jy_etc30 VARCHAR(50) NOT NULL"
                DB_EXECUTE(myCon, ss, DbName)

            End If


            ' This single-column step follows the same pattern: jy_jgubun is both the probed
            ' column and the only column added.
            If FieldExist(DbName, tbName, "jy_jgubun") = False Then
                ss = $"
                            ALTER TABLE {tbName}
                            ADD COLUMN jy_jgubun VARCHAR(10) NOT NULL"
                DB_EXECUTE(myCon, ss, DbName)
            End If

            ' AFTER jy_orderchongto depends on the jy_dc block above having run first, because
            ' that block is where older tables receive jy_orderchongto. Moving this block earlier
            ' would break the upgrade of a table that has neither column. Existing rows receive 0.
            If FieldExist(DbName, tbName, "jy_ordercount") = False Then
                ss = $"
                ALTER TABLE {tbName}
                ADD COLUMN jy_ordercount INTEGER NOT NULL AFTER jy_orderchongto "
                DB_EXECUTE(myCon, ss, DbName)
            End If

            ' jy_kind guards thirty-one columns: jy_kind plus ten numbered triples of jy_timeN
            ' VARCHAR(4), jy_chkN VARCHAR(1) and jy_userN VARCHAR(10), all NOT NULL. The CREATE
            ' path lists the same set.
            If FieldExist(DbName, tbName, "jy_kind") = False Then
                ss = $"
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
                DB_EXECUTE(myCon, ss, DbName)
            End If

            ' Ends the upgrade path, so a table found in _dataTable never reaches the CREATE
            ' statement below.
            Return

        End If

        ' This point is reached only when _dataTable has no row for the pair. IF NOT EXISTS turns
        ' the statement into a no-op when a table of that name is already in DbName, and in that
        ' case none of the upgrade steps above run either.
        ss = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        ' jy_auto is the AUTO_INCREMENT column and, through the PRIMARY KEY clause at the end, the
        ' row key.
        ss = ss & " jy_auto BIGINT NOT NULL AUTO_INCREMENT, "
        ss = ss & " jy_jrauto BIGINT DEFAULT 0, "
        ss = ss & " jy_saup VARCHAR(2) NOT NULL, "
        ss = ss & " jy_weibgu VARCHAR(1) NOT NULL, "
        ss = ss & " jy_chart VARCHAR(8) NOT NULL, "
        ss = ss & " jy_yuhyung VARCHAR(2) NOT NULL, "
        ss = ss & " jy_jinchal VARCHAR(2) NOT NULL, "
        ss = ss & " jy_dd VARCHAR(2) NOT NULL, "
        ss = ss & " jy_ymd VARCHAR(8) NOT NULL, "
        ss = ss & " jy_dup INTEGER NOT NULL, "
        ss = ss & " jy_mcauto BIGINT DEFAULT 0, "
        ss = ss & " jy_yscode VARCHAR(20) DEFAULT '', "
        ss = ss & " jy_basis VARCHAR(1) DEFAULT '', "
        ss = ss & " jy_secode VARCHAR(20) DEFAULT '', "
        ss = ss & " jy_myung VARCHAR(255) DEFAULT '', "
        ss = ss & " jy_gu VARCHAR(1) DEFAULT '', "
        ss = ss & " jy_wecode VARCHAR(2) DEFAULT '', "
        ss = ss & " jy_hcode VARCHAR(2) DEFAULT '', "
        ss = ss & " jy_mcode VARCHAR(2) DEFAULT '', "
        ss = ss & " jy_danga DOUBLE DEFAULT 0, "
        ss = ss & " jy_jumsu DOUBLE DEFAULT 0, "
        ss = ss & " jy_ilto DOUBLE DEFAULT 0, "
        ss = ss & " jy_haesu INTEGER DEFAULT 0, "
        ss = ss & " jy_chongto INTEGER DEFAULT 0, "
        ss = ss & " jy_htoyak DOUBLE DEFAULT 0, "
        ss = ss & " jy_yongbup VARCHAR(100) DEFAULT '', "
        ss = ss & " jy_chim VARCHAR(1) DEFAULT '', "
        ss = ss & " jy_hyul1 VARCHAR(9) DEFAULT '', "
        ss = ss & " jy_hyul2 VARCHAR(9) DEFAULT '', "
        ss = ss & " jy_hyul3 VARCHAR(9) DEFAULT '', "
        ss = ss & " jy_simya VARCHAR(1) DEFAULT '', "
        ss = ss & " jy_extendcode VARCHAR(150) DEFAULT '', "
        ss = ss & " jy_gyobu INTEGER DEFAULT 0, "
        ss = ss & " jy_kumak DOUBLE DEFAULT 0, "
        ss = ss & " jy_gumymd VARCHAR(8) DEFAULT '', "
        ss = ss & " jy_changeymd VARCHAR(8) DEFAULT '', "
        ss = ss & " jy_gschk VARCHAR(1) DEFAULT '', "
        ss = ss & " jy_username VARCHAR(20) DEFAULT '', "
        ss = ss & " jy_giwang VARCHAR(1) DEFAULT '0', "
        ss = ss & " jy_dpgubun VARCHAR(2) DEFAULT '', "
        ss = ss & " jy_dpcode VARCHAR(5) DEFAULT '', "
        ss = ss & " jy_sutakkiho VARCHAR(8) DEFAULT '', "
        ss = ss & " jy_send VARCHAR(1) DEFAULT '', "
        ss = ss & " jy_bcode VARCHAR(2) DEFAULT '', "
        ss = ss & " jy_jcode VARCHAR(2) DEFAULT '', "
        ' The column list repeats the columns that the upgrade path adds. A new column must be
        ' added both here and as a new guarded block in the Else branch, or newly created and
        ' upgraded tables will differ.
        ss = ss & " jy_bubcode VARCHAR(2) NOT NULL, "

        ss = ss & " jy_chamgo VARCHAR(255) DEFAULT '', "
        ss = ss & " jy_bs VARCHAR(1) DEFAULT '0', "
        ss = ss & " jy_rilto DOUBLE DEFAULT 0, "
        ss = ss & " jy_milto DOUBLE DEFAULT 0, "
        ss = ss & " jy_lilto DOUBLE DEFAULT 0, "
        ss = ss & " jy_dilto DOUBLE DEFAULT 0, "
        ss = ss & " jy_bilto DOUBLE DEFAULT 0, "
        ss = ss & " jy_ybchasu VARCHAR(10) DEFAULT '', "
        ss = ss & " jy_etc1 VARCHAR(255) DEFAULT '', "
        ss = ss & " jy_etc2 VARCHAR(255) DEFAULT '', "
        ss = ss & " jy_etc3 VARCHAR(255) DEFAULT '', "
        ss = ss & " jy_etc4 VARCHAR(255) DEFAULT '', "
        ss = ss & " jy_etc5 VARCHAR(255) DEFAULT '', "

        ss = ss & " jy_dc VARCHAR(1) NOT NULL DEFAULT '0', "
        ss = ss & " jy_orderday VARCHAR(20) DEFAULT '', "
        ss = ss & " jy_orderchongto INTEGER DEFAULT 0, "
        ' jy_ordercount sits right after jy_orderchongto, matching the AFTER position the upgrade
        ' path gives it.
        ss = ss & " jy_ordercount INTEGER NOT NULL, "
        ss = ss & " jy_tewonyak VARCHAR(1) DEFAULT '0', "
        ss = ss & " jy_obasis VARCHAR(1) DEFAULT '', "
        ss = ss & " jy_osecode VARCHAR(8) DEFAULT '', "
        ss = ss & " jy_ogu VARCHAR(1) DEFAULT '', "
        ss = ss & " jy_owecode VARCHAR(2) DEFAULT '', "
        ss = ss & " jy_oilto DOUBLE DEFAULT 0, "
        ss = ss & " jy_ohaesu INTEGER DEFAULT 0, "
        ss = ss & " jy_ochongto INTEGER DEFAULT 0, "
        ss = ss & " jy_oyongbup VARCHAR(100) DEFAULT '', "
        ss = ss & " jy_ochim VARCHAR(1) DEFAULT '', "
        ss = ss & " jy_ohyul1 VARCHAR(9) DEFAULT '', "
        ss = ss & " jy_ohyul2 VARCHAR(9) DEFAULT '', "
        ss = ss & " jy_ohyul3 VARCHAR(9) DEFAULT '', "
        ss = ss & " jy_osimya VARCHAR(1) DEFAULT '', "
        ss = ss & " jy_ogonghyu VARCHAR(1) DEFAULT '', "
        ss = ss & " jy_ostat VARCHAR(1) DEFAULT '', "
        ss = ss & " jy_ogschk VARCHAR(1) DEFAULT '', "
        ss = ss & " jy_oextendcode VARCHAR(150) DEFAULT '', "
        ss = ss & " jy_ochamgo VARCHAR(255) DEFAULT '', "
        ss = ss & " jy_ogiwang VARCHAR(1) DEFAULT '0', "
        ss = ss & " jy_odpgubun VARCHAR(2) DEFAULT '', "
        ss = ss & " jy_odpcode VARCHAR(5) DEFAULT '', "
        ss = ss & " jy_osend VARCHAR(1) DEFAULT '', "


        ss = ss & " jy_docdate VARCHAR(255) DEFAULT '', "
        ss = ss & " jy_dcdate VARCHAR(255) DEFAULT '', "
        ss = ss & " jy_pudate VARCHAR(255) DEFAULT '', "
        ss = ss & " jy_actdate VARCHAR(20) DEFAULT '', "


        ss = ss & " jy_docuser VARCHAR(20) DEFAULT '', "
        ss = ss & " jy_upuser VARCHAR(20) DEFAULT '', "
        ss = ss & " jy_dcuser VARCHAR(20) DEFAULT '', "
        ss = ss & " jy_puuser VARCHAR(255) DEFAULT '', "
        ss = ss & " jy_actuser VARCHAR(255) DEFAULT '', "
        ss = ss & " jy_insign MEDIUMBLOB, "
        ss = ss & " jy_docsign MEDIUMBLOB, "
        ss = ss & " jy_upsign MEDIUMBLOB, "
        ss = ss & " jy_dcsign MEDIUMBLOB, "
        ss = ss & " jy_pusign MEDIUMBLOB, "
        ss = ss & " jy_actsign MEDIUMBLOB, "
        ss = ss & " jy_incert TEXT, "
        ss = ss & " jy_doccert TEXT, "
        ss = ss & " jy_upcert TEXT, "
        ss = ss & " jy_dccert TEXT, "
        ss = ss & " jy_pucert TEXT, "
        ss = ss & " jy_actcert TEXT, "

        ss = ss & " jy_etc6 VARCHAR(255) DEFAULT '', "
        ss = ss & " jy_etc7 VARCHAR(255) DEFAULT '', "
        ss = ss & " jy_etc8 VARCHAR(255) DEFAULT '', "
        ss = ss & " jy_etc9 VARCHAR(255) DEFAULT '', "
        ss = ss & " jy_etc10 VARCHAR(255) DEFAULT '', "
        ss = ss & " jy_etc11 VARCHAR(255) DEFAULT '', "
        ss = ss & " jy_etc12 VARCHAR(255) DEFAULT '', "
        ss = ss & " jy_etc13 VARCHAR(255) DEFAULT '', "
        ss = ss & " jy_etc14 VARCHAR(255) DEFAULT '', "
        ss = ss & " jy_etc15 VARCHAR(255) DEFAULT '', "
        ss = ss & " jy_ordernumber VARCHAR(30) DEFAULT '', "
        ss = ss & " jy_durnumber VARCHAR(20) DEFAULT '', "
        ss = ss & " jy_etc16 VARCHAR(255) DEFAULT '', "
        ss = ss & " jy_etc17 VARCHAR(255) DEFAULT '', "
        ss = ss & " jy_etc18 VARCHAR(255) DEFAULT '', "
        ss = ss & " jy_etc19 VARCHAR(255) DEFAULT '', "
        ss = ss & " jy_etc20 VARCHAR(255) DEFAULT '', "
        ss = ss & " jy_daycnt int(11) NOT NULL DEFAULT 0, "
        ss = ss & " jy_changeorder CHAR(1) DEFAULT '0', "
        ss = ss & " jy_notpulv CHAR(1) DEFAULT '0', "
        ss = ss & " jy_onotpulv CHAR(1) DEFAULT '0', "
        ss = ss & " jy_etc21 VARCHAR(255) DEFAULT '', "
        ss = ss & " jy_etc22 VARCHAR(255) DEFAULT '', "
        ss = ss & " jy_etc23 VARCHAR(255) DEFAULT '', "
        ss = ss & " jy_etc24 VARCHAR(255) DEFAULT '', "
        ss = ss & " jy_etc25 VARCHAR(255) DEFAULT '', "
        ss = ss & " jy_etc26 VARCHAR(50) NOT NULL, "
        ss = ss & " jy_etc27 VARCHAR(50) NOT NULL, "
        ss = ss & " jy_etc28 VARCHAR(50) NOT NULL, "
        ss = ss & " jy_etc29 VARCHAR(50) NOT NULL, "
        ' The closing part is a multi-line string literal whose line breaks count as SQL
        ' whitespace. It ends with a comma so that the PRIMARY KEY clause appended next continues
        ' the same list.
        ss = ss & " jy_etc30 VARCHAR(50) NOT NULL,
                jy_jgubun VARCHAR(10) NOT NULL,
                jy_kind VARCHAR(1) NOT NULL,
                jy_time1 VARCHAR(4) NOT NULL,
                jy_chk1 VARCHAR(1) NOT NULL,
                jy_user1 VARCHAR(10) NOT NULL,
                jy_time2 VARCHAR(4) NOT NULL,
                jy_chk2 VARCHAR(1) NOT NULL,
                jy_user2 VARCHAR(10) NOT NULL,
                jy_time3 VARCHAR(4) NOT NULL,
                jy_chk3 VARCHAR(1) NOT NULL,
                jy_user3 VARCHAR(10) NOT NULL,
                jy_time4 VARCHAR(4) NOT NULL,
                jy_chk4 VARCHAR(1) NOT NULL,
                jy_user4 VARCHAR(10) NOT NULL,
                jy_time5 VARCHAR(4) NOT NULL,
                jy_chk5 VARCHAR(1) NOT NULL,
                jy_user5 VARCHAR(10) NOT NULL,
                jy_time6 VARCHAR(4) NOT NULL,
                jy_chk6 VARCHAR(1) NOT NULL,
                jy_user6 VARCHAR(10) NOT NULL,
                jy_time7 VARCHAR(4) NOT NULL,
                jy_chk7 VARCHAR(1) NOT NULL,
                jy_user7 VARCHAR(10) NOT NULL,
                jy_time8 VARCHAR(4) NOT NULL,
                jy_chk8 VARCHAR(1) NOT NULL,
                jy_user8 VARCHAR(10) NOT NULL,
                jy_time9 VARCHAR(4) NOT NULL,
                jy_chk9 VARCHAR(1) NOT NULL,
                jy_user9 VARCHAR(10) NOT NULL,
                jy_time10 VARCHAR(4) NOT NULL,
                jy_chk10 VARCHAR(1) NOT NULL,
                jy_user10 VARCHAR(10) NOT NULL,"

        ' The key and index clauses share the parenthesised list with the columns, which is why
        ' each one ends in a comma except the last.
        ss = ss & " PRIMARY KEY ( jy_auto ), "
        ' emrjyindex is created only here. No block in the upgrade path adds or changes it.
        ss = ss & " INDEX emrjyindex  ( jy_chart, jy_ymd, jy_dd, jy_jrauto, jy_saup, jy_weibgu, jy_yuhyung, jy_jinchal, jy_auto, jy_dup, jy_yscode, jy_dc ), "
        ss = ss & " INDEX emrjyindex1 ( jy_yscode, jy_chart, jy_ymd, jy_dd, jy_jrauto, jy_hcode, jy_mcode, jy_gu, jy_wecode ), "
        ' The second closing parenthesis after emrjyindex3 ends the list opened on the CREATE
        ' TABLE line.
        ss = ss & " INDEX emrjyindex3 ( jy_jrauto, jy_milto )) "

        ' When WSREC.DBEtc equals "4", the finished CREATE text is also handed to
        ' _dbEngineService.AppendEngineQuery before it runs, and any other value skips that call.
        ' None of the ALTER statements in the upgrade path are passed there.
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(ss)
        End If

        ' The same call runs the statement whether or not the engine service received it, using
        ' the connection and database name given to the method.
        DB_EXECUTE(myCon, ss, DbName)

    End Sub

End Class
