''' <summary>
''' Runs every name in tables.txt through Db.Create twice, on two connections, and compares the
''' tables and views that Made finds in cs2002 and emr.
''' </summary>
Public Class TablesCreateTests
    Private Shared Function Made(ByVal cls As syviRex.clsConnection) As String()
        Return Db.Rows(cls, "information_schema", "SELECT TABLE_NAME FROM TABLES WHERE TABLE_SCHEMA IN ('cs2002', 'emr')")
    End Function

    <Fact>
    Public Sub EveryKeyMakesItsTableAndASecondRunKeepsThem()
        Dim cls = Db.Open()
        Db.Fresh(cls, "cs2002", "emr")
        ' The view viewwj reads wj, so it comes after the tables.
        Dim tables As String() = AllTables.OrderBy(Function(name) name = "viewwj").ToArray()
        Db.Create(cls, "cs2002", tables)
        Dim first As String() = Made(cls)
        ' Except leaves only the listed names that were never made.
        Assert.Empty(AllTables.Except(first))

        Dim again = Db.Open()
        Db.Create(again, "cs2002", tables)
        ' The second run must add and drop nothing; both lists are sorted because Made has no
        ' ORDER BY.
        Assert.Equal(first.OrderBy(Function(name) name), Made(again).OrderBy(Function(name) name))

        ' tableCached is true for a table and a view made by the runs and false for a name never
        ' created.
        Assert.True(cls.tableCached("cs2002", {"bh"}))
        Assert.True(cls.tableCached("cs2002", {"viewwj"}))
        Assert.False(cls.tableCached("cs2002", {"nosuchtable"}))
    End Sub
End Class
