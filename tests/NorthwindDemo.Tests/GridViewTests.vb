Imports Janus
Imports Janus.NorthwindDemo
Imports Janus.Windows.GridEX
Imports Janus.Windows.UI.CommandBars
Imports System.Drawing

' A grid view as a user uses it: header menu, toolbar, view dialogs, printing, saved layout.
<Collection("NorthwindApp")>
Public Class GridViewTests

    ' Runs act on the first shown T but the main form; a modal dialog blocks.
    Private Shared Sub WhenOpen(Of T As Form)(act As Action(Of T))
        ' A Windows Forms Timer ticks on the UI thread's message loop, so it still fires while a
        ' modal dialog runs its own loop. It checks every 50 ms until a matching form appears.
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
            ' The main form is skipped so that Of Form matches only a dialog or message window.
            Dim f = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(x) x.Visible AndAlso x IsNot NorthwindApp.MainForm)
            If f Is Nothing Then Return
            ' Disposing the timer before act runs stops further ticks, so act runs once even if it
            ' opens another modal loop.
            timer.Dispose()
            act(f)
        End Sub
        timer.Start()
    End Sub

    Private Shared Function Ctl(Of T As Control)(form As Control, name As String) As T
        ' Unlike Field in the other test class, indexing with (0) throws IndexOutOfRangeException
        ' when no control has the name.
        Return CType(form.Controls.Find(name, True)(0), T)
    End Function

    ' Steps: name, value (item, text, check, font, colour; list "X" selects, "-X" unchecks); a lone button presses.
    Private Shared Sub Fill(d As Form, ParamArray steps() As Object)
        For i = 0 To steps.Length - 1 Step 2
            ' c is declared As Object so that late binding can reach BackColor, PerformClick,
            ' SelectedItem and the rest on whatever control the name finds.
            Dim c As Object = Ctl(Of Control)(d, CStr(steps(i)))
            Dim v = If(i + 1 < steps.Length, steps(i + 1), Nothing)
            ' The Color test comes first, so ("btnColor", Color.Blue) sets the button's colour
            ' instead of pressing it.
            If TypeOf v Is Color Then
                c.BackColor = v
            ElseIf TypeOf c Is Button Then
                c.PerformClick()
                ' A lone button takes no value, so stepping back 1 makes the loop's Step 2 advance
                ' by one. For ("btnAdd", "btnOK") at i = 0, btnAdd is pressed, i becomes -1 then
                ' 1, and btnOK is read next.
                i -= 1
            ElseIf TypeOf c Is CheckedListBox Then
                ' "City" only selects the item and leaves its check as it is, for a following
                ' btnMoveUp. "-Phone" selects Phone and then unchecks it.
                c.SelectedItem = CStr(v).TrimStart("-"c)
                If CStr(v).StartsWith("-") Then c.SetItemChecked(c.SelectedIndex, False)
            ElseIf TypeOf c Is ComboBox Then
                c.SelectedItem = v
            ElseIf TypeOf c Is CheckBox Then
                c.Checked = v
            ElseIf TypeOf v Is Font Then
                c.Font = v
            Else
                c.Text = v
            End If
        Next
    End Sub

    Private Shared Function Commands(app As RunningApp) As UICommandManager
        ' The grid's parent must be a GridEXView, or CType throws. Its command manager holds the
        ' toolbar, the menus and their commands.
        Return CType(app.Grid().Parent, GridEXView).ControlCommandManager
    End Function

    ' View > Current View > key, filling the dialog T it opens.
    Private Shared Sub Dialog(Of T As Form)(app As RunningApp, key As String, ParamArray steps() As Object)
        ' The filler has to be armed before the click, because the click opens a modal dialog and
        ' does not return until that dialog closes. With no steps, the caller arms its own
        ' WhenOpen.
        If steps.Length > 0 Then WhenOpen(Of T)(Sub(d) Fill(d, steps))
        Commands(app).Commands("cmdCurrentView").Commands(key).PerformClick()
    End Sub

    Private Shared Sub Raise(control As Object, method As String, e As EventArgs)
        control.GetType().GetMethod(method, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(control, {e})
        Application.DoEvents()
    End Sub

    ' Right-clicks a header and clicks the menu's command, or sends the menu a key or click instead;
    ' returns the checks and group item text shown, whether the grid kept the mouse, and whether the menu took the message.
    Private Shared Function Menu(app As RunningApp, column As String, key As String, Optional dismissal As Integer = 0, Optional wParam As Integer = 0) As Dictionary(Of String, Object)
        ' shown collects, under each command's key, its IsChecked, plus "text", "captured" and
        ' "taken".
        Dim grid = app.Grid(), m = Commands(app), shown As New Dictionary(Of String, Object)
        Dim timer As New Timer With {.Interval = 50}
        ' The tick runs while the context menu is open, so the values it records show the state
        ' before the command runs.
        AddHandler timer.Tick, Sub()
            timer.Dispose()
            For Each c As UICommand In m.Commands
                shown(c.Key) = c.IsChecked
            Next
            shown("text") = m.Commands("cmdGroupByThisField").Text
            shown("captured") = grid.Capture
            ' Alignments are in a submenu; a click there closes the menu too.
            Dim cm = m.ContextMenus(0)
            If dismissal = 0 Then
                ' When the context menu has no command with this key, the two-argument If falls
                ' back to the alignment submenu.
                Call If(cm.Commands(key), m.Commands("cmdColumnAlignment").Commands(key)).PerformClick()
            Else
                ' The message is sent to the grid's handle through Application.FilterMessage,
                ' which reports whether a message filter took it. Tests pass key-down with Escape
                ' (&H100, 27) or a left button press (&H201).
                shown("taken") = Application.FilterMessage(Message.Create(grid.Handle, dismissal, New IntPtr(wParam), IntPtr.Zero))
            End If
            cm.Close()
        End Sub
        timer.Start()
        Dim header = grid.GetCellDisplayRectangle(grid.Columns(column).Index, -1, False)
        ' The mouse button pressed on the header gives the grid the mouse until the button is released.
        grid.Capture = True
        ' A right button up 5 pixels inside the header's lower left opens the header menu. The
        ' test expects the grid to release capture by the time the timer reads it.
        Raise(grid, "OnMouseUp", New MouseEventArgs(MouseButtons.Right, 1, header.X + 5, header.Bottom - 5, 0))
        Return shown
    End Function

    Private Shared Function Keys(table As GridEXTable) As String
        ' Gives the sort keys with their order, then "|" and the group columns. For example:
        ' "ContactName Descending|Country".
        Return String.Join(" ", table.SortKeys.Select(Function(k) k.Column.Key & " " & k.SortOrder.ToString())) & "|" & String.Join(" ", table.Groups.Select(Function(g) g.Column.Key))
    End Function

    ''' <summary>
    ''' The Customers layout starts grouped by Country. Each Menu call reads the checks from before
    ''' its own command runs.
    ''' </summary>
    <Fact>
    Public Sub HeaderMenu_SortsGroupsHidesAligns_ChecksFollowTheColumn()
        Using app As New RunningApp()
            app.ChooseFolder("Customers")
            Dim grid = app.Grid(), table = grid.RootTable
            Assert.False(Menu(app, "ContactName", "cmdSortDescending")("captured"))
            Assert.Equal("ContactName Descending|Country", Keys(table))
            ' Escape or a click outside closes the menu with no command.
            For Each dismiss In {({&H100, 27}), ({&H201, 0})}
                Assert.True(Menu(app, "ContactName", Nothing, dismiss(0), dismiss(1))("taken"))
                Assert.Equal("ContactName Descending|Country", Keys(table))
            Next
            ' The menu was read before SortAscending ran, so it shows SortDescending still checked
            ' from the first call.
            Assert.True(Menu(app, "ContactName", "cmdSortAscending")("cmdSortDescending"))
            ' Sorting a grouped column reverses its group order but leaves the sort keys as they
            ' were.
            Dim shown = Menu(app, "Country", "cmdSortDescending")
            Assert.Equal({"Don't &Group By This Field", True}, {shown("text"), shown("cmdGroupByBox")})
            Assert.Equal(SortOrder.Descending, table.Groups(0).SortOrder)
            Assert.Equal("ContactName Ascending|Country", Keys(table))
            Menu(app, "Country", "cmdGroupByThisField")
            Assert.Equal("&Group By This Field", Menu(app, "City", "cmdGroupByThisField")("text"))
            Assert.Equal("ContactName Ascending|City", Keys(table))
            Menu(app, "City", "cmdGroupByBox")
            Assert.False(grid.GroupByBoxVisible)
            Menu(app, "City", "cmdAlignRight")
            Assert.Equal(TextAlignment.Far, table.Columns("City").TextAlignment)
            Dim width = grid.Columns("City").Width
            ' The checks are read before BestFit runs, so they show the right alignment set by the
            ' previous call.
            Assert.True(Menu(app, "City", "cmdBestFit")("cmdAlignRight"))
            Assert.NotEqual(width, grid.Columns("City").Width)
            Menu(app, "Phone", "cmdRemoveThisColumn")
            Assert.False(table.Columns("Phone").Visible)
            Menu(app, "City", "cmdFieldChooser")
            ' The Field Chooser's first control is its list of hidden columns. A double click on
            ' an item shows that column again.
            Dim chooser As Object = Application.OpenForms.Cast(Of Form).Single(Function(f) f.Text = "Field Chooser").Controls(0)
            chooser.SelectedItem = "Phone"
            Raise(chooser, "OnDoubleClick", EventArgs.Empty)
            Assert.True(table.Columns("Phone").Visible)
            Dim summary As Form = Nothing
            WhenOpen(Of frmViewSummary)(Sub(d)
                summary = d
                d.Close()
            End Sub)
            Menu(app, "City", "cmdCustomizeView")
            Assert.NotNull(summary)
        End Using
    End Sub

    ''' <summary>
    ''' Each pass toggles all three. The first pass hides the filter bar and the group-by box and
    ''' shows the field chooser, so their starting states were shown, shown and hidden.
    ''' </summary>
    <Fact>
    Public Sub Toolbar_TogglesFilterBarGroupByBoxFieldChooser()
        Using app As New RunningApp()
            app.ChooseFolder("Customers")
            Dim bar = Commands(app).CommandBars.Single(Function(b) b.Key = "Standard")
            For Each visible In {False, True}
                bar.Commands("cmdFilter").PerformClick()
                bar.Commands("cmdGroupByBox").PerformClick()
                bar.Commands("cmdFieldChooser").PerformClick()
                Assert.Equal({visible, visible, Not visible}, {app.Find(Of Control)("FilterEditor1").Visible, app.Grid().GroupByBoxVisible, app.Grid().IsFieldChooserVisible})
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Each dialog is filled and confirmed through its own controls. The sort dialog cleared and
    ''' then cancelled leaves the sort from the call before.
    ''' </summary>
    <Fact>
    Public Sub ViewDialogs_ApplyOnOK_CancelLeavesTheGrid_SummaryOpensFilter()
        Using app As New RunningApp()
            app.ChooseFolder("Customers")
            Dim grid = app.Grid(), table = grid.RootTable, total = grid.RecordCount
            ' Unchecks Phone, selects City and moves it up one place, so City ends right before
            ' Address.
            Dialog(Of frmShowFields)(app, "cmdShowFields", "lstFields", "-Phone", "lstFields", "City", "btnMoveUp", "btnOK")
            Assert.False(table.Columns("Phone").Visible)
            Assert.Equal(table.Columns("Address").Position - 1, table.Columns("City").Position)
            Dialog(Of frmSort)(app, "cmdSort", "cboField0", "City", "cboOrder0", "Descending", "cboField1", "Company Name", "btnOK")
            Dialog(Of frmSort)(app, "cmdSort", "btnClear", "btnCancel")
            WhenOpen(Of frmGroupBy)(Sub(d) Fill(d, "cboField0", "Contact Title", "cboField1", "Country", "btnOK"))
            ' The double click is raised with the cursor near the top right of the grid. The armed
            ' handler fills the Group By dialog that this opens.
            Cursor.Position = grid.PointToScreen(New Point(grid.Width - 20, 5))
            Raise(grid, "OnDoubleClick", EventArgs.Empty)
            Assert.Equal("City Descending CompanyName Ascending|ContactTitle Country", Keys(table))
            Dialog(Of frmFormatConditions)(app, "cmdAutomaticFormatting", "cboColumn", "Country", "txtValue", "Germany", "btnColor", Color.Blue, "chkBold", True, "btnAdd", "btnOK")
            ' Every record must be blue and bold exactly when its Country is Germany.
            Assert.All(app.Records(), Sub(r) Assert.Equal(r.Cells("Country").Value = "Germany", grid.Rows(r.RowIndex).DefaultCellStyle.ForeColor = Color.Blue AndAlso grid.Rows(r.RowIndex).DefaultCellStyle.Font.Bold))
            Dialog(Of frmFormatView)(app, "cmdFormatView", "cboView", "Card", "cboGridLines", "None", "lblFont", New Font("Arial", 12), "btnOK")
            Assert.Equal({View.CardView, GridLines.None, 12.0F}, {grid.View, grid.GridLines, grid.Font.SizeInPoints})
            Dim summary = ""
            ' Inside the View Summary dialog, Filter is pressed twice: first with Country begins
            ' with S, then with "(none)". After each press, the filter label and the record count
            ' are recorded.
            WhenOpen(Of frmViewSummary)(Sub(s)
                For Each clear In {False, True}
                    WhenOpen(Of frmFilter)(Sub(d) Fill(d, "cboColumn", If(clear, "(none)", "Country"), "cboOperator", "begins with", "txtValue", "S", "btnOK"))
                    Ctl(Of Button)(s, "btnFilter").PerformClick()
                    summary &= Ctl(Of Label)(s, "lblFilter").Text & "|" & grid.RecordCount & "|"
                Next
                s.Close()
            End Sub)
            ' This has no steps, so it only clicks. The WhenOpen armed above handles the summary
            ' dialog.
            Dialog(Of Form)(app, "cmdViewSummary")
            Assert.Equal("Country begins with S|" & RunningApp.Query("SELECT * FROM Customers WHERE Country LIKE 'S%'").Rows.Count & "|Off|" & total & "|", summary)
        End Using
    End Sub

    ''' <summary>
    ''' Runs through one grid view and one timeline view. Print must show a message with the
    ''' program's caption. The preview page must have drawn content.
    ''' </summary>
    <Fact>
    Public Sub Print_ShowsPrinterError_PreviewShowsRows_GridAndTimeline()
        Using app As New RunningApp()
            For Each view In {"Order List", "Timeline By Employee-Customer"}
                app.ChooseFolder("Orders")
                app.ChooseView(view)
                Dim caption As String = Nothing
                ' Takes the first visible form other than the main one, the message that Print
                ' shows, keeps its caption and closes it so the call can return.
                WhenOpen(Of Form)(Sub(box)
                    caption = box.Text
                    box.Close()
                End Sub)
                app.Command("tsbPrint")
                Assert.Equal(NorthwindApp.MessageCaption, caption)
                app.Command("tsbPrintPreview")
                Dim preview = Application.OpenForms.OfType(Of frmPrintPreview).Single()
                Dim page As Bitmap = Ctl(Of PictureBox)(preview, "picPage").Image
                ' In VB, * binds before Mod and \, so x is 100 + (i Mod 600) and y is 130 + (i \
                ' 600). That covers a band 600 pixels wide and 14 rows tall. For example, i = 1234
                ' gives (134, 132). At least 100 pixels with red below 128 must be dark.
                Assert.InRange(Enumerable.Range(0, 8000).Count(Function(i) page.GetPixel(100 + i Mod 200 * 3, 130 + i \ 200 * 3).R < 128), 100, 8000)
                preview.Close()
            Next
        End Using
    End Sub

    ''' <summary>
    ''' The first run changes the sort, grouping, columns and formatting of the Directory view.
    ''' SaveSettings writes them. The second run must show the same layout.
    ''' </summary>
    <Fact>
    Public Sub SortGroupsColumnsFormatting_AreBackAfterARestart()
        Try
            Using app As New RunningApp()
                app.ChooseFolder("Customers")
                app.ChooseView("Directory")
                Menu(app, "City", "cmdSortDescending")
                Menu(app, "Country", "cmdGroupByThisField")
                Menu(app, "Fax", "cmdRemoveThisColumn")
                Dialog(Of frmFormatConditions)(app, "cmdAutomaticFormatting", "cboColumn", "Country", "txtValue", "Germany", "btnAdd", "btnOK")
            End Using
            NorthwindApp.SaveSettings()
            Using app As New RunningApp()
                app.ChooseFolder("Customers")
                ' The layout tagged NOSHOW stays out of the views when its tag is read back from the saved layout.
                Assert.Equal({"By Country", "Address Cards", "Directory", "By Contact Category"}, app.Views)
                app.ChooseView("Directory")
                Dim table = app.Grid().RootTable, rule = table.FormatConditions.Single()
                Assert.Equal("City Descending|Country", Keys(table))
                Assert.False(table.Columns("Fax").Visible)
                ' The rule was added without choosing a colour, so it comes back with red text.
                Assert.Equal({"Country", "Germany", Color.Red.ToArgb()}, {rule.Column.Key, rule.Value1, rule.FormatStyle.ForeColor.ToArgb()})
            End Using
        Finally
            ' Deleting the saved layout means later tests start from the default views again.
            IO.File.Delete(NorthwindApp.ConfigFile)
        End Try
    End Sub
End Class
