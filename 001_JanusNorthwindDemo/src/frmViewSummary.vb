Imports Janus.Windows.GridEX

''' <summary>View Summary: what the current view shows, with a button opening the view's dialog for each part.</summary>
Public Class frmViewSummary
    Inherits System.Windows.Forms.Form

    Private mGrid As GridEX
    Private mView As GridEXView
    ''' <summary>
    ''' One label per part, in the order of names below. ShowSummary writes them by index, from 0
    ''' for the fields to 5 for the formatting rules.
    ''' </summary>
    Private mLabels As New List(Of Label)

    Public Sub New()
        Me.SuspendLayout()
        ' Each button and its label share a name, prefixed btn or lbl. Part_Click picks the dialog
        ' by the button's name.
        Dim names() As String = {"Fields", "Sort", "GroupBy", "Filter", "FormatView", "Formatting"}
        Dim texts() As String = {"&Fields...", "&Sort...", "&Group By...", "F&ilter...", "&Other Settings...", "&Automatic Formatting..."}
        For i As Integer = 0 To names.Length - 1
            Dim button As New Button() With {.Name = "btn" & names(i), .Text = texts(i), .Location = New Point(12, 12 + i * 34), .Size = New Size(150, 25)}
            Dim label As New Label() With {.Name = "lbl" & names(i), .AutoEllipsis = True, .Location = New Point(172, 16 + i * 34), .Size = New Size(360, 20)}
            AddHandler button.Click, AddressOf Part_Click
            mLabels.Add(label)
            Me.Controls.AddRange(New Control() {button, label})
        Next
        Dim ok As New Button() With {.Name = "btnOK", .Text = "OK", .DialogResult = DialogResult.OK, .Location = New Point(457, 220)}
        Me.Controls.Add(ok)
        Me.AcceptButton = ok
        ' OK is also the cancel button, so Esc closes the window with OK. Changes come from the
        ' view's dialogs, not from this window.
        Me.CancelButton = ok
        Me.ClientSize = New Size(544, 255)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.Text = "View Summary"
        Me.ResumeLayout(False)
    End Sub

    Public Overloads Function ShowDialog(ByVal grid As GridEX, ByVal owner As Form, ByVal view As GridEXView) As DialogResult
        ' The grid and view are stored before ShowSummary reads them.
        mGrid = grid
        mView = view
        ShowSummary()
        Return MyBase.ShowDialog(owner)
    End Function

    Private Sub Part_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' An unknown name opens no dialog, and the summary is refreshed after any click.
        Select Case CType(sender, Control).Name
            Case "btnFields" : mView.ShowFieldsDialog()
            Case "btnSort" : mView.ShowSortDialog()
            Case "btnGroupBy" : mView.ShowGroupByDialog()
            Case "btnFilter" : mView.ShowFilterDialog()
            Case "btnFormatView" : mView.ShowFormatViewDialog()
            Case "btnFormatting" : mView.ShowFormatConditionsDialog()
        End Select
        ShowSummary()
    End Sub

    Private Sub ShowSummary()
        Dim table As GridEXTable = mGrid.RootTable
        Dim fields As New List(Of GridEXColumn)
        ' Only visible columns are listed, sorted by Position, so the text follows the display
        ' order.
        For Each column As GridEXColumn In table.Columns
            If column.Visible Then fields.Add(column)
        Next
        fields.Sort(Function(a, b) a.Position.CompareTo(b.Position))
        mLabels(0).Text = String.Join(", ", fields.ConvertAll(Function(c) c.Caption).ToArray())
        Dim sortKeys As New List(Of String)
        For Each key As GridEXSortKey In table.SortKeys
            sortKeys.Add(key.Column.Caption & " (" & key.SortOrder.ToString() & ")")
        Next
        ' An empty sort or group list shows None rather than an empty label.
        mLabels(1).Text = If(sortKeys.Count = 0, "None", String.Join(", ", sortKeys.ToArray()))
        Dim groups As New List(Of String)
        For Each group As GridEXGroup In table.Groups
            groups.Add(group.Column.Caption & " (" & group.SortOrder.ToString() & ")")
        Next
        mLabels(2).Text = If(groups.Count = 0, "None", String.Join(", ", groups.ToArray()))
        Dim condition As GridEXFilterCondition = table.FilterCondition
        ' Shows the table's single filter condition: its column, an operator name from
        ' frmFilter.OperatorNames indexed by the operator's integer value, and its first value.
        ' With no condition it shows Off.
        mLabels(3).Text = If(condition Is Nothing, "Off", condition.Column.Caption & " " & frmFilter.OperatorNames(CInt(condition.ConditionOperator)) & " " & CStr(condition.Value1))
        ' Any view other than card view reads as Table.
        mLabels(4).Text = String.Format("{0} view, grid lines: {1}, font: {2} {3}pt", If(mGrid.View = View.CardView, "Card", "Table"), mGrid.GridLines, mGrid.Font.Name, mGrid.Font.SizeInPoints)
        ' Only the number of formatting rules is shown, not the rules.
        mLabels(5).Text = If(table.FormatConditions.Count = 0, "Off", table.FormatConditions.Count & " rule(s)")
    End Sub
End Class
