Imports Janus.Windows.Schedule

''' <summary>
''' An appointment window of the calendar. OK saves the appointment through the view's data
''' provider and Delete removes it. An occurrence of a recurring appointment is saved as an
''' appointment of its own and left out of its series (the series' Except dates).
''' </summary>
Public Class AppointmentsForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Provider of the content view that holds the schedule; every save and the Appointments table
    ''' go through it.
    ''' </summary>
    Private mProvider As DataProvider
    Private mAppointment As ScheduleAppointment
    ''' <summary>
    ''' The opened appointment's row, Nothing for a new one; for an occurrence, ExceptOccurrence
    ''' writes the skipped day into this row's pattern.
    ''' </summary>
    Private mRow As DataRow
    Private mOccurrence As Boolean
    ''' <summary>
    ''' Length kept apart from the pickers so that moving the start can carry the end with it.
    ''' </summary>
    Private mDuration As TimeSpan
    ''' <summary>
    ''' Keys parallel to the combo items: entry i is the key of item i, so a selected index reads
    ''' the key directly.
    ''' </summary>
    Private ReadOnly mOwnerIDs As New List(Of Object)
    Private ReadOnly mCategoryIDs As New List(Of Object)
    Friend txtSubject As TextBox
    Friend WithEvents dtpStart As DateTimePicker
    Friend WithEvents dtpEnd As DateTimePicker
    Friend cboOwner As ComboBox
    Friend cboCategory As ComboBox
    Friend WithEvents cboRecurrence As ComboBox
    Friend nudInterval As NumericUpDown
    Friend txtDescription As TextBox
    Friend WithEvents btnOK As Button
    Friend WithEvents btnCancel As Button
    Friend WithEvents btnDelete As Button

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Dim captions() As String = {"Subject:", "Start:", "End:", "Employee:", "Category:", "Recurrence:"}
        Dim lblEvery As New Label()
        Me.txtSubject = New TextBox()
        Me.dtpStart = New DateTimePicker()
        Me.dtpEnd = New DateTimePicker()
        Me.cboOwner = New ComboBox()
        Me.cboCategory = New ComboBox()
        Me.cboRecurrence = New ComboBox()
        Me.nudInterval = New NumericUpDown()
        Me.txtDescription = New TextBox()
        Me.btnOK = New Button()
        Me.btnCancel = New Button()
        Me.btnDelete = New Button()
        Me.SuspendLayout()
        Dim editors() As Control = {Me.txtSubject, Me.dtpStart, Me.dtpEnd, Me.cboOwner, Me.cboCategory, Me.cboRecurrence}
        For i As Integer = 0 To 5
            AddField(Me, captions(i), editors(i), 12 + i * 28, New Size(200, 21))
        Next
        Me.txtSubject.Name = "txtSubject"
        Me.txtSubject.Size = New Size(380, 20)
        Me.dtpStart.CustomFormat = "ddd dd MMM yyyy  HH:mm"
        Me.dtpStart.Format = DateTimePickerFormat.Custom
        Me.dtpStart.Name = "dtpStart"
        Me.dtpEnd.CustomFormat = Me.dtpStart.CustomFormat
        Me.dtpEnd.Format = DateTimePickerFormat.Custom
        Me.dtpEnd.Name = "dtpEnd"
        Me.cboOwner.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cboOwner.Name = "cboOwner"
        Me.cboCategory.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cboCategory.Name = "cboCategory"
        Me.cboRecurrence.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cboRecurrence.Items.AddRange(New Object() {"(none)", "Daily", "Weekly", "Monthly"})
        Me.cboRecurrence.Name = "cboRecurrence"
        Me.cboRecurrence.Size = New Size(110, 21)
        lblEvery.AutoSize = True
        lblEvery.Location = New Point(210, 155)
        lblEvery.Text = "every"
        Me.nudInterval.Location = New Point(250, 152)
        Me.nudInterval.Minimum = 1
        Me.nudInterval.Name = "nudInterval"
        Me.nudInterval.Size = New Size(50, 20)
        Me.txtDescription.Location = New Point(12, 184)
        Me.txtDescription.Multiline = True
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.ScrollBars = ScrollBars.Vertical
        Me.txtDescription.Size = New Size(458, 110)
        Me.btnOK.Location = New Point(233, 306)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Text = "OK"
        Me.btnCancel.Location = New Point(314, 306)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Text = "Cancel"
        Me.btnDelete.Location = New Point(395, 306)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Text = "Delete"
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New Size(482, 341)
        Me.Controls.AddRange(New Control() {lblEvery, Me.nudInterval, Me.txtDescription, Me.btnOK, Me.btnCancel, Me.btnDelete})
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    ''' <summary>
    ''' Opens the appointment at this start and duration; Nothing opens a new one for the first
    ''' shown employee. An occurrence of a recurring appointment opens as itself, without recurrence.
    ''' </summary>
    Public Sub CreateAppointmentForm(ByVal schedule As Schedule, ByVal start As DateTime, ByVal duration As TimeSpan, ByVal appointment As ScheduleAppointment)
        ' Climbs from the schedule to the ContentViewControl that holds it; the schedule must sit
        ' inside one.
        Dim view As Control = schedule.Parent
        While Not TypeOf view Is ContentViewControl
            view = view.Parent
        End While
        mProvider = CType(view, ContentViewControl).DataProvider
        mAppointment = appointment
        mOccurrence = appointment IsNot Nothing AndAlso appointment.MasterAppointment IsNot Nothing
        If appointment IsNot Nothing Then mRow = CType(appointment.DataRow, DataRowView).Row
        FillList(Me.cboOwner, mOwnerIDs, NorthwindApp.NorthwindApplication.GetEmployeeList(), "EmployeeID", "Name")
        Dim categories As New DataTable()
        Dim adapter As New NorthwindDataTableAdapters.NorthwindTableAdapter("AppointmentCategories")
        adapter.Fill(categories)
        ' The "(none)" item and its DBNull key come first, so both lists stay aligned and a row
        ' without a category selects it.
        Me.cboCategory.Items.Add("(none)")
        mCategoryIDs.Add(DBNull.Value)
        FillList(Me.cboCategory, mCategoryIDs, categories, "AppointmentCategoryID", "CategoryName")

        ' The default owner is the first visible schedule owner's value; an opened row's OwnerID
        ' replaces it.
        Dim owner As Object = Nothing
        For Each o As ScheduleOwner In schedule.Owners
            If owner Is Nothing AndAlso o.Visible Then owner = o.Value
        Next
        Dim category As Object = DBNull.Value
        Dim pattern() As String = {"(none)"}
        If mRow IsNot Nothing Then
            Me.txtSubject.Text = mRow("Subject").ToString()
            Me.txtDescription.Text = mRow("Description").ToString()
            owner = mRow("OwnerID")
            category = mRow("AppointmentCategoryID")
            ' Only a whole appointment reads its pattern, split on ";" with the recurrence name
            ' first, e.g. "Weekly;Interval=2"; an occurrence keeps {"(none)"}.
            If Not mOccurrence AndAlso Not IsDBNull(mRow("RecurrencePattern")) Then pattern = CStr(mRow("RecurrencePattern")).Split(";"c)
        End If
        ' IndexOf gives -1 for a key not in the list, which Math.Max turns into the first item.
        Me.cboOwner.SelectedIndex = Math.Max(0, IndexOf(mOwnerIDs, owner))
        Me.cboCategory.SelectedIndex = Math.Max(0, IndexOf(mCategoryIDs, category))
        Me.cboRecurrence.SelectedIndex = 0
        ' Matches the pattern's name against items 1 to 3, ignoring case and outer spaces: "
        ' weekly" selects 2, and an unknown name leaves "(none)".
        For i As Integer = 1 To 3
            If String.Equals(CStr(Me.cboRecurrence.Items(i)), pattern(0).Trim(), StringComparison.OrdinalIgnoreCase) Then Me.cboRecurrence.SelectedIndex = i
        Next
        For Each part As String In pattern
            ' "Interval=2" yields Substring(9) = "2"; with no interval part the picker keeps its
            ' value.
            If part.StartsWith("Interval=") Then Me.nudInterval.Value = CInt(part.Substring(9))
        Next
        Me.cboRecurrence.Enabled = Not mOccurrence
        ' Start goes first: its handler moves the end by the old mDuration, then the next line
        ' sets the real end, whose handler stores the new length.
        Me.dtpStart.Value = start
        Me.dtpEnd.Value = start.Add(duration)
        mDuration = duration
        Me.btnDelete.Enabled = mRow IsNot Nothing
        Me.Text = If(Me.txtSubject.Text = "", "Untitled", Me.txtSubject.Text) & " - Appointment"
        Me.Show(schedule.FindForm())
    End Sub

    Private Shared Sub FillList(ByVal cbo As ComboBox, ByVal ids As List(Of Object), ByVal table As DataTable, ByVal valueColumn As String, ByVal textColumn As String)
        For Each r As DataRow In table.Rows
            ids.Add(r(valueColumn))
            cbo.Items.Add(r(textColumn).ToString())
        Next
    End Sub

    Private Shared Function IndexOf(ByVal ids As List(Of Object), ByVal value As Object) As Integer
        ' Compares with Equals, so DBNull matches the "(none)" key and a boxed number matches an
        ' equal one.
        Return ids.FindIndex(Function(id) id.Equals(value))
    End Function

    ' Moving the start moves the end with it; moving the end changes the duration.
    Private Sub dtpStart_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles dtpStart.ValueChanged
        ' With a 1-hour duration, moving the start from 9:00 to 10:00 sets the end to 11:00.
        Me.dtpEnd.Value = Me.dtpStart.Value.Add(mDuration)
    End Sub

    Private Sub dtpEnd_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles dtpEnd.ValueChanged
        mDuration = Me.dtpEnd.Value - Me.dtpStart.Value
    End Sub

    Private Sub cboRecurrence_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboRecurrence.SelectedIndexChanged
        Me.nudInterval.Enabled = Me.cboRecurrence.SelectedIndex > 0
    End Sub

    ' The pattern of the chosen recurrence, keeping the options of the old one that the form does not show.
    Private Function MakePattern() As Object
        ' "(none)" stores DBNull, removing any recurrence; an occurrence always lands here, as its
        ' picker stays at "(none)".
        If Me.cboRecurrence.SelectedIndex <= 0 Then Return DBNull.Value
        Dim parts As New List(Of String)
        parts.Add(CStr(Me.cboRecurrence.SelectedItem))
        parts.Add("Interval=" & CInt(Me.nudInterval.Value))
        ' Keeps the old row's key=value parts except its interval: Monthly every 3 over
        ' "Weekly;Interval=2;Except=d" gives "Monthly;Interval=3;Except=d".
        If mRow IsNot Nothing AndAlso Not IsDBNull(mRow("RecurrencePattern")) Then
            For Each part As String In CStr(mRow("RecurrencePattern")).Split(";"c)
                If part.Contains("=") AndAlso Not part.StartsWith("Interval=") Then parts.Add(part)
            Next
        End If
        Return String.Join(";", parts.ToArray())
    End Function

    ' Leaves the opened occurrence's day out of its series.
    Private Sub ExceptOccurrence()
        ' Skipped days share one Except part: the first call appends "Except=d1", a later one
        ' turns it into "Except=d1,d2".
        Dim parts As New List(Of String)(CStr(mRow("RecurrencePattern")).Split(";"c))
        ' The occurrence's own start, not the picker, so the day opened is dropped even if moved;
        ' invariant culture keeps the text locale-free.
        Dim day As String = mAppointment.StartTime.ToString("yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture)
        Dim i As Integer = parts.FindIndex(Function(p) p.StartsWith("Except="))
        If i < 0 Then parts.Add("Except=" & day) Else parts(i) &= "," & day
        mRow("RecurrencePattern") = String.Join(";", parts.ToArray())
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        Dim table As NorthwindData.AppointmentsDataTable = mProvider.DataSet.Appointments
        ' A new appointment and an occurrence both get a new row; otherwise the opened row is
        ' edited in place.
        Dim row As DataRow = If(mOccurrence OrElse mRow Is Nothing, table.NewRow(), mRow)
        If mOccurrence Then
            ExceptOccurrence()
            ' The occurrence's row copies the series' customer and location, which the form does
            ' not show.
            row("CustomerID") = mRow("CustomerID")
            row("Location") = mRow("Location")
        End If
        row("Subject") = Me.txtSubject.Text
        row("StartDate") = Me.dtpStart.Value
        row("EndDate") = Me.dtpEnd.Value
        row("OwnerID") = mOwnerIDs(Me.cboOwner.SelectedIndex)
        row("AppointmentCategoryID") = mCategoryIDs(Me.cboCategory.SelectedIndex)
        row("Description") = Me.txtDescription.Text
        row("RecurrencePattern") = MakePattern()
        ' Only a new row is still Detached; it joins the table before the provider saves it.
        If row.RowState = DataRowState.Detached Then table.Rows.Add(row)
        ' The occurrence's own row is saved before its series leaves it out, so a failure loses nothing.
        If mProvider.UpdateDataRow(row) AndAlso (Not mOccurrence OrElse mProvider.UpdateDataRow(mRow)) Then
            Me.Close()
        Else
            Fail(row)
        End If
    End Sub

    Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDelete.Click
        ' Deleting an occurrence only adds its day to the series' Except part; either way mRow is
        ' what gets saved.
        If mOccurrence Then ExceptOccurrence() Else mRow.Delete()
        If mProvider.UpdateDataRow(mRow) Then Me.Close() Else Fail(mRow)
    End Sub

    ' A failed save leaves the table as it was and the form open.
    Private Sub Fail(ByVal row As DataRow)
        ' Drops a new row from the table, restores a deleted one and undoes edits, including an
        ' Except day added to the series.
        row.RejectChanges()
        If mRow IsNot Nothing Then mRow.RejectChanges()
        MessageBox.Show(mProvider.LastError, NorthwindApp.MessageCaption, MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
End Class
