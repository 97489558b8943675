Imports Janus.Windows.GridEX

''' <summary>Automatic Formatting dialog: rules "field, operator, value" giving matching rows a text colour and bold.</summary>
Public Class frmFormatConditions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The root table's columns in cboColumn order, offset by one for "(none)" at combo index 0.
    ''' </summary>
    Private mColumns As List(Of GridEXColumn)
    ''' <summary>
    ''' Pending rules kept parallel to lstRules: index i in both is the same rule, and adding and
    ''' removing update both together.
    ''' </summary>
    Private mRules As New List(Of GridEXFormatCondition)
    Friend WithEvents lstRules As ListBox
    Friend WithEvents cboColumn As ComboBox
    Friend WithEvents cboOperator As ComboBox
    Friend WithEvents txtValue As TextBox
    ''' <summary>
    ''' Its BackColor is the text colour that btnAdd gives new rules.
    ''' </summary>
    Friend btnColor As Button
    Friend WithEvents chkBold As CheckBox
    Friend WithEvents btnAdd As Button
    Friend WithEvents btnRemove As Button

    Public Sub New()
        Me.lstRules = New ListBox()
        Me.cboColumn = New ComboBox()
        Me.cboOperator = New ComboBox()
        Me.txtValue = New TextBox()
        Me.btnColor = New Button()
        Me.chkBold = New CheckBox()
        Me.btnAdd = New Button()
        Me.btnRemove = New Button()
        Me.SuspendLayout()
        Me.lstRules.IntegralHeight = False
        Me.lstRules.Location = New Point(12, 12)
        Me.lstRules.Name = "lstRules"
        Me.lstRules.Size = New Size(400, 110)
        Me.Controls.Add(Me.lstRules)
        AddRow(Me, "Field", Me.cboColumn, "cboColumn", 130)
        AddRow(Me, "Condition", Me.cboOperator, "cboOperator", 178)
        ' Shares the filter dialog's operator texts, so the same list-index-to-ConditionOperator
        ' cast holds here.
        Me.cboOperator.Items.AddRange(frmFilter.OperatorNames)
        Me.txtValue.Location = New Point(12, 244)
        Me.txtValue.Name = "txtValue"
        Me.txtValue.Size = New Size(200, 20)
        ' Red is the starting colour for new rules.
        Me.btnColor.BackColor = Color.Red
        Me.btnColor.Location = New Point(230, 148)
        Me.btnColor.Name = "btnColor"
        Me.btnColor.Size = New Size(90, 23)
        Me.btnColor.Text = "Colour..."
        AddHandler Me.btnColor.Click, AddressOf PickColor
        Me.chkBold.AutoSize = True
        Me.chkBold.Location = New Point(230, 198)
        Me.chkBold.Name = "chkBold"
        Me.chkBold.Text = "Bold"
        Me.btnAdd.Location = New Point(230, 242)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Text = "&Add"
        Me.btnRemove.Location = New Point(330, 242)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Text = "&Remove"
        Me.Controls.AddRange(New Control() {New Label() With {.AutoSize = True, .Location = New Point(12, 226), .Text = "Value"}, _
            Me.txtValue, Me.btnColor, Me.chkBold, Me.btnAdd, Me.btnRemove})
        AddButtons(Me, 430)
        Me.ClientSize = New Size(520, 280)
        Me.Text = "Automatic Formatting"
        Me.ResumeLayout(False)
    End Sub

    ''' <summary>Lists copies of the root table's rules; OK replaces the table's rules with the list.</summary>
    Public Overloads Function ShowDialog(ByVal grid As GridEX, ByVal owner As Form) As DialogResult
        mColumns = frmFilter.FillColumns(grid, Me.cboColumn)
        Me.cboOperator.SelectedIndex = 0
        For Each rule As GridEXFormatCondition In grid.RootTable.FormatConditions
            ' Copies let the dialog be edited freely and Cancel leave the grid's rules as they
            ' were. Only the column, operator, first value, fore and back colour and bold are
            ' carried over.
            Dim copy As New GridEXFormatCondition(rule.Column, rule.ConditionOperator, rule.Value1)
            copy.FormatStyle.ForeColor = rule.FormatStyle.ForeColor
            copy.FormatStyle.BackColor = rule.FormatStyle.BackColor
            copy.FormatStyle.FontBold = rule.FormatStyle.FontBold
            AddRule(copy)
        Next
        Dim result As DialogResult = MyBase.ShowDialog(owner)
        If result = DialogResult.OK Then
            ' The clear and re-add are bracketed in one initialization block.
            CType(grid, System.ComponentModel.ISupportInitialize).BeginInit()
            ' The table's rules are replaced by the list's objects: the copies of the old rules
            ' plus any added here.
            grid.RootTable.FormatConditions.Clear()
            For Each rule As GridEXFormatCondition In mRules
                grid.RootTable.FormatConditions.Add(rule)
            Next
            CType(grid, System.ComponentModel.ISupportInitialize).EndInit()
        End If
        Return result
    End Function

    Private Sub AddRule(ByVal rule As GridEXFormatCondition)
        mRules.Add(rule)
        ' Shows the fore colour, or the back colour when the fore colour is empty, as a copied
        ' rule may set only a background. A rule reads, for example, "Country equals UK -> Red,
        ' bold".
        Dim colour As Color = If(rule.FormatStyle.ForeColor.IsEmpty, rule.FormatStyle.BackColor, rule.FormatStyle.ForeColor)
        ' OperatorNames is indexed by the enum value, relying on the shared order.
        Me.lstRules.Items.Add(String.Format("{0} {1} {2} -> {3}{4}", rule.Column.Caption, frmFilter.OperatorNames(CInt(rule.ConditionOperator)), _
            rule.Value1, If(colour.IsEmpty, "", colour.Name), If(rule.FormatStyle.FontBold = TriState.True, ", bold", "")))
    End Sub

    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAdd.Click
        ' No field chosen means no rule is added.
        If Me.cboColumn.SelectedIndex <= 0 Then Return
        Dim rule As New GridEXFormatCondition(mColumns(Me.cboColumn.SelectedIndex - 1), CType(Me.cboOperator.SelectedIndex, ConditionOperator), Me.txtValue.Text)
        rule.FormatStyle.ForeColor = Me.btnColor.BackColor
        ' FontBold is set only when the box is checked. Otherwise it keeps its default, and the
        ' list shows no ", bold".
        If Me.chkBold.Checked Then rule.FormatStyle.FontBold = TriState.True
        AddRule(rule)
    End Sub

    Private Sub btnRemove_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRemove.Click
        Dim index As Integer = Me.lstRules.SelectedIndex
        ' No selection gives -1, and nothing is removed.
        If index < 0 Then Return
        ' The same index is removed from both so mRules and lstRules stay parallel.
        mRules.RemoveAt(index)
        Me.lstRules.Items.RemoveAt(index)
    End Sub
End Class
