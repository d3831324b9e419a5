' Makes sure three MySQL tables exist in a given database, creating each only when the cached
' schema table `_dataTable` has no row for that database and table name. `EdiIlyunCreate` also
' handles a table that is already listed: it adds the `eil_gubun` column and rebuilds the primary
' key if `FieldExist` reports the column missing. Every method does nothing when `_dataTable` is
' Nothing, so that table must be loaded before these are called. When `WSREC.DBEtc` is "4", each
' CREATE statement is first passed to `_dbEngineService.AppendEngineQuery`, then run through
' `DB_EXECUTE` on the caller's connection.
Option Strict Off
Option Explicit On

Imports MySql.Data.MySqlClient

Partial Public Class clsConnection

    ''' <summary>
    ''' For a table already listed in `_dataTable`, this only upgrades it and never runs the CREATE;
    ''' for an unlisted table it only creates it.
    ''' </summary>
    Private Sub EdiIlyunCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim sQuery As String = ""

        If (_dataTable Is Nothing) Then
            Exit Sub
        End If

        ' The filter matches rows whose 데이터베이스 and 테이블명 columns equal the arguments exactly; any
        ' match means the table is treated as existing.
        Dim result = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))
        If result.Length = 0 Then
        Else
            ' The drop and re-add of the primary key happen in one ALTER, so `eil_gubun` joins the
            ' key at once. The key list here must stay identical to the one in the CREATE below,
            ' or upgraded and new tables would differ.
            If (FieldExist(DbName, tbName, "eil_gubun") = False) Then
                sQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                sQuery = sQuery & " DROP PRIMARY KEY, "
                sQuery = sQuery & " ADD eil_gubun VARCHAR(1) NOT NULL AFTER eil_ym, "
                sQuery = sQuery & " ADD PRIMARY KEY ( eil_ym, eil_gubun, eil_chasu, eil_chunggu, eil_week, eil_saup, eil_weibgu, eil_chart, eil_yuhyung, eil_ackgubun, eil_inymd, eil_dup ) "

                ' The upgrade ALTER is not passed to `AppendEngineQuery`, even when `DBEtc` is
                ' "4"; only CREATE statements are.
                DB_EXECUTE(myCon, sQuery, DbName)
            End If

            ' Leaving here keeps the CREATE from running for a listed table, whether or not the
            ' ALTER ran.
            Exit Sub
        End If

        '------------------------------------------------------------------
        'ㅇㅣ윤정보 TABLE 만들기

        sQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        sQuery = sQuery & " eil_ym VARCHAR(8) NOT NULL, "
        sQuery = sQuery & " eil_gubun VARCHAR(1) NOT NULL, "
        sQuery = sQuery & " eil_chasu VARCHAR(1) NOT NULL, "
        sQuery = sQuery & " eil_chunggu VARCHAR(1) NOT NULL, "
        sQuery = sQuery & " eil_week VARCHAR(1) NOT NULL, "
        sQuery = sQuery & " eil_saup VARCHAR(2) NOT NULL, "
        sQuery = sQuery & " eil_weibgu VARCHAR(1) NOT NULL, "
        sQuery = sQuery & " eil_chart VARCHAR(8) NOT NULL, "
        sQuery = sQuery & " eil_yuhyung VARCHAR(2) NOT NULL, "
        sQuery = sQuery & " eil_ackgubun VARCHAR(1) NOT NULL, "
        sQuery = sQuery & " eil_inymd VARCHAR(8) NOT NULL, "
        sQuery = sQuery & " eil_dup INTEGER NOT NULL, "
        sQuery = sQuery & " eil_ibymd VARCHAR(8) DEFAULT '', "
        sQuery = sQuery & " eil_chymd VARCHAR(8) DEFAULT '', "
        sQuery = sQuery & " eil_teymd VARCHAR(8) DEFAULT '', "
        sQuery = sQuery & " eil_ilyun VARCHAR(5) DEFAULT '', "
        sQuery = sQuery & " eil_jupsuno VARCHAR(8) DEFAULT '', "
        sQuery = sQuery & " eil_chunggubun VARCHAR(1) DEFAULT '', "
        sQuery = sQuery & " eil_etc1 VARCHAR(255) DEFAULT '', "
        sQuery = sQuery & " eil_etc2 VARCHAR(255) DEFAULT '', "
        sQuery = sQuery & " eil_etc3 VARCHAR(255) DEFAULT '', "
        sQuery = sQuery & " eil_etc4 VARCHAR(255) DEFAULT '', "
        sQuery = sQuery & " eil_etc5 VARCHAR(255) DEFAULT '', "
        ' A twelve-column composite key. Two rows clash only if all twelve match; `eil_dup` is the
        ' one integer column among them.
        sQuery = sQuery & " PRIMARY KEY ( eil_ym, eil_gubun, eil_chasu, eil_chunggu, eil_week, eil_saup, eil_weibgu, eil_chart, eil_yuhyung, eil_ackgubun, eil_inymd, eil_dup )) "

        ' With `DBEtc` "4", the statement is both appended to the engine service and executed; any
        ' other value only executes it.
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(sQuery)
        End If

        DB_EXECUTE(myCon, sQuery, DbName)

    End Sub

    ''' <summary>
    ''' Unlike `EdiIlyunCreate`, a table already listed here is left as it is, with no column check
    ''' or upgrade.
    ''' </summary>
    Private Sub DoublePresCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim sQuery = ""

        If (_dataTable Is Nothing) Then
            Exit Sub
        End If

        Dim result = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))
        ' The empty first branch means execution continues only when no metadata row matched.
        If result.Length = 0 Then
        Else
            Exit Sub
        End If

        sQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        sQuery = sQuery & " dpres_lycode VARCHAR(9) NOT NULL, "
        sQuery = sQuery & " dpres_hycode VARCHAR(9) NOT NULL, "
        sQuery = sQuery & " dpres_ymd VARCHAR(8) NOT NULL, "
        sQuery = sQuery & " dpres_lname VARCHAR(255) DEFAULT '', "
        sQuery = sQuery & " dpres_lcontent VARCHAR(50) DEFAULT '', "
        sQuery = sQuery & " dpres_lfixed VARCHAR(50) DEFAULT '', "
        sQuery = sQuery & " dpres_lunit VARCHAR(50) DEFAULT '', "
        sQuery = sQuery & " dpres_ldanga FLOAT DEFAULT 0, "
        sQuery = sQuery & " dpres_hname VARCHAR(255) DEFAULT '', "
        sQuery = sQuery & " dpres_hcontent VARCHAR(50) DEFAULT '', "
        sQuery = sQuery & " dpres_hfixed VARCHAR(50) DEFAULT '', "
        sQuery = sQuery & " dpres_hunit VARCHAR(50) DEFAULT '', "
        sQuery = sQuery & " dpres_hdanga FLOAT DEFAULT 0, "
        sQuery = sQuery & " dpres_site VARCHAR(255) DEFAULT '', "
        sQuery = sQuery & " dpres_doubles INTEGER DEFAULT 0, "
        sQuery = sQuery & " dpres_gubun VARCHAR(1) DEFAULT '0', "
        sQuery = sQuery & " dpres_bigo VARCHAR(255) DEFAULT '', "
        sQuery = sQuery & " dpres_jungji VARCHAR(8) DEFAULT '', "
        sQuery = sQuery & " dpres_inymd VARCHAR(8) DEFAULT '', "
        sQuery = sQuery & " dpres_etc1 VARCHAR(255) DEFAULT '', "
        sQuery = sQuery & " dpres_etc2 VARCHAR(255) DEFAULT '', "
        sQuery = sQuery & " dpres_etc3 VARCHAR(255) DEFAULT '', "
        sQuery = sQuery & " dpres_etc4 VARCHAR(255) DEFAULT '', "
        sQuery = sQuery & " dpres_etc5 VARCHAR(255) DEFAULT '', "
        ' Rows are unique per `dpres_lycode`, `dpres_hycode` and `dpres_ymd`, so a second row with
        ' the same three values is rejected.
        sQuery = sQuery & " PRIMARY KEY ( dpres_lycode, dpres_hycode, dpres_ymd )) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(sQuery)
        End If

        DB_EXECUTE(myCon, sQuery, DbName)

    End Sub

    ''' <summary>
    ''' Follows the same check-then-create steps as `DoublePresCreate`, with no upgrade path for an
    ''' existing table.
    ''' </summary>
    Private Sub AsContractCreate(myCon As MySqlConnection, DbName As String, tbName As String)


        Dim sQuery As String = ""

        If (_dataTable Is Nothing) Then
            Exit Sub
        End If

        Dim result = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))
        If result.Length = 0 Then
        Else
            Exit Sub
        End If

        sQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        sQuery = sQuery & " as_ymd CHAR(8) NOT NULL, "
        sQuery = sQuery & " as_username VARCHAR(50) NOT NULL, "
        sQuery = sQuery & " as_dtime CHAR(4) NOT  NULL , "
        sQuery = sQuery & " as_userid VARCHAR(10) DEFAULT '', "
        sQuery = sQuery & " as_startymd VARCHAR(8) DEFAULT '', "
        sQuery = sQuery & " as_endymd VARCHAR(8) DEFAULT '', "
        ' `as_chamgo` and `as_image` have no DEFAULT and are nullable, so rows inserted without
        ' them hold NULL rather than the empty string used by the other optional columns.
        sQuery = sQuery & " as_chamgo TEXT, "
        sQuery = sQuery & " as_image MEDIUMBLOB,  "
        sQuery = sQuery & " as_etc1 VARCHAR(255) DEFAULT '', "
        sQuery = sQuery & " as_etc2 VARCHAR(255) DEFAULT '', "
        sQuery = sQuery & " as_etc3 VARCHAR(255) DEFAULT '', "
        sQuery = sQuery & " as_etc4 VARCHAR(255) DEFAULT '', "
        sQuery = sQuery & " as_etc5 VARCHAR(255) DEFAULT '', "
        ' The key combines `as_ymd`, `as_username` and the four-character `as_dtime`, so one user
        ' can have several rows on a day as long as `as_dtime` differs.
        sQuery = sQuery & " PRIMARY KEY ( as_ymd, as_username, as_dtime )) "

        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(sQuery)
        End If

        DB_EXECUTE(myCon, sQuery, DbName)
    End Sub

End Class
