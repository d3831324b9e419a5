' Creates or upgrades three MySQL tables, one per method, each with its own column prefix (ya_,
' ys_, jk_). Each method first looks up the DbName and tbName pair in the class's _dataTable. With
' no match it builds and runs a full CREATE TABLE. With a match it runs a chain of ALTER
' statements, each guarded by FieldExist, FieldTypeExist or IndexExist, so that only missing
' columns, mismatched types and missing indexes are changed. The CREATE definitions already
' contain every column the ALTER chains add, so a new table and a fully upgraded one end up with
' the same columns. Every statement goes through DB_EXECUTE on the caller's connection, and the
' CREATE statements are also passed to _dbEngineService when WSREC.DBEtc is "4".
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports ConvenientLib.clsConvenient
Imports System.Data
Imports System.Net.Mail
Imports cspVarSetup.clsVarSetup
Imports MySql.Data.MySqlClient

Partial Public Class clsConnection
    ''' <summary>
    ''' Builds the ya_ table. In the upgrade branch, each FieldExist check tests one column and,
    ''' when it is absent, adds that column with the rest of its group in one ALTER. Example: an
    ''' existing table that already has ya_rarity and ya_equalcode but lacks ya_multiple gets only
    ''' the ya_multiple statement, then the ya_gupyeo and yaindex_00 statements if those are also
    ''' missing, and then returns without reaching CREATE TABLE.
    ''' </summary>
    Private Sub YakgaCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SQL As String = ""
        ' With no _dataTable there is nothing to compare against, so the method returns without
        ' creating or altering anything; the same guard opens the other two methods.
        If (_dataTable Is Nothing) Then Return
        ' The Then branch is empty. When no row of _dataTable matches the database and table pair,
        ' control skips the Else block and continues to the CREATE TABLE statement below. A match
        ' runs the upgrade checks and leaves through Exit Sub.
        If (_dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0) Then
        Else
            ' Only ya_rarity is tested, so its presence stands for all five columns this statement
            ' adds.
            If Not FieldExist(DbName, tbName, "ya_rarity") Then
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                SQL = SQL & " ADD ya_rarity VARCHAR(60) DEFAULT '', "
                SQL = SQL & " ADD ya_not VARCHAR(60) DEFAULT '', "
                SQL = SQL & " ADD ya_etc4 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD ya_etc5 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD ya_etc6 VARCHAR(255) DEFAULT '' "
                DB_EXECUTE(myCon, SQL, DbName)
            End If
            ' This group's statement names the table without the DbName qualifier, so it resolves
            ' against the connection's current database, unlike the qualified statements around
            ' it.
            If Not FieldExist(DbName, tbName, "ya_equalcode") Then
                SQL = " ALTER TABLE " & tbName & " "
                SQL = SQL & " ADD ya_equalcode VARCHAR(20) DEFAULT '', "
                SQL = SQL & " ADD ya_cfixed VARCHAR(10) DEFAULT '', "
                SQL = SQL & " ADD ya_bigo TEXT, "
                SQL = SQL & " ADD ya_etc7 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD ya_etc8 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD ya_etc9 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD ya_etc10 VARCHAR(255) DEFAULT '' "
                DB_EXECUTE(myCon, SQL, DbName)
            End If
            If Not FieldExist(DbName, tbName, "ya_multiple") Then
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                SQL = SQL & " ADD ya_multiple VARCHAR(1) DEFAULT '0' "
                DB_EXECUTE(myCon, SQL, DbName)
            End If
            If Not FieldExist(DbName, tbName, "ya_gupyeo") Then
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                SQL = SQL & " ADD ya_gupyeo VARCHAR(1) DEFAULT '0' "
                DB_EXECUTE(myCon, SQL, DbName)
            End If

            ' IndexExist is checked by name, so an index created under the same name yaindex_00 by
            ' the CREATE TABLE below is recognised and not added a second time.
            If Not IndexExist(DbName, tbName, "yaindex_00") Then
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                SQL = SQL & " ADD INDEX yaindex_00 ( ya_sungbun, ya_ymd ) "
                DB_EXECUTE(myCon, SQL, DbName)
            End If
            ' Leaving here keeps an existing table from reaching the CREATE TABLE statement below.
            Exit Sub
        End If


        ' The created definition already includes every column the upgrade branch adds, so a new
        ' table needs no ALTERs. The table name is not qualified with DbName, so it resolves
        ' against the connection's current database.
        SQL = " CREATE TABLE " & tbName & " ( "
        SQL = SQL & " ya_code VARCHAR(9) NOT NULL, "
        SQL = SQL & " ya_ymd VARCHAR(10) NOT NULL, "
        SQL = SQL & " ya_delgu VARCHAR(8) DEFAULT '', "     '' :등록 '0':단가수정 '1' :정지 '2':일반회계 약제차액 '3":입고조정 '4' 동일약제
        SQL = SQL & " ya_danga DOUBLE DEFAULT 0, "
        SQL = SQL & " ya_tejang DOUBLE DEFAULT 0, "
        SQL = SQL & " ya_toyeo VARCHAR(4) DEFAULT '', "    'ATC INFO.YA_BIGO SUB.FIELD
        SQL = SQL & " ya_myung VARCHAR(100) DEFAULT '', "
        SQL = SQL & " ya_fixed VARCHAR(10) DEFAULT '', "
        SQL = SQL & " ya_danwi VARCHAR(20) DEFAULT '', "
        SQL = SQL & " ya_site VARCHAR(100) DEFAULT '', "
        SQL = SQL & " ya_bunryu VARCHAR(3) DEFAULT '', "
        SQL = SQL & " ya_sungbun VARCHAR(9) DEFAULT '', "
        SQL = SQL & " ya_junmun VARCHAR(4) DEFAULT '', "
        SQL = SQL & " ya_tejanggu VARCHAR(20) DEFAULT '', "
        SQL = SQL & " ya_dongdeung VARCHAR(20) DEFAULT '', "
        SQL = SQL & " ya_daeche VARCHAR(20) DEFAULT '', "
        SQL = SQL & " ya_yewe1 VARCHAR(4) DEFAULT '', "        'ATC INFO.YA_PRINT SUB.FIELD
        SQL = SQL & " ya_yewe2 VARCHAR(4) DEFAULT '', "        'ATC INFO.YA_RPRINT SUB.FIELD
        SQL = SQL & " ya_yewe3 VARCHAR(4) DEFAULT '', "        'ATC INFO.YA_LPRINT SUB.FIELD
        SQL = SQL & " ya_jojegu VARCHAR(20) DEFAULT '', "
        SQL = SQL & " ya_bigub VARCHAR(50) DEFAULT '', "
        SQL = SQL & " ya_dur VARCHAR(1) DEFAULT '', "
        SQL = SQL & " ya_age VARCHAR(3) DEFAULT '', "
        SQL = SQL & " ya_agedanwi VARCHAR(1) DEFAULT '', "
        SQL = SQL & " ya_cymd VARCHAR(8) DEFAULT '', "
        SQL = SQL & " ya_etc1 VARCHAR(60) DEFAULT '', "
        SQL = SQL & " ya_etc2 VARCHAR(60) DEFAULT '', "
        SQL = SQL & " ya_etc3 VARCHAR(60) DEFAULT '', "

        SQL = SQL & " ya_rarity VARCHAR(60) DEFAULT '', "
        SQL = SQL & " ya_not VARCHAR(60) DEFAULT '', "
        SQL = SQL & " ya_etc4 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " ya_etc5 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " ya_etc6 VARCHAR(255) DEFAULT '', "

        SQL = SQL & " ya_equalcode VARCHAR(20) DEFAULT '', "
        SQL = SQL & " ya_cfixed VARCHAR(10) DEFAULT '', "
        SQL = SQL & " ya_bigo TEXT, "
        SQL = SQL & " ya_etc7 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " ya_etc8 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " ya_etc9 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " ya_etc10 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " ya_multiple VARCHAR(1) DEFAULT  '0', "
        SQL = SQL & " ya_gupyeo VARCHAR(1) DEFAULT  '0', "
        ' The composite primary key allows one row per ya_code per ya_ymd, so one code can hold
        ' several dated rows. The literal spans two source lines, and the line break inside it
        ' reaches MySQL as plain whitespace.
        SQL = SQL & " PRIMARY KEY ( ya_code, ya_ymd ), 
      INDEX yaindex_00 ( ya_sungbun, ya_ymd )) "
        ' Only when WSREC.DBEtc equals "4" is the CREATE statement also handed to
        ' _dbEngineService.AppendEngineQuery, before it is executed. The ALTER statements in the
        ' upgrade branch go only to DB_EXECUTE.
        If Me.WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(SQL)
        DB_EXECUTE(myCon, SQL, DbName)

    End Sub

    ''' <summary>
    ''' Builds the ys_ table. Log selects a log layout with four extra leading columns and no
    ''' primary key. The upgrade branch works as in YakgaCreate, but its blocks depend on one
    ''' another's order, because several ALTERs place columns AFTER, or index, columns that an
    ''' earlier block adds.
    ''' </summary>
    Private Sub YsCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String, ByVal Log As Boolean)
        Dim SQL As String = ""
        If (_dataTable Is Nothing) Then Return
        If (_dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0) Then
        Else
            ' ys_acctdept stands for the six columns of this group. Every statement in this branch
            ' uses the unqualified table name.
            If Not FieldExist(DbName, tbName, "ys_acctdept") Then
                SQL = " ALTER TABLE " & tbName & " "
                SQL = SQL & " ADD ys_acctdept VARCHAR(20) DEFAULT '', "
                SQL = SQL & " ADD ys_acctmyung VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD ys_etc7 TEXT, "
                SQL = SQL & " ADD ys_etc8 VARCHAR(255) DEFAULT'', "
                SQL = SQL & " ADD ys_etc9 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD ys_etc10 VARCHAR(255) DEFAULT '' "
                DB_EXECUTE(myCon, SQL, DbName)
            End If
            ' This block must come before the ys_notbatch block, whose AFTER ys_special clause
            ' needs the ys_special column added here.
            If Not FieldExist(DbName, tbName, "ys_productcode") Then
                SQL = " ALTER TABLE " & tbName & " "
                SQL = SQL & " ADD ys_productcode VARCHAR(20) DEFAULT '', "
                SQL = SQL & " ADD ys_special VARCHAR(1) DEFAULT '0', "
                SQL = SQL & " ADD ys_etc11 VARCHAR(255) DEFAULT'', "
                SQL = SQL & " ADD ys_etc12 VARCHAR(255) DEFAULT'', "
                SQL = SQL & " ADD ys_etc13 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD ys_etc14 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD ys_etc15 VARCHAR(255) DEFAULT '' "
                DB_EXECUTE(myCon, SQL, DbName)
            End If
            ' AFTER ys_special places the new column right behind ys_special, matching its
            ' position in the CREATE definition below.
            If Not FieldExist(DbName, tbName, "ys_notbatch") Then
                SQL = " ALTER TABLE " & tbName & " "
                SQL = SQL & " ADD ys_notbatch VARCHAR(1) DEFAULT '0' AFTER ys_special "
                DB_EXECUTE(myCon, SQL, DbName)
            End If
            ' CHANGE with the same old and new name only redefines the column, here to VARCHAR(5)
            ' with an empty default, whenever FieldTypeExist does not report that type.
            If Not FieldTypeExist(DbName, tbName, "ys_sutakgu", "VARCHAR(5)") Then
                SQL = " ALTER TABLE " & tbName
                SQL = SQL & " CHANGE ys_sutakgu ys_sutakgu VARCHAR(5) DEFAULT '' "
                DB_EXECUTE(myCon, SQL, DbName)
            End If
            ' The type of ys_code decides for both columns. When ys_code is not VARCHAR(20), it
            ' and ys_dcode are widened in one statement and both made NOT NULL.
            If Not FieldTypeExist(DbName, tbName, "ys_code", "VARCHAR(20)") Then
                SQL = " ALTER TABLE " & tbName & " "
                SQL = SQL & " MODIFY ys_code VARCHAR(20) NOT NULL, "
                SQL = SQL & " MODIFY ys_dcode VARCHAR(20) NOT NULL "
                DB_EXECUTE(myCon, SQL, DbName)
            End If

            ' The check keys on ys_notacting, the last column of the group, rather than the first.
            ' The etc columns are NOT NULL without a DEFAULT, so MySQL fills existing rows with
            ' the type's implicit default, an empty string for VARCHAR.
            If Not FieldExist(DbName, tbName, "ys_notacting") Then
                SQL = " ALTER TABLE " & tbName & " "
                SQL = SQL & " ADD ys_etc16 VARCHAR(50) NOT NULL, "
                SQL = SQL & " ADD ys_etc17 VARCHAR(50) NOT NULL, "
                SQL = SQL & " ADD ys_etc18 VARCHAR(50) NOT NULL, "
                SQL = SQL & " ADD ys_etc19 VARCHAR(50) NOT NULL, "
                SQL = SQL & " ADD ys_etc20 VARCHAR(50) NOT NULL, "
                SQL = SQL & " ADD ys_notacting VARCHAR(1) DEFAULT '0' "
                DB_EXECUTE(myCon, SQL, DbName)
            End If
            If Not FieldTypeExist(DbName, tbName, "ys_daycheck", "VARCHAR(50)") Then
                SQL = " ALTER TABLE " & tbName & " "
                SQL = SQL & " MODIFY COLUMN ys_daycheck VARCHAR(50) NOT NULL "
                DB_EXECUTE(myCon, SQL, DbName)
            End If

            ' Must run after the ys_notacting block, which adds ys_etc17 and ys_etc20 as
            ' VARCHAR(50). This widens both to 100 when ys_etc17 is not yet VARCHAR(100).
            If Not FieldTypeExist(DbName, tbName, "ys_etc17", "VARCHAR(100)") Then
                SQL = " ALTER TABLE " & tbName & " "
                SQL = SQL & " MODIFY COLUMN ys_etc17 VARCHAR(100) NOT NULL, "
                SQL = SQL & " MODIFY COLUMN ys_etc20 VARCHAR(100) NOT NULL "
                DB_EXECUTE(myCon, SQL, DbName)
            End If

            ' AFTER ys_bucode keeps ys_bubcode next to ys_bucode, as in the CREATE definition.
            ' This block also adds ys_etc23, which emrysindex01 below covers, and ys_etc25, which
            ' a later type check widens, so it must run before both.
            If Not FieldExist(DbName, tbName, "ys_bubcode") Then
                SQL = String.Format("
                            ALTER TABLE {0}
                            ADD COLUMN ys_bubcode VARCHAR(2) NOT NULL AFTER ys_bucode,
                            ADD COLUMN ys_etc21 VARCHAR(50) NOT NULL,
                            ADD COLUMN ys_etc22 VARCHAR(50) NOT NULL,
                            ADD COLUMN ys_etc23 VARCHAR(50) NOT NULL,
                            ADD COLUMN ys_etc24 VARCHAR(50) NOT NULL,
                            ADD COLUMN ys_etc25 VARCHAR(50) NOT NULL", tbName)
                DB_EXECUTE(myCon, SQL, DbName)
            End If

            ' Only emrysindex01 is tested, yet both indexes are added in one statement. The check
            ' sits after the ys_bubcode block because emrysindex01 covers ys_etc23.
            If Not IndexExist(DbName, tbName, "emrysindex01") Then
                SQL = String.Format("
                            ALTER TABLE {0}
                            ADD INDEX emrysindex01 ( ys_etc23, ys_code ),
                            ADD INDEX emrysindex02 ( ys_yakgu, ys_code ) ", tbName)
                DB_EXECUTE(myCon, SQL, DbName)
            End If
            ' ys_etc25 is added above as VARCHAR(50); this widens it to 255 so that upgraded and
            ' new tables share the CREATE definition's type.
            If Not FieldTypeExist(DbName, tbName, "ys_etc25", "VARCHAR(255)") Then
                SQL = " ALTER TABLE " & tbName & " "
                SQL = SQL & " MODIFY COLUMN ys_etc25 VARCHAR(255) NOT NULL "
                DB_EXECUTE(myCon, SQL, DbName)
            End If

            ' ys_jabocntchk is placed after ys_wechk, and the ys_class block below places its
            ' columns after ys_jabocntchk, so this block must run first.
            If Not FieldExist(DbName, tbName, "ys_jabocntchk") Then
                SQL = String.Format("
                            ALTER TABLE {0}
                            ADD COLUMN ys_jabocntchk VARCHAR(1) DEFAULT '0' AFTER ys_wechk,
                            ADD COLUMN ys_etc26 VARCHAR(255) NOT NULL,
                            ADD COLUMN ys_etc27 VARCHAR(255) NOT NULL,
                            ADD COLUMN ys_etc28 VARCHAR(255) NOT NULL,
                            ADD COLUMN ys_etc29 VARCHAR(255) NOT NULL,
                            ADD COLUMN ys_etc30 VARCHAR(255) NOT NULL", tbName)
                DB_EXECUTE(myCon, SQL, DbName)
            End If
            ' Each class column is positioned after the previous one, giving the order
            ' ys_jabocntchk, ys_class, ys_lclass, ys_mclass, ys_sclass.
            If Not FieldExist(DbName, tbName, "ys_class") Then
                SQL = String.Format("
                            ALTER TABLE {0}
                            ADD COLUMN ys_class VARCHAR(100) DEFAULT '' AFTER ys_jabocntchk,
                            ADD COLUMN ys_lclass VARCHAR(100) DEFAULT '' AFTER ys_class,
                            ADD COLUMN ys_mclass VARCHAR(100) DEFAULT '' AFTER ys_lclass,
                            ADD COLUMN ys_sclass VARCHAR(100) DEFAULT '' AFTER ys_mclass", tbName)
                DB_EXECUTE(myCon, SQL, DbName)
            End If
            ' ys_cgmcode and ys_cgmmyung have no AFTER clause, so they are appended at the end of
            ' the table with empty defaults.
            If Not FieldExist(DbName, tbName, "ys_cgmcode") Then
                SQL = String.Format("
                            ALTER TABLE {0}
                            ADD COLUMN ys_cgmcode VARCHAR(5) DEFAULT '',
                            ADD COLUMN ys_cgmmyung VARCHAR(255) DEFAULT ''  ", tbName)
                DB_EXECUTE(myCon, SQL, DbName)
            End If


            ' Leaving here keeps an existing table from reaching CREATE TABLE.
            Exit Sub
        End If
        SQL = " CREATE TABLE " & tbName & " ( "
        ' The log layout puts four log columns first: a timestamp MySQL fills at insert, and three
        ' NOT NULL columns that the inserting code must supply.
        If Log Then
            SQL = SQL & " ys_logdatetime DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP,"
            SQL = SQL & " ys_loggubun VARCHAR(1) NOT NULL,"
            SQL = SQL & " ys_loguser VARCHAR(20) NOT NULL,"
            SQL = SQL & " ys_logcomputer VARCHAR(30) NOT NULL,"
        End If

        ' ys_code is NOT NULL in both layouts. In the plain layout it is also the whole primary
        ' key, so each code occurs only once.
        SQL = SQL & " ys_code VARCHAR(20) NOT NULL, "
        SQL = SQL & " ys_hmcode VARCHAR(4) DEFAULT '', "
        SQL = SQL & " ys_yakgu VARCHAR(1) DEFAULT '', "
        SQL = SQL & " ys_sutakgu VARCHAR(5) DEFAULT '', "
        SQL = SQL & " ys_yoyangno VARCHAR(8) DEFAULT '', "
        SQL = SQL & " ys_bunryu VARCHAR(30) DEFAULT '', "
        SQL = SQL & " ys_danwi VARCHAR(10) DEFAULT '', "
        SQL = SQL & " ys_dcode VARCHAR(20) DEFAULT '', "
        SQL = SQL & " ys_haesu VARCHAR(3) DEFAULT '', "
        SQL = SQL & " ys_ilto VARCHAR(8) DEFAULT '', "
        SQL = SQL & " ys_day VARCHAR(3) DEFAULT '', "
        SQL = SQL & " ys_bucode VARCHAR(2) DEFAULT '', "
        SQL = SQL & " ys_bubcode VARCHAR(2) NOT NULL, "
        SQL = SQL & " ys_skcode VARCHAR(6) DEFAULT '', "
        SQL = SQL & " ys_jungji VARCHAR(8) DEFAULT '', "
        SQL = SQL & " ys_yewe VARCHAR(2) DEFAULT '', "
        SQL = SQL & " ys_gmcode VARCHAR(5) DEFAULT '', "
        SQL = SQL & " ys_amp VARCHAR(1) DEFAULT '', "
        SQL = SQL & " ys_daycheck VARCHAR(50) DEFAULT '', "
        SQL = SQL & " ys_haesucheck VARCHAR(2) DEFAULT '', "
        SQL = SQL & " ys_yongbup VARCHAR(10) DEFAULT '', "
        SQL = SQL & " ys_jobang VARCHAR(50) DEFAULT '', "
        SQL = SQL & " ys_chamgo VARCHAR(50) DEFAULT '', "
        SQL = SQL & " ys_sungbun VARCHAR(9) DEFAULT '', "
        SQL = SQL & " ys_username VARCHAR(20) DEFAULT '', "
        SQL = SQL & " ys_minwg VARCHAR(3) DEFAULT '', "         '허용 최소 몸무게
        SQL = SQL & " ys_maxwg VARCHAR(3) DEFAULT '', "         '허용 최대 몸무게
        SQL = SQL & " ys_addwg VARCHAR(3) DEFAULT '', "         '추가 몸무게
        SQL = SQL & " ys_minilto VARCHAR(8) DEFAULT '', "       '최소 일투
        SQL = SQL & " ys_addilto VARCHAR(8) DEFAULT '', "       '추가 일투
        SQL = SQL & " ys_wechk  VARCHAR(1) DEFAULT '', "     '8세 미만 금지약 0:처치제한 1: 끊고투여
        SQL = SQL & " ys_jabocntchk VARCHAR(1) DEFAULT '0', "
        SQL = SQL & " ys_class VARCHAR(100) DEFAULT '', "
        SQL = SQL & " ys_lclass VARCHAR(100) DEFAULT '', "
        SQL = SQL & " ys_mclass VARCHAR(100) DEFAULT '', "
        SQL = SQL & " ys_sclass VARCHAR(100) DEFAULT '', "
        SQL = SQL & " ys_etc1 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " ys_etc2 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " ys_etc3  VARCHAR(255) DEFAULT '', "
        SQL = SQL & " ys_jinchal VARCHAR(2) DEFAULT '', "
        SQL = SQL & " ys_maxilto FLOAT DEFAULT 0, "
        SQL = SQL & " ys_etc4 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " ys_etc5 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " ys_etc6  VARCHAR(255) DEFAULT '', "
        SQL = SQL & " ys_acctdept VARCHAR(20) DEFAULT '', "
        SQL = SQL & " ys_acctmyung VARCHAR(255) DEFAULT '', "
        SQL = SQL & " ys_etc7 TEXT, "
        SQL = SQL & " ys_etc8 VARCHAR(255) DEFAULT'', "
        SQL = SQL & " ys_etc9 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " ys_etc10 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " ys_productcode VARCHAR(20) DEFAULT '', "     '제품코드
        SQL = SQL & " ys_special VARCHAR(1) DEFAULT '0', "     '특수약
        SQL = SQL & " ys_notbatch VARCHAR(1) DEFAULT '0', "     '배치 제외약
        SQL = SQL & " ys_etc11 VARCHAR(255) DEFAULT'', "
        SQL = SQL & " ys_etc12 VARCHAR(255) DEFAULT'', "
        SQL = SQL & " ys_etc13 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " ys_etc14 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " ys_etc15 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " ys_etc16 VARCHAR(50) NOT NULL, "
        SQL = SQL & " ys_etc17 VARCHAR(100) NOT NULL, "
        SQL = SQL & " ys_etc18 VARCHAR(50) NOT NULL, "
        SQL = SQL & " ys_etc19 VARCHAR(50) NOT NULL, "
        SQL = SQL & " ys_etc20 VARCHAR(100) NOT NULL, "
        ' The string continues over several source lines and ends with a comma, so the index
        ' clauses appended next complete the column list.
        SQL = SQL & " ys_notacting VARCHAR(1) DEFAULT '0',
                                 ys_etc21 VARCHAR(50) NOT NULL,
                                 ys_etc22 VARCHAR(50) NOT NULL,
                                 ys_etc23 VARCHAR(50) NOT NULL,
                                 ys_etc24 VARCHAR(50) NOT NULL,
                                 ys_etc25 VARCHAR(255) NOT NULL,
                                 ys_etc26 VARCHAR(255) NOT NULL,
                                 ys_etc27 VARCHAR(255) NOT NULL,
                                 ys_etc28 VARCHAR(255) NOT NULL,
                                 ys_etc29 VARCHAR(255) NOT NULL,
                                 ys_etc30 VARCHAR(255) NOT NULL,
                                 ys_cgmcode VARCHAR(5) DEFAULT '',
                                 ys_cgmmyung VARCHAR(255) DEFAULT '', "

        ' The log table gets only non-unique indexes, so several rows with the same ys_code can be
        ' stored. The last index clause closes the column list's parenthesis.
        If Log Then
            SQL = SQL & " INDEX yslogindex1(ys_logdatetime), "
            SQL = SQL & " INDEX yslogindex2(ys_loggubun), "
            SQL = SQL & " INDEX yslogindex3(ys_loguser), "
            SQL = SQL & " INDEX ysindex1(ys_code), "
            SQL = SQL & " INDEX ysindex2(ys_hmcode), "
            SQL = SQL & " INDEX ysindex3(ys_yakgu), "
            SQL = SQL & " INDEX ysindex4(ys_dcode), "
            SQL = SQL & " INDEX ysindex5(ys_bucode), "
            SQL = SQL & " INDEX ysindex6(ys_skcode), "
            SQL = SQL & " INDEX ysindex7(ys_jungji), "
            SQL = SQL & " INDEX ysindex8(ys_gmcode)) "
        Else
            ' The plain table keys on ys_code alone and creates emrysindex01 and emrysindex02
            ' directly, the two indexes the upgrade branch otherwise adds. The log layout creates
            ' neither of them.
            SQL = SQL & " PRIMARY KEY ( ys_code ), "
            SQL = SQL & " INDEX name ( ys_code, ys_hmcode, ys_yakgu, ys_dcode, ys_bucode, ys_skcode, ys_jungji, ys_gmcode ), "
            SQL = SQL & " INDEX emrysindex01 ( ys_etc23, ys_code ), "
            SQL = SQL & " INDEX emrysindex02 ( ys_yakgu, ys_code ) ) "
        End If
        ' Same hand-off as in YakgaCreate: the CREATE statement reaches AppendEngineQuery only
        ' when DBEtc is "4", and the ALTERs never do.
        If Me.WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(SQL)
        DB_EXECUTE(myCon, SQL, DbName)

    End Sub

    ''' <summary>
    ''' Builds the jk_ table. Unlike the other two methods it is Public. Log switches between
    ''' layouts as in YsCreate. Its upgrade branch has one ordering dependency: jk_engname is placed
    ''' after jk_engmyung, a column every created table has.
    ''' </summary>
    Public Sub JkCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String, ByVal Log As Boolean)
        Dim SQL As String = ""
        If (_dataTable Is Nothing) Then Return
        If (_dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0) Then
        Else
            ' jk_multiple stands for all eight columns added with it.
            If Not FieldExist(DbName, tbName, "jk_multiple") Then
                SQL = " ALTER TABLE " & tbName & " "
                SQL = SQL & " ADD jk_multiple VARCHAR(1) DEFAULT '0', "
                SQL = SQL & " ADD jk_etc4 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD jk_etc5 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD jk_etc6 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD jk_etc7 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD jk_etc8 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD jk_etc9 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD jk_etc10 VARCHAR(255) DEFAULT '' "
                DB_EXECUTE(myCon, SQL, DbName)
            End If
            ' When jk_code is not VARCHAR(20), it is redefined to that width as NOT NULL.
            If Not FieldTypeExist(DbName, tbName, "jk_code", "VARCHAR(20)") Then
                SQL = " ALTER TABLE " & tbName & " "
                SQL = SQL & " MODIFY jk_code VARCHAR(20) NOT NULL "
                DB_EXECUTE(myCon, SQL, DbName)
            End If
            ' The type of jk_kormyung decides for both name columns. MODIFY replaces the whole
            ' column definition, so the empty default from CREATE TABLE is not kept for these two
            ' columns.
            If Not FieldTypeExist(DbName, tbName, "jk_kormyung", "VARCHAR(255)") Then
                SQL = " ALTER TABLE " & tbName & " "
                SQL = SQL & " MODIFY jk_kormyung VARCHAR(255) NOT NULL, "
                SQL = SQL & " MODIFY jk_engmyung VARCHAR(255) NOT NULL "
                DB_EXECUTE(myCon, SQL, DbName)
            End If
            ' jk_engname is added as NOT NULL without a default, the same way the CREATE
            ' definition below declares it.
            If Not FieldExist(DbName, tbName, "jk_engname") Then
                SQL = " ALTER TABLE " & tbName & " "
                SQL = SQL & " ADD jk_engname VARCHAR(255) NOT NULL AFTER jk_engmyung "
                DB_EXECUTE(myCon, SQL, DbName)
            End If
            Exit Sub
        End If
        ' Unlike the other two methods, this statement is qualified with DbName and uses IF NOT
        ' EXISTS. So when _dataTable has no row for a table that does exist, MySQL leaves that
        ' table as it is instead of failing.
        SQL = " CREATE TABLE IF NOT EXISTS  " & DbName & "." & tbName & " ( "
        ' Same four log columns as the ys_ log layout, with the jk_ prefix.
        If Log Then
            SQL = SQL & " jk_logdatetime DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP,"
            SQL = SQL & " jk_loggubun VARCHAR(1) NOT NULL,"
            SQL = SQL & " jk_loguser VARCHAR(20) NOT NULL,"
            SQL = SQL & " jk_logcomputer VARCHAR(30) NOT NULL,"
        End If

        ' In the plain layout jk_code and jk_ymd together form the key, allowing one row per code
        ' per date.
        SQL = SQL & " jk_code VARCHAR(20) NOT NULL, "
        SQL = SQL & " jk_ymd VARCHAR(8) NOT NULL, "
        SQL = SQL & " jk_ycode VARCHAR(9) DEFAULT '', "
        SQL = SQL & " jk_kormyung VARCHAR(255) DEFAULT '', "
        SQL = SQL & " jk_engmyung VARCHAR(255) DEFAULT '', "
        SQL = SQL & " jk_engname VARCHAR(255) NOT NULL, "
        SQL = SQL & " jk_tejang VARCHAR(10) DEFAULT '0', "
        SQL = SQL & " jk_bogu VARCHAR(1) DEFAULT '0', "
        SQL = SQL & " jk_bogasan VARCHAR(1) DEFAULT '0', "
        SQL = SQL & " jk_jbgu VARCHAR(1) DEFAULT '0', "
        SQL = SQL & " jk_jbgasan VARCHAR(1) DEFAULT '0', "
        SQL = SQL & " jk_sjgu VARCHAR(1) DEFAULT '0', "
        SQL = SQL & " jk_sjgasan VARCHAR(1) DEFAULT '0', "
        SQL = SQL & " jk_gHcheck VARCHAR(1) DEFAULT '', "
        SQL = SQL & " jk_smcheck VARCHAR(1) DEFAULT '', "
        SQL = SQL & " jk_naicheck VARCHAR(1) DEFAULT '', "
        SQL = SQL & " jk_xraycheck VARCHAR(1) DEFAULT '', "
        SQL = SQL & " jk_macheck VARCHAR(1) DEFAULT '', "
        SQL = SQL & " jk_ycodecheck VARCHAR(1) DEFAULT '', "
        SQL = SQL & " jk_bodanga VARCHAR(10) DEFAULT '0', "
        SQL = SQL & " jk_bokdanga VARCHAR(10) DEFAULT '0', "
        SQL = SQL & " jk_bosdanga VARCHAR(10) DEFAULT '0', "
        SQL = SQL & " jk_jbdanga VARCHAR(10) DEFAULT '0', "
        SQL = SQL & " jk_jbkdanga VARCHAR(10) DEFAULT '0', "
        SQL = SQL & " jk_jbsdanga VARCHAR(10) DEFAULT '0', "
        SQL = SQL & " jk_ildanga VARCHAR(10) DEFAULT '0', "
        SQL = SQL & " jk_noincheck VARCHAR(1) DEFAULT '', "
        SQL = SQL & " jk_extend VARCHAR(1) DEFAULT '', "
        SQL = SQL & " jk_daeche VARCHAR(1) DEFAULT '', "
        SQL = SQL & " jk_username VARCHAR(20) DEFAULT '', "
        SQL = SQL & " jk_addPct VARCHAR(3) DEFAULT '0', "
        SQL = SQL & " jk_minusPct VARCHAR(3) DEFAULT '0', "
        SQL = SQL & " jk_dur VARCHAR(1) DEFAULT '', "
        SQL = SQL & " jk_age VARCHAR(3) DEFAULT '', "
        SQL = SQL & " jk_agedanwi VARCHAR(1) DEFAULT '', "
        SQL = SQL & " jk_etc1 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " jk_etc2 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " jk_etc3 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " jk_multiple VARCHAR(1) DEFAULT '0', "
        SQL = SQL & " jk_etc4 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " jk_etc5 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " jk_etc6 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " jk_etc7 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " jk_etc8 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " jk_etc9 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " jk_etc10 VARCHAR(255) DEFAULT '', "
        ' In the log layout every index is non-unique, so several rows with the same jk_code and
        ' jk_ymd can be stored. The last index clause closes the column list.
        If Log Then
            SQL = SQL & " INDEX jklogindex1(jk_logdatetime), "
            SQL = SQL & " INDEX jklogindex2(jk_loggubun), "
            SQL = SQL & " INDEX jklogindex3(jk_loguser), "
            SQL = SQL & " INDEX jkindex1(jk_code), "
            SQL = SQL & " INDEX jkindex2(jk_ymd), "
            SQL = SQL & " INDEX jkindex3(jk_ycode),"
            SQL = SQL & " INDEX jkindex4(jk_kormyung),"
            SQL = SQL & " INDEX jkindex5(jk_bogasan))"
        Else
            ' The plain layout's primary key (jk_code, jk_ymd) rejects a second row for the same
            ' code and date. jkemrindex repeats both key columns at its front, followed by
            ' jk_ycode, jk_kormyung and jk_bogasan.
            SQL = SQL & " PRIMARY KEY ( jk_code, jk_ymd ), "
            SQL = SQL & " INDEX jkemrindex ( jk_code, jk_ymd, jk_ycode, jk_kormyung, jk_bogasan))  "
        End If
        ' As in the other methods, only this CREATE statement, not the ALTERs, is passed to
        ' AppendEngineQuery when DBEtc is "4".
        If Me.WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(SQL)
        DB_EXECUTE(myCon, SQL, DbName)

    End Sub
End Class
