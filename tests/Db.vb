Imports System.IO

''' <summary>
''' Opens clsConnection as the host does: Connection with connector "4" against the private
''' MariaDB (scripts/mariadb), WSREC.DBEtc "4", on databases that each test makes anew.
''' </summary>
Module Db
    Public ReadOnly ProgramDir As String = AppDomain.CurrentDomain.BaseDirectory
    Public ReadOnly AllTables As String() = File.ReadAllLines(Path.Combine(ProgramDir, "tables.txt"))

    Public Function Open(Optional ByVal setup199 As String = "") As syviRex.clsConnection
        Dim cls As New syviRex.clsConnection()
        cls.WSREC.DBEtc = "4"
        cls.WSREC.DBDir = "cs2002"
        cls.WSREC.Setup199 = setup199
        Assert.True(cls.Connection("4", "127.0.0.1", "cs2002", tappPath:=ProgramDir))
        Return cls
    End Function

    ''' <summary>Drops and creates each database empty.</summary>
    Public Sub Fresh(ByVal cls As syviRex.clsConnection, ParamArray databases As String())
        For Each name As String In databases
            Assert.True(syviRex.clsConnection.DB_EXECUTE(cls.Connection2, "DROP DATABASE IF EXISTS `" & name & "`", "mysql"))
            Assert.True(syviRex.clsConnection.DB_EXECUTE(cls.Connection2, "CREATE DATABASE `" & name & "`", "mysql"))
        Next
    End Sub

    ''' <summary>Loads the listing and runs the creators, as the host does.</summary>
    Public Sub Create(ByVal cls As syviRex.clsConnection, ByVal database As String, ParamArray tables As String())
        cls.TablesSchema_SetDataTable(cls.Connection2, database, tables)
        cls.TablesCreate(cls.Connection2, database, tables)
    End Sub

    Public Function Rows(ByVal cls As syviRex.clsConnection, ByVal database As String, ByVal sql As String) As String()
        Dim dt As DataTable = syviRex.clsConnection.DB_SELECT(cls.Connection2, sql, database)
        Return (From r As DataRow In dt.Rows Select String.Join("|", r.ItemArray)).ToArray()
    End Function

    ''' <summary>A loopback port that nothing listens on.</summary>
    Public Function FreePort() As Integer
        Dim listener As New System.Net.Sockets.TcpListener(System.Net.IPAddress.Loopback, 0)
        listener.Start()
        FreePort = CType(listener.LocalEndpoint, System.Net.IPEndPoint).Port
        listener.Stop()
    End Function

    Public Function Columns(ByVal cls As syviRex.clsConnection, ByVal database As String, ByVal table As String) As String()
        Return Rows(cls, "information_schema", $"SELECT COLUMN_NAME FROM COLUMNS WHERE TABLE_SCHEMA = '{database}' AND TABLE_NAME = '{table}' ORDER BY ORDINAL_POSITION")
    End Function
End Module
