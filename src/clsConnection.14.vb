' Brings three MySQL tables to their current layout: a ch_-prefixed table, a bsh_-prefixed table
' and an it_-prefixed log table. Each method first filters _dataTable by database name and table
' name. When no row matches, it runs one CREATE TABLE IF NOT EXISTS with the full layout. When a
' row matches, it runs a fixed sequence of ALTER steps, each guarded by FieldExist, FieldTypeExist
' or IndexExist, so a step whose marker is already present is skipped. Every statement goes
' through DB_EXECUTE with the caller's connection and DbName, and the order of the steps matters
' because later ALTERs use columns that earlier ones add.
Option Strict Off
Option Explicit On
Imports MySql.Data.MySqlClient
Imports ConvenientLib
Imports ConvenientLib.MyString
Imports cspVarSetup.clsVarSetup
Imports System.EnterpriseServices
Imports syviRex.modInterface
Partial Public Class clsConnection

    ''' <summary>
    ''' 환자초기화면 테이블 생성
    ''' </summary>
    ''' <param name="myCon">My Connection</param>
    ''' <param name="DbName">환자초기화면 DB명</param>
    ''' <param name="tbName">환자초기화면 테이블명</param>
    Private Sub IchCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        ' Brings the ch_-prefixed table named by DbName and tbName to its current layout. The
        ' create branch builds the whole table at once, while the else branch replays ordered
        ' upgrade steps, so a step that has already run is skipped on the next call. Later steps
        ' rely on earlier ones: the index set added under the ichindex_1 check covers ch_itauto
        ' and ch_dc, and an old table has those columns only after the ch_auto step has run.
        Dim rs() As DataRow
        Dim SQL As String = ""

        ' With no _dataTable there is nothing to look the table up in, so the method returns
        ' without creating or altering anything.
        If _dataTable Is Nothing Then Exit Sub

        ' The filter matches rows whose 데이터베이스 and 테이블명 columns equal the two names. For example,
        ' DbName "db1" and tbName "t1" give "데이터베이스 = 'db1' AND 테이블명 = 't1'", with both values
        ' placed inside single quotes as given.
        rs = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))

        ' No matching row sends the call to the create branch, and one or more rows send it to the
        ' upgrade steps, so the choice rests on _dataTable's contents rather than on a query
        ' against the server.
        If rs.Length = 0 Then
            ' When a table of that name already exists but _dataTable does not list it, IF NOT
            ' EXISTS makes MySQL skip the statement without an error, and no upgrade step runs on
            ' this call.
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL = SQL & " ch_auto BIGINT NOT NULL AUTO_INCREMENT, "
            SQL = SQL & " ch_itauto BIGINT NOT NULL, "
            SQL = SQL & " ch_chart VARCHAR(8) NOT NULL, "
            SQL = SQL & " ch_ibymd VARCHAR(8) NOT NULL, "
            SQL = SQL & " ch_saup VARCHAR(2)  NOT NULL, "
            SQL = SQL & " ch_yuhyung VARCHAR(2) NOT NULL, "
            SQL = SQL & " ch_startymd VARCHAR(8) NOT NULL, "
            SQL = SQL & " ch_endymd VARCHAR(8) DEFAULT '', "
            SQL = SQL & " ch_jabo VARCHAR(1) DEFAULT '', "
            SQL = SQL & " ch_kwamok VARCHAR(2) NOT NULL, "
            SQL = SQL & " ch_gubun VARCHAR(1) DEFAULT '', "
            SQL = SQL & " ch_toyakilsu INTEGER DEFAULT 0, "
            SQL = SQL & " ch_tetime VARCHAR(4) DEFAULT '', "
            SQL = SQL & " ch_simchk VARCHAR(1) DEFAULT '', "
            SQL = SQL & " ch_etc1 VARCHAR(50) DEFAULT '0', "
            SQL = SQL & " ch_etc2 VARCHAR(5) DEFAULT '', "
            SQL = SQL & " ch_sang VARCHAR(1) DEFAULT '', "
            SQL = SQL & " ch_bonkumak DOUBLE DEFAULT 0, "
            SQL = SQL & " ch_etc3 VARCHAR(50) DEFAULT '', "
            SQL = SQL & " ch_etc4 VARCHAR(5) DEFAULT '', "
            SQL = SQL & " ch_etc5 VARCHAR(50) DEFAULT '', "
            SQL = SQL & " ch_etc6 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " ch_etc7 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " ch_etc8 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " ch_etc9 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " ch_etc10 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " ch_dc VARCHAR(1) NOT NULL DEFAULT '0', "
            SQL = SQL & " ch_indate VARCHAR(20) DEFAULT '', "
            SQL = SQL & " ch_update VARCHAR(20) DEFAULT '', "
            SQL = SQL & " ch_dcdate VARCHAR(20) DEFAULT '', "
            SQL = SQL & " ch_inuser VARCHAR(20) DEFAULT '', "
            SQL = SQL & " ch_upuser VARCHAR(20) DEFAULT '', "
            SQL = SQL & " ch_dcuser VARCHAR(20) DEFAULT '', "
            SQL = SQL & " ch_insign MEDIUMBLOB, "
            SQL = SQL & " ch_upsign MEDIUMBLOB, "
            SQL = SQL & " ch_dcsign MEDIUMBLOB, "
            SQL = SQL & " ch_incert TEXT, "
            SQL = SQL & " ch_upcert TEXT, "
            SQL = SQL & " ch_dccert TEXT, "
            SQL = SQL & " ch_etc11 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " ch_etc12 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " ch_etc13 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " ch_etc14 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " ch_etc15 VARCHAR(255) DEFAULT '', "
            ' The index list leaves out ichindex_6 and puts ch_endymd under ichindex_16, which
            ' matches the index names the upgrade branch ends with after it drops ichindex_6 and
            ' adds ichindex_16.
            SQL = SQL & " PRIMARY KEY ( ch_auto ), "
            SQL = SQL & " INDEX ichindex_1(ch_chart), "
            SQL = SQL & " INDEX ichindex_2(ch_ibymd), "
            SQL = SQL & " INDEX ichindex_3(ch_yuhyung), "
            SQL = SQL & " INDEX ichindex_4(ch_saup), "
            SQL = SQL & " INDEX ichindex_5(ch_startymd), "
            SQL = SQL & " INDEX ichindex_7(ch_gubun), "
            SQL = SQL & " INDEX ichindex_8(ch_jabo), "
            SQL = SQL & " INDEX ichindex_9(ch_kwamok), "
            SQL = SQL & " INDEX ichindex_10(ch_itauto), "
            SQL = SQL & " INDEX ichindex_11(ch_yuhyung), "
            SQL = SQL & " INDEX ichindex_12(ch_dc), "
            SQL = SQL & " INDEX ichindex_13(ch_gubun), "
            SQL = SQL & " INDEX ichindex_14(ch_etc2), "
            SQL = SQL & " INDEX ichindex_15(ch_etc4), "
            SQL = SQL & " INDEX ichindex_16(ch_endymd)) "
            ' Only this CREATE text is handed to AppendEngineQuery, and only when WSREC.DBEtc is
            ' "4"; none of the ALTER statements in the else branch are passed to it. The statement
            ' is executed either way.
            If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(SQL)
            DB_EXECUTE(myCon, SQL, DbName)
        Else
            ' The ch_etc2 type acts as the marker for this whole step. It widens both ch_etc2
            ' and ch_etc4 and drops each of the two old indexes that is present.
            If FieldTypeExist(DbName, tbName, "ch_etc2", "VARCHAR(5)") = False Then
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                ' Here ch_etc2 and ch_etc4 get DEFAULT '0', while the CREATE above gives both
                ' DEFAULT '', so a table upgraded by this step and a freshly created one differ in
                ' those two defaults.
                SQL = SQL & " MODIFY ch_etc2 VARCHAR(5) DEFAULT '0', "
                SQL = SQL & " MODIFY ch_etc4 VARCHAR(5) DEFAULT '0' "
                DB_EXECUTE(myCon, SQL, DbName)

                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                SQL = SQL & " DROP INDEX emrchindex "
                DB_EXECUTE(myCon, SQL, DbName)

                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                SQL = SQL & " DROP INDEX ichindex "
                DB_EXECUTE(myCon, SQL, DbName)
            End If

            ' A missing ch_auto marks a table from before the surrogate key. The old primary key
            ' is dropped in the same ALTER that adds the new one, because MySQL allows only one
            ' primary key per table.
            If FieldExist(DbName, tbName, "ch_auto") = False Then
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                SQL = SQL & " DROP PRIMARY KEY, "
                ' Each column added with FIRST goes to the very front. Adding ch_itauto and then
                ' ch_auto therefore leaves ch_auto first and ch_itauto second, the same order the
                ' CREATE uses.
                SQL = SQL & " ADD ch_itauto BIGINT NOT NULL FIRST, "
                ' The AUTO_INCREMENT column and its PRIMARY KEY are added in one statement because
                ' MySQL rejects an AUTO_INCREMENT column that is not defined as a key. Existing
                ' rows receive sequence numbers as the column is added.
                SQL = SQL & " ADD ch_auto BIGINT NOT NULL AUTO_INCREMENT FIRST, "
                SQL = SQL & " ADD ch_dc VARCHAR(1) NOT NULL DEFAULT '0', "
                SQL = SQL & " ADD ch_indate VARCHAR(20) DEFAULT '', "
                SQL = SQL & " ADD ch_update VARCHAR(20) DEFAULT '', "
                SQL = SQL & " ADD ch_dcdate VARCHAR(20) DEFAULT '', "
                SQL = SQL & " ADD ch_inuser VARCHAR(20) DEFAULT '', "
                SQL = SQL & " ADD ch_upuser VARCHAR(20) DEFAULT '', "
                SQL = SQL & " ADD ch_dcuser VARCHAR(20) DEFAULT '', "
                SQL = SQL & " ADD ch_insign MEDIUMBLOB, "
                SQL = SQL & " ADD ch_upsign MEDIUMBLOB, "
                SQL = SQL & " ADD ch_dcsign MEDIUMBLOB, "
                SQL = SQL & " ADD ch_incert TEXT, "
                SQL = SQL & " ADD ch_upcert TEXT, "
                SQL = SQL & " ADD ch_dccert TEXT, "
                SQL = SQL & " ADD ch_etc11 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD ch_etc12 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD ch_etc13 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD ch_etc14 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD ch_etc15 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD PRIMARY KEY ( ch_auto ), "
                ' emrchindex0 is a composite index that the ichindex_1 step below drops again when
                ' present. On a table that takes both steps in one call, it exists only between
                ' the two statements.
                SQL = SQL & " ADD INDEX emrchindex0 ( ch_chart, ch_ibymd, ch_itauto, ch_yuhyung, ch_startymd, ch_saup, ch_kwamok, ch_dc ) "
                DB_EXECUTE(myCon, SQL, DbName)
            End If

            ' ichindex_1 marks the switch from composite indexes to single-column ones. Each older
            ' index is dropped only when IndexExist reports it, so tables carrying different
            ' subsets of them all pass through, and the new set is then added in one ALTER.
            If IndexExist(DbName, tbName, "ichindex_1") = False Then
                If IndexExist(DbName, tbName, "emrchindex") = True Then
                    SQL = " ALTER TABLE " & DbName & "." & tbName
                    SQL = SQL & " DROP INDEX emrchindex "
                    DB_EXECUTE(myCon, SQL, DbName)
                End If

                If IndexExist(DbName, tbName, "emrchindex0") = True Then
                    SQL = " ALTER TABLE " & DbName & "." & tbName
                    SQL = SQL & " DROP INDEX emrchindex0 "
                    DB_EXECUTE(myCon, SQL, DbName)
                End If

                If IndexExist(DbName, tbName, "emrchindex1") = True Then
                    SQL = " ALTER TABLE " & DbName & "." & tbName
                    SQL = SQL & " DROP INDEX emrchindex1 "
                    DB_EXECUTE(myCon, SQL, DbName)
                End If

                If IndexExist(DbName, tbName, "emrchindex2") = True Then
                    SQL = " ALTER TABLE " & DbName & "." & tbName
                    SQL = SQL & " DROP INDEX emrchindex2 "
                    DB_EXECUTE(myCon, SQL, DbName)
                End If

                If IndexExist(DbName, tbName, "ichindex2") = True Then
                    SQL = " ALTER TABLE " & DbName & "." & tbName
                    SQL = SQL & " DROP INDEX ichindex2 "
                    DB_EXECUTE(myCon, SQL, DbName)
                End If

                ' This set still includes ichindex_6 on ch_endymd. The two checks after this block
                ' then drop it and add ichindex_16 on the same column.
                SQL = " ALTER TABLE " & DbName & "." & tbName
                SQL = SQL & " ADD INDEX ichindex_1(ch_chart), "
                SQL = SQL & " ADD INDEX ichindex_2(ch_ibymd), "
                SQL = SQL & " ADD INDEX ichindex_3(ch_yuhyung), "
                SQL = SQL & " ADD INDEX ichindex_4(ch_saup), "
                SQL = SQL & " ADD INDEX ichindex_5(ch_startymd), "
                SQL = SQL & " ADD INDEX ichindex_6(ch_endymd), "
                SQL = SQL & " ADD INDEX ichindex_7(ch_gubun), "
                SQL = SQL & " ADD INDEX ichindex_8(ch_jabo), "
                SQL = SQL & " ADD INDEX ichindex_9(ch_kwamok), "
                SQL = SQL & " ADD INDEX ichindex_10(ch_itauto), "
                SQL = SQL & " ADD INDEX ichindex_11(ch_yuhyung), "
                SQL = SQL & " ADD INDEX ichindex_12(ch_dc), "
                SQL = SQL & " ADD INDEX ichindex_13(ch_gubun), "
                SQL = SQL & " ADD INDEX ichindex_14(ch_etc2), "
                SQL = SQL & " ADD INDEX ichindex_15(ch_etc4) "
                DB_EXECUTE(myCon, SQL, DbName)
            End If
            ' These two checks run on every call through the else branch, whatever the earlier
            ' markers say. Any table still carrying ichindex_6 loses it, and any table lacking
            ' ichindex_16 gains it on ch_endymd.
            If IndexExist(DbName, tbName, "ichindex_6") = True Then
                ' The multi-line string literal puts a line break and spaces inside the SQL, which
                ' MySQL treats as whitespace. The table is named by tbName alone, without the
                ' DbName prefix that most other statements here use.
                SQL = String.Format(" ALTER TABLE {0} 
                                     DROP INDEX ichindex_6 ", tbName)
                DB_EXECUTE(myCon, SQL, DbName)
            End If
            If IndexExist(DbName, tbName, "ichindex_16") = False Then
                SQL = String.Format(" ALTER TABLE {0} 
                                     ADD INDEX ichindex_16(ch_endymd) ", tbName)
                DB_EXECUTE(myCon, SQL, DbName)
            End If

        End If
    End Sub


    ''' <summary>
    ''' 바이탈싸인 테이블 생성
    ''' </summary>
    Private Sub BshCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        ' Follows the same create-or-upgrade pattern as IchCreate, for the bsh_-prefixed table.
        ' The upgrade steps run in a fixed order: surrogate key, request/reply columns,
        ' single-column indexes, then the bsh_etc2 width. The index step refers to bsh_gubun and
        ' bsh_status, which an old table gains only in the step guarded by bsh_status.
        Dim rs() As DataRow
        Dim SQL As String = ""

        ' As in IchCreate, the method does nothing when _dataTable is Nothing.
        If _dataTable Is Nothing Then Exit Sub

        rs = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))

        ' An empty lookup result means create, and any matching row means the upgrade steps below.
        If rs.Length = 0 Then
            SQL = " CREATE TABLE IF NOT EXISTS  " & DbName & "." & tbName & " ( "
            SQL = SQL & " bsh_auto BIGINT NOT NULL AUTO_INCREMENT, "
            SQL = SQL & " bsh_itauto BIGINT NOT NULL, "
            SQL = SQL & " bsh_chart VARCHAR(8) NOT NULL, "
            SQL = SQL & " bsh_ibymd VARCHAR(8) NOT NULL, "
            SQL = SQL & " bsh_ymd VARCHAR(8) NOT NULL, "
            SQL = SQL & " bsh_bscode VARCHAR(9) DEFAULT '', "
            SQL = SQL & " bsh_etc1 VARCHAR(10) DEFAULT '', "
            SQL = SQL & " bsh_etc2 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " bsh_etc3 VARCHAR(10) DEFAULT '', "
            SQL = SQL & " bsh_jinchal VARCHAR(2) DEFAULT '', "
            SQL = SQL & " bsh_time VARCHAR(4) DEFAULT '', "
            SQL = SQL & " bsh_sayu TEXT, "
            SQL = SQL & " bsh_dc VARCHAR(1) NOT NULL DEFAULT '0', "
            SQL = SQL & " bsh_indate VARCHAR(20) DEFAULT '', "
            SQL = SQL & " bsh_update VARCHAR(20) DEFAULT '', "
            SQL = SQL & " bsh_dcdate VARCHAR(20) DEFAULT '', "
            SQL = SQL & " bsh_inuser VARCHAR(20) DEFAULT '', "
            SQL = SQL & " bsh_upuser VARCHAR(20) DEFAULT '', "
            SQL = SQL & " bsh_dcuser VARCHAR(20) DEFAULT '', "
            SQL = SQL & " bsh_insign MEDIUMBLOB, "
            SQL = SQL & " bsh_upsign MEDIUMBLOB, "
            SQL = SQL & " bsh_dcsign MEDIUMBLOB, "
            SQL = SQL & " bsh_incert TEXT, "
            SQL = SQL & " bsh_upcert TEXT, "
            SQL = SQL & " bsh_dccert TEXT, "
            SQL = SQL & " bsh_etc4 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " bsh_etc5 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " bsh_gubun VARCHAR(1) NOT NULL DEFAULT '0', "
            SQL = SQL & " bsh_fromjinchal VARCHAR(2) DEFAULT '', "
            SQL = SQL & " bsh_frombscode VARCHAR(9) DEFAULT '', "
            SQL = SQL & " bsh_status VARCHAR(1) NOT NULL DEFAULT '0', "
            SQL = SQL & " bsh_request TEXT, "
            SQL = SQL & " bsh_reply TEXT, "
            SQL = SQL & " bsh_reqdate VARCHAR(20) DEFAULT '', "
            SQL = SQL & " bsh_repdate VARCHAR(20) DEFAULT '', "
            SQL = SQL & " bsh_requser VARCHAR(20) DEFAULT '', "
            SQL = SQL & " bsh_repuser VARCHAR(20) DEFAULT '', "
            SQL = SQL & " bsh_reqsign MEDIUMBLOB, "
            SQL = SQL & " bsh_repsign MEDIUMBLOB, "
            SQL = SQL & " bsh_reqcert TEXT, "
            SQL = SQL & " bsh_repcert TEXT, "
            SQL = SQL & " bsh_etc6 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " bsh_etc7 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " bsh_etc8 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " bsh_etc9 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " bsh_etc10 VARCHAR(255) DEFAULT '', "
            ' bshindex1 to bshindex7 are the same seven single-column indexes that the bshindex1
            ' step below adds, so new and upgraded tables end with the same index names.
            SQL = SQL & " PRIMARY KEY ( bsh_auto ), "
            SQL = SQL & " INDEX bshindex1(bsh_chart), "
            SQL = SQL & " INDEX bshindex2(bsh_ibymd), "
            SQL = SQL & " INDEX bshindex3(bsh_itauto), "
            SQL = SQL & " INDEX bshindex4(bsh_ymd), "
            SQL = SQL & " INDEX bshindex5(bsh_dc), "
            SQL = SQL & " INDEX bshindex6(bsh_gubun), "
            SQL = SQL & " INDEX bshindex7(bsh_status)) "
            ' As in IchCreate, only the CREATE text goes to AppendEngineQuery, and only when
            ' WSREC.DBEtc is "4".
            If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(SQL)
            DB_EXECUTE(myCon, SQL, DbName)
        Else
            ' A missing bsh_auto triggers the same key rebuild as ch_auto does. bsh_itauto and
            ' then bsh_auto are added FIRST, which leaves bsh_auto in front. The AUTO_INCREMENT
            ' column becomes the primary key in the same statement that drops the old key.
            If FieldExist(DbName, tbName, "bsh_auto") = False Then
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                SQL = SQL & " DROP PRIMARY KEY, "
                SQL = SQL & " ADD bsh_itauto BIGINT NOT NULL FIRST, "
                SQL = SQL & " ADD bsh_auto BIGINT NOT NULL AUTO_INCREMENT FIRST, "
                SQL = SQL & " ADD bsh_dc VARCHAR(1) NOT NULL DEFAULT '0', "
                SQL = SQL & " ADD bsh_indate VARCHAR(20) DEFAULT '', "
                SQL = SQL & " ADD bsh_update VARCHAR(20) DEFAULT '', "
                SQL = SQL & " ADD bsh_dcdate VARCHAR(20) DEFAULT '', "
                SQL = SQL & " ADD bsh_inuser VARCHAR(20) DEFAULT '', "
                SQL = SQL & " ADD bsh_upuser VARCHAR(20) DEFAULT '', "
                SQL = SQL & " ADD bsh_dcuser VARCHAR(20) DEFAULT '', "
                SQL = SQL & " ADD bsh_insign MEDIUMBLOB, "
                SQL = SQL & " ADD bsh_upsign MEDIUMBLOB, "
                SQL = SQL & " ADD bsh_dcsign MEDIUMBLOB, "
                SQL = SQL & " ADD bsh_incert TEXT, "
                SQL = SQL & " ADD bsh_upcert TEXT, "
                SQL = SQL & " ADD bsh_dccert TEXT, "
                SQL = SQL & " ADD bsh_etc4 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD bsh_etc5 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD PRIMARY KEY ( bsh_auto ), "
                ' emrbshindex is a composite index that the bshindex1 step drops again if present.
                SQL = SQL & " ADD INDEX emrbshindex ( bsh_chart, bsh_ibymd, bsh_itauto, bsh_ymd, bsh_dc ) "
                DB_EXECUTE(myCon, SQL, DbName)
            End If

            ' bsh_status stands for the whole request/reply group. If it is missing, all nineteen
            ' columns from bsh_gubun through bsh_etc10 and the composite emrbshindex2 are added in
            ' one ALTER.
            If FieldExist(DbName, tbName, "bsh_status") = False Then
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                SQL = SQL & " ADD bsh_gubun VARCHAR(1) NOT NULL DEFAULT '0', "
                SQL = SQL & " ADD bsh_fromjinchal VARCHAR(2) DEFAULT '', "
                SQL = SQL & " ADD bsh_frombscode VARCHAR(9) DEFAULT '', "
                SQL = SQL & " ADD bsh_status VARCHAR(1) NOT NULL DEFAULT '0', "
                SQL = SQL & " ADD bsh_request TEXT, "
                SQL = SQL & " ADD bsh_reply TEXT, "
                SQL = SQL & " ADD bsh_reqdate VARCHAR(20) DEFAULT '', "
                SQL = SQL & " ADD bsh_repdate VARCHAR(20) DEFAULT '', "
                SQL = SQL & " ADD bsh_requser VARCHAR(20) DEFAULT '', "
                SQL = SQL & " ADD bsh_repuser VARCHAR(20) DEFAULT '', "
                SQL = SQL & " ADD bsh_reqsign MEDIUMBLOB, "
                SQL = SQL & " ADD bsh_repsign MEDIUMBLOB, "
                SQL = SQL & " ADD bsh_reqcert TEXT, "
                SQL = SQL & " ADD bsh_repcert TEXT, "
                SQL = SQL & " ADD bsh_etc6 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD bsh_etc7 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD bsh_etc8 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD bsh_etc9 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD bsh_etc10 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD INDEX emrbshindex2 ( bsh_gubun, bsh_status, bsh_chart, bsh_ibymd, bsh_itauto, bsh_ymd, bsh_dc ) "
                DB_EXECUTE(myCon, SQL, DbName)
            End If

            ' bshindex1 marks the single-column index set. Each older composite index is dropped
            ' only when present, and then the seven new indexes are added in one ALTER. bshindex6
            ' and bshindex7 need bsh_gubun and bsh_status, which is why this step comes after the
            ' one above.
            If IndexExist(DbName, tbName, "bshindex1") = False Then
                If IndexExist(DbName, tbName, "emrbshindex") = True Then
                    SQL = " ALTER TABLE " & DbName & "." & tbName
                    SQL = SQL & " DROP INDEX emrbshindex "
                    DB_EXECUTE(myCon, SQL, DbName)
                End If
                If IndexExist(DbName, tbName, "emrbshindex2") = True Then
                    SQL = " ALTER TABLE " & DbName & "." & tbName
                    SQL = SQL & " DROP INDEX emrbshindex2 "
                    DB_EXECUTE(myCon, SQL, DbName)
                End If
                If IndexExist(DbName, tbName, "emrbshindex3") = True Then
                    SQL = " ALTER TABLE " & DbName & "." & tbName
                    SQL = SQL & " DROP INDEX emrbshindex3 "
                    DB_EXECUTE(myCon, SQL, DbName)
                End If
                SQL = " ALTER TABLE " & DbName & "." & tbName
                SQL = SQL & " ADD INDEX bshindex1(bsh_chart), "
                SQL = SQL & " ADD INDEX bshindex2(bsh_ibymd), "
                SQL = SQL & " ADD INDEX bshindex3(bsh_itauto), "
                SQL = SQL & " ADD INDEX bshindex4(bsh_ymd), "
                SQL = SQL & " ADD INDEX bshindex5(bsh_dc), "
                SQL = SQL & " ADD INDEX bshindex6(bsh_gubun), "
                SQL = SQL & " ADD INDEX bshindex7(bsh_status) "
                DB_EXECUTE(myCon, SQL, DbName)
            End If

            ' CREATE already makes bsh_etc2 VARCHAR(255), so this step changes only tables whose
            ' bsh_etc2 has another type.
            If FieldTypeExist(DbName, tbName, "bsh_etc2", "VARCHAR(255)") = False Then
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                SQL = SQL & " MODIFY bsh_etc2 VARCHAR(255) DEFAULT '' "
                DB_EXECUTE(myCon, SQL, DbName)
            End If
        End If
    End Sub


    ''' <summary>
    ''' 병원전산 접수로그 테이블 생성
    ''' </summary>
    ''' <param name="myCon">My Connection</param>
    ''' <param name="DbName">접수로그 DB명</param>
    ''' <param name="tbName">접수로그 테이블명</param>
    Private Sub ItLogCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        ' Follows the same create-or-upgrade pattern for the it_-prefixed log table. Its primary
        ' key is it_logauto, and no unique index covers it_auto, so the schema lets one it_auto
        ' value appear on many rows. Each upgrade step adds a group of columns under one marker
        ' column, in the order written.
        Dim rs() As DataRow
        Dim SQL As String = ""

        ' As in the other two methods, the method does nothing when _dataTable is Nothing.
        If _dataTable Is Nothing Then Exit Sub

        rs = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))

        ' No listed row means create, and any listed row means the upgrade steps below.
        If rs.Length = 0 Then
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL = SQL & " it_logauto BIGINT NOT NULL AUTO_INCREMENT, "
            SQL = SQL & " it_date VARCHAR(20) NOT NULL, "
            SQL = SQL & " it_computer VARCHAR(60) NOT NULL, "
            SQL = SQL & " it_auto BIGINT NOT NULL, "
            SQL = SQL & " it_chart VARCHAR(8) NOT NULL, "
            SQL = SQL & " it_ibymd VARCHAR(8) NOT NULL, "
            SQL = SQL & " it_ibtime VARCHAR(8) DEFAULT '', "
            SQL = SQL & " it_saup VARCHAR(2) NOT NULL, "
            SQL = SQL & " it_fymd VARCHAR(8) DEFAULT '', "
            SQL = SQL & " it_jinchal VARCHAR(2) DEFAULT '', "
            SQL = SQL & " it_chojae VARCHAR(2) DEFAULT '', "
            SQL = SQL & " it_gubun VARCHAR(1) DEFAULT '', "
            SQL = SQL & " it_suname VARCHAR(50) DEFAULT '', "
            SQL = SQL & " it_jumin VARCHAR(48) DEFAULT '', "
            SQL = SQL & " it_teymd VARCHAR(8) DEFAULT '', "
            SQL = SQL & " it_tetime VARCHAR(9) DEFAULT '', "
            SQL = SQL & " it_bscode VARCHAR(9) DEFAULT '', "
            SQL = SQL & " it_chamoney VARCHAR(8) DEFAULT '', "
            SQL = SQL & " it_sikdae VARCHAR(8) DEFAULT '', "
            SQL = SQL & " it_doload VARCHAR(1) DEFAULT '', "
            SQL = SQL & " it_ibload VARCHAR(1) DEFAULT '', "
            SQL = SQL & " it_chamgo VARCHAR(255) DEFAULT '', "
            SQL = SQL & " it_gongsang VARCHAR(1) DEFAULT '', "
            SQL = SQL & " it_gongje VARCHAR(1) DEFAULT '', "
            SQL = SQL & " it_drgcode VARCHAR(8) DEFAULT '', "
            SQL = SQL & " it_tedaegi VARCHAR(1) DEFAULT '', "
            SQL = SQL & " it_username VARCHAR(20) DEFAULT '', "
            SQL = SQL & " it_etc1 VARCHAR(50) DEFAULT '', "
            SQL = SQL & " it_etc2 VARCHAR(50) DEFAULT '', "
            SQL = SQL & " it_etc3 VARCHAR(50) DEFAULT '', "
            SQL = SQL & " it_etc4 VARCHAR(50) DEFAULT '', "
            SQL = SQL & " it_etc5 VARCHAR(50) DEFAULT '', "
            SQL = SQL & " it_ing VARCHAR(1) DEFAULT '0', "
            SQL = SQL & " it_np VARCHAR(1) DEFAULT '0', "
            SQL = SQL & " it_group VARCHAR(10) DEFAULT '', "
            SQL = SQL & " it_sanggubun VARCHAR(1) DEFAULT '0', "
            SQL = SQL & " it_sangkumak DOUBLE DEFAULT 0, "
            SQL = SQL & " it_etc6 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " it_etc7 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " it_etc8 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " it_etc9 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " it_etc10 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " it_dc VARCHAR(1) NOT NULL DEFAULT '0', "
            SQL = SQL & " it_indate VARCHAR(20) DEFAULT '', "
            SQL = SQL & " it_update VARCHAR(20) DEFAULT '', "
            SQL = SQL & " it_dcdate VARCHAR(20) DEFAULT '', "
            SQL = SQL & " it_upuser VARCHAR(20) DEFAULT '', "
            SQL = SQL & " it_dcuser VARCHAR(20) DEFAULT '', "
            SQL = SQL & " it_insign MEDIUMBLOB, "
            SQL = SQL & " it_upsign MEDIUMBLOB, "
            SQL = SQL & " it_dcsign MEDIUMBLOB, "
            SQL = SQL & " it_incert TEXT, "
            SQL = SQL & " it_upcert TEXT, "
            SQL = SQL & " it_dccert TEXT, "
            SQL = SQL & " it_etc11 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " it_etc12 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " it_etc13 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " it_etc14 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " it_etc15 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " it_enctype VARCHAR(1) DEFAULT 'Y', "
            SQL = SQL & " it_birthday VARCHAR(8) DEFAULT '', "
            SQL = SQL & " it_sex VARCHAR(1) DEFAULT '', "
            SQL = SQL & " it_highrisk VARCHAR(1) DEFAULT '0', "
            SQL = SQL & " it_etc16 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " it_etc17 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " it_etc18 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " it_etc19 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " it_etc20 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " it_guardianname VARCHAR(50) DEFAULT '', "
            SQL = SQL & " it_guardiantel VARCHAR(30) DEFAULT '', "
            SQL = SQL & " it_guardianname2 VARCHAR(50) DEFAULT '', "
            SQL = SQL & " it_guardiantel2 VARCHAR(30) DEFAULT '', "
            ' it_logauto is the primary key. emritindex and itindex are composite indexes, and
            ' both end in it_dc.
            SQL = SQL & " PRIMARY KEY ( it_logauto ), "
            SQL = SQL & " INDEX emritindex ( it_chart, it_ibymd, it_dc ), "
            SQL = SQL & " INDEX itindex ( it_chart, it_ibymd, it_saup, it_fymd, it_dc )) "
            ' Only the CREATE text is handed to AppendEngineQuery, and only when WSREC.DBEtc is
            ' "4".
            If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(SQL)
            DB_EXECUTE(myCon, SQL, DbName)
        Else
            ' A missing it_auto triggers a key rebuild. The three FIRST columns are added in the
            ' order it_auto, it_date, it_logauto and end as it_logauto, it_date, it_auto, the
            ' order CREATE uses. itindex is dropped and re-added in its five-column form within
            ' this one ALTER, and it_logauto becomes the primary key together with its
            ' AUTO_INCREMENT.
            If FieldExist(DbName, tbName, "it_auto") = False Then
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                SQL = SQL & " DROP PRIMARY KEY, "
                SQL = SQL & " DROP INDEX itindex, "
                SQL = SQL & " ADD it_auto BIGINT NOT NULL FIRST, "
                SQL = SQL & " ADD it_date VARCHAR(20) NOT NULL FIRST, "
                SQL = SQL & " ADD it_logauto BIGINT NOT NULL AUTO_INCREMENT FIRST, "
                SQL = SQL & " ADD it_dc VARCHAR(1) NOT NULL DEFAULT '0', "
                SQL = SQL & " ADD it_indate VARCHAR(20) DEFAULT '', "
                SQL = SQL & " ADD it_update VARCHAR(20) DEFAULT '', "
                SQL = SQL & " ADD it_dcdate VARCHAR(20) DEFAULT '', "
                SQL = SQL & " ADD it_upuser VARCHAR(20) DEFAULT '', "
                SQL = SQL & " ADD it_dcuser VARCHAR(20) DEFAULT '', "
                SQL = SQL & " ADD it_insign MEDIUMBLOB, "
                SQL = SQL & " ADD it_upsign MEDIUMBLOB, "
                SQL = SQL & " ADD it_dcsign MEDIUMBLOB, "
                SQL = SQL & " ADD it_incert TEXT, "
                SQL = SQL & " ADD it_upcert TEXT, "
                SQL = SQL & " ADD it_dccert TEXT, "
                SQL = SQL & " ADD it_etc11 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD it_etc12 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD it_etc13 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD it_etc14 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD it_etc15 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD PRIMARY KEY ( it_logauto ), "
                SQL = SQL & " ADD INDEX emritindex ( it_chart, it_ibymd, it_dc ), "
                SQL = SQL & " ADD INDEX itindex ( it_chart, it_ibymd, it_saup, it_fymd, it_dc ) "
                DB_EXECUTE(myCon, SQL, DbName)
            End If

            ' Adding it_enctype is tied to changing it_jumin to VARCHAR(48) NOT NULL. CREATE
            ' declares it_jumin VARCHAR(48) with DEFAULT '' and no NOT NULL, so the two paths
            ' leave it_jumin with different nullability. This statement and the next two name the
            ' table without the DbName prefix.
            If FieldExist(DbName, tbName, "it_enctype") = False Then
                SQL = " ALTER TABLE " & tbName & " "
                SQL = SQL & " ADD it_enctype VARCHAR(1) DEFAULT 'Y', "
                SQL = SQL & " MODIFY it_jumin VARCHAR(48) NOT NULL "
                DB_EXECUTE(myCon, SQL, DbName)
            End If

            ' it_birthday is the marker here. it_sex is added with it and is never checked on its
            ' own.
            If FieldExist(DbName, tbName, "it_birthday") = False Then
                SQL = " ALTER TABLE " & tbName & " "
                SQL = SQL & " ADD it_birthday VARCHAR(8) DEFAULT '', "
                SQL = SQL & " ADD it_sex VARCHAR(1) DEFAULT '' "
                DB_EXECUTE(myCon, SQL, DbName)
            End If

            ' it_highrisk marks the group that also adds it_etc16 to it_etc20 in the same
            ' statement.
            If FieldExist(DbName, tbName, "it_highrisk") = False Then
                SQL = " ALTER TABLE " & tbName & " "
                SQL = SQL & " ADD it_highrisk VARCHAR(1) DEFAULT '0', "
                SQL = SQL & " ADD it_etc16 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD it_etc17 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD it_etc18 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD it_etc19 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD it_etc20 VARCHAR(255) DEFAULT '' "
                DB_EXECUTE(myCon, SQL, DbName)
            End If

            ' The four it_guardian columns are added together, with it_guardianname as the marker.
            If FieldExist(DbName, tbName, "it_guardianname") = False Then
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                SQL = SQL & " ADD it_guardianname VARCHAR(50) DEFAULT '', "
                SQL = SQL & " ADD it_guardiantel VARCHAR(30) DEFAULT '', "
                SQL = SQL & " ADD it_guardianname2 VARCHAR(50) DEFAULT '', "
                SQL = SQL & " ADD it_guardiantel2 VARCHAR(30) DEFAULT '' "
                DB_EXECUTE(myCon, SQL, DbName)
            End If

            ' CREATE makes it_group VARCHAR(10). An older table with a narrower it_group is
            ' widened to 10 here.
            If FieldTypeExist(DbName, tbName, "it_group", "VARCHAR(10)") = False Then
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                SQL = SQL & " MODIFY it_group VARCHAR(10) DEFAULT '' "
                DB_EXECUTE(myCon, SQL, DbName)
            End If

            ' CREATE has no it_etc21, so a freshly created table gains it only on a later call
            ' that reaches this branch.
            If FieldExist(DbName, tbName, "it_etc21") = False Then
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                SQL = SQL & " ADD it_etc21 VARCHAR(255) DEFAULT '' "
                DB_EXECUTE(myCon, SQL, DbName)
            End If

            If FieldExist(DbName, tbName, "it_etc21") = False Then
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                SQL = SQL & " ADD it_etc21 VARCHAR(255) DEFAULT '' "
                DB_EXECUTE(myCon, SQL, DbName)
            End If

            ' CREATE places it_computer after it_date, and an older table gets it in the same
            ' place. The second statement in the string runs in the same DB_EXECUTE call right
            ' after the column is added. It has no WHERE clause, so it copies it_etc15 into
            ' it_computer on every row.
            If FieldExist(DbName, tbName, "it_computer") = False Then
                SQL = String.Format(" 
                ALTER TABLE {0} 
                ADD it_computer VARCHAR(60) NOT NULL AFTER it_date;

                UPDATE {1} SET it_computer = it_etc15;", tbName, tbName)
                DB_EXECUTE(myCon, SQL, DbName)
            End If
        End If
    End Sub


End Class
