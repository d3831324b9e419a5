Imports MySql.Data.MySqlClient

''' <summary>
''' The host's part, and no more: creates clsConnection by its ProgId, opens the server and has
''' the named tables created or upgraded, then prints their columns.
''' Usage: example server database name... (a name view=table builds that view over that table)
''' </summary>
Module Program
    Function Main(ByVal args As String()) As Integer
        If args.Length < 3 Then
            Console.Error.WriteLine("usage: example server database name... (view=table builds a view)")
            Return 2
        End If
        Dim server As String = args(0)
        Dim database As String = args(1)
        Dim names As String() = args.Skip(2).ToArray()

        Dim conn As Object = CreateObject("clsConnection_NET.clsConnection")
        Dim rec As New pelnodexVarSetup.clsVarSetup.SuRec
        rec.DBEtc = "4"
        rec.DBDir = database
        conn.WSREC = rec

        If Not conn.Connection("4", server, database) Then
            Console.Error.WriteLine($"could not connect to {server}")
            Return 1
        End If
        Dim con As MySqlConnection = conn.Connection2

        ' The code reads its settings from cs2002 whatever the database: both must exist.
        For Each name As String In {"cs2002", database}
            conn.DB_EXECUTE(con, $"CREATE DATABASE IF NOT EXISTS `{name}`", "mysql")
        Next

        Dim shown As New List(Of String)
        For Each name As String In names
            Dim parts As String() = name.Split("="c)
            If parts.Length = 2 Then
                conn.ViewCreate(rec, con, database, parts(0), parts(1))
            ElseIf Not conn.tableCached(database, {name}) Then
                conn.TablesSchema_SetDataTable(con, database, {name})
                conn.TablesCreate(con, database, {name})
            End If
            shown.Add(parts(0))
        Next

        Using cmd As New MySqlCommand("SELECT COLUMN_NAME FROM information_schema.COLUMNS WHERE TABLE_SCHEMA = @db AND TABLE_NAME = @table ORDER BY ORDINAL_POSITION", con)
            cmd.Parameters.AddWithValue("@db", database)
            cmd.Parameters.Add("@table", MySqlDbType.VarChar)
            For Each name As String In shown
                cmd.Parameters("@table").Value = name
                Dim columns As New List(Of String)
                Using reader As MySqlDataReader = cmd.ExecuteReader()
                    While reader.Read()
                        columns.Add(reader.GetString(0))
                    End While
                End Using
                Console.WriteLine(name & ": " & If(columns.Count = 0, "not created", String.Join(", ", columns)))
            Next
        End Using
        Return 0
    End Function
End Module
