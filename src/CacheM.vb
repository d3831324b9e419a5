''' <summary>
''' Remembers, for the life of the process, which (database, table) pairs have been checked.
''' </summary>
Module CacheM
    Private ReadOnly _pairs As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)

    Public Function Cached(ByVal database As String, ByVal table As String) As Boolean
        Return _pairs.Contains(database & "." & table)
    End Function

    Public Sub SetCached(ByVal database As String, ByVal table As String)
        _pairs.Add(database & "." & table)
    End Sub
End Module
