' Chooses the storage-engine clause for CREATE TABLE text. SetIsInnoDb looks for the InnoDB marker
' row in baselist and must run first. Until it does, the flag is False and AppendEngineQuery
' appends the Aria clause.
Imports MySql.Data.MySqlClient

Public Class DBEngineService
    Private _isInnoDb As Boolean

    Friend Sub SetIsInnoDb(ByVal myCon As MySqlConnection)
        Dim query As String = $"
SELECT bl_gubun FROM baselist 
WHERE bl_gubun = 'InnoDB사용' "

        Dim dt As DataTable = clsConnection.DB_SELECT(myCon, query, "")
        _isInnoDb = dt.Rows.Count > 0
        dt.Dispose()
    End Sub

    Friend Sub AppendEngineQuery(ByRef sql As String)
        If _isInnoDb Then
            sql = $"{sql} ENGINE=InnoDB, ROW_FORMAT=COMPRESSED, TRANSACTIONAL=1 "
        Else
            sql = $"{sql} ENGINE=Aria, Row_Format=Page, Transactional=0 "
        End If
    End Sub
End Class
