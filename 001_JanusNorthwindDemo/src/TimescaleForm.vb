Imports Janus.Windows.TimeLine

''' <summary>Timescale dialog of a timeline: the interval of its middle tier and its first date.</summary>
Public Class TimescaleForm
    Inherits System.Windows.Forms.Form

    Friend cboInterval As ComboBox
    Friend dtpFirstDate As DateTimePicker
    Friend btnOK As Button
    Friend btnCancel As Button

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Dim lblInterval As New Label()
        Dim lblFirstDate As New Label()
        Me.cboInterval = New ComboBox()
        Me.dtpFirstDate = New DateTimePicker()
        Me.btnOK = New Button()
        Me.btnCancel = New Button()
        Me.SuspendLayout()
        lblInterval.AutoSize = True
        lblInterval.Location = New Point(12, 15)
        lblInterval.Text = "Show:"
        Me.cboInterval.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cboInterval.Items.AddRange(New Object() {"Days", "Weeks", "Months"})
        Me.cboInterval.Location = New Point(90, 12)
        Me.cboInterval.Name = "cboInterval"
        Me.cboInterval.Size = New Size(150, 21)
        lblFirstDate.AutoSize = True
        lblFirstDate.Location = New Point(12, 45)
        lblFirstDate.Text = "First date:"
        Me.dtpFirstDate.Format = DateTimePickerFormat.Short
        Me.dtpFirstDate.Location = New Point(90, 42)
        Me.dtpFirstDate.Name = "dtpFirstDate"
        Me.dtpFirstDate.Size = New Size(150, 20)
        Me.btnOK.DialogResult = DialogResult.OK
        Me.btnOK.Location = New Point(84, 80)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Text = "OK"
        Me.btnCancel.DialogResult = DialogResult.Cancel
        Me.btnCancel.Location = New Point(165, 80)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Text = "Cancel"
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New Size(254, 115)
        Me.Controls.AddRange(New Control() {lblInterval, Me.cboInterval, lblFirstDate, Me.dtpFirstDate, Me.btnOK, Me.btnCancel})
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterParent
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
