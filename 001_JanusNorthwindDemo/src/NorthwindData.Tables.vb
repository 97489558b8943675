Imports System.Xml.Schema

Partial Public Class NorthwindData

    ''' <summary>
    ''' Builds the data set's nineteen typed tables and the relations between them. The table and
    ''' column names passed to Relate must match the specs given in the table constructors, or
    ''' building the data set fails with an exception.
    ''' </summary>
    Private Sub InitClass()
        Me.DataSetName = "NorthwindData"
        ' Still enforces the primary keys that the typed tables declare, so adding a second Order
        ' Details row with the same OrderID and ProductID raises a ConstraintException. The
        ' relations add no constraints of their own.
        Me.EnforceConstraints = True
        ' Added one by one: AddRange waits for EndInit, and the relations below need the tables now.
        For Each table As DataTable In New DataTable() {New AppointmentCategoriesDataTable(), New AppointmentsDataTable(),
                New CategoriesDataTable(), New CountriesFlagDataTable(), New CustomersDataTable(), New EmployeesDataTable(),
                New Order_DetailsDataTable(), New OrdersDataTable(), New Product_CategoriesDataTable(), New ProductsDataTable(),
                New ShippersDataTable(), New SuppliersDataTable(), New EmployeeListDataTable(), New OrdersExtendedDataTable(),
                New Suppliers_ProductsDataTable(), New SuppliersListDataTable(), New CustomerListDataTable(),
                New ProductListDataTable(), New OrderDetailsExtendedDataTable()}
            MyBase.Tables.Add(table)
        Next
        ' Relations carry no constraints: providers fill child tables without their parents.
        ' The "1" relations run the other way round (child key to parent key).
        Relate("AppointmentCategoriesAppointments", "AppointmentCategories", "AppointmentCategoryID", "Appointments", "AppointmentCategoryID")
        Relate("CustomersAppointments", "Customers", "CustomerID", "Appointments", "CustomerID")
        Relate("EmployeesAppointments", "Employees", "EmployeeID", "Appointments", "OwnerID")
        ' "Order Details" is the table name with its space, as set in Order_DetailsDataTable, not
        ' the class name.
        Relate("Orders_OrderDetails", "Orders", "OrderID", "Order Details", "OrderID")
        Relate("ProductsProduct_Categories", "Products", "ProductID", "Product_Categories", "ProductID")
        Relate("CategoriesProduct_Categories", "Categories", "CategoryID", "Product_Categories", "CategoryID")
        Relate("Customers_Orders", "Customers", "CustomerID", "Orders", "CustomerID")
        Relate("Employees_Orders", "Employees", "EmployeeID", "Orders", "EmployeeID")
        ' Orders hold the shipper in ShipVia, which this relation ties to Shippers.ShipperID.
        Relate("Shippers_Orders", "Shippers", "ShipperID", "Orders", "ShipVia")
        Relate("Products_OrderDetails", "Products", "ProductID", "Order Details", "ProductID")
        Relate("ProductsSuppliers_Products", "Products", "ProductID", "Suppliers_Products", "ProductID")
        Relate("SuppliersSuppliers_Products", "Suppliers", "SupplierID", "Suppliers_Products", "SupplierID")
        ' With the order reversed, GetChildRows on a Suppliers_Products row returns the Suppliers
        ' rows with its SupplierID, mirroring SuppliersSuppliers_Products.
        Relate("SuppliersSuppliers_Products1", "Suppliers_Products", "SupplierID", "Suppliers", "SupplierID")
        Relate("CustomersAppointments1", "Appointments", "CustomerID", "Customers", "CustomerID")
        Relate("ProductsProduct_Categories1", "Product_Categories", "ProductID", "Products", "ProductID")
        Relate("ProductsSuppliers_Products1", "Suppliers_Products", "ProductID", "Products", "ProductID")
        ' Links an order line to the category rows of its product through the shared ProductID.
        Relate("OrderDetails_ProductCategories", "Order Details", "ProductID", "Product_Categories", "ProductID")
        Me.InitVars(False)
    End Sub

    ''' <summary>
    ''' Looks the tables and columns up by name, so an unknown name yields Nothing and the call
    ''' fails. The Relations collection refuses a relation name used twice. The False argument keeps
    ''' the relation from creating a unique constraint on the parent column or a foreign key on the
    ''' child.
    ''' </summary>
    Private Sub Relate(ByVal name As String, ByVal parent As String, ByVal parentColumn As String, ByVal child As String, ByVal childColumn As String)
        MyBase.Relations.Add(New DataRelation(name, MyBase.Tables(parent).Columns(parentColumn), MyBase.Tables(child).Columns(childColumn), False))
    End Sub

    ''' <summary>
    ''' Only a removal in the watched collection re-runs InitVars, and additions and other changes
    ''' are ignored.
    ''' </summary>
    Private Sub SchemaChanged(ByVal sender As Object, ByVal e As System.ComponentModel.CollectionChangeEventArgs)
        If e.Action = System.ComponentModel.CollectionChangeAction.Remove Then
            Me.InitVars()
        End If
    End Sub

    ''' <summary>
    ''' Describes the data set to XML schema tooling. The returned type is a sequence holding one
    ''' wildcard element in the data set's namespace, and the data set's full schema is added to xs
    ''' so the wildcard can be resolved.
    ''' </summary>
    Public Shared Function GetTypedDataSetSchema(ByVal xs As XmlSchemaSet) As XmlSchemaComplexType
        Dim ds As New NorthwindData()
        Dim type As New XmlSchemaComplexType()
        Dim sequence As New XmlSchemaSequence()
        Dim any As New XmlSchemaAny()
        any.Namespace = ds.Namespace
        sequence.Items.Add(any)
        type.Particle = sequence
        Dim schema As XmlSchema = ds.GetSchemaSerializable()
        ' Checking the target namespace first keeps repeated calls with the same schema set from
        ' adding the schema twice.
        If Not xs.Contains(schema.TargetNamespace) Then xs.Add(schema)
        Return type
    End Function

    ''' <summary>
    ''' Base of the typed tables. The column list reads "Name:type", type one of i (Int32),
    ''' s (String), d (DateTime), m (Decimal), f (Single), b (Boolean), y (Byte()); a trailing
    ''' "!" marks a primary key column and "+" a key the database numbers (provisional
    ''' negative values until the insert returns the real one).
    ''' </summary>
    Public MustInherit Class TypedTable
        Inherits DataTable

        ''' <summary>
        ''' Builds the columns from a spec string. For example,
        ''' "OrderID:i!,ProductID:i!,UnitPrice:m" splits into three specs. "OrderID:i!" gives name
        ''' OrderID and code "i!", an Integer column marked as key because the code is longer than
        ''' one character. ProductID is built the same way, and UnitPrice becomes a Decimal with no
        ''' key, so the primary key is (OrderID, ProductID) in spec order.
        ''' </summary>
        Protected Sub New(ByVal name As String, ByVal columns As String)
            MyBase.New(name)
            Dim keys As New System.Collections.Generic.List(Of DataColumn)
            For Each spec As String In columns.Split(","c)
                ' Spaces around a spec are trimmed. A spec without a colon, or with nothing after
                ' it, fails with an index exception at the next two lines.
                Dim parts() As String = spec.Trim().Split(":"c)
                Dim t As String = parts(1)
                Dim c As DataColumn = Me.Columns.Add(parts(0), ColumnType(t(0)))
                ' Any suffix makes the column part of the key, so a "+" column is a key column as
                ' well as numbered.
                If t.Length > 1 Then keys.Add(c)
                If t.EndsWith("+") Then
                    c.AutoIncrement = True
                    ' New rows count down from -1: the first gets -1, the second -2, and so on.
                    c.AutoIncrementSeed = -1
                    c.AutoIncrementStep = -1
                End If
            Next
            ' A spec with no suffix at all leaves the table without a primary key, and FindByKey
            ' would then throw. Each table class below marks at least one key column.
            If keys.Count > 0 Then Me.PrimaryKey = keys.ToArray()
        End Sub

        ''' <summary>
        ''' Copies the table's name, namespace and settings but no columns or rows, so the new table
        ''' starts empty.
        ''' </summary>
        Protected Sub New(ByVal table As DataTable)
            MyBase.New(table.TableName, table.Namespace)
            Me.CaseSensitive = table.CaseSensitive
            Me.Locale = table.Locale
            Me.Prefix = table.Prefix
            Me.MinimumCapacity = table.MinimumCapacity
        End Sub

        ''' <summary>
        ''' The first character of the code picks the type, and "s" and any letter not listed fall
        ''' through to String.
        ''' </summary>
        Private Shared Function ColumnType(ByVal code As Char) As System.Type
            Select Case code
                Case "i"c : Return GetType(Integer)
                Case "d"c : Return GetType(DateTime)
                Case "m"c : Return GetType(Decimal)
                Case "f"c : Return GetType(Single)
                Case "b"c : Return GetType(Boolean)
                Case "y"c : Return GetType(Byte())
                Case Else : Return GetType(String)
            End Select
        End Function

        Friend Sub InitVars()
        End Sub

        ' Clone and GetChanges build their copy through this, so the copy keeps the typed class.
        Protected Overrides Function CreateInstance() As DataTable
            ' Activator needs a public parameterless constructor, which every table class below
            ' provides.
            Return CType(Activator.CreateInstance(Me.GetType()), DataTable)
        End Function

        ''' <summary>
        ''' Values go in the order of the primary key columns. Find returns Nothing when no row
        ''' matches and throws if the number of values differs from the key's column count.
        ''' </summary>
        Protected Function FindByKey(ByVal ParamArray key() As Object) As DataRow
            Return Me.Rows.Find(key)
        End Function
    End Class

    Public Class AppointmentCategoriesDataTable
        Inherits TypedTable
        Public Sub New()
            MyBase.New("AppointmentCategories", "AppointmentCategoryID:i!,CategoryName:s")
        End Sub
        Friend Sub New(ByVal table As DataTable)
            MyBase.New(table)
        End Sub
    End Class

    Public Class AppointmentsDataTable
        Inherits TypedTable
        Public Sub New()
            ' AppointmentID is a numbered key column. OwnerID is the column that the
            ' EmployeesAppointments relation ties to Employees.EmployeeID.
            MyBase.New("Appointments", "AppointmentID:i+,OwnerID:i,CustomerID:s,AppointmentCategoryID:i,StartDate:d,EndDate:d," &
                "Subject:s,Description:s,Location:s,AppointmentLayout:s,RecurrencePattern:s")
        End Sub
        Friend Sub New(ByVal table As DataTable)
            MyBase.New(table)
        End Sub
    End Class

    Public Class CategoriesDataTable
        Inherits TypedTable
        Public Sub New()
            MyBase.New("Categories", "CategoryID:i+,CategoryName:s,Description:s,Picture:y,SmallIcon:y")
        End Sub
        Friend Sub New(ByVal table As DataTable)
            MyBase.New(table)
        End Sub
    End Class

    Public Class CountriesFlagDataTable
        Inherits TypedTable
        Public Sub New()
            ' Keyed by the country name string, with the flag held as bytes.
            MyBase.New("CountriesFlag", "Country:s!,Flag:y")
        End Sub
        Friend Sub New(ByVal table As DataTable)
            MyBase.New(table)
        End Sub
    End Class

    Public Class CustomersDataTable
        Inherits TypedTable
        Public Sub New()
            MyBase.New("Customers", "CustomerID:s!,CompanyName:s,ContactName:s,ContactTitle:s,Address:s,City:s,Region:s," &
                "PostalCode:s,Country:s,Phone:s,Fax:s")
        End Sub
        Friend Sub New(ByVal table As DataTable)
            MyBase.New(table)
        End Sub
    End Class

    Public Class EmployeesDataTable
        Inherits TypedTable
        Public Sub New()
            MyBase.New("Employees", "EmployeeID:i+,LastName:s,FirstName:s,Title:s,TitleOfCourtesy:s,BirthDate:d,HireDate:d," &
                "Address:s,City:s,Region:s,PostalCode:s,Country:s,HomePhone:s,Extension:s,Photo:y,Notes:s,ReportsTo:i")
        End Sub
        Friend Sub New(ByVal table As DataTable)
            MyBase.New(table)
        End Sub
    End Class

    Public Class Order_DetailsDataTable
        Inherits TypedTable
        Public Sub New()
            ' The composite key (OrderID, ProductID) allows one line per product in an order while
            ' constraints are enforced.
            MyBase.New("Order Details", "OrderID:i!,ProductID:i!,UnitPrice:m,Quantity:i,Discount:f")
        End Sub
        Friend Sub New(ByVal table As DataTable)
            MyBase.New(table)
        End Sub
        ''' <summary>
        ''' Arguments follow the key order, order first and then product.
        ''' </summary>
        Public Function FindByOrderIDProductID(ByVal OrderID As Integer, ByVal ProductID As Integer) As DataRow
            Return FindByKey(OrderID, ProductID)
        End Function
    End Class

    Public Class OrdersDataTable
        Inherits TypedTable
        Public Sub New()
            ' OrderID is numbered, negative in new rows. ShipVia holds the ShipperID that
            ' Shippers_Orders relates.
            MyBase.New("Orders", "OrderID:i+,CustomerID:s,EmployeeID:i,OrderDate:d,RequiredDate:d,ShippedDate:d,ShipVia:i," &
                "Freight:m,ShipName:s,ShipAddress:s,ShipCity:s,ShipRegion:s,ShipPostalCode:s,ShipCountry:s,Paid:b")
        End Sub
        Friend Sub New(ByVal table As DataTable)
            MyBase.New(table)
        End Sub
    End Class

    Public Class Product_CategoriesDataTable
        Inherits TypedTable
        Public Sub New()
            ' A pairing table whose key is both IDs, so a product sits in a category at most once.
            MyBase.New("Product_Categories", "ProductID:i!,CategoryID:i!")
        End Sub
        Friend Sub New(ByVal table As DataTable)
            MyBase.New(table)
        End Sub
        Public Function FindByProductIDCategoryID(ByVal ProductID As Integer, ByVal CategoryID As Integer) As DataRow
            Return FindByKey(ProductID, CategoryID)
        End Function
    End Class

    Public Class ProductsDataTable
        Inherits TypedTable
        Public Sub New()
            MyBase.New("Products", "ProductID:i+,ProductName:s,QuantityPerUnit:s,UnitPrice:m,UnitsInStock:i,UnitsOnOrder:i," &
                "ReorderLevel:i,Discontinued:b")
        End Sub
        Friend Sub New(ByVal table As DataTable)
            MyBase.New(table)
        End Sub
    End Class

    Public Class ShippersDataTable
        Inherits TypedTable
        Public Sub New()
            MyBase.New("Shippers", "ShipperID:i+,CompanyName:s,Phone:s,SmallIcon:y")
        End Sub
        Friend Sub New(ByVal table As DataTable)
            MyBase.New(table)
        End Sub
    End Class

    Public Class SuppliersDataTable
        Inherits TypedTable
        Public Sub New()
            MyBase.New("Suppliers", "SupplierID:i+,CompanyName:s,ContactName:s,ContactTitle:s,Address:s,City:s,Region:s," &
                "PostalCode:s,Country:s,Phone:s,Fax:s,HomePage:s")
        End Sub
        Friend Sub New(ByVal table As DataTable)
            MyBase.New(table)
        End Sub
    End Class

    Public Class EmployeeListDataTable
        Inherits TypedTable
        Public Sub New()
            ' The list tables mark their IDs with "!" rather than "+", so their rows keep the IDs
            ' read from the database.
            MyBase.New("EmployeeList", "EmployeeID:i!,Name:s,Photo:y")
        End Sub
        Friend Sub New(ByVal table As DataTable)
            MyBase.New(table)
        End Sub
    End Class

    Public Class OrdersExtendedDataTable
        Inherits TypedTable
        Public Sub New()
            MyBase.New("OrdersExtended", "OrderID:i!,CustomerID:s,CompanyName:s,EmployeeID:i,OrderDate:d,ShippedDate:d,Subtotal:m")
        End Sub
        Friend Sub New(ByVal table As DataTable)
            MyBase.New(table)
        End Sub
    End Class

    Public Class Suppliers_ProductsDataTable
        Inherits TypedTable
        Public Sub New()
            MyBase.New("Suppliers_Products", "SupplierID:i!,ProductID:i!")
        End Sub
        Friend Sub New(ByVal table As DataTable)
            MyBase.New(table)
        End Sub
        ''' <summary>
        ''' Arguments follow the key order, supplier first and then product.
        ''' </summary>
        Public Function FindBySupplierIDProductID(ByVal SupplierID As Integer, ByVal ProductID As Integer) As DataRow
            Return FindByKey(SupplierID, ProductID)
        End Function
    End Class

    Public Class SuppliersListDataTable
        Inherits TypedTable
        Public Sub New()
            MyBase.New("SuppliersList", "SupplierID:i!,CompanyName:s")
        End Sub
        Friend Sub New(ByVal table As DataTable)
            MyBase.New(table)
        End Sub
    End Class

    Public Class CustomerListDataTable
        Inherits TypedTable
        Public Sub New()
            MyBase.New("CustomerList", "CustomerID:s!,CompanyName:s")
        End Sub
        Friend Sub New(ByVal table As DataTable)
            MyBase.New(table)
        End Sub
    End Class

    Public Class ProductListDataTable
        Inherits TypedTable
        Public Sub New()
            MyBase.New("ProductList", "ProductID:i!,ProductName:s,UnitPrice:m")
        End Sub
        Friend Sub New(ByVal table As DataTable)
            MyBase.New(table)
        End Sub
    End Class

    Public Class OrderDetailsExtendedDataTable
        Inherits TypedTable
        Public Sub New()
            ' Keyed like Order Details, by order and product.
            MyBase.New("OrderDetailsExtended", "OrderID:i!,ProductID:i!,OrderDate:d,CustomerID:s,EmployeeID:i,UnitPrice:m," &
                "Quantity:i,Discount:f,ExtendedPrice:m")
        End Sub
        Friend Sub New(ByVal table As DataTable)
            MyBase.New(table)
        End Sub
    End Class

End Class
