Imports Janus.Windows.TimeLine

''' <summary>Group By dialog of a timeline: up to three group fields, outermost first.</summary>
Public Class TimeLineGroupByDialog
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Item 0 of every combo means no group at that level. ShowDialog compares the selected text
    ''' against it when it reads the choices back.
    ''' </summary>
    Private Const NoField As String = "(none)"
    ''' <summary>
    ''' Three grouping levels, outermost first.
    ''' </summary>
    Friend cboGroups(2) As ComboBox
    Friend WithEvents btnClear As Button

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Dim captions() As String = {"Group items by", "Then by", "Then by"}
        Me.btnClear = New Button()
        Me.SuspendLayout()
        For i As Integer = 0 To 2
            Me.cboGroups(i) = New ComboBox()
            AddRow(Me, captions(i), Me.cboGroups(i), "cboGroup" & i, 14 + i * 52, 12 + i * 16)
        Next
        AddButtons(Me, 270)
        Me.btnClear.Location = New Point(270, 72)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Text = "Clear All"
        Me.Controls.Add(Me.btnClear)
        Me.ClientSize = New Size(360, 172)
        Me.Text = "Group By"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    ''' <summary>Shows the timeline's groups; OK regroups the timeline and keeps them in its current layout.</summary>
    Public Overloads Function ShowDialog(ByVal timeline As TimeLine) As DialogResult
        For i As Integer = 0 To 2
            Me.cboGroups(i).Items.Add(NoField)
            For Each f As TimeLineField In timeline.Fields
                Me.cboGroups(i).Items.Add(f.Key)
            Next
            ' Levels beyond the timeline's current group count show "(none)". For example, a
            ' timeline grouped only by Country shows "(none)" in the second and third combos.
            Me.cboGroups(i).SelectedItem = If(i < timeline.Groups.Count, timeline.Groups(i).Key, NoField)
        Next
        Dim result As DialogResult = MyBase.ShowDialog(timeline.FindForm())
        If result = DialogResult.OK Then
            ' Groups are rebuilt in combo order, so a "(none)" in the middle only skips that
            ' level. For example, Country, (none), City gives two groups: Country, then City.
            timeline.Groups.Clear()
            For Each cbo As ComboBox In Me.cboGroups
                Dim field As TimeLineField = If(CStr(cbo.SelectedItem) = NoField, Nothing, timeline.Fields(CStr(cbo.SelectedItem)))
                ' A field chosen twice groups once, at its first place.
                If field IsNot Nothing AndAlso Not timeline.Groups.Contains(field) Then timeline.Groups.Add(field)
            Next
            ' Writes the new grouping into the current layout, when there is one, so the layout
            ' keeps it.
            If timeline.CurrentLayout IsNot Nothing Then timeline.CurrentLayout.Update()
        End If
        Return result
    End Function

    ''' <summary>
    ''' Only resets the combos; the timeline changes only when OK is pressed.
    ''' </summary>
    Private Sub btnClear_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClear.Click
        For Each cbo As ComboBox In Me.cboGroups
            cbo.SelectedItem = NoField
        Next
    End Sub
End Class
