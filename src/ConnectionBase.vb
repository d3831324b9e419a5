' Base for the table helpers: it holds a connection and a database name, and Execute and
' GetDataTable pass both on to clsConnection.
Imports MySql.Data.MySqlClient

Public MustInherit Class ConnectionBase
    Protected ReadOnly Con As MySqlConnection
    Protected ReadOnly Database As String

    Public Sub New(ByVal con As MySqlConnection, ByVal database As String)
        Me.Con = con
        Me.Database = database
    End Sub

    Protected Sub Execute(ByVal query As String)
        clsConnection.DB_EXECUTE(Con, query, Database)
    End Sub

    Protected Function GetDataTable(ByVal query As String) As DataTable
        Return clsConnection.DB_SELECT(Con, query, Database)
    End Function
End Class
