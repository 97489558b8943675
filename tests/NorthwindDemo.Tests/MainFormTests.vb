Imports Janus
Imports Janus.NorthwindDemo
Imports Janus.Windows.GridEX

' The tests share the program's Shared state, so none of them runs in parallel.
<Collection("NorthwindApp")>
Public Class MainFormTests

    ''' <summary>
    ''' The tree's fixed folders are checked. Choosing Customers must show every row of the table,
    ''' with the count in the status text, for example "91 Items".
    ''' </summary>
    <Fact>
    Public Sub Start_ShowsFolderTree_AndAChosenFolderFilledFromTheDatabase()
        Using app As New RunningApp()
            Dim tree As TreeView = app.Find(Of TreeView)("tvFolders")
            Assert.Equal({"Northwind Contacts", "Calendar", "Products and Orders"}, tree.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
            Assert.Equal({"Customers", "Suppliers", "Employees"}, tree.Nodes(0).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
            Assert.Equal({"Products", "Orders"}, tree.Nodes(2).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))

            app.ChooseFolder("Customers")
            Dim count As Integer = CInt(RunningApp.Query("SELECT COUNT(*) FROM Customers").Rows(0)(0))
            ' Requiring rows keeps the count checks below from passing as 0 = 0.
            Assert.True(count > 0)
            Assert.Equal(count, app.Grid().RecordCount)
            Assert.Equal(count & " Items", app.StatusText)
        End Using
    End Sub

    ''' <summary>
    ''' Each folder offers its own views. A view can change the grid's layout, switch to cards or a
    ''' hierarchy, or show a timeline instead.
    ''' </summary>
    <Fact>
    Public Sub Views_ListTheDefinedViews_AndSwitchLayouts()
        Using app As New RunningApp()
            app.ChooseFolder("Customers")
            Assert.Equal({"By Country", "Address Cards", "Directory", "By Contact Category"}, app.Views)
            Assert.Equal("Country", app.Grid().RootTable.Groups(0).Column.Key)
            app.ChooseView("Address Cards")
            Assert.Equal(View.CardView, app.Grid().View)

            app.ChooseFolder("Orders")
            Assert.Equal({"Order List", "Orders by Employee", "Orders by Month", "Shipped Month / Via", "Orders with Details", "Orders by Product",
                          "Timeline By Employee-Ship Via", "Timeline By Employee-Customer", "Timeline By Country-Customer"}, app.Views)
            app.ChooseView("Orders with Details")
            Assert.True(app.Grid().Hierarchical)
            app.ChooseView("Timeline By Employee-Customer")
            Assert.True(app.Find(Of Janus.Windows.TimeLine.TimeLine)("Timeline").Visible)
        End Using
    End Sub

    ''' <summary>
    ''' Value lists store an ID in the cell and show a name as its text. Each order's ShipVia and
    ''' CustomerID must show the matching company name.
    ''' </summary>
    <Fact>
    Public Sub Grids_ShowValueLists_AndOrderDetailsWithTheirPrice()
        Using app As New RunningApp()
            app.ChooseFolder("Orders")
            Dim shippers As DataTable = RunningApp.Query("SELECT ShipperID, CompanyName FROM Shippers")
            Dim customers As DataTable = RunningApp.Query("SELECT CustomerID, CompanyName FROM Customers")
            For Each order As GridEXRow In app.Records()
                ' DataTable.Select filters the table. Indexing with (0) throws if no row matches.
                Dim shipper As DataRow = shippers.Select("ShipperID = " & CInt(order.Cells("ShipVia").Value))(0)
                Assert.Equal(CStr(shipper("CompanyName")), order.Cells("ShipVia").Text)
                Dim customer As DataRow = customers.Select("CustomerID = '" & CStr(order.Cells("CustomerID").Value) & "'")(0)
                Assert.Equal(CStr(customer("CompanyName")), order.Cells("CustomerID").Text)
            Next

            app.ChooseView("Orders with Details")
            app.Grid().ExpandRecords()
            Dim details As GridEXRow() = app.Records("OrdersOrderDetails")
            Assert.NotEmpty(details)
            For Each detail As GridEXRow In details
                Dim row As DataRow = CType(detail.DataRow, DataRowView).Row
                ' The detail price is Quantity × UnitPrice × (1 − Discount). For example, 10 × 14
                ' × (1 − 0.2) = 112. It is compared to 2 decimal places.
                Dim expected As Single = CInt(row("Quantity")) * CSng(row("UnitPrice")) * (1.0F - CSng(row("Discount")))
                Assert.Equal(expected, CSng(detail.Cells("DetailPrice").Value), 2)
            Next

            app.ChooseFolder("Customers")
            Dim countries As Integer = CInt(RunningApp.Query("SELECT COUNT(*) FROM CountriesFlag").Rows(0)(0))
            ' The Country column's value list has one entry for each CountriesFlag row.
            Assert.Equal(countries, app.Grid().RootTable.Columns("Country").ValueList.Count)

            app.ChooseFolder("Employees")
            Dim fuller As GridEXRow = app.Records().First(Function(r) CStr(r.Cells("LastName").Value) = "Fuller")
            ' Finds an employee whose ReportsTo holds Fuller's EmployeeID. Its cell text must show
            ' Fuller's name instead of the number.
            Dim reporting As GridEXRow = app.Records().First(Function(r) Object.Equals(r.Cells("ReportsTo").Value, fuller.Cells("EmployeeID").Value))
            Assert.Contains("Fuller", reporting.Cells("ReportsTo").Text)
        End Using
    End Sub

    <Fact>
    Public Sub Preview_ShowsTheSelectedRecord_AndHidesOnAGroupRow()
        Using app As New RunningApp()
            app.ChooseFolder("Customers")
            Dim grid As GridEX = app.Grid()
            Dim groupRow As Integer = Array.FindIndex(grid.GetRows(), Function(r) r.RowType = RowType.GroupHeader)
            grid.CurrentCell = grid.Rows(groupRow).Cells(0)
            Application.DoEvents()
            ' The preview control is found two parents up from its CompanyName box.
            Dim preview As CustomerDataControl = app.Form.Controls.Find("CompanyName", True).First().Parent.Parent
            ' On a group header row there is no record to show, so the preview is hidden.
            Assert.False(preview.Visible)

            Dim record As GridEXRow = app.Records()(2)
            grid.CurrentCell = grid.Rows(record.RowIndex).Cells(0)
            Application.DoEvents()
            Assert.True(preview.Visible)
            Assert.Equal(CStr(record.Cells("CompanyName").Value), app.Find(Of TextBox)("CompanyName").Text)
            Assert.Equal(CStr(record.Cells("ContactName").Value), app.Find(Of TextBox)("ContactName").Text)
        End Using
    End Sub

    ''' <summary>
    ''' The dashboard folder has one view. Its Suppliers button must choose that folder in both the
    ''' tree and the grid.
    ''' </summary>
    <Fact>
    Public Sub Dashboard_EntryOpensItsFolder()
        Using app As New RunningApp()
            app.ChooseFolder("Northwind Contacts")
            Assert.Equal({"Northwind Contacts"}, app.Views)
            Dim entry As Button = app.All(Of Button)().First(Function(b) b.Text = "Suppliers")
            entry.PerformClick()
            Application.DoEvents()
            Assert.Equal("Suppliers", app.Form.CurrentFolder.FolderName)
            Assert.Equal("Suppliers", app.Find(Of TreeView)("tvFolders").SelectedNode.Text)
            Assert.Contains("By Country", app.Views)
            Assert.Equal(CInt(RunningApp.Query("SELECT COUNT(*) FROM Suppliers").Rows(0)(0)), app.Grid().RecordCount)
        End Using
    End Sub

    ''' <summary>
    ''' A folder node that only groups other folders has nothing to create, edit or print, so those
    ''' commands are off and the status text is empty.
    ''' </summary>
    <Fact>
    Public Sub Commands_FollowTheFolderAndTheView()
        Using app As New RunningApp()
            app.ChooseFolder("Products and Orders")
            Dim commands As ToolStrip = app.Find(Of ToolStrip)("tsCommands")
            Assert.False(commands.Items("tsbNew").Enabled)
            Assert.False(commands.Items("tsbPrint").Enabled)
            Assert.False(commands.Items("tsbEdit").Enabled)
            Assert.Equal("", app.StatusText)

            app.ChooseFolder("Products")
            Assert.True(commands.Items("tsbNew").Enabled)
            Assert.True(commands.Items("tsbPrintPreview").Enabled)
            Assert.True(commands.Items("tsbEdit").Enabled)
            Assert.True(commands.Items("tsbDelete").Enabled)
        End Using
    End Sub

    ''' <summary>
    ''' Groups set directly on the table, City only, are saved by SaveSettings. On the second start
    ''' ReadSettingsFromDS is True, and the Directory view comes back grouped by City.
    ''' </summary>
    <Fact>
    Public Sub Settings_AChangedLayoutIsBackAfterARestart()
        Try
            Using app As New RunningApp()
                app.ChooseFolder("Customers")
                app.ChooseView("Directory")
                Dim table As GridEXTable = app.Grid().RootTable
                table.Groups.Clear()
                table.Groups.Add(New GridEXGroup(table.Columns("City")))
            End Using
            NorthwindApp.SaveSettings()

            Using app As New RunningApp()
                Assert.True(NorthwindApp.ReadSettingsFromDS)
                app.ChooseFolder("Customers")
                Assert.Equal({"By Country", "Address Cards", "Directory", "By Contact Category"}, app.Views)
                app.ChooseView("Directory")
                Assert.Equal({"City"}, app.Grid().RootTable.Groups.Cast(Of GridEXGroup).Select(Function(g) g.Column.Key))
            End Using
        Finally
            ' Removing the saved settings lets the other tests start from the default layout.
            IO.File.Delete(NorthwindApp.ConfigFile)
        End Try
    End Sub
End Class
