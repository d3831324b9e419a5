Imports System.IO

Public Class ConnectionTests
    <Fact>
    Public Sub ConnectionReadsThePortThroughKernel32AndOpens()
        Dim cls As New syviRex.clsConnection()
        Dim port As String = ""
        ' Connection returns whether it opened; Port, passed by name, comes back holding the port
        ' used, and tappPath names the folder whose settings are read.
        Assert.True(cls.Connection("4", "127.0.0.1", "cs2002", Port:=port, tappPath:=Db.ProgramDir))
        Assert.Equal("3317", port)
        Assert.Equal(ConnectionState.Open, cls.Connection2.State)

        ' Connector "2" opens the same server on the database named, in lower case.
        Dim second As New syviRex.clsConnection()
        Assert.True(second.Connection("2", "127.0.0.1", "MYSQL", tappPath:=Db.ProgramDir))
        Assert.Equal("mysql", second.Connection2.Database)
    End Sub

    <Fact>
    Public Sub ConnectionFailsWithoutSettingsOnAPortWithNoServerAndOnAnUnknownConnector()
        ' A new empty folder under the temp path gives Connection a tappPath with no settings
        ' file.
        Dim folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
        Directory.CreateDirectory(folder)

        ' Without SuClient.ini the stand-in gives the default, and the code falls back to 3106.
        Dim port As String = ""
        Assert.False(New syviRex.clsConnection().Connection("4", "127.0.0.1", "cs2002", Port:=port, tappPath:=folder))
        Assert.Equal("3106", port)

        ' Key 106 of section [0002] now holds a port that FreePort found unused, so nothing
        ' answers there; Connection returns False, and Connection2 still exists, left Closed.
        File.WriteAllText(Path.Combine(folder, "SuClient.ini"), "[0002]" & vbCrLf & "106=" & Db.FreePort() & vbCrLf)

        Dim cls As New syviRex.clsConnection()
        Assert.False(cls.Connection("4", "127.0.0.1", "cs2002", tappPath:=folder))
        Assert.Equal(ConnectionState.Closed, cls.Connection2.State)

        ' An unknown connector code fails even with the settings folder that lets the first test
        ' open.
        Assert.False(New syviRex.clsConnection().Connection("9", "127.0.0.1", "cs2002", tappPath:=Db.ProgramDir))
    End Sub

    <Fact>
    Public Sub HostNameLookupGivesAnIPv4Address()
        Dim cls As New syviRex.clsConnection()
        Dim name As String = System.Net.Dns.GetHostName()
        ' Both lookups must return text that IPAddress.Parse reads as IPv4, so an IPv6 or
        ' unparsable result fails.
        For Each address As String In {cls.DoGetHostAddresses(name), cls.ComputerIPSeek(name)}
            Assert.Equal(System.Net.Sockets.AddressFamily.InterNetwork, System.Net.IPAddress.Parse(address).AddressFamily)
        Next
    End Sub

    <Fact>
    Public Sub DbExecuteTellsWhetherTheStatementRan()
        Dim cls = Db.Open()
        Db.Fresh(cls, "cs2002")
        ' DB_EXECUTE reports a failing statement as False instead of throwing; the repeated CREATE
        ' TABLE fails because t already exists.
        Assert.True(syviRex.clsConnection.DB_EXECUTE(cls.Connection2, "CREATE TABLE t (a INT)", "cs2002"))
        Assert.False(syviRex.clsConnection.DB_EXECUTE(cls.Connection2, "CREATE TABLE t (a INT)", "cs2002"))
    End Sub

    <Fact>
    Public Sub ErrLog2AppendsItsLineUnderTheDayFolder()
        Dim cls As New syviRex.clsConnection()
        ' A fresh GUID marker singles out this test's lines from whatever the day's file already
        ' holds.
        Dim file As String = Path.Combine(System.Windows.Forms.Application.StartupPath, "Log", Date.Now.ToString("yyyy"), Date.Now.ToString("yyyyMMdd"), "syviRex.txt")
        Dim marker As String = Guid.NewGuid().ToString()
        cls.ErrLog2(marker)
        cls.ErrLog2(marker)
        Dim lines = IO.File.ReadAllLines(file).Where(Function(line) line.EndsWith(vbTab & marker)).ToArray()
        Assert.Equal(2, lines.Length)
        ' Two calls leave two lines, so ErrLog2 appends; each line carries the calling class and
        ' method between tabs, with the message last.
        Assert.Contains(vbTab & "ConnectionTests.ErrLog2AppendsItsLineUnderTheDayFolder" & vbTab, lines(0))
    End Sub
End Class
