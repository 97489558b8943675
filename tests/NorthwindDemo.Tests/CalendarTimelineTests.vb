Imports Janus
Imports Janus.NorthwindDemo
Imports Janus.Windows.Schedule
Imports Janus.Windows.TimeLine

' The Orders timeline, the Calendar and their dialogs, driven as a user drives them.
<Collection("NorthwindApp")>
Public Class CalendarTimelineTests

  ' Acts on the dialog of this type once it is open: a modal dialog blocks the caller.
  Private Shared Sub WhenOpen(Of T As Form)(act As Action(Of T))
    ' Polls every 50 ms, because ShowDialog does not return until the dialog closes. WhenOpen must
    ' be called before the action that opens the dialog.
    Dim timer As New Timer() With {.Interval = 50}
    AddHandler timer.Tick, Sub()
      Dim f As T = Application.OpenForms.OfType(Of T)().FirstOrDefault()
      ' Waits while no such form exists or it is not yet visible.
      If f Is Nothing OrElse Not f.Visible Then Return
      ' The timer is disposed before act runs, so act runs once even if act starts another modal
      ' loop in which ticks keep arriving.
      timer.Dispose()
      act(f)
    End Sub
    timer.Start()
  End Sub

  Private Shared Function Opened(Of T As Form)() As T
    ' Pending messages run first, so a form just shown is listed. SingleOrDefault gives Nothing
    ' when no such form is open, which the cancel case asserts, and it throws if two are open.
    Application.DoEvents()
    Return Application.OpenForms.OfType(Of T)().SingleOrDefault()
  End Function

  Private Shared Function Ctl(Of T As Control)(form As Form, name As String) As T
    ' Searches nested controls too. A missing name throws at the (0) index.
    Return CType(form.Controls.Find(name, True)(0), T)
  End Function

  Private Shared Sub Press(form As Form, name As String)
    Ctl(Of Button)(form, name).PerformClick()
  End Sub

  Private Shared Function Times(form As Form) As Date()
    ' The appointment dialog's start and end, in that order.
    Return {Ctl(Of DateTimePicker)(form, "dtpStart").Value, Ctl(Of DateTimePicker)(form, "dtpEnd").Value}
  End Function

  Private Shared Sub Click(view As Control, key As String)
    ' Runs the view's command by key as its button would, then pumps messages so whatever it opens
    ' gets shown.
    CType(view, ContentViewControl).ControlCommandManager.Commands(key).PerformClick()
    Application.DoEvents()
  End Sub

  Private Shared Function Rows(sql As String) As DataRow()
    ' Query rows as an array, for LINQ matching.
    Return RunningApp.Query(sql).Rows.Cast(Of DataRow)().ToArray()
  End Function

  <Fact>
  Public Sub OrdersTimeline_ShowsOrdersFromOrderToShippedDate_WithValueLists_AndOpensOne()
    Using app As New RunningApp()
      app.ChooseFolder("Orders")
      ' One row per order, with its shipper's and customer's company names and its employee's
      ' name: the texts the timeline fields must show.
      Dim orders() As DataRow = Rows("SELECT o.*, s.CompanyName AS Via, c.CompanyName AS Firm, e.Name FROM Orders o JOIN Shippers s ON ShipperID = ShipVia " &
        "JOIN Customers c USING (CustomerID) JOIN EmployeeList e USING (EmployeeID)")
      Dim tl As TimeLine = Nothing
      ' Each entry is a view name followed by the keys of its groups in order. Every view must
      ' show all orders.
      For Each view As String() In {({"Employee-Ship Via", "EmployeeID", "ShipVia"}), ({"Employee-Customer", "EmployeeID", "CustomerID"}), ({"Country-Customer", "ShipCountry", "CustomerID"})}
        app.ChooseView("Timeline By " & view(0))
        tl = app.Find(Of TimeLine)("Timeline")
        Assert.Equal(view.Skip(1), tl.Groups.Select(Function(g) g.Key))
        Assert.Equal(orders.Length, tl.Items.Count)
      Next
      For Each item As TimeLineItem In tl.Items
        ' Items are matched to orders by OrderID text. Single fails if an item has no matching
        ' order or two.
        Dim o As DataRow = orders.Single(Function(r) r("OrderID").ToString() = item.Text)
        ' Expected values: start at the order date, end at the shipped date or Nothing when
        ' unshipped, a tooltip with the short order date, then the field texts, with Paid shown as
        ' Paid or UnPaid.
        Assert.Equal({o("OrderDate"), If(IsDBNull(o("ShippedDate")), Nothing, o("ShippedDate")), "Order Date: " & CDate(o("OrderDate")).ToString("d"),
          o("Via"), o("ShipCountry"), If(CBool(o("Paid")), "Paid", "UnPaid"), o("Name"), o("Firm")}, {CObj(item.StartTime), item.EndTime, item.ToolTipText}.Concat(
          {"ShipVia", "ShipCountry", "Paid", "EmployeeID", "CustomerID"}.Select(Function(f) tl.Fields(f).GetText(item.GetValue(f)))))
      Next
      ' Double-clicking the last item must open the form for that same order.
      tl.PerformItemDoubleClick(tl.Items.Last())
      Dim form As OrderDataForm = Opened(Of OrderDataForm)()
      Assert.Equal(tl.Items.Last().Text, form.DataRowView("OrderID").ToString())
      form.Close()
    End Using
  End Sub

  <Fact>
  Public Sub TimelineDialogs_ChangeTheTimeline_AndItsLayoutKeepsItAcrossARestart()
    Try
      ' The first pass changes the groups, formatting and timescale through the dialogs. The
      ' second pass starts a new app and checks that the saved settings bring the same layout
      ' back.
      For Each restart As Boolean In {False, True}
        Using app As New RunningApp()
          app.ChooseFolder("Orders")
          app.ChooseView("Timeline By Country-Customer")
          Dim tl As TimeLine = app.Find(Of TimeLine)("Timeline")
          If Not restart Then
            ' Each handler is set before its Click, because each dialog is modal.
            WhenOpen(Of TimeLineGroupByDialog)(Sub(d)
              For i As Integer = 0 To 2
                ' EmployeeID, ShipVia, EmployeeID: the assertion below expects two groups, with
                ' the repeat dropped.
                Ctl(Of ComboBox)(d, "cboGroup" & i).SelectedItem = {"EmployeeID", "ShipVia", "EmployeeID"}(i)
              Next
              Press(d, "btnOK")
            End Sub)
            Click(tl.Parent, "cmdGroupBy")
            WhenOpen(Of FormatsForm)(Sub(d)
              Ctl(Of ComboBox)(d, "cboField").SelectedItem = "ShipVia"
              ' The rule formats the first ShipVia value-list entry in gold.
              Ctl(Of ComboBox)(d, "cboValue").Text = tl.Fields("ShipVia").ValueList(0).Text
              Ctl(Of Button)(d, "btnColor").BackColor = Drawing.Color.Gold
              Press(d, "btnAdd")
              Press(d, "btnOK")
            End Sub)
            Click(tl.Parent, "cmdFormatting")
            WhenOpen(Of TimescaleForm)(Sub(d)
              Ctl(Of ComboBox)(d, "cboInterval").SelectedIndex = 1
              Ctl(Of DateTimePicker)(d, "dtpFirstDate").Value = New Date(2026, 2, 3)
              Press(d, "btnOK")
            End Sub)
            Click(tl.Parent, "cmdTimescale")
            Assert.Equal(New Date(2026, 2, 3), tl.FirstDate)
          End If
          Assert.Equal({"EmployeeID", "ShipVia"}, tl.Groups.Select(Function(g) g.Key))
          ' Paid=False is expected ahead of the added rule, so the view already has that rule.
          Assert.Equal({"Paid=False", "ShipVia=" & tl.Fields("ShipVia").ValueList(0).Value}, tl.FormatConditions.Select(Function(c) c.Field.Key & "=" & c.Value))
          Assert.Equal(Drawing.Color.Gold.ToArgb(), tl.FormatConditions(1).FormatStyle.BackColor.ToArgb())
          ' Interval index 1 gives weeks on this view, while the other view keeps its Month
          ' interval.
          Assert.Equal(TimeLineInterval.Weeks, tl.MiddleTier.Interval)
          app.ChooseView("Timeline By Employee-Customer")
          Assert.Equal(TimeLineInterval.Month, tl.MiddleTier.Interval)
        End Using
        ' Settings are saved after each app closes, so the next pass reads them.
        NorthwindApp.SaveSettings()
      Next
    Finally
      ' The config file is removed even on failure, so later runs start from defaults.
      IO.File.Delete(NorthwindApp.ConfigFile)
    End Try
  End Sub

  Private Shared Function OpenCalendar(app As RunningApp) As Schedule
    app.ChooseFolder("Calendar")
    Return app.Find(Of Schedule)("Schedule")
  End Function

  <Fact>
  Public Sub Calendar_ShowsFirstEmployeesAppointments_SwitchesViews_ColoursCategories()
    Using app As New RunningApp()
      Dim sched As Schedule = OpenCalendar(app)
      ' The lowest EmployeeID must be the only visible owner.
      Dim first As Integer = CInt(Rows("SELECT MIN(EmployeeID) FROM Employees")(0)(0))
      Assert.Equal({first}, sched.Owners.Where(Function(o) o.Visible).Select(Function(o) CInt(o.Value)))
      ' That owner's appointments for today in start order, compared by subject with what the
      ' schedule shows.
      Dim booked() As String = Rows("SELECT Subject FROM Appointments WHERE OwnerID = " & first & " AND DATE(StartDate) = CURDATE() ORDER BY StartDate").Select(Function(r) CStr(r(0))).ToArray()
      Assert.Equal(booked, sched.VisibleAppointments.Select(Function(a) a.Text))
      Dim bmp As New Drawing.Bitmap(sched.Width, sched.Height)
      sched.DrawToBitmap(bmp, New Drawing.Rectangle(Drawing.Point.Empty, sched.Size))
      ' Lunch is drawn in the colour of its category, 2.
      Assert.Contains(Enumerable.Range(0, bmp.Width * bmp.Height), Function(i) bmp.GetPixel(i Mod bmp.Width, i \ bmp.Width) = Drawing.Color.FromArgb(246, 236, 214))
      ' Expected visible days per view command. The month view shows 42, six weeks of seven days.
      Dim views As New Dictionary(Of String, Integer) From {{"cmdWorkWeek", 5}, {"cmdWeek", 7}, {"cmdMonth", 42}, {"cmdDayView", 1}}
      Dim commands = CType(sched.Parent, ContentViewControl).ControlCommandManager.Commands
      For Each key As String In views.Keys
        commands(key).PerformClick()
        Assert.Equal(views(key), sched.VisibleDays.Count)
        ' After each click, only the clicked command is checked.
        Assert.Equal(views.Keys.Select(Function(k) k = key), views.Keys.Select(Function(k) commands(k).IsChecked))
      Next
      ' The loop ends with the day view after the month view, and the date asserted is the first
      ' of this month.
      Assert.Equal(New Date(Today.Year, Today.Month, 1), sched.Date)
    End Using
  End Sub

  <Fact>
  Public Sub NewAppointment_OpensAtSlotOrNow_OkStoresItWithItsDatabaseKey()
    Using app As New RunningApp()
      Dim sched As Schedule = OpenCalendar(app)
      ' New starts at the half hour that holds the time of the click, read before and after it.
      Dim halfHour As Func(Of Date, Date) = Function(t) t.Date.AddMinutes(t.Hour * 60 + (t.Minute \ 30) * 30)
      Dim before As Date = Now
      app.Command("tsbNew")
      Dim offered As Date() = Times(Opened(Of AppointmentsForm)())
      ' For example, 14:47 gives 14 * 60 + 1 * 30 = 870 minutes, which is 14:30. Both readings are
      ' allowed because a half hour may turn between them.
      Assert.Contains(offered(0), {halfHour(before), halfHour(Now)})
      ' A new appointment lasts 30 minutes.
      Assert.Equal(offered(0).AddMinutes(30), offered(1))
      Press(Opened(Of AppointmentsForm)(), "btnCancel")

      ' 06:30 today. The double-click at 06:40 falls in that half-hour slot.
      Dim slot As Date = Today.AddHours(6.5)
      sched.PerformDoubleClick(slot.AddMinutes(10))
      Dim form As AppointmentsForm = Opened(Of AppointmentsForm)()
      Assert.Equal({slot, slot.AddMinutes(30)}, Times(form))
      ' A unique subject lets the stored row be found.
      Dim subj As String = "Test " & Guid.NewGuid().ToString("N")
      Ctl(Of TextBox)(form, "txtSubject").Text = subj
      Ctl(Of ComboBox)(form, "cboCategory").SelectedIndex = 1
      Press(form, "btnOK")
      Dim stored As DataRow = Rows("SELECT * FROM Appointments WHERE Subject = '" & subj & "'")(0)
      ' Category index 1 must be stored as AppointmentCategoryID 1, with the first owner as
      ' OwnerID.
      Assert.Equal({slot, slot.AddMinutes(30), sched.Owners(0).Value, 1}, {stored("StartDate"), stored("EndDate"), stored("OwnerID"), stored("AppointmentCategoryID")})
      ' The visible appointment must carry the key the database gave its row.
      Assert.Equal(stored("AppointmentID"), sched.VisibleAppointments.Single(Function(a) a.Text = subj).GetValue("AppointmentID"))
    End Using
  End Sub

  <Fact>
  Public Sub EditAppointment_AsksOccurrenceOrSeries_OpensIt_AndSavesOrDeletes()
    Using app As New RunningApp()
      Dim sched As Schedule = OpenCalendar(app)
      Click(sched.Parent, "cmdMonth")
      ' The last day of a daily series (Lunch), which is not its first.
      Dim occ As ScheduleAppointment = sched.VisibleAppointments.Last(Function(a) a.IsRecurring)
      Dim master As ScheduleAppointment = occ.MasterAppointment
      ' The pattern is kept so the series can be restored at the end.
      Dim pattern As Object = Rows("SELECT RecurrencePattern FROM Appointments WHERE AppointmentID = " & master.GetValue("AppointmentID"))(0)(0)
      Dim choose As Func(Of String, AppointmentsForm) = Function(choice)
        WhenOpen(Of RecurrenceOptionDialog)(Sub(d)
          ' Unchecking series leaves the occurrence choice in effect.
          Ctl(Of RadioButton)(d, "rbSeries").Checked = choice = "series"
          Press(d, If(choice = "cancel", "btnCancel", "btnOK"))
        End Sub)
        If choice = "series" Then
          ' The toolbar's Edit, which selecting the occurrence enables, asks as a double-click does.
          sched.PerformAppointmentClick(occ)
          Assert.True(app.Find(Of ToolStrip)("tsCommands").Items("tsbEdit").Enabled)
          app.Command("tsbEdit")
        Else
          sched.PerformAppointmentDoubleClick(occ)
        End If
        Return Opened(Of AppointmentsForm)()
      End Function
      ' Cancel in the option dialog must open no form.
      Assert.Null(choose("cancel"))
      Dim form As AppointmentsForm = choose("series")
      ' Choosing series opens the master's times with Daily recurrence.
      Assert.Equal({master.StartTime, master.EndTime}, Times(form))
      Assert.Equal("Daily", Ctl(Of ComboBox)(form, "cboRecurrence").Text)
      Press(form, "btnCancel")

      form = choose("occurrence")
      Assert.Equal({occ.StartTime, occ.EndTime}, Times(form))
      Dim subj As String = "Moved " & Guid.NewGuid().ToString("N")
      Ctl(Of TextBox)(form, "txtSubject").Text = subj
      ' The occurrence is moved one hour later.
      Ctl(Of DateTimePicker)(form, "dtpStart").Value = occ.StartTime.AddHours(1)
      Press(form, "btnOK")
      ' That owner now has one appointment on that day, the moved one, and it must no longer be
      ' recurring.
      Dim moved As ScheduleAppointment = sched.VisibleAppointments.Single(Function(a) a.StartTime.Date = occ.StartTime.Date AndAlso a.Owner.Equals(master.Owner))
      Assert.Equal({subj, occ.StartTime.AddHours(1), False}, {moved.Text, moved.StartTime, moved.IsRecurring})
      ' The moved occurrence is stored as its own row, with no pattern.
      Assert.Single(Rows("SELECT * FROM Appointments WHERE Subject = '" & subj & "' AND RecurrencePattern IS NULL"))
      ' The master's pattern must exclude the occurrence's date as Except=yyyy-MM-dd.
      Assert.Contains("Except=" & occ.StartTime.ToString("yyyy-MM-dd"), Rows("SELECT RecurrencePattern FROM Appointments WHERE Subject = '" & master.Text & "'")(0)(0).ToString())

      sched.PerformAppointmentDoubleClick(moved)
      Press(Opened(Of AppointmentsForm)(), "btnDelete")
      ' Delete removes the moved occurrence's row.
      Assert.Empty(Rows("SELECT * FROM Appointments WHERE Subject = '" & subj & "'"))
      ' The series gets its moved occurrence back, so a later run finds the same days.
      RunningApp.Query("UPDATE Appointments SET RecurrencePattern = ? WHERE AppointmentID = ?", pattern, master.GetValue("AppointmentID"))
    End Using
  End Sub

  <Fact>
  Public Sub PageSetup_SetsThePageSettingsThatTheNextPrintTakes()
    Using app As New RunningApp()
      Dim sched As Schedule = OpenCalendar(app)
      Dim document As SchedulePrintDocument = Nothing
      WhenOpen(Of PageSetup)(Sub(d)
        ' The document is captured inside the handler, from the open dialog.
        document = CType(d.schedulePrintDocument, SchedulePrintDocument)
        Ctl(Of RadioButton)(d, "rbLandscape").Checked = True
        Ctl(Of ComboBox)(d, "cboPaper").SelectedItem = "A4"
        ' Every control named nudMargin is set to 0.
        For Each margin As NumericUpDown In d.Controls.Find("nudMargin", True)
          margin.Value = 0
        Next
        Press(d, "btnOK")
      End Sub)
      Click(sched.Parent, "cmdPageSetup")
      ' The setup's document must print this schedule.
      Assert.Same(sched, document.Schedule)
      ' Landscape A4 without margins, in hundredths of an inch.
      Assert.Equal(New Drawing.Rectangle(0, 0, 1169, 827), document.DefaultPageSettings.Bounds)
    End Using
  End Sub
End Class
