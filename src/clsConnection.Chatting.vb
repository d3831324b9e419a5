' Creates or upgrades the MySQL tables behind chat membership (chu_), chat read state (chr_), the
' cs_ table, a board and chat file attachments, all as private members of the partial
' clsConnection class. Each routine first looks in the shared _dataTable for a row matching DbName
' and tbName. With no match it jumps to its CREATETABLE label, hands the CREATE statement to
' _dbEngineService.AppendEngineQuery and then runs it through DB_EXECUTE. With a match, the
' routines that have upgrade steps use FieldExist, PrimaryKeyExist, IndexExist or FieldTypeExist
' to pick which ALTER statements to run, then leave before the create block. When _dataTable is
' Nothing, no routine does anything.
Imports MySql.Data.MySqlClient
Partial Public Class clsConnection

    ''' <summary>
    ''' Creates the chu_ table, or brings an existing one up to the current layout. Every upgrade
    ''' step is guarded by its own check, so calling this repeatedly changes only what is still
    ''' missing.
    ''' </summary>
    Private Sub ChatUserinfoCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        ' Without _dataTable the routine cannot tell a new table from an old one, so it neither
        ' creates nor alters anything.
        If _dataTable Is Nothing Then Exit Sub

        Dim sqlStr As String

        ' The filter matches rows whose two columns equal DbName and tbName. Zero matches is taken
        ' to mean the table is absent and sends control to CREATETABLE; any match runs the upgrade
        ' steps instead.
        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
            GoTo CREATETABLE
        Else
            '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            '   PriMary Key 변경
            If Not PrimaryKeyExist(DbName, tbName, {"chu_userid", "chu_chlauto", "chu_indate"}) Then
                ' Dropping the old key and adding the new one in a single ALTER means the table
                ' never sits without a key between two statements. MySQL rejects the new key if
                ' existing rows repeat a (chu_userid, chu_chlauto, chu_indate) combination.
                sqlStr = " ALTER TABLE " & tbName
                sqlStr &= " DROP PRIMARY KEY, "
                sqlStr &= " ADD PRIMARY KEY(chu_userid, chu_chlauto, chu_indate)"
                Call DB_EXECUTE(myCon, sqlStr, DbName)
            End If

            '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            '   chu_leavechk 필드  삭제
            If FieldExist(DbName, tbName, "chu_leavechk") Then
                ' The column is dropped only when present, because MySQL raises an error when
                ' asked to drop a column that does not exist.
                sqlStr = " ALTER TABLE " & tbName & " DROP chu_leavechk "
                Call DB_EXECUTE(myCon, sqlStr, DbName)
            End If

            '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            '   chu_groupgubun 필드  추가
            If Not FieldExist(DbName, tbName, "chu_groupgubun") Then
                sqlStr = " ALTER TABLE " & tbName & " "
                ' AFTER chu_gubun needs chu_gubun to exist and places the new column right behind
                ' it; existing rows take '0' from the default.
                sqlStr &= " ADD chu_groupgubun VARCHAR(1) DEFAULT '0' AFTER chu_gubun "
                Call DB_EXECUTE(myCon, sqlStr, DbName)
            End If

            '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            '   chu_bangname 필드	추가
            If Not FieldExist(DbName, tbName, "chu_bangname") Then
                sqlStr = " ALTER TABLE " & tbName & " "
                ' NOT NULL together with DEFAULT '' lets MySQL fill existing rows with an empty
                ' string, so the ALTER also works on a table that already has data.
                sqlStr &= " ADD chu_bangname VARCHAR(255) NOT NULL DEFAULT '' AFTER chu_alrimform "
                Call DB_EXECUTE(myCon, sqlStr, DbName)
            End If

            ' Leaving here stops an existing table from falling through into the CREATETABLE block
            ' below.
            Exit Sub
        End If


' This block is reached only through the GoTo above. IF NOT EXISTS makes the statement harmless
' when the table is present even though _dataTable had no row for it.
CREATETABLE:
        '-----------------------------------------------------------------------
        '   CREATE TABLE
        sqlStr = " CREATE TABLE IF NOT EXISTS " & tbName & " ( "
        sqlStr &= " chu_userid VARCHAR(20) NOT NULL, "
        sqlStr &= " chu_chlauto VARCHAR(20) NOT NULL, "
        sqlStr &= " chu_gubun VARCHAR(1) NOT NULL DEFAULT '0', "
        sqlStr &= " chu_groupgubun VARCHAR(1) NOT NULL DEFAULT '0', "
        sqlStr &= " chu_focus VARCHAR(1) NOT NULL DEFAULT '0', "
        sqlStr &= " chu_unread VARCHAR(8) NOT NULL DEFAULT '0', "
        sqlStr &= " chu_alrim VARCHAR(1) NOT NULL DEFAULT '0', "
        sqlStr &= " chu_alrimform VARCHAR(1) NOT NULL DEFAULT '0', "
        sqlStr &= " chu_bangname VARCHAR(255) NOT NULL DEFAULT '', "
        sqlStr &= " chu_dc VARCHAR(1) NOT NULL DEFAULT '0', "
        ' chu_indate is part of the primary key, so the same chu_userid and chu_chlauto pair can
        ' appear once for each distinct chu_indate value.
        sqlStr &= " chu_indate VARCHAR(14) NOT NULL DEFAULT '', "
        sqlStr &= " chu_inuser VARCHAR(20) NOT NULL DEFAULT '', "
        sqlStr &= " chu_dcdate VARCHAR(14) NOT NULL DEFAULT '', "
        sqlStr &= " chu_dcuser VARCHAR(20) NOT NULL DEFAULT '', "
        sqlStr &= " chu_etc1 VARCHAR(255) DEFAULT '', "
        sqlStr &= " chu_etc2 VARCHAR(255) DEFAULT '', "
        sqlStr &= " chu_etc3 VARCHAR(255) DEFAULT '', "
        sqlStr &= " chu_etc4 VARCHAR(255) DEFAULT '', "
        sqlStr &= " chu_etc5 VARCHAR(255) DEFAULT '', "
        sqlStr &= " PRIMARY KEY (chu_userid, chu_chlauto, chu_indate) "
        sqlStr &= " ) "
        ' Only CREATE statements are passed to _dbEngineService, and this happens before
        ' execution; the ALTER statements in the upgrade branch go straight to DB_EXECUTE.
        _dbEngineService.AppendEngineQuery(sqlStr)
        Call DB_EXECUTE(myCon, sqlStr, DbName)
    End Sub

    ''' <summary>
    ''' Creates or upgrades the chr_ table. Its key is chr_chlauto, chr_chauto and chr_userid, so a
    ''' user has at most one row for each pair of those two numbers.
    ''' </summary>
    Private Sub ChatReadCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        If _dataTable Is Nothing Then Exit Sub

        Dim sqlStr As String

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
            GoTo CREATETABLE
        Else
            '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            '   chr_groupgubun 필드 추가
            If Not FieldExist(DbName, tbName, "chr_groupgubun") Then
                ' chr_groupgubun is placed after chr_gubun, and rows already present take the
                ' default '0'.
                sqlStr = " ALTER TABLE " & tbName & " "
                sqlStr &= " ADD chr_groupgubun VARCHAR(1) DEFAULT '0' AFTER chr_gubun "
                Call DB_EXECUTE(myCon, sqlStr, DbName)
            End If

            '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            '   Index 생성
            If Not IndexExist(DbName, tbName, "chrindex1") Then
                ' chrindex1 on chr_chauto matches the index the CREATE block defines, so older
                ' tables gain the same lookup by chr_chauto that new ones have.
                sqlStr = " ALTER TABLE " & tbName & " "
                sqlStr &= " ADD INDEX chrindex1(chr_chauto) "
                Call DB_EXECUTE(myCon, sqlStr, DbName)
            End If

            '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            '   Index 생성
            If Not IndexExist(DbName, tbName, "chrindex2") Then
                ' The index serves lookups that start with chr_userid and then narrow by
                ' chr_userread and chr_leave, in that column order. A query on chr_userread alone
                ' cannot seek on it.
                sqlStr = " ALTER TABLE " & tbName & " "
                sqlStr &= " ADD INDEX chrindex2 (chr_userid, chr_userread, chr_leave) "
                Call DB_EXECUTE(myCon, sqlStr, DbName)
            End If

            '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            '   chr_chlauto, chr_chauto	의 필드타입 변경
            If FieldTypeExist(DbName, tbName, "chr_chlauto", "BIGINT(20)") Or FieldTypeExist(DbName, tbName, "chr_chlauto", "BIGINT") Then

            Else
                ' Servers may report the type with or without a display width, so both
                ' 'BIGINT(20)' and 'BIGINT' count as already converted. For example, a column
                ' reported as VARCHAR(20) matches neither, so the empty Then branch is passed over
                ' and this ALTER runs. Only chr_chlauto is checked, but both columns are modified
                ' in the same statement.
                sqlStr = $" ALTER TABLE {tbName}
                                     MODIFY COLUMN chr_chlauto BIGINT NOT NULL,
                                     MODIFY COLUMN chr_chauto BIGINT NOT NULL "
                Call DB_EXECUTE(myCon, sqlStr, DbName)
            End If
            Exit Sub
        End If


' The columns are created as BIGINT, the same type the upgrade branch converts to, so a new table
' never needs that MODIFY.
CREATETABLE:
        sqlStr = " CREATE TABLE IF NOT EXISTS " & tbName & " ( "
        sqlStr &= " chr_chlauto BIGINT NOT NULL, "
        sqlStr &= " chr_chauto BIGINT NOT NULL, "
        sqlStr &= " chr_userid VARCHAR(20) NOT NULL, "
        sqlStr &= " chr_gubun VARCHAR(1) NOT NULL DEFAULT '0', "
        sqlStr &= " chr_groupgubun VARCHAR(1) NOT NULL DEFAULT '0', "
        sqlStr &= " chr_userread VARCHAR(1) NOT NULL DEFAULT '0', "
        sqlStr &= " chr_allread VARCHAR(1) NOT NULL DEFAULT '0', "
        sqlStr &= " chr_leave VARCHAR(1) NOT NULL DEFAULT '0', "
        sqlStr &= " chr_dc VARCHAR(1) NOT NULL DEFAULT '0', "
        sqlStr &= " chr_indate VARCHAR(14) NOT NULL DEFAULT '', "
        sqlStr &= " chr_inuser VARCHAR(20) NOT NULL DEFAULT '', "
        sqlStr &= " chr_dcdate VARCHAR(14) NOT NULL DEFAULT '', "
        sqlStr &= " chr_dcuser VARCHAR(20) NOT NULL DEFAULT '', "
        sqlStr &= " chr_etc1 VARCHAR(255) DEFAULT '', "
        sqlStr &= " chr_etc2 VARCHAR(255) DEFAULT '', "
        sqlStr &= " chr_etc3 VARCHAR(255) DEFAULT '', "
        sqlStr &= " chr_etc4 VARCHAR(255) DEFAULT '', "
        sqlStr &= " chr_etc5 VARCHAR(255) DEFAULT '', "
        sqlStr &= " PRIMARY KEY (chr_chlauto, chr_chauto, chr_userid), "
        sqlStr &= " INDEX chrindex1(chr_chauto) "
        sqlStr &= " ) "
        _dbEngineService.AppendEngineQuery(sqlStr)
        Call DB_EXECUTE(myCon, sqlStr, DbName)
    End Sub

    ''' <summary>
    ''' Only ever creates the cs_ table. There are no upgrade steps, so an existing table is left
    ''' exactly as it is.
    ''' </summary>
    Private Sub ChatSoCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        If _dataTable Is Nothing Then Exit Sub

        Dim sqlStr As String

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
            GoTo CREATETABLE
        Else
            Exit Sub
        End If


CREATETABLE:
        sqlStr = " CREATE TABLE IF NOT EXISTS " & tbName & " ( "
        sqlStr &= " cs_id VARCHAR(40) NOT NULL, "
        sqlStr &= " cs_socode VARCHAR(100) NOT NULL, "
        sqlStr &= " cs_soname VARCHAR(100) NOT NULL, "
        sqlStr &= " cs_so TEXT, "
        sqlStr &= " cs_etc1 VARCHAR(255) DEFAULT '', "
        sqlStr &= " cs_etc2 VARCHAR(255) DEFAULT '', "
        sqlStr &= " cs_etc3 VARCHAR(255) DEFAULT '', "
        sqlStr &= " cs_etc4 VARCHAR(255) DEFAULT '', "
        sqlStr &= " cs_etc5 VARCHAR(255) DEFAULT '', "
        ' The key spans cs_id, cs_socode and cs_soname, so one cs_id can hold many rows as long as
        ' the code or the name differs. cs_so is TEXT and stays outside the key.
        sqlStr &= " PRIMARY KEY (cs_id, cs_socode, cs_soname) "
        sqlStr &= " ) "
        _dbEngineService.AppendEngineQuery(sqlStr)
        Call DB_EXECUTE(myCon, sqlStr, DbName)
    End Sub

    ''' <summary>
    ''' Creates the board table once. When _dataTable already holds the matching row, nothing is
    ''' altered.
    ''' </summary>
    Private Sub BoardCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        If _dataTable Is Nothing Then Exit Sub

        Dim sqlStr As String

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
            GoTo CREATETABLE
        Else
            Exit Sub
        End If


CREATETABLE:
        sqlStr = " CREATE TABLE IF NOT EXISTS board ( "
        ' bd_auto is AUTO_INCREMENT, and MySQL requires such a column to be a key, which PRIMARY
        ' KEY (bd_auto) below provides.
        sqlStr &= " bd_auto BIGINT NOT NULL AUTO_INCREMENT, "
        sqlStr &= " bd_gubun VARCHAR(1) NOT NULL DEFAULT '0', "
        sqlStr &= " bd_bu VARCHAR(8) NOT NULL DEFAULT '', "
        sqlStr &= " bd_ymd VARCHAR(8) NOT NULL DEFAULT '0', "
        sqlStr &= " bd_userid VARCHAR(20) NOT NULL DEFAULT '0', "
        sqlStr &= " bd_username VARCHAR(20) NOT NULL DEFAULT '0', "
        sqlStr &= " bd_content TEXT, "
        sqlStr &= " bd_rtf TEXT, "
        sqlStr &= " bd_dc VARCHAR(1) NOT NULL DEFAULT '0', "
        sqlStr &= " bd_indate VARCHAR(14) NOT NULL DEFAULT '', "
        sqlStr &= " bd_inuser VARCHAR(20) NOT NULL DEFAULT '', "
        sqlStr &= " bd_update VARCHAR(14) NOT NULL DEFAULT '', "
        sqlStr &= " bd_upuser VARCHAR(20) NOT NULL DEFAULT '', "
        sqlStr &= " bd_dcdate VARCHAR(14) NOT NULL DEFAULT '', "
        sqlStr &= " bd_dcuser VARCHAR(20) NOT NULL DEFAULT '', "
        sqlStr &= " bd_etc1 VARCHAR(255) DEFAULT '', "
        sqlStr &= " bd_etc2 VARCHAR(255) DEFAULT '', "
        sqlStr &= " bd_etc3 VARCHAR(255) DEFAULT '', "
        sqlStr &= " bd_etc4 VARCHAR(255) DEFAULT '', "
        sqlStr &= " bd_etc5 VARCHAR(255) DEFAULT '', "
        sqlStr &= " PRIMARY KEY (bd_auto) "
        sqlStr &= " ) "
        _dbEngineService.AppendEngineQuery(sqlStr)
        Call DB_EXECUTE(myCon, sqlStr, DbName)
    End Sub

    ''' <summary>
    ''' Creates the chf_ table, which stores file contents in chf_filedata as LONGBLOB beside the
    ''' file's name, extension and size. It has no upgrade steps.
    ''' </summary>
    Private Sub ChatFileCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        If _dataTable Is Nothing Then Exit Sub

        Dim sqlStr As String

        If _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName)).Length = 0 Then
            GoTo CREATETABLE
        Else
            Exit Sub
        End If


CREATETABLE:
        sqlStr = " CREATE TABLE IF NOT EXISTS " & tbName & " ( "
        sqlStr &= " chf_auto BIGINT NOT NULL AUTO_INCREMENT,  "
        sqlStr &= " chf_chauto VARCHAR(20) NOT NULL, "
        sqlStr &= " chf_gubun VARCHAR(1) NOT NULL, "
        sqlStr &= " chf_symd VARCHAR(8) NOT NULL, "
        sqlStr &= " chf_eymd VARCHAR(8) NOT NULL, "
        sqlStr &= " chf_user VARCHAR(20) NOT NULL, "
        sqlStr &= " chf_filedata LONGBLOB, "
        sqlStr &= " chf_filename VARCHAR(255) NOT NULL, "
        sqlStr &= " chf_extension VARCHAR(20) NOT NULL, "
        sqlStr &= " chf_filesize VARCHAR(255) NOT NULL, "
        sqlStr &= " chf_dc VARCHAR(1) NOT NULL DEFAULT '0', "
        sqlStr &= " chf_dcdate VARCHAR(14) NOT NULL DEFAULT '', "
        sqlStr &= " chf_dcuser VARCHAR(20) NOT NULL DEFAULT '', "
        sqlStr &= " chf_etc1 VARCHAR(255) DEFAULT '', "
        sqlStr &= " chf_etc2 VARCHAR(255) DEFAULT '', "
        sqlStr &= " chf_etc3 VARCHAR(255) DEFAULT '', "
        sqlStr &= " chf_etc4 VARCHAR(255) DEFAULT '', "
        sqlStr &= " chf_etc5 VARCHAR(255) DEFAULT '', "
        sqlStr &= " PRIMARY KEY (chf_auto), "
        ' chf_auto numbers each stored file, and chfindex1 lets rows be found by chf_chauto
        ' without a full scan.
        sqlStr &= " INDEX chfindex1(chf_chauto) "
        sqlStr &= " ) "
        _dbEngineService.AppendEngineQuery(sqlStr)
        Call DB_EXECUTE(myCon, sqlStr, DbName)
    End Sub


End Class
