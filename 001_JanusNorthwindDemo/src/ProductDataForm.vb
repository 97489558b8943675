' Edits one Northwind product as a DataForm. When editing starts, the product's category and
' supplier links are loaded and bound to list controls, the window title shows whether the row is
' new, and the product control takes focus. Order lines for the product are loaded only when the
' orders tab is selected, and the mOrdersFilled flag keeps that load to once per form.
Imports Janus.Windows.GridEX
Public Class ProductDataForm
    Inherits DataForm

    ''' <summary>
    ''' Set once the orders grid has been bound, so later visits to the orders tab reuse the rows
    ''' already loaded.
    ''' </summary>
    Private mOrdersFilled As Boolean
    Private mRelatedTablesFilled As Boolean

    Friend Sub New()
        MyBase.new()

        'This call is required by the Windows Form Designer.
        InitializeComponent()


        'Add any initialization after the InitializeComponent() call

    End Sub


    ''' <summary>
    ''' The link tables are filled before BindLinks so that each list starts with the product's
    ''' current categories and suppliers, while SuppliersList supplies the choices.
    ''' </summary>
    Protected Overrides Sub StartEdition()
        FillSuppliersAndCategories()
        Dim suppliersTA As New NorthwindDataTableAdapters.NorthwindTableAdapter("SuppliersList")
        suppliersTA.Fill(Me.DataSet.SuppliersList)
        BindLinks(lstCategories, NorthwindApp.NorthwindApplication.GetProductCategoryList(), "CategoryID", "CategoryName", Me.DataSet.Product_Categories, "ProductID")
        BindLinks(lstSuppliers, Me.DataSet.SuppliersList, "SupplierID", "CompanyName", Me.DataSet.Suppliers_Products, "ProductID")
        ProductDataControl1.DataSource = Me.DataSet
        If (Me.EditMode = DataFormEditMode.AddNew) Then
            Me.Text = "Products - New Product"
            ProductDataControl1.IsAddNew = True
        Else
            Me.Text = String.Concat("Product - ", CType(Me.CurrencyManager.Current, System.Data.DataRowView)("ProductName"))
            ProductDataControl1.IsAddNew = False
        End If
        ProductDataControl1.Select()
    End Sub

    Private Sub FillEmployeesValueList()
        Dim Column As GridEXColumn = Nothing
        ' Replaces the raw EmployeeID with a 16 by 16 photo and the name taken from the employee
        ' list.
        Column = jsgProducts.RootTable.Columns("EmployeeID")
        Column.ColumnType = ColumnType.Image
        Column.HasValueList = True
        Column.EditType = EditType.CustomValueList
        Dim dt As DataTable = NorthwindApp.NorthwindApplication.GetEmployeeList()
        Column.ValueList.PopulateValueList(New DataView(dt), "EmployeeID", "Name", "Photo", Drawing.Color.Magenta, New Size(16, 16))

    End Sub
    Private Sub FillCustomersValueList()
        Dim Column As GridEXColumn = Nothing
        Column = jsgProducts.RootTable.Columns("CustomerID")
        Column.HasValueList = True
        Column.EditType = EditType.CustomValueList
        Dim dt As DataTable = NorthwindApp.NorthwindApplication.GetCustomersList()
        Column.ValueList.PopulateValueList(New DataView(dt), "CustomerID", "CompanyName")


    End Sub
    ''' <summary>
    ''' A new product has no saved orders, so the grid is bound to an empty OrderDetailsExtended
    ''' table.
    ''' </summary>
    Private Sub FillOrders()
        If Not mOrdersFilled Then
            If Not Me.DataRowView.IsNew Then
                Me.FillEmployeesValueList()
                Me.FillCustomersValueList()
                Dim detailsTA As New NorthwindDataTableAdapters.OrderDetailsExtendedTableAdapter
                detailsTA.FillByProduct(CType(Me.DataRowView("ProductID"), Integer), Me.DataSet.OrderDetailsExtended)
            End If
            jsgProducts.SetDataBinding(Me.DataSet, "OrderDetailsExtended")
            mOrdersFilled = True
        End If
    End Sub
    Private Sub FillSuppliersAndCategories()
        If Not mRelatedTablesFilled Then
            ' A new row has no stored ProductID links to load, so both link tables are left
            ' unfilled.
            If Not Me.DataRowView.IsNew Then
                Me.Product_CategoriesTableAdapter1.FillByProduct(CType(Me.DataRowView("ProductID"), Integer), Me.DataSet.Product_Categories)
                Me.Suppliers_ProductsTableAdapter1.FillByProduct(CType(Me.DataRowView("ProductID"), Integer), Me.DataSet.Suppliers_Products)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Deferring the fill to this tab keeps form opening from querying order details.
    ''' </summary>
    Private Sub tabOrders_SelectedTabChanged(ByVal sender As Object, ByVal e As Janus.Windows.UI.Tab.TabEventArgs) Handles uiTab1.SelectedTabChanged
        If e.Page Is Me.tabOrders Then
            FillOrders()
        End If
    End Sub
End Class
