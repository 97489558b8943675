' Shows orders in a Janus GridEX: it switches layouts when the folder view changes and fills
' lookup value lists and drop-downs from the application's shared lists. When the grid is
' hierarchical, it asks the OrdersDataProvider to load order details as well, and it computes each
' detail row's price as rows load. Edit saves pending changes through the provider before it opens
' a form for each selected order.
Imports Janus.Windows.GridEX

Public Class OrdersGridEXView
    Inherits GridEXView

#Region " Overrides "
    Protected Overrides Sub OnFolderViewChanged()

        ' Inheritde actions
        MyBase.OnFolderViewChanged()

        ' The layout named by the folder view is bound to the Orders member of the data source
        ' before it becomes current, so the grid shows orders under that layout.
        Dim layout As GridEXLayout = GridEX.FindLayout(FolderView.LayoutName)
        layout.SetDataBinding(Me.DataSource, "Orders")
        GridEX.CurrentLayout = layout

        ' If the GridEX is hierarchical.
        If GridEX.Hierarchical And Not Me.DataProvider Is Nothing Then
            ' Establish that we will receive Details when filling
            DirectCast(Me.DataProvider, OrdersDataProvider).IncludeDetails = True

            ' Create the value list for the Category Column in the child table of the Root (Orders_Details).
            Dim column As GridEXColumn = GridEX.RootTable.ChildTables(0).Columns("OrderDetails_ProductCategories")
            column.HasValueList = True
            ' Maps each CategoryID in the detail rows to its CategoryName and its SmallIcon image,
            ' drawn at 16x16.
            column.ValueList.PopulateValueList(NorthwindApp.NorthwindApplication.GetProductCategoryList.DefaultView, "CategoryID", "CategoryName", "SmallIcon", Color.Magenta, New System.Drawing.Size(16, 16))
        End If

        ' DropDowns 
        DirectCast(GridEX.DropDowns("Customers"), Janus.Windows.GridEX.GridEX).SetDataBinding(NorthwindApp.NorthwindApplication.GetCustomersList(), "")
        DirectCast(GridEX.DropDowns("Employees"), Janus.Windows.GridEX.GridEX).SetDataBinding(NorthwindApp.NorthwindApplication.GetEmployeeList(), "")
        ' The Products drop-down serves detail rows, so it is bound only when details are shown.
        If GridEX.Hierarchical Then
            DirectCast(GridEX.DropDowns("Products"), Janus.Windows.GridEX.GridEX).SetDataBinding(NorthwindApp.NorthwindApplication.GetProductList(), "")
        End If
        LoadShipViaValueList()
        ' Refetch reloads the rows so the new binding, value lists and drop-downs take effect.
        GridEX.Refetch()
        EnableCommands()

    End Sub
    Private Sub LoadShipViaValueList()
        Dim view As New DataView(NorthwindApp.NorthwindApplication.GetShippersList)
        GridEX.RootTable.Columns("ShipVia").ValueList.PopulateValueList(view, "ShipperID", "CompanyName", "SmallIcon", Color.Magenta, New System.Drawing.Size(16, 16))
    End Sub

    ' Calculates the Detail value and captures mistakes
    Private Function CalculateDetailValue(ByVal row As GridEXRow) As Object
        ' Each value falls back to zero when it is missing or can't be converted, so a
        ' half-entered detail row yields a price instead of an error. For example, quantity 10,
        ' unit price 20 and discount 0.25 give 10 * 20 * 0.75 = 150, while a blank quantity gives
        ' 0.
        Dim quantity As Int32 = 0
        Dim discount As Single = 0.0F
        Dim unitprice As Decimal = 0D
        Try
            quantity = Convert.ToInt32(row.Cells("Quantity").Value)
        Catch
        End Try
        Try
            discount = Convert.ToSingle(row.Cells("Discount").Value)
        Catch
        End Try
        Try
            unitprice = Convert.ToDecimal(row.Cells("UnitPrice").Value)
        Catch
        End Try
        Return quantity * CSng(unitprice) * (1.0F - discount)
    End Function

    Private Sub GridEX_LoadingRow(ByVal sender As Object, ByVal e As RowLoadEventArgs)
        ' Only record rows of the OrdersOrderDetails child table get a DetailPrice; order rows and
        ' other row types are left alone.
        If e.Row.RowType = RowType.Record AndAlso e.Row.Table.Key = "OrdersOrderDetails" Then
            e.Row.Cells("DetailPrice").Value = CalculateDetailValue(e.Row)
        End If
    End Sub

    ' DataProvider Changed.
    Protected Overrides Sub OnDataProviderChanged()

        ' Invoke Parent Implementation
        MyBase.OnDataProviderChanged()

        ' If the GridEX is hierarchical.
        If GridEX.Hierarchical And Not Me.DataProvider Is Nothing Then
            ' Establish that we will receive Details when filling
            DirectCast(Me.DataProvider, OrdersDataProvider).IncludeDetails = True
        End If
    End Sub

    ' Edits the details of the selected Items.
    Public Overrides Sub Edit()
        ' Pending changes are saved first, and if Update returns False no form opens. Only record
        ' rows of the root table open a form, one per selected order, and each form edits the
        ' underlying DataRow.
        If Me.DataProvider.Update() Then
            For Each item As GridEXSelectedItem In GridEX.SelectedItems
                If item.RowType = RowType.Record AndAlso item.Table Is GridEX.RootTable Then
                    Dim order As New OrderDataForm
                    order.Edit(DirectCast(item.GetRow().DataRow, DataRowView).Row)
                End If
            Next
        End If
    End Sub
#End Region

    Private Sub GridEX_SelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim row As GridEXRow = GridEX.GetRow
    End Sub

#Region " Constructors And Destructors "
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
#End Region


End Class
