Imports Janus.Windows.TimeLine

''' <summary>
''' Automatic Formatting of a timeline: rules "field, operator, value -> colour" that colour the
''' matching items. The rules are edited on copies; OK puts them in the timeline's format conditions.
''' </summary>
Public Class FormatsForm
    Inherits System.Windows.Forms.Form

    Private mTimeline As TimeLine
    ''' <summary>
    ''' These are copies of the rules, kept in the same order as the lines of lstRules, so one index
    ''' picks both the line and its rule.
    ''' </summary>
    Private ReadOnly mRules As New List(Of TimeLineFormatCondition)
    Friend WithEvents lstRules As ListBox
    Friend WithEvents cboField As ComboBox
    Friend cboOperator As ComboBox
    Friend cboValue As ComboBox
    Friend btnColor As Button
    Friend WithEvents btnAdd As Button
    Friend WithEvents btnRemove As Button

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.lstRules = New ListBox()
        Me.cboField = New ComboBox()
        Me.cboOperator = New ComboBox()
        Me.cboValue = New ComboBox()
        Me.btnColor = New Button()
        Me.btnAdd = New Button()
        Me.btnRemove = New Button()
        Me.SuspendLayout()
        Me.lstRules.IntegralHeight = False
        Me.lstRules.Location = New Point(12, 12)
        Me.lstRules.Name = "lstRules"
        Me.lstRules.Size = New Size(380, 120)
        Me.cboField.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cboField.Location = New Point(12, 142)
        Me.cboField.Name = "cboField"
        Me.cboField.Size = New Size(110, 21)
        Me.cboOperator.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cboOperator.Items.AddRange(New Object() {"equals", "does not equal"})
        Me.cboOperator.Location = New Point(128, 142)
        Me.cboOperator.Name = "cboOperator"
        Me.cboOperator.Size = New Size(100, 21)
        Me.cboOperator.SelectedIndex = 0
        Me.cboValue.Location = New Point(234, 142)
        Me.cboValue.Name = "cboValue"
        Me.cboValue.Size = New Size(158, 21)
        Me.btnColor.BackColor = Color.LightPink
        Me.btnColor.Location = New Point(12, 172)
        Me.btnColor.Name = "btnColor"
        Me.btnColor.Size = New Size(110, 23)
        Me.btnColor.Text = "Colour..."
        Me.btnColor.UseVisualStyleBackColor = False
        AddHandler Me.btnColor.Click, AddressOf PickColor
        Me.btnAdd.Location = New Point(236, 172)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Text = "Add"
        Me.btnRemove.Location = New Point(317, 172)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Text = "Remove"
        Me.Controls.AddRange(New Control() {Me.lstRules, Me.cboField, Me.cboOperator, Me.cboValue, Me.btnColor, Me.btnAdd, Me.btnRemove})
        AddButtons(Me, 236, 214, True)
        Me.ClientSize = New Size(404, 249)
        Me.Text = "Automatic Formatting"
        Me.ResumeLayout(False)
    End Sub

    ''' <summary>
    ''' The form is filled with the field keys and copies of the current rules before it opens. On
    ''' Cancel the timeline is left untouched. On OK its conditions are replaced by the edited list,
    ''' and the current layout is updated so the new colours show.
    ''' </summary>
    Public Overloads Function ShowDialog(ByVal timeline As TimeLine) As DialogResult
        mTimeline = timeline
        For Each f As TimeLineField In timeline.Fields
            Me.cboField.Items.Add(f.Key)
        Next
        ' Selecting the first field raises cboField_SelectedIndexChanged, which reads mTimeline,
        ' so mTimeline has to be set first.
        If Me.cboField.Items.Count > 0 Then Me.cboField.SelectedIndex = 0
        For Each c As TimeLineFormatCondition In timeline.FormatConditions
            ' The copy keeps the field, operator, value and both colours. Adding or removing rules
            ' here therefore leaves the timeline's own conditions alone until OK.
            Dim copy As New TimeLineFormatCondition(c.Field, c.ConditionOperator, c.Value)
            copy.FormatStyle.BackColor = c.FormatStyle.BackColor
            copy.FormatStyle.ForeColor = c.FormatStyle.ForeColor
            AddRule(copy)
        Next
        Dim result As DialogResult = MyBase.ShowDialog(timeline.FindForm())
        If result = DialogResult.OK Then
            timeline.FormatConditions.Clear()
            For Each c As TimeLineFormatCondition In mRules
                timeline.FormatConditions.Add(c)
            Next
            If timeline.CurrentLayout IsNot Nothing Then timeline.CurrentLayout.Update()
        End If
        Return result
    End Function

    Private Sub AddRule(ByVal rule As TimeLineFormatCondition)
        mRules.Add(rule)
        ' Only Equal is shown as "="; every other operator is shown as "<>".
        Dim op As String = If(rule.ConditionOperator = TimeLineConditionOperator.Equal, " = ", " <> ")
        Me.lstRules.Items.Add(rule.Field.Key & op & rule.Field.GetText(rule.Value) & "  ->  " & ColorTranslator.ToHtml(rule.FormatStyle.BackColor))
    End Sub

    ' The value box offers the texts of the field's value list; a text typed in is taken as the value.
    Private Sub cboField_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboField.SelectedIndexChanged
        Me.cboValue.Items.Clear()
        Me.cboValue.Text = ""
        ' The field is looked up by the key shown in cboField. A field whose value list has no
        ' items leaves the box empty for a typed value.
        For Each item As TimeLineValueListItem In mTimeline.Fields(CStr(Me.cboField.SelectedItem)).ValueList
            Me.cboValue.Items.Add(item.Text)
        Next
    End Sub

    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAdd.Click
        If Me.cboField.SelectedItem Is Nothing Then Return
        Dim field As TimeLineField = mTimeline.Fields(CStr(Me.cboField.SelectedItem))
        ' The typed text stays the value unless it matches the text of a value-list item. In that
        ' case the item's Value is used, and if several items share the text, the last match wins.
        Dim value As Object = Me.cboValue.Text
        For Each item As TimeLineValueListItem In field.ValueList
            If item.Text = Me.cboValue.Text Then value = item.Value
        Next
        ' The operator combo's index becomes the operator, so the order of its items has to follow
        ' the values of TimeLineConditionOperator. lstRules_SelectedIndexChanged relies on the
        ' same mapping in reverse.
        Dim rule As New TimeLineFormatCondition(field, CType(Me.cboOperator.SelectedIndex, TimeLineConditionOperator), value)
        rule.FormatStyle.BackColor = Me.btnColor.BackColor
        AddRule(rule)
    End Sub

    Private Sub btnRemove_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRemove.Click
        Dim i As Integer = Me.lstRules.SelectedIndex
        If i < 0 Then Return
        ' The rule and its line are removed at the same index, which keeps mRules and lstRules
        ' aligned.
        mRules.RemoveAt(i)
        Me.lstRules.Items.RemoveAt(i)
    End Sub

    ' A chosen rule fills the boxes below the list, so it can be added again with changes.
    Private Sub lstRules_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lstRules.SelectedIndexChanged
        If Me.lstRules.SelectedIndex < 0 Then Return
        Dim rule As TimeLineFormatCondition = mRules(Me.lstRules.SelectedIndex)
        Me.cboField.SelectedItem = rule.Field.Key
        Me.cboOperator.SelectedIndex = CInt(rule.ConditionOperator)
        Me.cboValue.Text = rule.Field.GetText(rule.Value)
        ' An empty colour leaves the colour button as it was, so adding again keeps the last
        ' colour picked.
        If Not rule.FormatStyle.BackColor.IsEmpty Then Me.btnColor.BackColor = rule.FormatStyle.BackColor
    End Sub
End Class
