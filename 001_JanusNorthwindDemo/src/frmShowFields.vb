Imports Janus.Windows.GridEX

''' <summary>Show Fields dialog: the root table's columns in display order; checked ones are shown.</summary>
Public Class frmShowFields
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The root table's columns in list order. Item i of lstFields shows mColumns(i), and Move
    ''' keeps the two in step.
    ''' </summary>
    Private mColumns As List(Of GridEXColumn)
    Friend WithEvents lstFields As CheckedListBox
    Friend WithEvents btnMoveUp As Button
    Friend WithEvents btnMoveDown As Button

    Public Sub New()
        Me.lstFields = New CheckedListBox()
        Me.btnMoveUp = New Button()
        Me.btnMoveDown = New Button()
        Me.SuspendLayout()
        ' One click toggles a field's check mark, without selecting it first.
        Me.lstFields.CheckOnClick = True
        Me.lstFields.IntegralHeight = False
        Me.lstFields.Location = New Point(12, 30)
        Me.lstFields.Name = "lstFields"
        Me.lstFields.Size = New Size(210, 230)
        Me.btnMoveUp.Location = New Point(240, 100)
        Me.btnMoveUp.Name = "btnMoveUp"
        Me.btnMoveUp.Text = "Move &Up"
        Me.btnMoveDown.Location = New Point(240, 130)
        Me.btnMoveDown.Name = "btnMoveDown"
        Me.btnMoveDown.Text = "Move &Down"
        Me.Controls.AddRange(New Control() {New Label() With {.AutoSize = True, .Location = New Point(12, 12), .Text = "Show these fields in this order:"}, _
            Me.lstFields, Me.btnMoveUp, Me.btnMoveDown})
        AddButtons(Me, 240)
        Me.ClientSize = New Size(330, 272)
        Me.Text = "Show Fields"
        Me.ResumeLayout(False)
    End Sub

    ''' <summary>Shows the columns; OK gives each column its place in the list and shows the checked ones only.</summary>
    Public Overloads Function ShowDialog(ByVal grid As GridEX, ByVal owner As Form) As DialogResult
        ' The new combo box is passed only to get the column list back; it is never added to the
        ' form.
        mColumns = frmFilter.FillColumns(grid, New ComboBox())
        For Each column As GridEXColumn In mColumns
            ' Each item starts checked when its column is visible now.
            Me.lstFields.Items.Add(column.Caption, column.Visible)
        Next
        Dim result As DialogResult = MyBase.ShowDialog(owner)
        If result = DialogResult.OK Then
            ' Positions and visibility change inside one ISupportInitialize begin/end pair, so the
            ' grid takes them as one batch.
            CType(grid, System.ComponentModel.ISupportInitialize).BeginInit()
            For i As Integer = 0 To mColumns.Count - 1
                ' A column's position becomes its place in the list. For example, a field moved to
                ' the top gets Position 0.
                mColumns(i).Position = i
                mColumns(i).Visible = Me.lstFields.GetItemChecked(i)
            Next
            CType(grid, System.ComponentModel.ISupportInitialize).EndInit()
        End If
        Return result
    End Function

    Private Sub btnMoveUp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnMoveUp.Click
        Move(Me.lstFields.SelectedIndex, -1)
    End Sub

    Private Sub btnMoveDown_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnMoveDown.Click
        Move(Me.lstFields.SelectedIndex, 1)
    End Sub

    ''' <summary>Swaps the selected field with its neighbour, keeping both check marks.</summary>
    Private Overloads Sub Move(ByVal index As Integer, ByVal offset As Integer)
        Dim other As Integer = index + offset
        ' No selection gives index -1, and moving the first item up or the last item down points
        ' outside the list. In all three cases the list stays as it is.
        If index < 0 OrElse other < 0 OrElse other >= mColumns.Count Then Return
        Dim column As GridEXColumn = mColumns(index)
        Dim isChecked As Boolean = Me.lstFields.GetItemChecked(index)
        ' The swap happens in the column list and then in the list box, so item i still matches
        ' mColumns(i).
        mColumns(index) = mColumns(other)
        mColumns(other) = column
        Me.lstFields.Items(index) = Me.lstFields.Items(other)
        Me.lstFields.SetItemChecked(index, Me.lstFields.GetItemChecked(other))
        ' The item at index is already overwritten, so the caption comes from the saved column.
        ' Example: Move(2, -1) swaps items 2 and 1 with their check marks and selects item 1.
        Me.lstFields.Items(other) = column.Caption
        Me.lstFields.SetItemChecked(other, isChecked)
        Me.lstFields.SelectedIndex = other
    End Sub
End Class
