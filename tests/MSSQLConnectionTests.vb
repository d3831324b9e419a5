Imports System.Data.SqlClient
Imports System.IO

Public Class MSSQLConnectionTests
    <Fact>
    Public Sub OpensOnTheStandInAndThrowsWhereNothingListens()
        Dim cls As New syviRex.clsConnection()
        Dim port As Integer = Db.FreePort()
        ' The server is started under mono on a port that FreePort found unused, and the test
        ' reads its "listening" line before connecting.
        Dim info As New ProcessStartInfo("mono", """" & Path.Combine(Db.ProgramDir, "sqlserver.exe") & """ " & port)
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        Using server As Process = Process.Start(info)
            Try
                Assert.Equal("listening", server.StandardOutput.ReadLine())
                Dim con As New SqlConnection()
                ' MSSQLConnection opens the SqlConnection it is given, using a host,port server
                ' name, and Database then reports the database the login asked for.
                Assert.True(cls.MSSQLConnection(con, "127.0.0.1," & port, "db1", "sa", "secret"))
                Assert.Equal(ConnectionState.Open, con.State)
                Assert.Equal("db1", con.Database)
            Finally
                server.Kill()
            End Try
        End Using

        ' With nothing on the port, the SqlException leaves MSSQLConnection instead of becoming a
        ' False result.
        Assert.ThrowsAny(Of SqlException)(Sub() cls.MSSQLConnection(New SqlConnection(), "127.0.0.1," & Db.FreePort(), "db1", "sa", "secret"))
    End Sub
End Class
