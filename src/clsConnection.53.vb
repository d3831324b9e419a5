' Brings one MySQL table to a fixed column layout: it creates the table when the table catalogue
' held in _dataTable has no row for it, and otherwise applies a chain of ALTER TABLE steps to an
' existing table. Each step is guarded by a column check (FieldExist, FieldTypeExist) and, in one
' case, index checks (IndexExist). Once a step has succeeded, later calls skip it. The steps must
' run in the order written, because many AFTER clauses name columns that only an earlier step
' adds. Every statement is built as a string and sent through DB_EXECUTE with the same connection
' and database name.
Option Strict Off
Option Explicit On
Imports MySql.Data.MySqlClient
Imports ConvenientLib
Imports syviRex.Log
Partial Public Class clsConnection
    ''' <summary>
    ''' Either creates tbName or upgrades it in place, depending on whether _dataTable lists it
    ''' under DbName. Log changes only the CREATE path: it adds audit columns and moves the primary
    ''' key to ldl_logauto. The upgrade path ignores Log. Nothing is returned; the effect is only
    ''' the DDL and DML sent through DB_EXECUTE.
    ''' </summary>
    Private Sub LtcDRGListCreate(myCon As MySqlConnection, DbName As String, tbName As String, Optional Log As Boolean = False)
        Dim strQuery As String

        ' strQuery is rebuilt from scratch by every step below, so this starting value is never
        ' sent on its own.
        strQuery = ""

        ' Without the catalogue table the method cannot tell create from upgrade, so it does
        ' nothing at all: no CREATE and no ALTER is issued.
        If _dataTable Is Nothing Then Exit Sub
        ' Looks up the pair in the catalogue by its two name columns. For DbName "db1" and tbName
        ' "tbl1" the filter reads 데이터베이스 = 'db1' AND 테이블명 = 'tbl1'. Zero matching rows sends
        ' control to the CREATE TABLE block at nextpos. Any match falls through to the upgrade
        ' steps.
        If _dataTable.Select($"데이터베이스 = '{DbName}' AND 테이블명 = '{tbName}'").Length = 0 Then GoTo nextpos

        '중품질관리관련(2020-01-03)
        If Not FieldExist(DbName, tbName, "ldl_dc") Then
            ' First upgrade step, keyed on ldl_dc. Every later step assumes it has run, because
            ' they place columns AFTER ldl_auto, ldl_dcuser, ldl_dcsign and ldl_dccert, which are
            ' added here.
            strQuery = " ALTER TABLE " & DbName & "." & tbName & " "
            ' The existing primary key has to go in the same statement that adds the new one. A
            ' table can have only one primary key, and the AUTO_INCREMENT column ldl_auto must be
            ' a key when the statement completes.
            strQuery = strQuery & " DROP PRIMARY KEY, "
            ' FIRST puts ldl_auto in front of all existing columns. As an AUTO_INCREMENT column,
            ' it gives every existing row its own generated number during the ALTER.
            strQuery = strQuery & " ADD ldl_auto BIGINT NOT NULL AUTO_INCREMENT FIRST, "
            ' Because this column is NOT NULL with DEFAULT '0', every existing row gets '0' when
            ' the column is added.
            strQuery = strQuery & " ADD ldl_dc VARCHAR(1) NOT NULL DEFAULT '0', "
            strQuery = strQuery & " ADD ldl_dcdate VARCHAR(20) DEFAULT '', "
            strQuery = strQuery & " ADD ldl_dcuser VARCHAR(20) DEFAULT '', "
            strQuery = strQuery & " ADD ldl_insign MEDIUMBLOB, "
            strQuery = strQuery & " ADD ldl_upsign MEDIUMBLOB, "
            strQuery = strQuery & " ADD ldl_dcsign MEDIUMBLOB, "
            strQuery = strQuery & " ADD ldl_incert TEXT, "
            strQuery = strQuery & " ADD ldl_upcert TEXT, "
            strQuery = strQuery & " ADD ldl_dccert TEXT, "
            strQuery = strQuery & " ADD ldl_etc11 VARCHAR(255) DEFAULT '', "
            strQuery = strQuery & " ADD ldl_etc12 VARCHAR(255) DEFAULT '', "
            strQuery = strQuery & " ADD ldl_etc13 VARCHAR(255) DEFAULT '', "
            strQuery = strQuery & " ADD ldl_etc14 VARCHAR(255) DEFAULT '', "
            strQuery = strQuery & " ADD ldl_etc15 VARCHAR(255) DEFAULT '', "
            ' Makes the new surrogate column the key. The composite key dropped above is not
            ' recreated as a key, only as part of the index on the next line.
            strQuery = strQuery & " ADD PRIMARY KEY ( ldl_auto ), "
            ' The composite index lists ldl_ymd, ldl_saup, ldl_chart, ldl_yuhyung, ldl_ibymd and
            ' ldl_startymd. These must already exist in the table, together with ldl_dc, which is
            ' added earlier in this same statement.
            strQuery = strQuery & " ADD INDEX emrldlindex ( ldl_ymd, ldl_saup, ldl_chart, ldl_yuhyung, ldl_ibymd, ldl_startymd, ldl_dc ) "
            DB_EXECUTE(myCon, strQuery, DbName)
        End If
        ' Second step, keyed on ldl_f1_w. The UPDATE below runs only in the same call that adds
        ' the column, so existing data is shifted exactly once.
        If Not FieldExist(DbName, tbName, "ldl_f1_w") Then
            strQuery = " ALTER TABLE " & DbName & "." & tbName & " "
            ' Needs ldl_f1_v to exist already, since the new column is placed right after it.
            strQuery = strQuery & " ADD ldl_f1_w INTEGER DEFAULT 0 AFTER ldl_f1_v "
            DB_EXECUTE(myCon, strQuery, DbName)

            ' Moves every row's current ldl_f1_v value into the new ldl_f1_w and resets ldl_f1_v
            ' to 0. For example, a row with ldl_f1_v = 3 ends up with ldl_f1_v = 0 and ldl_f1_w =
            ' 3. There is no WHERE clause, so all rows are affected. The statement must follow the
            ' ALTER, or ldl_f1_w would not exist yet.
            strQuery = " UPDATE " & DbName & "." & tbName & " SET "
            strQuery = strQuery & " ldl_f1_w = ldl_f1_v, "
            strQuery = strQuery & " ldl_f1_v = 0 "
            DB_EXECUTE(myCon, strQuery, DbName)
        End If

        '변경관련
        If Not FieldExist(DbName, tbName, "ldl_beginymd") Then
            ' Third step, keyed on ldl_beginymd. ldl_beginymd can be placed AFTER ldl_change in
            ' the same statement because MySQL applies the ADD clauses in order.
            strQuery = " ALTER TABLE " & DbName & "." & tbName & " "
            strQuery = strQuery & " ADD ldl_change VARCHAR(1) NOT NULL DEFAULT 0 AFTER ldl_startymd, "
            ' Has no DEFAULT although it is NOT NULL, so existing rows receive MySQL's implicit
            ' default for a VARCHAR, an empty string.
            strQuery = strQuery & " ADD ldl_beginymd VARCHAR(8) NOT NULL AFTER ldl_change "
            DB_EXECUTE(myCon, strQuery, DbName)
        End If

        ' This step checks the column's type rather than its presence. It converts ldl_etc8 to
        ' TEXT only when FieldTypeExist does not report that type, which matches the TEXT
        ' definition in the CREATE block.
        If Not FieldTypeExist(DbName, tbName, "ldl_etc8", "TEXT") Then
            ' From here on, the table name is not qualified with DbName. The statements therefore
            ' resolve against the connection's current database, unlike the three steps above.
            strQuery = " ALTER TABLE " & tbName & " "
            strQuery = strQuery & " MODIFY ldl_etc8 TEXT "
            DB_EXECUTE(myCon, strQuery, DbName)
        End If

        ' Keyed on ldl_enctype. Existing rows get 'Y' from the default.
        If Not FieldExist(DbName, tbName, "ldl_enctype") Then
            strQuery = " ALTER TABLE " & tbName & " "
            strQuery = strQuery & " ADD ldl_enctype VARCHAR(1) DEFAULT 'Y', "
            ' Widens ldl_jumin to VARCHAR(48) NOT NULL in the same statement, matching the width
            ' used in the CREATE block.
            strQuery = strQuery & " MODIFY ldl_jumin VARCHAR(48) NOT NULL "
            DB_EXECUTE(myCon, strQuery, DbName)
        End If

        ' The largest step, keyed on ldl_index. It relies on earlier steps for its anchors:
        ' ldl_auto, ldl_dcuser, ldl_dcsign and ldl_dccert from the first step, ldl_f1_w from the
        ' second, and ldl_change from the third, which ldlindex9 indexes.
        If Not FieldExist(DbName, tbName, "ldl_index") Then
            strQuery = " ALTER TABLE " & tbName & " "
            ' Each DROP INDEX clause is added only when IndexExist finds that index, because
            ' dropping a missing index fails the whole ALTER. Each clause ends in a comma, and an
            ' ADD always follows, so any mix is valid. For example, if only emrldlindex2 exists,
            ' the statement starts with DROP INDEX emrldlindex2, ADD ldl_version.
            If IndexExist(DbName, tbName, "emrldlindex1") Then strQuery = strQuery & " DROP INDEX emrldlindex1, "
            If IndexExist(DbName, tbName, "emrldlindex2") Then strQuery = strQuery & " DROP INDEX emrldlindex2, "
            ' Placed right after ldl_auto, which is the first column after the first step, so
            ' ldl_version becomes the second column.
            strQuery = strQuery & " ADD ldl_version VARCHAR(6) NOT NULL DEFAULT '' AFTER ldl_auto, "
            ' ldl_jinchal goes directly after ldl_startymd, which pushes the earlier ldl_change
            ' one place to the right. ldl_index then follows ldl_jinchal. The result is the order
            ' ldl_startymd, ldl_jinchal, ldl_index, ldl_change, ldl_beginymd, the same order the
            ' CREATE block uses.
            strQuery = strQuery & " ADD ldl_jinchal VARCHAR(2) NOT NULL DEFAULT '' AFTER ldl_startymd, "
            strQuery = strQuery & " ADD ldl_index VARCHAR(1) NOT NULL DEFAULT '0' AFTER ldl_jinchal, "
            strQuery = strQuery & " ADD ldl_a10_a INTEGER DEFAULT 0 AFTER ldl_bplow, "
            strQuery = strQuery & " ADD ldl_a10_b INTEGER DEFAULT 0 AFTER ldl_a10_a, "
            strQuery = strQuery & " ADD ldl_a10_c INTEGER DEFAULT 0 AFTER ldl_a10_b, "
            strQuery = strQuery & " ADD ldl_a10_d INTEGER DEFAULT 0 AFTER ldl_a10_c, "
            ' Unlike its neighbours, ldl_a11 defaults to 1, so existing rows get 1 and not 0. The
            ' CREATE block repeats that default.
            strQuery = strQuery & " ADD ldl_a11 INTEGER DEFAULT 1 AFTER ldl_a10_d, "
            strQuery = strQuery & " ADD ldl_a12_a INTEGER DEFAULT 0 AFTER ldl_a11, "
            strQuery = strQuery & " ADD ldl_a12_b1 INTEGER DEFAULT 0 AFTER ldl_a12_a, "
            strQuery = strQuery & " ADD ldl_a12_b2 INTEGER DEFAULT 0 AFTER ldl_a12_b1, "
            strQuery = strQuery & " ADD ldl_a12_b3 INTEGER DEFAULT 0 AFTER ldl_a12_b2, "
            strQuery = strQuery & " ADD ldl_a12_b4 INTEGER DEFAULT 0 AFTER ldl_a12_b3, "
            strQuery = strQuery & " ADD ldl_a12_b5 INTEGER DEFAULT 0 AFTER ldl_a12_b4, "
            strQuery = strQuery & " ADD ldl_a12_b6 INTEGER DEFAULT 0 AFTER ldl_a12_b5, "
            strQuery = strQuery & " ADD ldl_a12_b7 INTEGER DEFAULT 0 AFTER ldl_a12_b6, "
            strQuery = strQuery & " ADD ldl_a12_b8 INTEGER DEFAULT 0 AFTER ldl_a12_b7, "
            strQuery = strQuery & " ADD ldl_a13 INTEGER DEFAULT 0 AFTER ldl_a12_b8, "
            strQuery = strQuery & " ADD ldl_a14_a INTEGER DEFAULT 0 AFTER ldl_a13, "
            strQuery = strQuery & " ADD ldl_a14_b INTEGER DEFAULT 0 AFTER ldl_a14_a, "
            strQuery = strQuery & " ADD ldl_a14_c INTEGER DEFAULT 0 AFTER ldl_a14_b, "
            strQuery = strQuery & " ADD ldl_a14_d INTEGER DEFAULT 0 AFTER ldl_a14_c, "
            strQuery = strQuery & " ADD ldl_a14_e INTEGER DEFAULT 0 AFTER ldl_a14_d, "
            strQuery = strQuery & " ADD ldl_a14_f INTEGER DEFAULT 0 AFTER ldl_a14_e, "
            strQuery = strQuery & " ADD ldl_a14_g INTEGER DEFAULT 0 AFTER ldl_a14_f, "
            ' Anchored on ldl_c6_b2, a column this method never adds, so it must already be
            ' present in the table being upgraded.
            strQuery = strQuery & " ADD ldl_c7_a INTEGER DEFAULT 0 AFTER ldl_c6_b2, "
            strQuery = strQuery & " ADD ldl_c7_b1 FLOAT DEFAULT 0 AFTER ldl_c7_a, "
            strQuery = strQuery & " ADD ldl_c7_b2 VARCHAR(8) DEFAULT '' AFTER ldl_c7_b1, "
            strQuery = strQuery & " ADD ldl_c7_c INTEGER DEFAULT 0 AFTER ldl_c7_b2, "
            strQuery = strQuery & " ADD ldl_c7_d1 INTEGER DEFAULT 0 AFTER ldl_c7_c, "
            strQuery = strQuery & " ADD ldl_c7_d2 VARCHAR(8) DEFAULT '' AFTER ldl_c7_d1, "
            strQuery = strQuery & " ADD ldl_e3_g1 VARCHAR(8) DEFAULT '' AFTER ldl_e3_g, "
            strQuery = strQuery & " ADD ldl_e4 INTEGER DEFAULT 0 AFTER ldl_e3_h, "
            ' Chained after ldl_f1_w, which the second step added. ldl_f1_y through ldl_f1_ab then
            ' each follow the column added just before them in this statement.
            strQuery = strQuery & " ADD ldl_f1_x INTEGER DEFAULT 0 AFTER ldl_f1_w, "
            strQuery = strQuery & " ADD ldl_f1_y INTEGER DEFAULT 0 AFTER ldl_f1_x, "
            strQuery = strQuery & " ADD ldl_f1_z INTEGER DEFAULT 0 AFTER ldl_f1_y, "
            strQuery = strQuery & " ADD ldl_f1_aa INTEGER DEFAULT 0 AFTER ldl_f1_z, "
            strQuery = strQuery & " ADD ldl_f1_ab INTEGER DEFAULT 0 AFTER ldl_f1_aa, "
            strQuery = strQuery & " ADD ldl_g1_a1 FLOAT DEFAULT 0 AFTER ldl_g1_a, "
            strQuery = strQuery & " ADD ldl_g1_a2 INTEGER DEFAULT 0 AFTER ldl_g1_a1, "
            strQuery = strQuery & " ADD ldl_g1_f INTEGER DEFAULT 0 AFTER ldl_g1_e, "
            strQuery = strQuery & " ADD ldl_g1_g INTEGER DEFAULT 0 AFTER ldl_g1_f, "
            strQuery = strQuery & " ADD ldl_g2_b1 INTEGER DEFAULT 0 AFTER ldl_g2_b, "
            strQuery = strQuery & " ADD ldl_g2_b2 INTEGER DEFAULT 0 AFTER ldl_g2_b1, "
            strQuery = strQuery & " ADD ldl_g2_b3 INTEGER DEFAULT 0 AFTER ldl_g2_b2, "
            strQuery = strQuery & " ADD ldl_h23_a INTEGER DEFAULT 0 AFTER ldl_h22, "
            strQuery = strQuery & " ADD ldl_h23_b1 FLOAT DEFAULT 0 AFTER ldl_h23_a, "
            strQuery = strQuery & " ADD ldl_h23_b2 VARCHAR(8) DEFAULT '' AFTER ldl_h23_b1, "
            strQuery = strQuery & " ADD ldl_j2 INTEGER DEFAULT 0 AFTER ldl_j1, "
            strQuery = strQuery & " ADD ldl_j3 INTEGER DEFAULT 0 AFTER ldl_j2, "
            strQuery = strQuery & " ADD ldl_j4 INTEGER DEFAULT 0 AFTER ldl_j3, "
            strQuery = strQuery & " ADD ldl_k1_e1 FLOAT DEFAULT 0 AFTER ldl_k1_e, "
            strQuery = strQuery & " ADD ldl_k1_e2 INTEGER DEFAULT 0 AFTER ldl_k1_e1, "
            strQuery = strQuery & " ADD ldl_k1_j1 INTEGER DEFAULT 0 AFTER ldl_k1_j, "
            strQuery = strQuery & " ADD ldl_k1_j2 INTEGER DEFAULT 0 AFTER ldl_k1_j1, "
            strQuery = strQuery & " ADD ldl_adl INTEGER DEFAULT 0 AFTER ldl_k2, "
            strQuery = strQuery & " ADD ldl_doctor INTEGER DEFAULT 0 AFTER ldl_adl, "
            strQuery = strQuery & " ADD ldl_doctorname VARCHAR(50) DEFAULT '' AFTER ldl_doctor, "
            ' These AFTER targets mix existing columns (ldl_updatedate) with first-step columns
            ' (ldl_dcuser, ldl_dcsign, ldl_dccert). If the first step had not run, this whole
            ' statement would fail.
            strQuery = strQuery & " ADD ldl_docdate VARCHAR(20) DEFAULT '' AFTER ldl_updatedate, "
            strQuery = strQuery & " ADD ldl_nurdate VARCHAR(20) DEFAULT '' AFTER ldl_docdate, "
            strQuery = strQuery & " ADD ldl_docuser VARCHAR(20) DEFAULT '' AFTER ldl_dcuser, "
            strQuery = strQuery & " ADD ldl_nuruser VARCHAR(20) DEFAULT '' AFTER ldl_docuser, "
            strQuery = strQuery & " ADD ldl_docsign MEDIUMBLOB AFTER ldl_dcsign, "
            strQuery = strQuery & " ADD ldl_nursign MEDIUMBLOB AFTER ldl_docsign, "
            strQuery = strQuery & " ADD ldl_doccert TEXT AFTER ldl_dccert, "
            strQuery = strQuery & " ADD ldl_nurcert TEXT AFTER ldl_doccert, "
            ' With no AFTER clause, ldl_linetext and ldl_etc16 to ldl_etc20 are appended at the
            ' end of the table, in the order written.
            strQuery = strQuery & " ADD ldl_linetext TEXT, "
            strQuery = strQuery & " ADD ldl_etc16 VARCHAR(255) DEFAULT '', "
            strQuery = strQuery & " ADD ldl_etc17 VARCHAR(255) DEFAULT '', "
            strQuery = strQuery & " ADD ldl_etc18 VARCHAR(255) DEFAULT '', "
            strQuery = strQuery & " ADD ldl_etc19 VARCHAR(255) DEFAULT '', "
            strQuery = strQuery & " ADD ldl_etc20 VARCHAR(255) DEFAULT '', "
            ' Adds the eleven single-column indexes ldlindex1 to ldlindex11, with the same names
            ' and columns as the CREATE block. Created and upgraded tables therefore end up with
            ' the same index names, although an upgraded table also keeps emrldlindex from the
            ' first step.
            strQuery = strQuery & " ADD INDEX ldlindex1 ( ldl_saup ), "
            strQuery = strQuery & " ADD INDEX ldlindex2 ( ldl_chart ), "
            strQuery = strQuery & " ADD INDEX ldlindex3 ( ldl_yuhyung ), "
            strQuery = strQuery & " ADD INDEX ldlindex4 ( ldl_ibymd ), "
            strQuery = strQuery & " ADD INDEX ldlindex5 ( ldl_startymd ), "
            strQuery = strQuery & " ADD INDEX ldlindex6 ( ldl_ymd ), "
            strQuery = strQuery & " ADD INDEX ldlindex7 ( ldl_jinchal ), "
            strQuery = strQuery & " ADD INDEX ldlindex8 ( ldl_index ), "
            strQuery = strQuery & " ADD INDEX ldlindex9 ( ldl_change ), "
            strQuery = strQuery & " ADD INDEX ldlindex10 ( ldl_beginymd ), "
            ' The last clause has no trailing comma, since nothing follows it in the ALTER.
            strQuery = strQuery & " ADD INDEX ldlindex11 ( ldl_dc ) "
            DB_EXECUTE(myCon, strQuery, DbName)
        End If

        ' Keyed on ldl_e4_a. It anchors on ldl_e4 and ldl_g1_a2, which the ldl_index step adds, so
        ' this step has to come after that one.
        If Not FieldExist(DbName, tbName, "ldl_e4_a") Then
            ' Built as a multi-line interpolated string. Only tbName is inserted, so MySQL ignores
            ' the surrounding line breaks. These INTEGER columns are NOT NULL with no DEFAULT.
            ' Existing rows get MySQL's implicit 0, and an INSERT that leaves them out depends on
            ' the server's SQL mode.
            strQuery = $"
                ALTER TABLE {tbName} 
                ADD COLUMN ldl_e4_a INTEGER NOT NULL AFTER ldl_e4,
                ADD COLUMN ldl_e4_b INTEGER NOT NULL AFTER ldl_e4_a,
                ADD COLUMN ldl_g1_a3 INTEGER NOT NULL AFTER ldl_g1_a2,
                ADD COLUMN ldl_g2_c1 INTEGER NOT NULL AFTER ldl_g2_c,
                ADD COLUMN ldl_g2_c2 INTEGER NOT NULL AFTER ldl_g2_c1,
                ADD COLUMN ldl_h3_b1 INTEGER NOT NULL AFTER ldl_h3_b,
                ADD COLUMN ldl_h3_b2 INTEGER NOT NULL AFTER ldl_h3_b1,
                ADD COLUMN ldl_i5_h INTEGER NOT NULL AFTER ldl_i5_g,
                ADD COLUMN ldl_k1_a1 INTEGER NOT NULL AFTER ldl_k1_a,
                ADD COLUMN ldl_k1_i1 INTEGER NOT NULL AFTER ldl_k1_i,
                ADD COLUMN ldl_k1_i2 INTEGER NOT NULL AFTER ldl_k1_i1"
            ' Sent the same way as the concatenated statements: the same connection and the same
            ' DbName argument.
            DB_EXECUTE(myCon, strQuery, DbName)
        End If

        ' Keyed on ldl_e3_g1_1. The chain starts after ldl_e3_g1, which the ldl_index step adds,
        ' and each new column is placed after the one added just before it. The ten _1/_2 pairs
        ' therefore land in sequence ahead of ldl_e3_h.
        If Not FieldExist(DbName, tbName, "ldl_e3_g1_1") Then
            strQuery = " ALTER TABLE " & tbName & " "
            ' These VARCHAR(8) columns are NOT NULL without DEFAULT, so existing rows receive an
            ' empty string when they are added.
            strQuery = strQuery & " ADD ldl_e3_g1_1 VARCHAR(8) NOT NULL AFTER ldl_e3_g1, "
            strQuery = strQuery & " ADD ldl_e3_g1_2 VARCHAR(8) NOT NULL AFTER ldl_e3_g1_1, "
            strQuery = strQuery & " ADD ldl_e3_g2_1 VARCHAR(8) NOT NULL AFTER ldl_e3_g1_2, "
            strQuery = strQuery & " ADD ldl_e3_g2_2 VARCHAR(8) NOT NULL AFTER ldl_e3_g2_1, "
            strQuery = strQuery & " ADD ldl_e3_g3_1 VARCHAR(8) NOT NULL AFTER ldl_e3_g2_2, "
            strQuery = strQuery & " ADD ldl_e3_g3_2 VARCHAR(8) NOT NULL AFTER ldl_e3_g3_1, "
            strQuery = strQuery & " ADD ldl_e3_g4_1 VARCHAR(8) NOT NULL AFTER ldl_e3_g3_2, "
            strQuery = strQuery & " ADD ldl_e3_g4_2 VARCHAR(8) NOT NULL AFTER ldl_e3_g4_1, "
            strQuery = strQuery & " ADD ldl_e3_g5_1 VARCHAR(8) NOT NULL AFTER ldl_e3_g4_2, "
            strQuery = strQuery & " ADD ldl_e3_g5_2 VARCHAR(8) NOT NULL AFTER ldl_e3_g5_1, "
            strQuery = strQuery & " ADD ldl_e3_g6_1 VARCHAR(8) NOT NULL AFTER ldl_e3_g5_2, "
            strQuery = strQuery & " ADD ldl_e3_g6_2 VARCHAR(8) NOT NULL AFTER ldl_e3_g6_1, "
            strQuery = strQuery & " ADD ldl_e3_g7_1 VARCHAR(8) NOT NULL AFTER ldl_e3_g6_2, "
            strQuery = strQuery & " ADD ldl_e3_g7_2 VARCHAR(8) NOT NULL AFTER ldl_e3_g7_1, "
            strQuery = strQuery & " ADD ldl_e3_g8_1 VARCHAR(8) NOT NULL AFTER ldl_e3_g7_2, "
            strQuery = strQuery & " ADD ldl_e3_g8_2 VARCHAR(8) NOT NULL AFTER ldl_e3_g8_1, "
            strQuery = strQuery & " ADD ldl_e3_g9_1 VARCHAR(8) NOT NULL AFTER ldl_e3_g8_2, "
            strQuery = strQuery & " ADD ldl_e3_g9_2 VARCHAR(8) NOT NULL AFTER ldl_e3_g9_1, "
            strQuery = strQuery & " ADD ldl_e3_g10_1 VARCHAR(8) NOT NULL AFTER ldl_e3_g9_2, "
            strQuery = strQuery & " ADD ldl_e3_g10_2 VARCHAR(8) NOT NULL AFTER ldl_e3_g10_1, "
            ' ldl_e3_g11 closes the chain as an INTEGER, so existing rows get 0 for it.
            strQuery = strQuery & " ADD ldl_e3_g11 INTEGER NOT NULL AFTER ldl_e3_g10_2 "
            DB_EXECUTE(myCon, strQuery, DbName)
        End If
        ' Ends the upgrade path here. Without it, control would fall through into the CREATE TABLE
        ' block below for a table that already exists.
        Exit Sub
' Reached only by the GoTo, when the catalogue has no row for this database and table.
nextpos:
        ' The table name is not qualified, so the table is created in the connection's current
        ' database. The column list matches the layout the upgrade steps produce, so any new
        ' column needs both a guarded ALTER step above and an entry here.
        strQuery = " CREATE TABLE " & tbName & " ( "
        ' With Log set, the table gets its own AUTO_INCREMENT key ldl_logauto and keeps ldl_auto
        ' as a plain column. Several rows can then share one ldl_auto value.
        If Log Then
            strQuery = strQuery & " ldl_logauto BIGINT NOT NULL AUTO_INCREMENT,"
            ' The database fills ldl_logdatetime with CURRENT_TIMESTAMP when an insert leaves it
            ' out. ldl_logsign defaults to an empty string. The other log columns are NOT NULL
            ' with no default.
            strQuery = strQuery & " ldl_logdatetime DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP,"
            strQuery = strQuery & " ldl_loggubun VARCHAR(1) NOT NULL,"
            strQuery = strQuery & " ldl_loguser VARCHAR(20) NOT NULL,"
            strQuery = strQuery & " ldl_logcomputer VARCHAR(30) NOT NULL,"
            strQuery = strQuery & " ldl_logsign VARCHAR(20) NOT NULL DEFAULT '',"
            strQuery = strQuery & " ldl_auto BIGINT NOT NULL, "
        Else
            ' Without Log, ldl_auto is the AUTO_INCREMENT column and is made the primary key
            ' further down, just as in the first upgrade step.
            strQuery = strQuery & " ldl_auto BIGINT NOT NULL AUTO_INCREMENT, "
        End If
        ' From ldl_version on, the order mirrors the AFTER placements of the upgrade steps, so
        ' created and upgraded tables line up column for column.
        strQuery = strQuery & " ldl_version VARCHAR(6) NOT NULL DEFAULT '', "
        strQuery = strQuery & " ldl_ymd VARCHAR(8) NOT NULL, "
        strQuery = strQuery & " ldl_saup VARCHAR(2) NOT NULL, "
        strQuery = strQuery & " ldl_chart VARCHAR(8) NOT NULL, "
        strQuery = strQuery & " ldl_yuhyung VARCHAR(2) NOT NULL, "
        strQuery = strQuery & " ldl_ibymd VARCHAR(8) NOT NULL, "
        strQuery = strQuery & " ldl_startymd VARCHAR(8) NOT NULL, "
        strQuery = strQuery & " ldl_jinchal VARCHAR(2) NOT NULL DEFAULT '', "
        strQuery = strQuery & " ldl_index VARCHAR(1) NOT NULL DEFAULT '0', "
        ' The numeric literal 0 is stored as the string '0' in this VARCHAR(1) column, which is
        ' the same default as in the third upgrade step.
        strQuery = strQuery & " ldl_change VARCHAR(1) NOT NULL DEFAULT 0, "
        strQuery = strQuery & " ldl_beginymd VARCHAR(8) NOT NULL, "
        strQuery = strQuery & " ldl_yoyangkiho VARCHAR(8) DEFAULT '', "
        strQuery = strQuery & " ldl_suname VARCHAR(50) DEFAULT '', "
        strQuery = strQuery & " ldl_sex VARCHAR(1) DEFAULT '', "
        strQuery = strQuery & " ldl_nai VARCHAR(3) DEFAULT '', "
        ' Created at the width the ldl_enctype upgrade step widens it to.
        strQuery = strQuery & " ldl_jumin VARCHAR(48) NOT NULL, "
        strQuery = strQuery & " ldl_byungsil VARCHAR(15) DEFAULT '', "
        strQuery = strQuery & " ldl_gubun VARCHAR(1) DEFAULT '', "
        strQuery = strQuery & " ldl_stay VARCHAR(1) DEFAULT '', "
        strQuery = strQuery & " ldl_career VARCHAR(1) DEFAULT '', "
        strQuery = strQuery & " ldl_bphigh INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_bplow INTEGER DEFAULT 0, "
        ' This block and the next ones for ldl_c7, ldl_e3_g1, ldl_e4, ldl_f1_x to ldl_f1_ab,
        ' ldl_g1_a1 and the others match the ldl_index step, including ldl_a11's default of 1.
        strQuery = strQuery & " ldl_a10_a INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_a10_b INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_a10_c INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_a10_d INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_a11 INTEGER DEFAULT 1, "
        strQuery = strQuery & " ldl_a12_a INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_a12_b1 INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_a12_b2 INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_a12_b3 INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_a12_b4 INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_a12_b5 INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_a12_b6 INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_a12_b7 INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_a12_b8 INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_a13 INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_a14_a INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_a14_b INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_a14_c INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_a14_d INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_a14_e INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_a14_f INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_a14_g INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_b1 INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_b2 VARCHAR(1) DEFAULT '', "
        strQuery = strQuery & " ldl_c1 VARCHAR(1) DEFAULT '', "
        strQuery = strQuery & " ldl_c2 VARCHAR(1) DEFAULT '', "
        strQuery = strQuery & " ldl_c3 VARCHAR(1) DEFAULT '', "
        strQuery = strQuery & " ldl_c4 VARCHAR(1) DEFAULT '', "
        strQuery = strQuery & " ldl_c5_a VARCHAR(1) DEFAULT '', "
        strQuery = strQuery & " ldl_c5_b VARCHAR(1) DEFAULT '', "
        strQuery = strQuery & " ldl_c5_c VARCHAR(1) DEFAULT '', "
        strQuery = strQuery & " ldl_c5_d VARCHAR(1) DEFAULT '', "
        strQuery = strQuery & " ldl_c5_e VARCHAR(1) DEFAULT '', "
        strQuery = strQuery & " ldl_c5_f VARCHAR(1) DEFAULT '', "
        strQuery = strQuery & " ldl_c5_g VARCHAR(1) DEFAULT '', "
        strQuery = strQuery & " ldl_c5_h VARCHAR(1) DEFAULT '', "
        strQuery = strQuery & " ldl_c5_i VARCHAR(1) DEFAULT '', "
        strQuery = strQuery & " ldl_c5_j VARCHAR(1) DEFAULT '', "
        strQuery = strQuery & " ldl_c5_k VARCHAR(1) DEFAULT '', "
        strQuery = strQuery & " ldl_c5_l VARCHAR(1) DEFAULT '', "
        strQuery = strQuery & " ldl_c5_m VARCHAR(1) DEFAULT '', "
        strQuery = strQuery & " ldl_c5_n VARCHAR(1) DEFAULT '', "
        strQuery = strQuery & " ldl_c6_a VARCHAR(1) DEFAULT '', "
        strQuery = strQuery & " ldl_c6_b1 INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_c6_b2 VARCHAR(8) DEFAULT '', "
        strQuery = strQuery & " ldl_c7_a INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_c7_b1 FLOAT DEFAULT 0, "
        strQuery = strQuery & " ldl_c7_b2 VARCHAR(8) DEFAULT '', "
        strQuery = strQuery & " ldl_c7_c INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_c7_d1 INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_c7_d2 VARCHAR(8) DEFAULT '', "
        strQuery = strQuery & " ldl_d1 INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_d2 INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_d3 INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_d4 INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_d5 INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_d6 INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_d7 INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_d8 INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_d9 INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_d10 INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_d11 INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_d12_a INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_d12_b INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_d12_c INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_e1 INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_e2 INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_e3_a INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_e3_b INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_e3_c INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_e3_d INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_e3_e INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_e3_f INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_e3_g INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_e3_g1 VARCHAR(8) DEFAULT '', "
        ' As in the ldl_e3_g1_1 step, these columns have no DEFAULT. Every INSERT into a newly
        ' created table must either supply them or rely on the server's SQL mode.
        strQuery = strQuery & " ldl_e3_g1_1 VARCHAR(8) NOT NULL, "
        strQuery = strQuery & " ldl_e3_g1_2 VARCHAR(8) NOT NULL, "
        strQuery = strQuery & " ldl_e3_g2_1 VARCHAR(8) NOT NULL, "
        strQuery = strQuery & " ldl_e3_g2_2 VARCHAR(8) NOT NULL, "
        strQuery = strQuery & " ldl_e3_g3_1 VARCHAR(8) NOT NULL, "
        strQuery = strQuery & " ldl_e3_g3_2 VARCHAR(8) NOT NULL, "
        strQuery = strQuery & " ldl_e3_g4_1 VARCHAR(8) NOT NULL, "
        strQuery = strQuery & " ldl_e3_g4_2 VARCHAR(8) NOT NULL, "
        strQuery = strQuery & " ldl_e3_g5_1 VARCHAR(8) NOT NULL, "
        strQuery = strQuery & " ldl_e3_g5_2 VARCHAR(8) NOT NULL, "
        strQuery = strQuery & " ldl_e3_g6_1 VARCHAR(8) NOT NULL, "
        strQuery = strQuery & " ldl_e3_g6_2 VARCHAR(8) NOT NULL, "
        strQuery = strQuery & " ldl_e3_g7_1 VARCHAR(8) NOT NULL, "
        strQuery = strQuery & " ldl_e3_g7_2 VARCHAR(8) NOT NULL, "
        strQuery = strQuery & " ldl_e3_g8_1 VARCHAR(8) NOT NULL, "
        strQuery = strQuery & " ldl_e3_g8_2 VARCHAR(8) NOT NULL, "
        strQuery = strQuery & " ldl_e3_g9_1 VARCHAR(8) NOT NULL, "
        strQuery = strQuery & " ldl_e3_g9_2 VARCHAR(8) NOT NULL, "
        strQuery = strQuery & " ldl_e3_g10_1 VARCHAR(8) NOT NULL, "
        strQuery = strQuery & " ldl_e3_g10_2 VARCHAR(8) NOT NULL, "
        strQuery = strQuery & " ldl_e3_g11 INTEGER NOT NULL, "
        strQuery = strQuery & " ldl_e3_h INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_e4 INTEGER DEFAULT 0, "
        ' Matches the ldl_e4_a step, which also leaves ldl_e4_a, ldl_e4_b, ldl_g1_a3, ldl_g2_c1,
        ' ldl_g2_c2, ldl_h3_b1, ldl_h3_b2, ldl_i5_h, ldl_k1_a1, ldl_k1_i1 and ldl_k1_i2 without
        ' defaults.
        strQuery = strQuery & " ldl_e4_a INTEGER NOT NULL, "
        strQuery = strQuery & " ldl_e4_b INTEGER NOT NULL,"
        strQuery = strQuery & " ldl_f1_a INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_f1_a1_a VARCHAR(1) DEFAULT '', "
        strQuery = strQuery & " ldl_f1_a1_b1 INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_f1_a1_b2 INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_f1_a2_a VARCHAR(1) DEFAULT '', "
        strQuery = strQuery & " ldl_f1_a2_b1 FLOAT DEFAULT 0, "
        strQuery = strQuery & " ldl_f1_a2_b2 VARCHAR(8) DEFAULT '', "
        strQuery = strQuery & " ldl_f1_b INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_f1_c INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_f1_d INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_f1_e INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_f1_f INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_f1_g INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_f1_h INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_f1_i INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_f1_j INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_f1_k INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_f1_l INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_f1_m INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_f1_n INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_f1_o INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_f1_p INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_f1_q INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_f1_r INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_f1_s INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_f1_t INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_f1_u INTEGER DEFAULT 0, "
        ' ldl_f1_v and ldl_f1_w both start at 0 here. The value-shifting UPDATE applies only to
        ' tables upgraded from the older layout.
        strQuery = strQuery & " ldl_f1_v INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_f1_w INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_f1_x INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_f1_y INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_f1_z INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_f1_aa INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_f1_ab INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_f2_a INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_f2_b INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_f2_c INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_f2_d INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_f2_e INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_f2_f INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_f2_g INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_f2_h INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_g1_a INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_g1_a1 FLOAT DEFAULT 0, "
        strQuery = strQuery & " ldl_g1_a2 INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_g1_a3 INTEGER NOT NULL,"
        strQuery = strQuery & " ldl_g1_b INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_g1_c INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_g1_d INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_g1_e INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_g1_f INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_g1_g INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_g2_a INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_g2_b INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_g2_b1 INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_g2_b2 INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_g2_b3 INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_g2_c INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_g2_c1 INTEGER NOT NULL, "
        strQuery = strQuery & " ldl_g2_c2 INTEGER NOT NULL,"
        strQuery = strQuery & " ldl_g3_a INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_g3_b INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_g4 INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_h1 INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_h21_a INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_h21_b1 FLOAT DEFAULT 0, "
        strQuery = strQuery & " ldl_h21_b2 VARCHAR(8) DEFAULT '', "
        strQuery = strQuery & " ldl_h22 INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_h23_a INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_h23_b1 FLOAT DEFAULT 0, "
        strQuery = strQuery & " ldl_h23_b2 VARCHAR(8) DEFAULT '', "
        strQuery = strQuery & " ldl_h3_a INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_h3_b INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_h3_b1 INTEGER NOT NULL, "
        strQuery = strQuery & " ldl_h3_b2 INTEGER NOT NULL, "
        strQuery = strQuery & " ldl_h4_a VARCHAR(1) DEFAULT '', "
        strQuery = strQuery & " ldl_h4_b VARCHAR(1) DEFAULT '', "
        strQuery = strQuery & " ldl_i1_a1 INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_i1_a2 INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_i1_a3 INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_i1_a4 INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_i1_b1 INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_i1_b2 INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_i1_b3 INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_i1_b4 INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_i2_a INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_i2_b VARCHAR(8) DEFAULT '', "
        strQuery = strQuery & " ldl_i3 INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_i4_a INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_i4_b INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_i4_b1 INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_i4_b2 INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_i4_c INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_i4_d INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_i4_e INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_i5_a INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_i5_b INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_i5_c INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_i5_d INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_i5_d1 INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_i5_d2 INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_i5_e INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_i5_e1 INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_i5_e2 INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_i5_f INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_i5_g INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_i5_h INTEGER NOT NULL,"
        strQuery = strQuery & " ldl_j1 INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_j2 INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_j3 INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_j4 INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_k1_a INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_k1_a1 INTEGER NOT NULL,"
        strQuery = strQuery & " ldl_k1_b INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_k1_c INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_k1_d INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_k1_e INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_k1_e1 FLOAT DEFAULT 0, "
        strQuery = strQuery & " ldl_k1_e2 INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_k1_f INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_k1_g INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_k1_h INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_k1_i INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_k1_i1 INTEGER NOT NULL, "
        strQuery = strQuery & " ldl_k1_i2 INTEGER NOT NULL, "
        strQuery = strQuery & " ldl_k1_j INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_k1_j1 INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_k1_j2 INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_k1_k INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_k1_l INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_k2 INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_adl INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_doctor INTEGER DEFAULT 0, "
        strQuery = strQuery & " ldl_doctorname VARCHAR(50) DEFAULT '', "
        strQuery = strQuery & " ldl_tester VARCHAR(20) DEFAULT '', "
        strQuery = strQuery & " ldl_username VARCHAR(20) DEFAULT '', "
        strQuery = strQuery & " ldl_insertdate VARCHAR(20) DEFAULT '', "
        strQuery = strQuery & " ldl_updateuser VARCHAR(20) DEFAULT '', "
        strQuery = strQuery & " ldl_updatedate VARCHAR(20) DEFAULT '', "
        strQuery = strQuery & " ldl_docdate VARCHAR(20) DEFAULT '', "
        strQuery = strQuery & " ldl_nurdate VARCHAR(20) DEFAULT '', "
        strQuery = strQuery & " ldl_etc1 VARCHAR(255) DEFAULT '', "
        strQuery = strQuery & " ldl_etc2 VARCHAR(255) DEFAULT '', "
        strQuery = strQuery & " ldl_etc3 VARCHAR(255) DEFAULT '', "
        strQuery = strQuery & " ldl_etc4 VARCHAR(255) DEFAULT '', "
        strQuery = strQuery & " ldl_etc5 VARCHAR(255) DEFAULT '', "
        strQuery = strQuery & " ldl_etc6 VARCHAR(255) DEFAULT '', "
        strQuery = strQuery & " ldl_etc7 VARCHAR(255) DEFAULT '', "
        ' Created directly as TEXT, so the FieldTypeExist check on ldl_etc8 finds nothing to
        ' change on later calls.
        strQuery = strQuery & " ldl_etc8 TEXT, "
        strQuery = strQuery & " ldl_etc9 VARCHAR(255) DEFAULT '', "
        strQuery = strQuery & " ldl_etc10 VARCHAR(255) DEFAULT '', "

        '중품질관리관련(2020-01-03)
        strQuery = strQuery & " ldl_dc VARCHAR(1) NOT NULL DEFAULT '0', "
        ' Together with ldl_dc on the line before, these columns are the ones the first upgrade
        ' step adds. The later signer columns are placed next to their counterparts, as the AFTER
        ' clauses put them.
        strQuery = strQuery & " ldl_dcdate VARCHAR(20) DEFAULT '', "
        strQuery = strQuery & " ldl_dcuser VARCHAR(20) DEFAULT '', "
        strQuery = strQuery & " ldl_docuser VARCHAR(20) DEFAULT '', "
        strQuery = strQuery & " ldl_nuruser VARCHAR(20) DEFAULT '', "
        strQuery = strQuery & " ldl_insign MEDIUMBLOB, "
        strQuery = strQuery & " ldl_upsign MEDIUMBLOB, "
        strQuery = strQuery & " ldl_dcsign MEDIUMBLOB, "
        strQuery = strQuery & " ldl_docsign MEDIUMBLOB, "
        strQuery = strQuery & " ldl_nursign MEDIUMBLOB, "
        strQuery = strQuery & " ldl_incert TEXT, "
        strQuery = strQuery & " ldl_upcert TEXT, "
        strQuery = strQuery & " ldl_dccert TEXT, "
        strQuery = strQuery & " ldl_doccert TEXT, "
        strQuery = strQuery & " ldl_nurcert TEXT, "
        strQuery = strQuery & " ldl_etc11 VARCHAR(255) DEFAULT '', "
        strQuery = strQuery & " ldl_etc12 VARCHAR(255) DEFAULT '', "
        strQuery = strQuery & " ldl_etc13 VARCHAR(255) DEFAULT '', "
        strQuery = strQuery & " ldl_etc14 VARCHAR(255) DEFAULT '', "
        strQuery = strQuery & " ldl_etc15 VARCHAR(255) DEFAULT '', "
        ' Same default 'Y' as in the ldl_enctype step.
        strQuery = strQuery & " ldl_enctype VARCHAR(1) DEFAULT 'Y', "
        strQuery = strQuery & " ldl_linetext TEXT, "
        strQuery = strQuery & " ldl_etc16 VARCHAR(255) DEFAULT '', "
        strQuery = strQuery & " ldl_etc17 VARCHAR(255) DEFAULT '', "
        strQuery = strQuery & " ldl_etc18 VARCHAR(255) DEFAULT '', "
        strQuery = strQuery & " ldl_etc19 VARCHAR(255) DEFAULT '', "
        strQuery = strQuery & " ldl_etc20 VARCHAR(255) DEFAULT '', "
        ' Only the key column differs between the two variants. The eleven indexes below are the
        ' same in both.
        If Log Then
            strQuery = strQuery & " PRIMARY KEY ( ldl_logauto ), "
        Else
            strQuery = strQuery & " PRIMARY KEY ( ldl_auto ), "
        End If
        ' The index names and columns match the ldl_index upgrade step. Created tables do not get
        ' the composite emrldlindex from the first step.
        strQuery = strQuery & " INDEX ldlindex1 ( ldl_saup ), "
        strQuery = strQuery & " INDEX ldlindex2 ( ldl_chart ), "
        strQuery = strQuery & " INDEX ldlindex3 ( ldl_yuhyung ), "
        strQuery = strQuery & " INDEX ldlindex4 ( ldl_ibymd ), "
        strQuery = strQuery & " INDEX ldlindex5 ( ldl_startymd ), "
        strQuery = strQuery & " INDEX ldlindex6 ( ldl_ymd ), "
        strQuery = strQuery & " INDEX ldlindex7 ( ldl_jinchal ), "
        strQuery = strQuery & " INDEX ldlindex8 ( ldl_index ), "
        strQuery = strQuery & " INDEX ldlindex9 ( ldl_change ), "
        strQuery = strQuery & " INDEX ldlindex10 ( ldl_beginymd ), "
        ' The closing parenthesis here ends the column list opened after CREATE TABLE.
        strQuery = strQuery & " INDEX ldlindex11 ( ldl_dc )) "
        ' When WSREC.DBEtc equals "4", the finished CREATE statement is also handed to
        ' _dbEngineService.AppendEngineQuery. Execution below happens in either case.
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(strQuery)

        ' Runs the CREATE with the same connection and DbName as the upgrade statements.
        DB_EXECUTE(myCon, strQuery, DbName)
    End Sub


End Class
