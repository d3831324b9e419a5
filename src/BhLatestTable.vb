' Builds bh_latest, a table that maps each bh_chart to the bh_auto of its bh row with the greatest
' bh_chymd. Create picks the storage engine and then issues the CREATE TABLE. InsertData reads
' every bh row and keeps one Bh per chart in a dictionary. It then writes those winners through
' ReplacesBhLatest as REPLACE statements of up to 50,000 rows each. Bh wraps one result row and
' trims its text fields.
Imports System
Imports System.Collections.Generic
Imports System.Data
Imports System.Data.Common
Imports System.Linq
Imports MySql.Data.MySqlClient

Public Class BhLatestTable
    Inherits ConnectionBase

    Private _dbEngineService As DBEngineService

    Public Sub New(ByVal con As MySqlConnection, ByVal database As String)
        MyBase.New(con, database)

        _dbEngineService = New DBEngineService()
    End Sub

    Public Sub Create()
        ' Must run before AppendEngineQuery, because that method reads the flag set here to choose
        ' between the InnoDB and Aria clauses.
        _dbEngineService.SetIsInnoDb(Con)

        Dim query As String = $"
CREATE TABLE `bh_latest` (
  `bh_chart` varchar(8) NOT NULL,
  `bh_auto` bigint(20) NOT NULL,
PRIMARY KEY (`bh_chart`)
) "
        _dbEngineService.AppendEngineQuery(query)
        Execute(query)
    End Sub

    Public Sub InsertData()
        Dim bhLatestDic As New Dictionary(Of String, Bh)

        Dim query As String = $"
SELECT bh_auto, bh_chart, bh_chymd FROM bh "

        Using dt As DataTable = GetDataTable(query)
            For Each dr As DataRow In dt.Rows
                Dim bh As Bh = New Bh(dr)
                Dim value As Bh = Nothing

                ' The first row for a chart is stored. A later row replaces it only if its ChYmd
                ' is strictly greater as a string, so on ties the row read first is kept.
                If Not bhLatestDic.TryGetValue(bh.Chart, value) Then
                    bhLatestDic.Item(bh.Chart) = bh
                Else
                    If bh.ChYmd > value.ChYmd Then
                        bhLatestDic.Item(bh.Chart) = bh
                    End If
                End If
            Next
        End Using

        If bhLatestDic.Count > 0 Then
            Dim values As List(Of Bh) = bhLatestDic.Values.ToList()
            Dim totalCount As Integer = 50000
            Dim counting As Integer = values.Count
            Dim index As Integer = 0

            ' With 120000 charts, the batches start at 0, 50000 and 100000 with sizes 50000, 50000
            ' and 20000. Counting then drops to -30000 and the loop ends.
            While counting > 0
                Dim nextBhs As List(Of Bh)
                Dim start As Integer = index * totalCount
                If counting > totalCount Then
                    nextBhs = values.GetRange(start, totalCount)
                Else
                    nextBhs = values.GetRange(start, counting)
                End If

                ReplacesBhLatest(nextBhs)
                counting -= totalCount
                index += 1
            End While
        End If
    End Sub

    Private Sub ReplacesBhLatest(bhs As List(Of Bh))
        ' The chart is escaped before it is inlined. REPLACE overwrites any row with the same
        ' bh_chart primary key, so rerunning updates existing rows instead of adding duplicates.
        Dim valuesTmp As IEnumerable(Of String) = bhs.Select(Function(x) $"('{MySqlHelper.EscapeString(x.Chart)}', '{x.Auto}')")

        Dim sql As String = $"
REPLACE bh_latest(bh_chart, bh_auto)
VALUES 
{String.Join(", ", valuesTmp)}"

        Execute(sql)
    End Sub
End Class

Public Class Bh

    Public Property Auto As Long
    Public Property Chart As String
    Public Property ChYmd As String

    Public Sub New(ByVal dr As DataRow)
        Auto = dr("bh_auto")
        ' Concatenating with an empty string turns a DBNull into an empty string before trimming.
        Chart = Trim(dr("bh_chart") & "")
        ChYmd = Trim(dr("bh_chymd") & "")
    End Sub
End Class
