' Two classes are defined here. AppointmentsView drives a schedule control: it loads employees as
' schedule owners, maps toolbar commands to calendar views and keeps their check marks in sync,
' colours appointments by category, and routes double-clicks and Edit/AddNew through
' CreateNewAppointment to AppointmentsForm. SuppliersDataProvider fills and saves the Suppliers
' and Suppliers_Products tables with two table adapters. Single-row saves also push every pending
' supplier-product change, and inserted suppliers receive their database-generated SupplierID
' through OnRowUpdated.
Imports Janus.Windows.CalendarCombo
Imports Janus.Windows.CommandBars
Imports Janus.Windows.Schedule
Imports Janus.Windows.TimeLine
Imports Janus.Windows.UI

#Region " Usings "
Imports System.Data.Odbc
Imports System.Drawing.Color

#End Region

Partial Public Class AppointmentsView

    Public Sub New()
        MyBase.New()

        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Rebuilds the owner list from the employee table. Only the first owner stays visible, and
    ''' with one or no employees the hiding loop does not run.
    ''' </summary>
    Private Sub FillOwners()
        Schedule.Owners.Clear()
        Dim dt As DataTable = NorthwindApp.NorthwindApplication.GetEmployeeList()
        For Each row As DataRow In dt.Rows
            Schedule.Owners.Add(DirectCast(row("EmployeeID"), Integer), DirectCast(row("Name"), String))
        Next
        For i As Integer = 1 To Schedule.Owners.Count - 1
            Schedule.Owners(i).Visible = False
        Next

    End Sub

    Private Sub commandManager_CommandClick(ByVal sender As Object, ByVal e As Janus.Windows.UI.CommandBars.CommandEventArgs)
        Select Case e.Command.Key
            Case "cmdDayView"
                Schedule.View = Janus.Windows.Schedule.ScheduleView.DayView
            Case "cmdWorkWeek"
                Schedule.View = Janus.Windows.Schedule.ScheduleView.WorkWeek
            Case "cmdWeek"
                Schedule.View = Janus.Windows.Schedule.ScheduleView.WeekView
            Case "cmdMonth"
                ' Month view is anchored to the first of the current month, so day 17 becomes day
                ' 1 of the same month and year.
                Schedule.Date = New Date(Schedule.Date.Year, Schedule.Date.Month, 1)
                Schedule.View = Janus.Windows.Schedule.ScheduleView.MonthView
            Case "cmdPageSetup"
                ShowPageSetup()
        End Select
    End Sub
    Private Sub Schedule_ViewChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Each command's check mark mirrors the current view, so at most one of the four is
        ' checked. A view outside these four leaves all four unchecked.
        commandManager.Commands("cmdDayView").IsChecked = Schedule.View = Janus.Windows.Schedule.ScheduleView.DayView
        commandManager.Commands("cmdWorkWeek").IsChecked = Schedule.View = Janus.Windows.Schedule.ScheduleView.WorkWeek
        commandManager.Commands("cmdWeek").IsChecked = Schedule.View = Janus.Windows.Schedule.ScheduleView.WeekView
        commandManager.Commands("cmdMonth").IsChecked = Schedule.View = Janus.Windows.Schedule.ScheduleView.MonthView

    End Sub

    ''' <summary>
    ''' Each selected appointment is opened in turn. Cancelling the recurrence dialog returns at
    ''' once, so the remaining selected appointments are skipped.
    ''' </summary>
    Public Overrides Sub Edit()
        Dim appointment As ScheduleAppointment
        For Each appointment In Schedule.SelectedAppointments
            If appointment.IsRecurring Then
                Dim roDialog As RecurrenceOptionDialog = New RecurrenceOptionDialog
                roDialog.ShowRecurrenceOptionDialog(appointment.Text, False)
                ' A form shown with ShowDialog is not disposed when it closes; its answers stay readable.
                roDialog.Dispose()
                If roDialog.DialogResult <> DialogResult.OK Then Return
                If roDialog.ApplyToTheSeries Then
                    ' Applying to the series edits the master appointment using its own start and
                    ' duration rather than this occurrence's.
                    CreateNewAppointment(appointment.MasterAppointment.StartTime, appointment.MasterAppointment.Duration, appointment.MasterAppointment)

                Else
                    CreateNewAppointment(appointment.StartTime, appointment.Duration, appointment)

                End If
            Else
                CreateNewAppointment(appointment.StartTime, appointment.Duration, appointment)

            End If
        Next

    End Sub

    Private Sub ShowPageSetup()
        Dim page As PageSetup = New PageSetup()
        page.schedulePrintDocument = printDocument
        page.ShowDialog()
        page.Dispose()
    End Sub

    ''' <summary>
    ''' Passing Nothing as appointment asks the form for a new appointment; otherwise the given one
    ''' is edited. The wait cursor covers only the form's setup call.
    ''' </summary>
    Public Sub CreateNewAppointment(ByVal appDate As DateTime, ByVal duration As TimeSpan, ByVal appointment As ScheduleAppointment)
        Me.Cursor = Cursors.WaitCursor
        Dim formnewAppointment As AppointmentsForm = New AppointmentsForm()
        formnewAppointment.CreateAppointmentForm(Schedule, appDate, duration, appointment)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub Schedule_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The start combines the date and time of day under the pointer. A click at 9:30 with a
        ' 30-minute MinuteInterval starts at 9:30 and lasts 30 minutes.
        Dim clickedDate As DateTime = Schedule.GetDateAt()
        Dim Time As TimeSpan = Schedule.GetTimeAt()
        Dim interval As TimeSpan = New TimeSpan(0, Schedule.MinuteInterval, 0)
        CreateNewAppointment(clickedDate.Add(Time), interval, Nothing)

    End Sub

    Private Sub Schedule_AppointmentDoubleClick(ByVal sender As Object, ByVal e As Janus.Windows.Schedule.AppointmentEventArgs)
        Me.Edit()

    End Sub

    Public Sub AddNew()
        Dim st As DateTime = DateTime.Now
        ' Rounds the current time down to the half hour and drops seconds, so 14:47 becomes 14:30
        ' and 14:12 becomes 14:00.
        If st.TimeOfDay.Minutes >= 30 Then
            st = New DateTime(st.Year, st.Month, st.Day, st.Hour, 30, 0)

        Else
            st = New DateTime(st.Year, st.Month, st.Day, st.Hour, 0, 0)

        End If
        Dim interval As TimeSpan = New TimeSpan(0, 30, 0)
        CreateNewAppointment(st, interval, Nothing)

    End Sub

    Protected Overrides Sub OnDataProviderChanged()
        MyBase.OnDataProviderChanged()
        ' Owners depend on the data provider's employee list, so they are rebuilt whenever the
        ' provider changes.
        FillOwners()

    End Sub

    Private Sub AppointmentsView_Load(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Schedule.Date = DateTime.Today
        CreateFormatConditions()
    End Sub
    ''' <summary>
    ''' Adds one condition for each AppointmentCategoryID from 1 to 5. Each uses image index ID
    ''' minus one and its own back, fore and border colours. Other category values get no condition.
    ''' </summary>
    Private Sub CreateFormatConditions()
        Dim categoryField As ScheduleField = Schedule.Fields("AppointmentCategoryID")
        Dim fc As ScheduleFormatCondition = New ScheduleFormatCondition(categoryField, Janus.Windows.Schedule.ConditionOperator.Equal, 1)
        fc.ImageIndex1 = 0
        fc.FormatStyle.BackColor = FromArgb(236, 237, 238)
        fc.FormatStyle.ForeColor = FromArgb(98, 107, 124)
        fc.BorderColor = FromArgb(109, 116, 128)
        Schedule.FormatConditions.Add(fc)
        fc = New ScheduleFormatCondition(categoryField, Janus.Windows.Schedule.ConditionOperator.Equal, 2)
        fc.ImageIndex1 = 1
        fc.FormatStyle.BackColor = FromArgb(246, 236, 214)
        fc.FormatStyle.ForeColor = FromArgb(217, 175, 70)
        fc.BorderColor = FromArgb(236, 213, 157)
        Schedule.FormatConditions.Add(fc)
        fc = New ScheduleFormatCondition(categoryField, Janus.Windows.Schedule.ConditionOperator.Equal, 3)
        fc.ImageIndex1 = 2
        fc.FormatStyle.BackColor = FromArgb(198, 213, 221)
        fc.FormatStyle.ForeColor = FromArgb(98, 99, 111)
        fc.BorderColor = FromArgb(101, 137, 162)
        Schedule.FormatConditions.Add(fc)
        fc = New ScheduleFormatCondition(categoryField, Janus.Windows.Schedule.ConditionOperator.Equal, 4)
        fc.ImageIndex1 = 3
        fc.FormatStyle.BackColor = FromArgb(219, 225, 215)
        fc.FormatStyle.ForeColor = FromArgb(110, 120, 99)
        fc.BorderColor = FromArgb(98, 128, 117)
        Schedule.FormatConditions.Add(fc)
        fc = New ScheduleFormatCondition(categoryField, Janus.Windows.Schedule.ConditionOperator.Equal, 5)
        fc.ImageIndex1 = 4
        fc.FormatStyle.BackColor = FromArgb(253, 248, 229)
        fc.FormatStyle.ForeColor = FromArgb(90, 111, 144)
        fc.BorderColor = FromArgb(112, 149, 169)
        Schedule.FormatConditions.Add(fc)

    End Sub

End Class
Public Class SuppliersDataProvider
    Inherits DataProvider


    ''' <summary>
    ''' Adapter for the Suppliers table. Its DataAdapter is also handed to the base class in the
    ''' constructor.
    ''' </summary>
    Friend SuppliersTableAdapter1 As Janus.NorthwindDemo.NorthwindDataTableAdapters.SuppliersTableAdapter
    Friend SuppliersProductsAdapter As Janus.NorthwindDemo.NorthwindDataTableAdapters.Suppliers_ProductsTableAdapter


    ''' <summary>
    ''' Suppliers are loaded before the supplier-product link rows. Both adapters clear their table
    ''' first, so a refill replaces rows instead of appending.
    ''' </summary>
    Protected Overrides Function FillCore() As Boolean
        SuppliersTableAdapter1.Fill(DataSet.Suppliers)
        SuppliersProductsAdapter.Fill(DataSet.Suppliers_Products)
        Return True
    End Function

    Protected Overrides Function UpdateCore() As Boolean
        ' Suppliers are saved before the link rows that carry their SupplierID.
        Me.SuppliersTableAdapter1.Update(Me.DataSet.Suppliers)
        Me.SuppliersProductsAdapter.Update(Me.DataSet.Suppliers_Products)
        Return True
    End Function

    Protected Overrides Function UpdateDataRowCore(ByVal row As System.Data.DataRow) As Boolean
        ' Only this supplier row is written, but UpdateProducts then sends every pending
        ' supplier-product change in the row's dataset, not only that supplier's.
        SuppliersTableAdapter1.Update(row)
        UpdateProducts(row)
        Return True
    End Function
    Public Sub New()
        MyBase.New()
        SuppliersTableAdapter1 = New Janus.NorthwindDemo.NorthwindDataTableAdapters.SuppliersTableAdapter
        SuppliersTableAdapter1.ClearBeforeFill = True
        SuppliersProductsAdapter = New Janus.NorthwindDemo.NorthwindDataTableAdapters.Suppliers_ProductsTableAdapter()
        SuppliersProductsAdapter.ClearBeforeFill = True
        Me.DataAdapter = Me.SuppliersTableAdapter1.DataAdapter

    End Sub

    ''' <summary>
    ''' Applies the pending supplier-product changes of the row's dataset to this provider's
    ''' DataSet, then writes them to the database.
    ''' </summary>
    Private Sub UpdateProducts(ByVal row As DataRow)
        Dim NorthwindDataset As NorthwindData = Nothing
        NorthwindDataset = CType(row.Table.DataSet, NorthwindData)
        Dim productsTable As DataTable
        ' GetChanges returns a copy holding only changed rows, or Nothing when there are none, in
        ' which case nothing is done.
        productsTable = NorthwindDataset.Suppliers_Products.GetChanges()
        If Not productsTable Is Nothing Then
            For Each rowChange As DataRow In productsTable.Rows

                If rowChange.RowState = DataRowState.Deleted Then
                    ' A deleted row has no current values, so its key is read from the Original
                    ' version.
                    If rowChange.HasVersion(DataRowVersion.Original) Then
                        Dim productRow As DataRow
                        productRow = DataSet.Suppliers_Products.FindBySupplierIDProductID(DirectCast(rowChange("SupplierID", DataRowVersion.Original), Integer), DirectCast(rowChange("ProductId", DataRowVersion.Original), Integer))
                        If Not productRow Is Nothing Then
                            ' Delete followed by AcceptChanges removes the row locally without
                            ' leaving a pending delete.
                            productRow.Delete()
                            productRow.AcceptChanges()
                        End If
                    End If
                Else
                    ' LoadDataRow with True updates the row with the same primary key, or adds it,
                    ' and marks it unchanged.
                    DataSet.Suppliers_Products.LoadDataRow(rowChange.ItemArray, True)
                End If
            Next
            ' The change copy, not this provider's table, is what the adapter writes, so the
            ' database still receives its inserts, updates and deletes.
            SuppliersProductsAdapter.Update(DirectCast(productsTable, NorthwindData.Suppliers_ProductsDataTable))
        End If
    End Sub
    Protected Overrides Sub OnRowUpdated(ByVal e As System.Data.Odbc.OdbcRowUpdatedEventArgs)
        ' Rows that failed to update are left untouched.
        If (e.Status = UpdateStatus.ErrorsOccurred) Then
        Else
            Dim id As Integer = 0
            Dim command As OdbcCommand = Nothing
            If e.StatementType = StatementType.Insert Then
                ' After an inserted row, the last identity value on the suppliers connection is
                ' read and stored in SupplierID, so the local row carries the key the database
                ' assigned.
                command = New OdbcCommand("SELECT @@IDENTITY", Me.SuppliersTableAdapter1.Connection)
                id = Convert.ToInt32(command.ExecuteScalar())
                e.Row.Item("SupplierID") = id
                command.Dispose()
            End If
        End If
    End Sub

End Class
