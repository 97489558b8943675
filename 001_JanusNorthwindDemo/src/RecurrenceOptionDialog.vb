''' <summary>Asks whether an action on a recurring appointment is for this occurrence or for the series.</summary>
Public Class RecurrenceOptionDialog
    Inherits System.Windows.Forms.Form

    Friend lblMessage As Label
    Friend rbOccurrence As RadioButton
    Friend rbSeries As RadioButton

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.lblMessage = New Label()
        Me.rbOccurrence = New RadioButton()
        Me.rbSeries = New RadioButton()
        Me.SuspendLayout()
        Me.lblMessage.Location = New Point(12, 12)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New Size(300, 44)
        Me.rbOccurrence.Checked = True
        Me.rbOccurrence.Location = New Point(30, 60)
        Me.rbOccurrence.Name = "rbOccurrence"
        Me.rbOccurrence.Size = New Size(250, 22)
        Me.rbSeries.Location = New Point(30, 84)
        Me.rbSeries.Name = "rbSeries"
        Me.rbSeries.Size = New Size(250, 22)
        Me.Controls.AddRange(New Control() {Me.lblMessage, Me.rbOccurrence, Me.rbSeries})
        AddButtons(Me, 156, 118, True)
        Me.ClientSize = New Size(324, 153)
        Me.ResumeLayout(False)
    End Sub

    ''' <summary>
    ''' The occurrence option is checked by default, so this is True only after the user picks the
    ''' series.
    ''' </summary>
    Public ReadOnly Property ApplyToTheSeries() As Boolean
        Get
            Return Me.rbSeries.Checked
        End Get
    End Property

    ''' <summary>Shows the choice for the appointment with this subject; deleting words it for a deletion.</summary>
    Public Function ShowRecurrenceOptionDialog(ByVal text As String, ByVal deleting As Boolean) As DialogResult
        Dim action As String = If(deleting, "Delete", "Open")
        Me.Text = If(deleting, "Confirm Delete", "Open Recurring Item")
        ' The doubled quotes embed the subject in quotation marks. For example, "Staff meeting"
        ' with deleting set reads: "Staff meeting" is a recurring appointment. Do you want to
        ' delete only this occurrence or the series?
        Me.lblMessage.Text = """" & text & """ is a recurring appointment. Do you want to " & action.ToLower() & " only this occurrence or the series?"
        Me.rbOccurrence.Text = action & " this occurrence"
        Me.rbSeries.Text = action & " the series"
        ' The caller reads ApplyToTheSeries after this returns.
        Return Me.ShowDialog()
    End Function
End Class
