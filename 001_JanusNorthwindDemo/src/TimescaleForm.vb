Imports Janus.Windows.TimeLine

''' <summary>Timescale dialog of a timeline: the interval of its middle tier and its first date.</summary>
Public Class TimescaleForm
    Inherits System.Windows.Forms.Form

    Friend cboInterval As ComboBox
    Friend dtpFirstDate As DateTimePicker

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.cboInterval = New ComboBox()
        Me.dtpFirstDate = New DateTimePicker()
        Me.SuspendLayout()
        Me.cboInterval.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cboInterval.Items.AddRange(New Object() {"Days", "Weeks", "Months"})
        Me.cboInterval.Name = "cboInterval"
        AddField(Me, "Show:", Me.cboInterval, 12, New Size(150, 21))
        Me.dtpFirstDate.Format = DateTimePickerFormat.Short
        Me.dtpFirstDate.Name = "dtpFirstDate"
        AddField(Me, "First date:", Me.dtpFirstDate, 42, New Size(150, 20))
        AddButtons(Me, 84, 80, True)
        Me.ClientSize = New Size(254, 115)
        Me.Text = "Timescale"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    ''' <summary>OK sets the timeline's interval and first date and keeps them in its current layout.</summary>
    Public Function ShowTimescaleFormDialog(ByVal timeline As TimeLine) As DialogResult
        ' The list is in the order of TimeLineInterval: Days, Weeks, Month.
        Me.cboInterval.SelectedIndex = CInt(timeline.MiddleTier.Interval)
        Me.dtpFirstDate.Value = timeline.FirstDate
        Dim result As DialogResult = Me.ShowDialog(timeline.FindForm())
        If result = DialogResult.OK Then
            timeline.MiddleTier.Interval = CType(Me.cboInterval.SelectedIndex, TimeLineInterval)
            timeline.FirstDate = Me.dtpFirstDate.Value.Date
            If timeline.CurrentLayout IsNot Nothing Then timeline.CurrentLayout.Update()
        End If
        Return result
    End Function
End Class
