Imports Janus
Imports Janus.NorthwindDemo
Imports Janus.Windows.GridEX

' The record forms as a user opens them; each test removes its own rows.
<Collection("NorthwindApp")>
Public Class DataFormTests
    Implements IDisposable

    ''' <summary>
    ''' Every message a record form reports during the test is collected here.
    ''' Assert.Empty(mMessages) means no step reported an error. xUnit builds a new instance for
    ''' each test, so each test starts with an empty list.
    ''' </summary>
    Private ReadOnly mMessages As New List(Of String)

    Public Sub New()
        ' ShowMessage is Shared, so the latest constructor decides which list receives messages.
        ' Each test's constructor points it at that test's own list.
        DataForm.ShowMessage = AddressOf mMessages.Add
    End Sub

    ''' <summary>
    ''' Runs after each test. It first closes the record forms the test left open, then deletes the
    ''' rows the tests add. Those rows are found by their markers: ShipName 'Zed', CustomerIDs
    ''' starting 'ZZ' (ZZONE, ZZTWO, ZZDA to ZZDC, ZZREQ), and names starting 'Zed'.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' ToArray copies the list first, because closing a form removes it from
        ' Application.OpenForms while the loop is still going through it.
        For Each form As DataForm In Application.OpenForms.OfType(Of DataForm)().ToArray()
            form.Close()
        Next
        For Each sql As String In {"DELETE FROM Orders WHERE ShipName = 'Zed'", "DELETE FROM Customers WHERE CustomerID LIKE 'ZZ%'",
                                   "DELETE FROM Suppliers WHERE CompanyName LIKE 'Zed%'", "DELETE FROM Products WHERE ProductName LIKE 'Zed%'", "DELETE FROM Employees WHERE LastName = 'Zed'"}
            RunningApp.Query(sql)
        Next
    End Sub

    ''' <summary>
    ''' Raises an event the way Windows would, by calling a protected method such as OnDoubleClick
    ''' through reflection with one EventArgs. If no method has that name, GetMethod returns Nothing
    ''' and the call throws.
    ''' </summary>
    Shared Sub Invoke(target As Control, method As String, e As EventArgs)
        target.GetType().GetMethod(method, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(target, {e})
    End Sub

    ''' <summary>
    ''' Returns the form of type T that opened latest, because OpenForms keeps forms in the order
    ''' they opened. Last throws if no such form is open.
    ''' </summary>
    Shared Function Opened(Of T As DataForm)() As T
        Return Application.OpenForms.OfType(Of T)().Last()
    End Function

    ''' <summary>
    ''' Searching with True includes controls nested inside panels and tabs. First throws if no
    ''' control has the name, and CType throws if that control is not a T.
    ''' </summary>
    Shared Function Field(Of T As Control)(form As Form, name As String) As T
        Return CType(form.Controls.Find(name, True).First(), T)
    End Function

    ''' <summary>
    ''' Focuses the box before setting Text so that the box loses focus when Press moves focus to a
    ''' button, and that focus change is what commits the typed value.
    ''' </summary>
    Shared Sub Type(form As Form, name As String, text As String)
        Dim box = Field(Of Control)(form, name)
        box.Focus()
        box.Text = text
    End Sub

    ''' <summary>
    ''' FindStringExact returns -1 when no item matches exactly, and a SelectedIndex of -1 clears
    ''' the choice instead of throwing.
    ''' </summary>
    Shared Sub Choose(form As Form, name As String, text As String)
        Dim box = Field(Of ComboBox)(form, name)
        box.Focus()
        box.SelectedIndex = box.FindStringExact(text)
    End Sub

    ''' <summary>
    ''' When no item has the text, FindStringExact gives -1, and SetItemChecked(-1, ...) throws.
    ''' </summary>
    Shared Sub Check(form As Form, list As String, text As String, value As Boolean)
        Dim box = Field(Of CheckedListBox)(form, list)
        box.SetItemChecked(box.FindStringExact(text), value)
    End Sub

    ''' <summary>
    ''' Reads the first column of every row as Integer and sorts ascending, so checks ignore row
    ''' order. For example, quantities read as 78, 77 give {77, 78}.
    ''' </summary>
    Shared Function Ids(sql As String) As Integer()
        Return RunningApp.Query(sql).Rows.Cast(Of DataRow)().Select(Function(r) Convert.ToInt32(r(0))).OrderBy(Function(i) i).ToArray()
    End Function

    Shared Sub Press(form As Form, button As String)
        ' A click moves the focus to the button first, which commits the field being typed in.
        Dim target = Field(Of Button)(form, button)
        target.Focus()
        target.PerformClick()
        ' Handles the messages the click queued, such as the form closing or the grid refreshing,
        ' before the test asserts on them.
        Application.DoEvents()
    End Sub

    Shared Function Scalar(sql As String) As Object
        ' Returns the first cell of the first row. If the query returns no rows, Rows(0) throws.
        Return RunningApp.Query(sql).Rows(0)(0)
    End Function

    Shared Function Product(name As String) As Integer
        Return Int("SELECT ProductID FROM Products WHERE ProductName = '" & name & "'")
    End Function

    ''' <summary>
    ''' Checks whether any record in the main grid holds the value in that column. Object.Equals
    ''' compares boxed values, and boxed numbers of different types are unequal, so the value must
    ''' be passed in the type the cell holds.
    ''' </summary>
    Private Shared Function Shown(app As RunningApp, column As String, value As Object) As Boolean
        Return app.Records().Any(Function(r) Object.Equals(r.Cells(column).Value, value))
    End Function

    ''' <summary>
    ''' Clears the selection, then selects each grid record whose CustomerID is in ids. Ids that
    ''' have no record in the grid are skipped without error.
    ''' </summary>
    Private Shared Sub SelectCustomers(app As RunningApp, ParamArray ids() As String)
        app.Grid().ClearSelection()
        For Each record As GridEXRow In app.Records().Where(Function(r) ids.Contains(CStr(r.Cells("CustomerID").Value)))
            app.Grid().Rows(record.RowIndex).Selected = True
        Next
    End Sub

    ''' <summary>
    ''' Convert.ToInt32 throws on DBNull, which is what MAX or a single-column SELECT returns when
    ''' no row matches.
    ''' </summary>
    Shared Function Int(sql As String) As Integer
        Return Convert.ToInt32(Scalar(sql))
    End Function

    ' Opens the record form T of the record with this value, as a double click on it does.
    Private Shared Function DoubleClick(Of T As DataForm)(app As RunningApp, column As String, value As Object) As T
        Dim grid As GridEX = app.Grid()
        ' First throws if no record in the grid has the value.
        Dim record = app.Records().First(Function(r) Object.Equals(r.Cells(column).Value, value))
        grid.CurrentCell = grid.Rows(record.RowIndex).Cells(0)
        ' The first click of the two, on the current cell, begins editing it.
        grid.BeginEdit(True)
        ' The cursor is put 5 pixels inside the record's first cell, because the double click
        ' handler may read Cursor.Position to find the record under the mouse.
        Dim cell = grid.GetCellDisplayRectangle(0, record.RowIndex, False)
        Cursor.Position = grid.PointToScreen(New Drawing.Point(cell.X + 5, cell.Y + 5))
        Invoke(grid, "OnDoubleClick", EventArgs.Empty)
        ' Lets the form that the double click opens appear before Opened looks for it.
        Application.DoEvents()
        Return Opened(Of T)()
    End Function

    ' Opens the folder and, by its New command, the record form T of a new record.
    Private Shared Function AddNew(Of T As DataForm)(app As RunningApp, folder As String) As T
        app.ChooseFolder(folder)
        ' tsbNew opens the record form of the chosen folder. Opened then returns the newest form
        ' of type T.
        app.Command("tsbNew")
        Return Opened(Of T)()
    End Function

    ''' <summary>
    ''' Covers a customer's whole cycle: adding it from the New command, editing it by double click,
    ''' cancelling an edit, and adding a second customer from the dashboard's button. Each step is
    ''' checked in both the database and the grid.
    ''' </summary>
    <Fact>
    Public Sub Customers_AddFromCommandAndDashboard_EditOnDoubleClick_CancelKeepsAll()
        Using app As New RunningApp()
            Dim form = AddNew(Of CustomerDataForm)(app, "Customers")
            Type(form, "CustomerID", "ZZONE")
            Type(form, "CompanyName", "Zed One")
            Press(form, "btnOK")
            ' Reads the database directly, so the check passes only if OK saved the row, not just
            ' if the form still shows the value.
            Assert.Equal("Zed One", Scalar("SELECT CompanyName FROM Customers WHERE CustomerID = 'ZZONE'"))
            Assert.True(Shown(app, "CustomerID", "ZZONE"))

            form = DoubleClick(Of CustomerDataForm)(app, "CustomerID", "ZZONE")
            ' Checks that the form opened by double click is loaded with the saved values.
            Assert.Equal("Zed One", Field(Of Control)(form, "CompanyName").Text)
            Type(form, "CompanyName", "Zed Renamed")
            Press(form, "btnOK")
            Assert.Equal("Zed Renamed", Scalar("SELECT CompanyName FROM Customers WHERE CustomerID = 'ZZONE'"))
            ' The preview below the grid shows the saved values.
            Assert.Equal("Zed Renamed", app.All(Of CustomerDataControl)().Single().Controls.Find("CompanyName", True)(0).Text)

            form = DoubleClick(Of CustomerDataForm)(app, "CustomerID", "ZZONE")
            Type(form, "CompanyName", "Not Saved")
            Press(form, "btnCancel")
            ' Cancel hides the form, and the query below shows that the typed "Not Saved" never
            ' reached the database.
            Assert.False(form.Visible)
            Assert.Equal("Zed Renamed", Scalar("SELECT CompanyName FROM Customers WHERE CustomerID = 'ZZONE'"))

            app.ChooseFolder("Northwind Contacts")
            app.All(Of Button)().First(Function(b) b.Text = "New Customer...").PerformClick()
            form = Opened(Of CustomerDataForm)()
            Type(form, "CustomerID", "ZZTWO")
            Type(form, "CompanyName", "Zed Two")
            Press(form, "btnOK")
            Assert.Equal("Zed Two", Scalar("SELECT CompanyName FROM Customers WHERE CustomerID = 'ZZTWO'"))
            ' None of the saves above reported a message.
            Assert.Empty(mMessages)
        End Using
    End Sub

    ''' <summary>
    ''' lastID is read before the program starts. A new supplier must then get a larger SupplierID
    ''' from the database. The checked products become rows in Suppliers_Products.
    ''' </summary>
    <Fact>
    Public Sub Suppliers_AddWithProducts_TakesTheDatabaseID_AndEditChangesTheProducts()
        Dim lastID = Int("SELECT MAX(SupplierID) FROM Suppliers")
        Dim chai = Product("Chai")
        Dim chang = Product("Chang")
        Dim syrup = Product("Aniseed Syrup")
        Using app As New RunningApp()
            Dim form = AddNew(Of SupplierDataForm)(app, "Suppliers")
            Type(form, "CompanyName", "Zed Supply")
            Check(form, "lstProducts", "Chai", True)
            Check(form, "lstProducts", "Chang", True)
            Press(form, "btnOK")
            Dim id = Int("SELECT SupplierID FROM Suppliers WHERE CompanyName = 'Zed Supply'")
            Assert.True(id > lastID)
            Assert.Equal({chai, chang}, Ids("SELECT ProductID FROM Suppliers_Products WHERE SupplierID = " & id))
            Assert.True(Shown(app, "SupplierID", id))

            form = DoubleClick(Of SupplierDataForm)(app, "SupplierID", id)
            Type(form, "City", "Zedville")
            ' Unchecking one product and checking another means the save has to delete one link
            ' row and add one, which leaves Chai and Aniseed Syrup.
            Check(form, "lstProducts", "Chang", False)
            Check(form, "lstProducts", "Aniseed Syrup", True)
            Press(form, "btnOK")
            Assert.Equal("Zedville", Scalar("SELECT City FROM Suppliers WHERE SupplierID = " & id))
            Assert.Equal({chai, syrup}.OrderBy(Function(i) i), Ids("SELECT ProductID FROM Suppliers_Products WHERE SupplierID = " & id))
            Assert.Empty(mMessages)
        End Using
    End Sub

    ''' <summary>
    ''' The ReportsTo box lists employees by name but saves an EmployeeID. This test expects Andrew
    ''' Fuller to be saved as 1 and Nancy Davolio as 2.
    ''' </summary>
    <Fact>
    Public Sub Employees_AddAndEdit_ReportsToChosenFromTheEmployeeList()
        Using app As New RunningApp()
            Dim form = AddNew(Of EmployeeDataForm)(app, "Employees")
            Type(form, "FirstName", "Zoe")
            Type(form, "LastName", "Zed")
            Choose(form, "ReportsTo", "Andrew Fuller")
            Press(form, "btnOK")
            Dim id = Int("SELECT EmployeeID FROM Employees WHERE LastName = 'Zed'")
            Assert.Equal(1, Int("SELECT ReportsTo FROM Employees WHERE EmployeeID = " & id))

            form = DoubleClick(Of EmployeeDataForm)(app, "EmployeeID", id)
            ' The saved id is shown again as the name when the form reopens.
            Assert.Equal("Andrew Fuller", Field(Of Control)(form, "ReportsTo").Text)
            Choose(form, "ReportsTo", "Nancy Davolio")
            Type(form, "Title", "Tester")
            Press(form, "btnOK")
            ' CONCAT joins both columns into one string, so a single query checks both edits. For
            ' example, ReportsTo 2 and Title Tester give "2 Tester".
            Assert.Equal("2 Tester", Scalar("SELECT CONCAT(ReportsTo, ' ', Title) FROM Employees WHERE EmployeeID = " & id))
            Assert.Empty(mMessages)
        End Using
    End Sub

    ''' <summary>
    ''' A new product takes its category and supplier from the checked lists. Editing the product
    ''' replaces its category. The second tab of an existing product lists that product's order
    ''' lines.
    ''' </summary>
    <Fact>
    Public Sub Products_AddWithCategoriesAndSuppliers_Edit_AndProductsOrderedListsTheLines()
        Dim lastID = Int("SELECT MAX(ProductID) FROM Products")
        Using app As New RunningApp()
            Dim form = AddNew(Of ProductDataForm)(app, "Products")
            Type(form, "ProductName", "Zed Cola")
            Type(form, "UnitPrice", "2.5")
            Check(form, "lstCategories", "Beverages", True)
            Check(form, "lstSuppliers", "Exotic Liquids", True)
            Press(form, "btnOK")
            Dim id = Product("Zed Cola")
            Assert.True(id > lastID)
            Assert.Equal("Beverages", Scalar("SELECT CategoryName FROM Product_Categories JOIN Categories USING (CategoryID) WHERE ProductID = " & id))
            Assert.Equal("Exotic Liquids", Scalar("SELECT CompanyName FROM Suppliers_Products JOIN Suppliers USING (SupplierID) WHERE ProductID = " & id))

            form = DoubleClick(Of ProductDataForm)(app, "ProductID", id)
            Type(form, "ProductName", "Zed Cola Light")
            Check(form, "lstCategories", "Beverages", False)
            Check(form, "lstCategories", "Confections", True)
            Press(form, "btnOK")
            Assert.Equal("Zed Cola Light", Scalar("SELECT ProductName FROM Products WHERE ProductID = " & id))
            Assert.Equal("Confections", Scalar("SELECT CategoryName FROM Product_Categories JOIN Categories USING (CategoryID) WHERE ProductID = " & id))

            ' The second tab's grid shows the order lines for Chai. Its count must equal the
            ' number of Order Details rows, and the check above zero keeps 0 = 0 from passing.
            form = DoubleClick(Of ProductDataForm)(app, "ProductName", "Chai")
            Field(Of TabControl)(form, "uiTab1").SelectedIndex = 1
            Dim ordered = Field(Of GridEX)(form, "jsgProducts")
            Assert.Equal(Int("SELECT COUNT(*) FROM `Order Details` WHERE ProductID = " & Product("Chai")), ordered.RecordCount)
            Assert.True(ordered.RecordCount > 0)
            Assert.Empty(mMessages)
        End Using
    End Sub

    ''' <summary>
    ''' An order and its lines are saved together. A line with no product is refused. Deleted and
    ''' edited lines are saved. An edit to a line that was removed from the database meanwhile is
    ''' refused.
    ''' </summary>
    <Fact>
    Public Sub Orders_AddWithLines_TakesTheDatabaseID_AndEditChangesTheLines()
        Dim lastID = Int("SELECT MAX(OrderID) FROM Orders")
        Dim chai = Product("Chai")
        Dim chang = Product("Chang")
        Using app As New RunningApp()
            Dim form = AddNew(Of OrderDataForm)(app, "Orders")
            Choose(form, "EmployeeID", "Nancy Davolio")
            Type(form, "ShipName", "Zed")
            Dim country = Field(Of Control)(form, "ShipCountry")
            ' Checks that a "Ship Country:" label sits beside the ShipCountry box: same parent,
            ' with vertical ranges that overlap.
            Assert.Contains(country.Parent.Controls.Cast(Of Control)(), Function(c) c.Text = "Ship Country:" AndAlso c.Top < country.Bottom AndAlso c.Bottom > country.Top)
            Dim lines = Field(Of DataGridView)(form, "gridLines")
            ' Quantities 77 and 78 serve as marks, so the saved lines can be picked out by
            ' Quantity below.
            EnterLine(lines, "Chai", 77)
            EnterLine(lines, "Chang", 78)
            ' A line with no product is refused; the blank line left as it was is not saved.
            TypeInCell(lines, lines.Rows.Count - 1, 2, "5")
            Press(form, "btnOK")
            Assert.Contains("ProductID", Assert.Single(mMessages))
            ' The refused line stops the whole order, so no Orders row was written either.
            Assert.Equal(0, Int("SELECT COUNT(*) FROM Orders WHERE ShipName = 'Zed'"))
            ' Clearing the list lets later checks count only the messages from here on.
            mMessages.Clear()
            TypeInCell(lines, lines.Rows.Count - 1, 2, "1")
            Press(form, "btnOK")
            ' After the second OK, the order is saved with just the two product lines, as the
            ' Quantity check below shows.
            Dim id = Int("SELECT OrderID FROM Orders WHERE ShipName = 'Zed'")
            Assert.True(id > lastID)
            Assert.Equal(2, Int("SELECT EmployeeID FROM Orders WHERE OrderID = " & id))
            Assert.Equal({77, 78}, Ids("SELECT Quantity FROM `Order Details` WHERE OrderID = " & id))
            app.ChooseView("Orders with Details")
            app.Grid().ExpandRecords()
            ' Reads the child rows of the hierarchical view (table OrdersOrderDetails) and keeps
            ' only the lines of this order.
            Dim shown = app.Records("OrdersOrderDetails").Select(Function(r) CType(r.DataRow, DataRowView).Row).Where(Function(r) CInt(r("OrderID")) = id)
            Assert.Equal({chai, chang}.OrderBy(Function(i) i), shown.Select(Function(r) CInt(r("ProductID"))).OrderBy(Function(i) i))

            form = DoubleClick(Of OrderDataForm)(app, "OrderID", id)
            lines = Field(Of DataGridView)(form, "gridLines")
            Assert.Equal(3, lines.Rows.Count) ' with the row for a new line
            lines.Focus()
            ' Deletes the second line through its bound DataRowView. The save must then remove it
            ' from Order Details.
            CType(lines.Rows(1).DataBoundItem, DataRowView).Delete()
            lines.CurrentCell = lines.Rows(0).Cells(2)
            ' Sets Quantity on the bound row directly instead of through the cell editor. Only the
            ' line with 79 should remain after the save.
            CType(lines.Rows(0).DataBoundItem, DataRowView)("Quantity") = 79
            Press(form, "btnOK")
            Assert.Equal({79}, Ids("SELECT Quantity FROM `Order Details` WHERE OrderID = " & id))
            Assert.Empty(mMessages)

            ' The line deleted meanwhile by another user: the save is refused, and the view keeps the line as it was saved.
            form = DoubleClick(Of OrderDataForm)(app, "OrderID", id)
            lines = Field(Of DataGridView)(form, "gridLines")
            ' Removes the order's lines directly in the database while the form is still open, as
            ' another user would.
            RunningApp.Query("DELETE FROM `Order Details` WHERE OrderID = " & id)
            lines.Focus()
            lines.CurrentCell = lines.Rows(0).Cells(2)
            CType(lines.Rows(0).DataBoundItem, DataRowView)("Quantity") = 80
            Press(form, "btnOK")
            Assert.Single(mMessages)
            Press(form, "btnCancel")
            app.Grid().ExpandRecords()
            ' The main grid still shows the line's Quantity as 79, the last saved value, not the
            ' refused 80.
            Assert.Equal({79}, app.Records("OrdersOrderDetails").Select(Function(r) CType(r.DataRow, DataRowView).Row).Where(Function(r) CInt(r("OrderID")) = id).Select(Function(r) CInt(r("Quantity"))))
        End Using
    End Sub

    ' As a user enters a line: the product picked from the drop-down of the last, blank row, the quantity typed, then on to the next row.
    Shared Sub EnterLine(lines As DataGridView, product As String, quantity As Integer)
        ' The last row is the blank row used for entering a new line.
        Dim row As Integer = lines.Rows.Count - 1
        lines.Focus()
        lines.CurrentCell = lines.Rows(row).Cells(0)
        ' BeginEdit creates the editing control. Column 0 must be a combo box column, or the cast
        ' below throws.
        lines.BeginEdit(True)
        Dim box = CType(lines.EditingControl, ComboBox)
        box.SelectedIndex = box.FindStringExact(product)
        TypeInCell(lines, row, 2, CStr(quantity))
        ' Moving the current cell to the row below ends the edit and commits the line, which
        ' leaves a blank row at the end for the next call.
        lines.CurrentCell = lines.Rows(row + 1).Cells(0)
    End Sub

    ''' <summary>
    ''' The typed text reaches the row only when the edit ends, for example when the current cell
    ''' changes or Press moves focus away.
    ''' </summary>
    Shared Sub TypeInCell(lines As DataGridView, row As Integer, column As Integer, text As String)
        lines.CurrentCell = lines.Rows(row).Cells(column)
        lines.BeginEdit(True)
        lines.EditingControl.Text = text
    End Sub

    ''' <summary>
    ''' The three ZZD customers are inserted straight into the database, so they have no orders. The
    ''' customer in "used" has orders, and the database refuses to delete it with a foreign key
    ''' error.
    ''' </summary>
    <Fact>
    Public Sub Delete_SavesTheDeletes_AndAReferencedRecordStaysWithAMessage()
        RunningApp.Query("INSERT INTO Customers (CustomerID, CompanyName) VALUES ('ZZDA', 'Zed A'), ('ZZDB', 'Zed B'), ('ZZDC', 'Zed C')")
        ' MIN picks one customer that orders refer to, the same one on every run.
        Dim used As String = CStr(Scalar("SELECT MIN(CustomerID) FROM Orders"))
        Using app As New RunningApp()
            app.ChooseFolder("Customers")
            app.ChooseView("Directory")
            SelectCustomers(app, "ZZDA", "ZZDB")
            app.Command("tsbDelete")
            Assert.Equal(0, Int("SELECT COUNT(*) FROM Customers WHERE CustomerID IN ('ZZDA', 'ZZDB')"))
            Assert.False(Shown(app, "CustomerID", "ZZDA") OrElse Shown(app, "CustomerID", "ZZDB"))
            Assert.Empty(mMessages)

            ' Opens ZZDC by double click and presses the form's own Delete button, all in one
            ' statement.
            Press(DoubleClick(Of CustomerDataForm)(app, "CustomerID", "ZZDC"), "btnDelete")
            Assert.Equal(0, Int("SELECT COUNT(*) FROM Customers WHERE CustomerID = 'ZZDC'"))
            Assert.False(Shown(app, "CustomerID", "ZZDC"))

            SelectCustomers(app, used)
            app.Command("tsbDelete")
            ' Single also checks that this refused delete reported exactly one message.
            Assert.Contains("foreign key", Assert.Single(mMessages))
            Assert.Equal(1, Int("SELECT COUNT(*) FROM Customers WHERE CustomerID = '" & used & "'"))
            Assert.True(Shown(app, "CustomerID", used))
        End Using
    End Sub

    ''' <summary>
    ''' Each OK with a required field empty adds one message and saves nothing. The form keeps what
    ''' was typed, so ContactName "Zed" is still saved once CompanyName is filled in.
    ''' </summary>
    <Fact>
    Public Sub RequiredField_LeftEmpty_IsRefusedWithAMessage_AndTheFormKeepsTheEdits()
        Using app As New RunningApp()
            Dim form = AddNew(Of CustomerDataForm)(app, "Customers")
            Press(form, "btnOK")
            Assert.Contains("CustomerID", Assert.Single(mMessages))
            Type(form, "CustomerID", "ZZREQ")
            Type(form, "ContactName", "Zed")
            Press(form, "btnOK")
            ' Messages are counted in order: the first refusal was message 0, and this one is
            ' message 1.
            Assert.Contains("CompanyName", mMessages(1))
            Assert.True(form.Visible)
            Assert.Equal(0, Int("SELECT COUNT(*) FROM Customers WHERE CustomerID = 'ZZREQ'"))
            Type(form, "CompanyName", "Zed Required")
            Press(form, "btnOK")
            Assert.Equal("Zed", Scalar("SELECT ContactName FROM Customers WHERE CustomerID = 'ZZREQ'"))

            ' A saved record's required field cleared: OK gives the same message, Cancel closes.
            form = DoubleClick(Of CustomerDataForm)(app, "CustomerID", "ZZREQ")
            ' Clearing the key of a saved record gives the same refusal as a new record does.
            Type(form, "CustomerID", "")
            Press(form, "btnOK")
            Assert.Contains("CustomerID", mMessages(2))
            Press(form, "btnCancel")
            Assert.False(form.Visible)
        End Using
    End Sub
End Class
