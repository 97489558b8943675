Imports Janus.Windows.GridEX

''' <summary>Sort dialog: up to three sort keys of the root table, each a field and a direction.</summary>
Public Class frmSort
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The column list behind the field combos. Combo item n shows mColumns(n - 1), and item 0
    ''' means no field.
    ''' </summary>
    Protected mColumns As List(Of GridEXColumn)
    ''' <summary>
    ''' Three rows, outermost key first. The same index ties a field combo to its direction combo.
    ''' </summary>
    Friend cboFields(2) As ComboBox
    Friend cboOrders(2) As ComboBox
    Friend lblFirst As Label
    Friend WithEvents btnClear As Button

    Public Sub New()
        Me.btnClear = New Button()
        Me.SuspendLayout()
        For i As Integer = 0 To 2
            Me.cboFields(i) = New ComboBox()
            Me.cboOrders(i) = New ComboBox()
            ' Rows sit 52 pixels apart, and each direction combo sits beside its field combo.
            AddRow(Me, If(i = 0, "Sort items by", "Then by"), Me.cboFields(i), "cboField" & i, 12 + i * 52)
            Me.cboOrders(i).DropDownStyle = ComboBoxStyle.DropDownList
            Me.cboOrders(i).Items.AddRange(New String() {"Ascending", "Descending"})
            Me.cboOrders(i).Location = New Point(220, 30 + i * 52)
            Me.cboOrders(i).Name = "cboOrder" & i
            Me.cboOrders(i).Size = New Size(100, 21)
            Me.Controls.Add(Me.cboOrders(i))
        Next
        ' The first control added must be the first row's Label, as the cast requires. frmGroupBy
        ' changes its text.
        Me.lblFirst = CType(Me.Controls(0), Label)
        Me.btnClear.Location = New Point(340, 72)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Text = "Clear All"
        Me.Controls.Add(Me.btnClear)
        AddButtons(Me, 340)
        Me.ClientSize = New Size(430, 172)
        Me.Text = "Sort"
        Me.ResumeLayout(False)
    End Sub

    ''' <summary>The table's keys (columns and directions) this dialog edits.</summary>
    Protected Overridable Function GetKeys(ByVal table As GridEXTable) As List(Of KeyValuePair(Of GridEXColumn, SortOrder))
        ' GetKeys and SetKeys are the pair a subclass overrides to edit another kind of key with
        ' this dialog. The base reads and writes the table's sort keys in order.
        Dim keys As New List(Of KeyValuePair(Of GridEXColumn, SortOrder))
        For Each key As GridEXSortKey In table.SortKeys
            keys.Add(New KeyValuePair(Of GridEXColumn, SortOrder)(key.Column, key.SortOrder))
        Next
        Return keys
    End Function

    Protected Overridable Sub SetKeys(ByVal table As GridEXTable, ByVal keys As List(Of KeyValuePair(Of GridEXColumn, SortOrder)))
        ' Existing keys are cleared first, so the given list replaces them, and an empty list
        ' leaves the table unsorted.
        table.SortKeys.Clear()
        For Each key As KeyValuePair(Of GridEXColumn, SortOrder) In keys
            table.SortKeys.Add(New GridEXSortKey(key.Key, key.Value))
        Next
    End Sub

    ''' <summary>Shows the root table's keys; OK replaces them with the fields chosen, each field once.</summary>
    Public Overloads Function ShowDialog(ByVal grid As GridEX, ByVal owner As Form) As DialogResult
        Dim keys As List(Of KeyValuePair(Of GridEXColumn, SortOrder)) = GetKeys(grid.RootTable)
        For i As Integer = 0 To 2
            ' Each row's call returns a list, and the last one is kept for every row, so all three
            ' combos must list the columns in the same order.
            mColumns = frmFilter.FillColumns(grid, Me.cboFields(i))
            Me.cboOrders(i).SelectedIndex = 0
            If i < keys.Count Then
                ' IndexOf gives -1 for a column not in the list, so the + 1 selects item 0 (no
                ' field) instead of failing.
                Me.cboFields(i).SelectedIndex = mColumns.IndexOf(keys(i).Key) + 1
                ' Direction index 0 is Ascending and 1 is Descending. Rows with no current key
                ' stay Ascending.
                If keys(i).Value = SortOrder.Descending Then Me.cboOrders(i).SelectedIndex = 1
            End If
        Next
        Dim result As DialogResult = MyBase.ShowDialog(owner)
        If result = DialogResult.OK Then
            Dim chosen As New List(Of KeyValuePair(Of GridEXColumn, SortOrder))
            For i As Integer = 0 To 2
                ' Rows left at no field are skipped, so row 3 still counts when row 2 is empty.
                If Me.cboFields(i).SelectedIndex <= 0 Then Continue For
                Dim column As GridEXColumn = mColumns(Me.cboFields(i).SelectedIndex - 1)
                ' A field picked twice is kept once, with its first row's direction. For example,
                ' Country ascending then Country descending gives one ascending key.
                If chosen.Exists(Function(k) k.Key Is column) Then Continue For
                chosen.Add(New KeyValuePair(Of GridEXColumn, SortOrder)(column, If(Me.cboOrders(i).SelectedIndex = 1, SortOrder.Descending, SortOrder.Ascending)))
            Next
            CType(grid, System.ComponentModel.ISupportInitialize).BeginInit()
            SetKeys(grid.RootTable, chosen)
            CType(grid, System.ComponentModel.ISupportInitialize).EndInit()
        End If
        Return result
    End Function

    ''' <summary>
    ''' Clear only resets the combos. The table changes only when OK is pressed.
    ''' </summary>
    Private Sub btnClear_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClear.Click
        For i As Integer = 0 To 2
            Me.cboFields(i).SelectedIndex = 0
            Me.cboOrders(i).SelectedIndex = 0
        Next
    End Sub
End Class
