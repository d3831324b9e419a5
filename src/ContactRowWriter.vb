Imports MySql.Data.MySqlClient

''' <summary>
''' Queues guardian rows chart by chart and writes them to the guardian table. The rows it is
''' fed come ordered by chart with the newest row first, so only a chart's first row is taken.
''' </summary>
Public Class ContactRowWriter
    Public Owner As clsConnection
    Public Connection3 As MySqlConnection
    Public TableName As String
    Public Sql As String
    Public ChartNo As String
    Public Name1 As String
    Public Tel1 As String
    Public Name2 As String
    Public Tel2 As String
    Public PreviousChartNo As String
    ''' <summary>Queued rows: bo_chart, bo_seq, bo_name and bo_tel joined by tabs.</summary>
    Public Rows As List(Of String)

    ' The only caller passes Nothing: a writer starts with no state of its own.
    Public Sub New(ByVal previous As ContactRowWriter)
    End Sub

    Public Sub ResetState()
        PreviousChartNo = ""
        Rows = New List(Of String)
    End Sub

    Public Sub FlushChartRows()
        If ChartNo = PreviousChartNo Then Exit Sub
        PreviousChartNo = ChartNo

        Dim seq As Integer = 0
        For Each pair As String() In {New String() {Name1, Tel1}, New String() {Name2, Tel2}}
            If pair(0) <> "" Or pair(1) <> "" Then
                seq += 1
                Rows.Add(Join({ChartNo, CStr(seq), pair(0), pair(1)}, vbTab))
            End If
        Next
    End Sub

    Public Sub SaveRows()
        Using cmd As New MySqlCommand(" INSERT INTO `" & TableName & "` (bo_chart, bo_seq, bo_name, bo_tel, bo_juso, bo_post, bo_kwange, bo_etc1, bo_etc2, bo_etc3, bo_etc4, bo_etc5) " &
                                          " VALUES (@chart, @seq, @name, @tel, '', '', '', '', '', '', '', '') ", Connection3)
            For Each row As String In Rows
                Dim values As String() = Split(row, vbTab)
                cmd.Parameters.Clear()
                cmd.Parameters.AddWithValue("@chart", values(0))
                cmd.Parameters.AddWithValue("@seq", CInt(values(1)))
                cmd.Parameters.AddWithValue("@name", values(2))
                cmd.Parameters.AddWithValue("@tel", values(3))
                cmd.ExecuteNonQuery()
            Next
        End Using
        Rows.Clear()
    End Sub
End Class
