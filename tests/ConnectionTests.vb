Public Class ConnectionTests
    <Fact>
    Public Sub ConnectionReadsThePortAndOpens()
        Dim cls As New syviRex.clsConnection()
        Dim port As String = ""
        Assert.True(cls.Connection("4", "127.0.0.1", "cs2002", Port:=port))
        Assert.Equal("3317", port)
        Assert.Equal(ConnectionState.Open, cls.Connection2.State)
    End Sub
End Class
