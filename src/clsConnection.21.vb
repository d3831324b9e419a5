' Each of these private methods makes sure one MySQL table exists with the column layout the
' program expects. Every method first returns at once if _dataTable is Nothing, then looks up the
' (database, table) pair in that cached listing. If the pair is found, the method runs only
' targeted ALTER statements, gated by FieldExist or FieldTypeExist, and stops. Otherwise it builds
' a CREATE TABLE IF NOT EXISTS statement, hands it to _dbEngineService when WSREC.DBEtc is "4",
' and runs it through DB_EXECUTE. _dataTable must therefore be loaded before any of these are
' called, or nothing happens.
Option Strict Off
Option Explicit On
Imports MySql.Data.MySqlClient


Partial Public Class clsConnection



    ''' <summary>
    ''' Creates the Susul_ table, or upgrades an existing one by adding Susul_enctype and, in the
    ''' same ALTER, changing Susul_sujumin to VARCHAR(48) NOT NULL.
    ''' </summary>
    Private Sub SusulCreate(ByVal myCon As MySqlConnection, DbName As String, tbName As String)
        Dim strSql As String = ""
        ' Without the cached listing the method cannot tell an existing table from a missing one,
        ' so it neither creates nor alters anything.
        If _dataTable Is Nothing Then Return
        ' A match in the listing means the table already exists. For example, DbName "hosp" and
        ' tbName "susul_a" give the filter 데이터베이스 = 'hosp' AND 테이블명 = 'susul_a', and any returned
        ' row sends control into the upgrade branch.
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length > 0 Then
            ' The enctype column acts as the marker that the upgrade has already run. Once it
            ' exists the ALTER is skipped, so repeated calls do not try to add the column twice.
            If Not FieldExist(DbName, tbName, "Susul_enctype") Then
                strSql = " ALTER TABLE " & tbName & " "
                strSql = strSql & " ADD Susul_enctype VARCHAR(1) DEFAULT 'Y', "
                strSql = strSql & " MODIFY Susul_sujumin VARCHAR(48) NOT NULL "

                DB_EXECUTE(myCon, strSql, DbName)

            End If
            ' An existing table always leaves here, whether or not the ALTER ran, so the CREATE
            ' below is reached only for tables absent from the listing.
            Exit Sub
        End If

        ' IF NOT EXISTS keeps this harmless if the table was created after _dataTable was loaded.
        strSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        strSql = strSql & " Susul_num VARCHAR(10) NOT NULL, "
        strSql = strSql & " Susul_chartnum VARCHAR(8) DEFAULT '', "
        strSql = strSql & " Susul_ymd VARCHAR(8) DEFAULT '', "
        strSql = strSql & " Susul_saupkiho VARCHAR(2) DEFAULT '', "
        strSql = strSql & " Susul_suname VARCHAR(50) DEFAULT '', "
        ' The 48-character width matches what the upgrade ALTER sets on older tables. Only the
        ' upgraded tables also get NOT NULL; new tables default to an empty string.
        strSql = strSql & " Susul_sujumin VARCHAR(48) DEFAULT '', "
        strSql = strSql & " Susul_sutel VARCHAR(15) DEFAULT '', "
        strSql = strSql & " Susul_supost VARCHAR(6) DEFAULT '', "
        strSql = strSql & " Susul_subunji VARCHAR(100) DEFAULT '', "
        strSql = strSql & " Susul_check VARCHAR(1) DEFAULT '', "
        strSql = strSql & " susul_byongname TEXT, "
        strSql = strSql & " Susul_chiryo TEXT, "
        strSql = strSql & " Susul_fromib VARCHAR(8) DEFAULT '', "
        strSql = strSql & " Susul_toib VARCHAR(8) DEFAULT '', "
        strSql = strSql & " Susul_fromtong VARCHAR(8) DEFAULT '', "
        strSql = strSql & " Susul_totong VARCHAR(8) DEFAULT '', "
        strSql = strSql & " Susul_bigo VARCHAR(240) DEFAULT '', "
        strSql = strSql & " Susul_gubun VARCHAR(1) DEFAULT '', "
        strSql = strSql & " Susul_balhang VARCHAR(8) DEFAULT '', "
        strSql = strSql & " Susul_meonheo VARCHAR(10) DEFAULT '', "
        strSql = strSql & " Susul_doctorname VARCHAR(10) DEFAULT '', "
        strSql = strSql & " Susul_username VARCHAR(20) DEFAULT '', "
        strSql = strSql & " Susul_yuhyung VARCHAR(2) DEFAULT '', "
        strSql = strSql & " Susul_skcode1 VARCHAR(10) DEFAULT '', "
        strSql = strSql & " Susul_skcode2 VARCHAR(10) DEFAULT '', "
        strSql = strSql & " Susul_skcode3 VARCHAR(10) DEFAULT '', "
        strSql = strSql & " Susul_skcode4 VARCHAR(10) DEFAULT '', "
        strSql = strSql & " Susul_skcode5 VARCHAR(10) DEFAULT '', "
        strSql = strSql & " Susul_skcode6 VARCHAR(10) DEFAULT '', "
        strSql = strSql & " Susul_skcode7 VARCHAR(10) DEFAULT '', "
        strSql = strSql & " Susul_skcode8 VARCHAR(10) DEFAULT '', "
        strSql = strSql & " Susul_skcode9 VARCHAR(10) DEFAULT '', "
        strSql = strSql & " Susul_skcode10 VARCHAR(10) DEFAULT '', "
        ' The default 'Y' is the same one the upgrade ALTER uses, so rows in upgraded tables and
        ' rows inserted without a value both carry 'Y'.
        strSql = strSql & " Susul_enctype VARCHAR(1) DEFAULT 'Y', "
        strSql = strSql & " PRIMARY KEY ( Susul_num ), "
        strSql = strSql & " INDEX name ( Susul_num, Susul_chartnum )) "

        ' The statement is passed to AppendEngineQuery before it is executed, and only when
        ' WSREC.DBEtc equals "4". The execution below happens in every case.
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(strSql)
        End If

        Call DB_EXECUTE(myCon, strSql, DbName)
    End Sub

    ''' <summary>
    ''' Follows exactly the same steps as SusulCreate, with the ibwhakin_ prefix. The two column
    ''' lists match one for one, so a change to one method usually needs the same change in the
    ''' other.
    ''' </summary>
    Private Sub ibWhakinCreate(ByVal myCon As MySqlConnection, DbName As String, tbName As String)
        Dim strSql As String = ""
        If _dataTable Is Nothing Then Return
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length > 0 Then
            ' As in SusulCreate, the presence of ibwhakin_enctype decides whether the combined add
            ' and widen ALTER still has to run.
            If Not FieldExist(DbName, tbName, "ibwhakin_enctype") Then

                strSql = " ALTER TABLE " & tbName & " "
                strSql = strSql & " ADD ibwhakin_enctype VARCHAR(1) DEFAULT 'Y', "
                strSql = strSql & " MODIFY ibwhakin_sujumin VARCHAR(48) NOT NULL "

                DB_EXECUTE(myCon, strSql, DbName)

            End If
            Exit Sub
        End If

        ' Same columns, types and defaults as the Susul table, so data can be mapped between the
        ' two by swapping the prefix.
        strSql = "CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        strSql = strSql & " ibwhakin_num VARCHAR(10) NOT NULL, "
        strSql = strSql & " ibwhakin_chartnum VARCHAR(8) DEFAULT '', "
        strSql = strSql & " ibwhakin_ymd VARCHAR(8) DEFAULT '', "
        strSql = strSql & " ibwhakin_saupkiho VARCHAR(2) DEFAULT '', "
        strSql = strSql & " ibwhakin_suname VARCHAR(50) DEFAULT '', "
        strSql = strSql & " ibwhakin_sujumin VARCHAR(48) DEFAULT '', "
        strSql = strSql & " ibwhakin_sutel VARCHAR(15) DEFAULT '', "
        strSql = strSql & " ibwhakin_supost VARCHAR(6) DEFAULT '', "
        strSql = strSql & " ibwhakin_subunji VARCHAR(100) DEFAULT '', "
        strSql = strSql & " ibwhakin_check VARCHAR(1) DEFAULT '', "
        strSql = strSql & " ibwhakin_byongname TEXT, "
        strSql = strSql & " ibwhakin_chiryo TEXT, "
        strSql = strSql & " ibwhakin_fromib VARCHAR(8) DEFAULT '', "
        strSql = strSql & " ibwhakin_toib VARCHAR(8) DEFAULT '', "
        strSql = strSql & " ibwhakin_fromtong VARCHAR(8) DEFAULT '', "
        strSql = strSql & " ibwhakin_totong VARCHAR(8) DEFAULT '', "
        strSql = strSql & " ibwhakin_bigo VARCHAR(240) DEFAULT '', "
        strSql = strSql & " ibwhakin_gubun VARCHAR(1) DEFAULT '', "
        strSql = strSql & " ibwhakin_balhang VARCHAR(8) DEFAULT '', "
        strSql = strSql & " ibwhakin_meonheo VARCHAR(10) DEFAULT '', "
        strSql = strSql & " ibwhakin_doctorname VARCHAR(10) DEFAULT '', "
        strSql = strSql & " ibwhakin_username VARCHAR(20) DEFAULT '', "
        strSql = strSql & " ibwhakin_yuhyung VARCHAR(2) DEFAULT '', "
        strSql = strSql & " ibwhakin_skcode1 VARCHAR(10) DEFAULT '', "
        strSql = strSql & " ibwhakin_skcode2 VARCHAR(10) DEFAULT '', "
        strSql = strSql & " ibwhakin_skcode3 VARCHAR(10) DEFAULT '', "
        strSql = strSql & " ibwhakin_skcode4 VARCHAR(10) DEFAULT '', "
        strSql = strSql & " ibwhakin_skcode5 VARCHAR(10) DEFAULT '', "
        strSql = strSql & " ibwhakin_skcode6 VARCHAR(10) DEFAULT '', "
        strSql = strSql & " ibwhakin_skcode7 VARCHAR(10) DEFAULT '', "
        strSql = strSql & " ibwhakin_skcode8 VARCHAR(10) DEFAULT '', "
        strSql = strSql & " ibwhakin_skcode9 VARCHAR(10) DEFAULT '', "
        strSql = strSql & " ibwhakin_skcode10 VARCHAR(10) DEFAULT '', "
        strSql = strSql & " ibwhakin_enctype VARCHAR(1) DEFAULT 'Y', "
        strSql = strSql & " PRIMARY KEY ( ibwhakin_num ), "
        strSql = strSql & " INDEX name ( ibwhakin_num, ibwhakin_chartnum )) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(strSql)
        End If

        Call DB_EXECUTE(myCon, strSql, DbName)
    End Sub

    ''' <summary>
    ''' Unlike the two methods above, the upgrade path here has two independent checks. An old table
    ''' can receive neither ALTER, one of them, or both in a single call, with juso handled first.
    ''' </summary>
    Private Sub IlsuOrderCreate(ByVal myCon As MySqlConnection, DbName As String, tbName As String)
        Dim strSql As String = ""
        If _dataTable Is Nothing Then Return
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length > 0 Then
            ' FieldTypeExist compares juso's current type with "VARCHAR(255)". Any mismatch
            ' triggers the widening, and the existing default of an empty string is kept in the
            ' new definition.
            If Not FieldTypeExist(DbName, tbName, "juso", "VARCHAR(255)") Then
                strSql = " ALTER TABLE " & DbName & "." & tbName & " "
                strSql = strSql & " MODIFY juso VARCHAR(255) DEFAULT '' "
                DB_EXECUTE(myCon, strSql, DbName)
            End If
            ' This check does not depend on the juso check above, so a table that already has a
            ' 255-character juso can still receive the enctype upgrade.
            If Not FieldExist(DbName, tbName, "enctype") Then
                strSql = " ALTER TABLE " & tbName & " "
                strSql = strSql & " ADD enctype VARCHAR(1) DEFAULT 'Y', "
                ' Both resident-number columns are widened to 48 and made NOT NULL in the same
                ' statement that adds enctype, so the three changes travel together.
                strSql = strSql & " MODIFY hostjumin VARCHAR(48) NOT NULL, "
                strSql = strSql & " MODIFY sujumin VARCHAR(48) NOT NULL "
                DB_EXECUTE(myCon, strSql, DbName)
            End If
            Exit Sub
        End If

        strSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        ' num is VARCHAR(9), one character shorter than the key columns of the Susul and ibwhakin
        ' tables, so a value longer than nine characters will not fit here.
        strSql = strSql & " num VARCHAR(9) NOT NULL, "
        strSql = strSql & " chartnum VARCHAR(8) DEFAULT '', "
        strSql = strSql & " saupkiho VARCHAR(2) DEFAULT '', "
        strSql = strSql & " hostname VARCHAR(10) DEFAULT '', "
        strSql = strSql & " hostjumin VARCHAR(48) DEFAULT '', "
        strSql = strSql & " suname VARCHAR(50) DEFAULT '', "
        strSql = strSql & " sujumin VARCHAR(48) DEFAULT '', "
        strSql = strSql & " juso VARCHAR(255) DEFAULT '', "
        strSql = strSql & " gubun VARCHAR(1) DEFAULT '', "
        strSql = strSql & " byungmyung VARCHAR(40) DEFAULT '', "
        strSql = strSql & " jinryonal VARCHAR(8) DEFAULT '', "
        ' ilsu is the only numeric column and has no default, so a row inserted without it stores
        ' NULL.
        strSql = strSql & " ilsu INTEGER, "
        strSql = strSql & " jungsang TEXT, "
        strSql = strSql & " sayu TEXT, "
        strSql = strSql & " doctorname VARCHAR(10) DEFAULT '', "
        strSql = strSql & " meonheo VARCHAR(10) DEFAULT '', "
        strSql = strSql & " sinchungnal VARCHAR(8) DEFAULT '', "
        strSql = strSql & " sinchungin VARCHAR(10) DEFAULT '', "
        strSql = strSql & " gigwanmyung VARCHAR(20) DEFAULT '', "
        strSql = strSql & " deapyo VARCHAR(10) DEFAULT '', "
        strSql = strSql & " gigwanjuso VARCHAR(40) DEFAULT '', "
        strSql = strSql & " username VARCHAR(20) DEFAULT '', "
        strSql = strSql & " enctype VARCHAR(1) DEFAULT 'Y', "
        strSql = strSql & " PRIMARY KEY ( num ), "
        strSql = strSql & " INDEX name ( num, chartnum )) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(strSql)
        End If

        Call DB_EXECUTE(myCon, strSql, DbName)
    End Sub

    ''' <summary>
    ''' Creates the chprt_ table. The only upgrade it performs is making chprt_yscode VARCHAR(20)
    ''' NOT NULL; this table has no enctype column.
    ''' </summary>
    Private Sub ChPrtCreate(ByVal myCon As MySqlConnection, DbName As String, tbName As String)
        Dim strSql As String = ""
        If _dataTable Is Nothing Then Return
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length > 0 Then
            ' Any type other than exactly VARCHAR(20), as FieldTypeExist reports it, causes the
            ' MODIFY to run again on this call.
            If Not FieldTypeExist(DbName, tbName, "chprt_yscode", "VARCHAR(20)") Then
                strSql = " ALTER TABLE " & tbName & " "
                strSql = strSql & " MODIFY chprt_yscode VARCHAR(20) NOT NULL "

                Call DB_EXECUTE(myCon, strSql, DbName)
            End If
            Exit Sub
        End If

        strSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        strSql = strSql & " chprt_saup VARCHAR(2) NOT NULL, "
        strSql = strSql & " chprt_weibgu VARCHAR(1) NOT NULL, "
        strSql = strSql & " chprt_chart VARCHAR(8) NOT NULL, "
        strSql = strSql & " chprt_yuhyung VARCHAR(2) NOT NULL, "
        strSql = strSql & " chprt_jinchal VARCHAR(2) NOT NULL, "
        strSql = strSql & " chprt_ymd VARCHAR(8) NOT NULL, "
        strSql = strSql & " chprt_gubun VARCHAR(2) NOT NULL, "
        ' chprt_dup is part of the primary key, so it tells apart rows that share every other key
        ' value. For example, two rows with the same business, chart, type, visit, date and gubun
        ' need dup 1 and dup 2.
        strSql = strSql & " chprt_dup INTEGER NOT NULL, "
        strSql = strSql & " chprt_yscode VARCHAR(20) DEFAULT '', "
        strSql = strSql & " chprt_chk VARCHAR(1) DEFAULT '', "
        strSql = strSql & " chprt_myung VARCHAR(60) DEFAULT '', "
        strSql = strSql & " chprt_ilto VARCHAR(8) DEFAULT '', "
        strSql = strSql & " chprt_chongto VARCHAR(3) DEFAULT '', "
        strSql = strSql & " chprt_haesu VARCHAR(1) DEFAULT '', "
        strSql = strSql & " chprt_chamgo VARCHAR(60) DEFAULT '', "
        strSql = strSql & " chprt_suname VARCHAR(50) DEFAULT '', "
        strSql = strSql & " chprt_jumin VARCHAR(48) DEFAULT '', "
        strSql = strSql & " chprt_kwamok VARCHAR(20) DEFAULT '', "
        strSql = strSql & " chprt_bscode VARCHAR(9) DEFAULT '', "
        strSql = strSql & " chprt_etc1 VARCHAR(100) DEFAULT '', "
        strSql = strSql & " chprt_etc2 VARCHAR(100) DEFAULT '', "
        strSql = strSql & " chprt_etc3 VARCHAR(100) DEFAULT '', "
        strSql = strSql & " chprt_etc4 VARCHAR(100) DEFAULT '', "
        strSql = strSql & " chprt_etc5 VARCHAR(100) DEFAULT '', "
        ' The primary key leads with chprt_saup, so lookups that start from the chart number could
        ' not use it. ChIndex puts chprt_chart first, followed by the date, gubun and weibgu.
        strSql = strSql & " PRIMARY KEY ( chprt_saup, chprt_weibgu, chprt_chart, chprt_yuhyung, chprt_jinchal, chprt_ymd, chprt_dup, chprt_gubun ), "
        strSql = strSql & " INDEX ChIndex ( chprt_chart, chprt_ymd, chprt_gubun, chprt_weibgu ))  "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(strSql)
        End If

        Call DB_EXECUTE(myCon, strSql, DbName)
    End Sub
    ''' <summary>
    ''' A variant of ChPrtCreate without the chprt_ymd and chprt_chk columns and without a secondary
    ''' index, using the same chprt_yscode upgrade.
    ''' </summary>
    Private Sub ChPrt1Create(ByVal myCon As MySqlConnection, DbName As String, tbName As String)
        Dim strSql As String = ""
        If _dataTable Is Nothing Then Return
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length > 0 Then
            If Not FieldTypeExist(DbName, tbName, "chprt_yscode", "VARCHAR(20)") Then
                strSql = " ALTER TABLE " & tbName & " "
                strSql = strSql & " MODIFY chprt_yscode VARCHAR(20) NOT NULL "

                Call DB_EXECUTE(myCon, strSql, DbName)
            End If
            Exit Sub
        End If

        strSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        strSql = strSql & " chprt_saup VARCHAR(2) NOT NULL, "
        strSql = strSql & " chprt_weibgu VARCHAR(1) NOT NULL, "
        strSql = strSql & " chprt_chart VARCHAR(8) NOT NULL, "
        strSql = strSql & " chprt_yuhyung VARCHAR(2) NOT NULL, "
        strSql = strSql & " chprt_jinchal VARCHAR(2) NOT NULL, "
        strSql = strSql & " chprt_gubun VARCHAR(2) NOT NULL, "
        strSql = strSql & " chprt_dup INTEGER NOT NULL, "
        strSql = strSql & " chprt_yscode VARCHAR(20) DEFAULT '', "
        strSql = strSql & " chprt_myung VARCHAR(60) DEFAULT '', "
        strSql = strSql & " chprt_ilto VARCHAR(8) DEFAULT '', "
        strSql = strSql & " chprt_chongto VARCHAR(3) DEFAULT '', "
        strSql = strSql & " chprt_haesu VARCHAR(1) DEFAULT '', "
        strSql = strSql & " chprt_chamgo VARCHAR(60) DEFAULT '', "
        strSql = strSql & " chprt_suname VARCHAR(50) DEFAULT '', "
        strSql = strSql & " chprt_jumin VARCHAR(48) DEFAULT '', "
        strSql = strSql & " chprt_kwamok VARCHAR(20) DEFAULT '', "
        strSql = strSql & " chprt_bscode VARCHAR(9) DEFAULT '', "
        strSql = strSql & " chprt_etc1 VARCHAR(100) DEFAULT '', "
        strSql = strSql & " chprt_etc2 VARCHAR(100) DEFAULT '', "
        strSql = strSql & " chprt_etc3 VARCHAR(100) DEFAULT '', "
        strSql = strSql & " chprt_etc4 VARCHAR(100) DEFAULT '', "
        strSql = strSql & " chprt_etc5 VarChar(100) DEFAULT '', "
        ' chprt_ymd is absent from this seven-column key, so two rows that would differ only by
        ' date collide unless chprt_dup or another key value differs.
        strSql = strSql & " PRIMARY KEY ( chprt_saup, chprt_weibgu, chprt_chart, chprt_yuhyung, chprt_jinchal, chprt_dup, chprt_gubun )) "

        ' The same DBEtc "4" hand-off used by the other methods; the statement is appended before
        ' DB_EXECUTE runs it.
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(strSql)
        End If

        Call DB_EXECUTE(myCon, strSql, DbName)
    End Sub


End Class
