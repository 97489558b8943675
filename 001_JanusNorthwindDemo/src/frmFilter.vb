Imports Janus.Windows.GridEX

''' <summary>Filter dialog: one condition "field, operator, value" on the root table; rows that do not match are hidden.</summary>
Public Class frmFilter
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Combo index 0 means no field, so a field at combo index k is mColumns(k - 1).
    ''' </summary>
    Friend Const NoField As String = "(none)"
    ''' <summary>Texts of the condition operators, in the order of the ConditionOperator values.</summary>
    Friend Shared ReadOnly OperatorNames() As String = {"equals", "does not equal", "is greater than", "is less than", "contains", "begins with"}

    ''' <summary>
    ''' The root table's columns in the same order as cboColumn, offset by one for "(none)".
    ''' </summary>
    Private mColumns As List(Of GridEXColumn)
    Friend WithEvents cboColumn As ComboBox
    Friend WithEvents cboOperator As ComboBox
    Friend WithEvents txtValue As TextBox
    Friend WithEvents btnClear As Button

    Public Sub New()
        Me.cboColumn = New ComboBox()
        Me.cboOperator = New ComboBox()
        Me.txtValue = New TextBox()
        Me.btnClear = New Button()
        Me.SuspendLayout()
        AddRow(Me, "Field", Me.cboColumn, "cboColumn", 12)
        AddRow(Me, "Condition", Me.cboOperator, "cboOperator", 60)
        ' The operator's list index is cast straight to ConditionOperator, so OperatorNames must
        ' stay in that enum's order.
        Me.cboOperator.Items.AddRange(OperatorNames)
        Me.txtValue.Location = New Point(12, 128)
        Me.txtValue.Name = "txtValue"
        Me.txtValue.Size = New Size(200, 20)
        Me.btnClear.Location = New Point(240, 72)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Text = "Clear"
        Me.Controls.AddRange(New Control() {New Label() With {.AutoSize = True, .Location = New Point(12, 110), .Text = "Value"}, Me.txtValue, Me.btnClear})
        AddButtons(Me, 240)
        Me.ClientSize = New Size(330, 164)
        Me.Text = "Filter"
        Me.ResumeLayout(False)
    End Sub

    ''' <summary>The root table's columns in display order, their captions filling the list after "(none)".</summary>
    Friend Shared Function FillColumns(ByVal grid As GridEX, ByVal combo As ComboBox) As List(Of GridEXColumn)
        Dim columns As New List(Of GridEXColumn)
        For Each column As GridEXColumn In grid.RootTable.Columns
            columns.Add(column)
        Next
        ' Sorting by Position puts the columns in on-screen order instead of collection order, and
        ' the list index and combo index stay tied through the same list.
        columns.Sort(Function(a, b) a.Position.CompareTo(b.Position))
        combo.Items.Add(NoField)
        For Each column As GridEXColumn In columns
            combo.Items.Add(column.Caption)
        Next
        ' Starts on "(none)", so a dialog opened on an unfiltered grid offers no filter.
        combo.SelectedIndex = 0
        Return columns
    End Function

    ''' <summary>Shows the root table's filter condition; OK sets the one chosen, or none when no field is chosen.</summary>
    Public Overloads Function ShowDialog(ByVal grid As GridEX, ByVal owner As Form) As DialogResult
        mColumns = FillColumns(grid, Me.cboColumn)
        Dim condition As GridEXFilterCondition = grid.RootTable.FilterCondition
        Me.cboOperator.SelectedIndex = 0
        If condition IsNot Nothing Then
            ' IndexOf gives -1 when the condition's column is not in the list, and the + 1 turns
            ' that into "(none)". A column at list index 2 selects combo index 3.
            Me.cboColumn.SelectedIndex = mColumns.IndexOf(condition.Column) + 1
            ' The enum value is used as the list index, the reverse of the cast made on OK.
            Me.cboOperator.SelectedIndex = CInt(condition.ConditionOperator)
            Me.txtValue.Text = CStr(condition.Value1)
        End If
        Dim result As DialogResult = MyBase.ShowDialog(owner)
        If result = DialogResult.OK Then
            ' Covers both "(none)" and no selection (-1); either clears the filter.
            If Me.cboColumn.SelectedIndex <= 0 Then
                grid.RootTable.FilterCondition = Nothing
            Else
                ' The value is passed as the typed text.
                grid.RootTable.FilterCondition = New GridEXFilterCondition(mColumns(Me.cboColumn.SelectedIndex - 1), _
                    CType(Me.cboOperator.SelectedIndex, ConditionOperator), Me.txtValue.Text)
            End If
        End If
        Return result
    End Function

    Private Sub btnClear_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClear.Click
        ' Resets only the controls; the grid is untouched until OK.
        Me.cboColumn.SelectedIndex = 0
        Me.cboOperator.SelectedIndex = 0
        Me.txtValue.Text = ""
    End Sub
End Class
