Imports Janus.Windows.GridEX

''' <summary>Group By dialog: up to three group fields of the root table, outermost first, each with its direction.</summary>
Public Class frmGroupBy
    Inherits frmSort

    Public Sub New()
        MyBase.New()
        Me.Text = "Group By"
        Me.lblFirst.Text = "Group items by"
    End Sub

    Protected Overrides Function GetKeys(ByVal table As GridEXTable) As List(Of KeyValuePair(Of GridEXColumn, SortOrder))
        Dim keys As New List(Of KeyValuePair(Of GridEXColumn, SortOrder))
        For Each group As GridEXGroup In table.Groups
            keys.Add(New KeyValuePair(Of GridEXColumn, SortOrder)(group.Column, group.SortOrder))
        Next
        Return keys
    End Function

    Protected Overrides Sub SetKeys(ByVal table As GridEXTable, ByVal keys As List(Of KeyValuePair(Of GridEXColumn, SortOrder)))
        ' A field grouped before keeps its interval (such as Month for a date).
        Dim intervals As New Dictionary(Of GridEXColumn, GroupInterval)
        For Each group As GridEXGroup In table.Groups
            intervals(group.Column) = group.Interval
        Next
        table.Groups.Clear()
        For Each key As KeyValuePair(Of GridEXColumn, SortOrder) In keys
            Dim group As New GridEXGroup(key.Key, key.Value)
            If intervals.ContainsKey(key.Key) Then group.Interval = intervals(key.Key)
            table.Groups.Add(group)
        Next
    End Sub
End Class
