Option Strict Off
Option Explicit On

'''<summary>
'''Represents a strongly typed in-memory cache of data.
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "2.0.0.0"),  _
 Global.System.Serializable(),  _
 Global.System.ComponentModel.DesignerCategoryAttribute("code"),  _
 Global.System.ComponentModel.ToolboxItem(true),  _
 Global.System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedDataSetSchema"),  _
 Global.System.Xml.Serialization.XmlRootAttribute("NorthwindData"),  _
 Global.System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")>  _
Partial Public Class NorthwindData
    Inherits Global.System.Data.DataSet
    
    Private tableAppointmentCategories As AppointmentCategoriesDataTable
    
    Private tableAppointments As AppointmentsDataTable
    
    Private tableCategories As CategoriesDataTable
    
    Private tableCountriesFlag As CountriesFlagDataTable
    
    Private tableCustomers As CustomersDataTable
    
    Private tableEmployees As EmployeesDataTable
    
    Private tableOrder_Details As Order_DetailsDataTable
    
    Private tableOrders As OrdersDataTable
    
    Private tableProduct_Categories As Product_CategoriesDataTable
    
    Private tableProducts As ProductsDataTable
    
    Private tableShippers As ShippersDataTable
    
    Private tableSuppliers As SuppliersDataTable
    
    Private tableEmployeeList As EmployeeListDataTable
    
    Private tableOrdersExtended As OrdersExtendedDataTable
    
    Private tableSuppliers_Products As Suppliers_ProductsDataTable
    
    Private tableSuppliersList As SuppliersListDataTable
    
    Private tableCustomerList As CustomerListDataTable
    
    Private tableProductList As ProductListDataTable
    
    Private tableOrderDetailsExtended As OrderDetailsExtendedDataTable
    
    Private relationAppointmentCategoriesAppointments As Global.System.Data.DataRelation
    
    Private relationCustomersAppointments As Global.System.Data.DataRelation
    
    Private relationEmployeesAppointments As Global.System.Data.DataRelation
    
    Private relationOrders_OrderDetails As Global.System.Data.DataRelation
    
    Private relationProductsProduct_Categories As Global.System.Data.DataRelation
    
    Private relationCategoriesProduct_Categories As Global.System.Data.DataRelation
    
    Private relationCustomers_Orders As Global.System.Data.DataRelation
    
    Private relationEmployees_Orders As Global.System.Data.DataRelation
    
    Private relationShippers_Orders As Global.System.Data.DataRelation
    
    Private relationProducts_OrderDetails As Global.System.Data.DataRelation
    
    Private relationProductsSuppliers_Products As Global.System.Data.DataRelation
    
    Private relationSuppliersSuppliers_Products As Global.System.Data.DataRelation
    
    Private relationSuppliersSuppliers_Products1 As Global.System.Data.DataRelation
    
    Private relationCustomersAppointments1 As Global.System.Data.DataRelation
    
    Private relationProductsProduct_Categories1 As Global.System.Data.DataRelation
    
    Private relationProductsSuppliers_Products1 As Global.System.Data.DataRelation
    
    Private relationOrderDetails_ProductCategories As Global.System.Data.DataRelation
    
    Private _schemaSerializationMode As Global.System.Data.SchemaSerializationMode = Global.System.Data.SchemaSerializationMode.IncludeSchema
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Public Sub New()
        MyBase.New
        Me.BeginInit
        Me.InitClass
        Dim schemaChangedHandler As Global.System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler MyBase.Relations.CollectionChanged, schemaChangedHandler
        Me.EndInit
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context, false)
        If (Me.IsBinarySerialized(info, context) = true) Then
            Me.InitVars(false)
            Dim schemaChangedHandler1 As Global.System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
            AddHandler Me.Tables.CollectionChanged, schemaChangedHandler1
            AddHandler Me.Relations.CollectionChanged, schemaChangedHandler1
            Return
        End If
        Dim strSchema As String = CType(info.GetValue("XmlSchema", GetType(String)),String)
        If (Me.DetermineSchemaSerializationMode(info, context) = Global.System.Data.SchemaSerializationMode.IncludeSchema) Then
            Dim ds As Global.System.Data.DataSet = New Global.System.Data.DataSet()
            ds.ReadXmlSchema(New Global.System.Xml.XmlTextReader(New Global.System.IO.StringReader(strSchema)))
            If (Not (ds.Tables("AppointmentCategories")) Is Nothing) Then
                MyBase.Tables.Add(New AppointmentCategoriesDataTable(ds.Tables("AppointmentCategories")))
            End If
            If (Not (ds.Tables("Appointments")) Is Nothing) Then
                MyBase.Tables.Add(New AppointmentsDataTable(ds.Tables("Appointments")))
            End If
            If (Not (ds.Tables("Categories")) Is Nothing) Then
                MyBase.Tables.Add(New CategoriesDataTable(ds.Tables("Categories")))
            End If
            If (Not (ds.Tables("CountriesFlag")) Is Nothing) Then
                MyBase.Tables.Add(New CountriesFlagDataTable(ds.Tables("CountriesFlag")))
            End If
            If (Not (ds.Tables("Customers")) Is Nothing) Then
                MyBase.Tables.Add(New CustomersDataTable(ds.Tables("Customers")))
            End If
            If (Not (ds.Tables("Employees")) Is Nothing) Then
                MyBase.Tables.Add(New EmployeesDataTable(ds.Tables("Employees")))
            End If
            If (Not (ds.Tables("Order Details")) Is Nothing) Then
                MyBase.Tables.Add(New Order_DetailsDataTable(ds.Tables("Order Details")))
            End If
            If (Not (ds.Tables("Orders")) Is Nothing) Then
                MyBase.Tables.Add(New OrdersDataTable(ds.Tables("Orders")))
            End If
            If (Not (ds.Tables("Product_Categories")) Is Nothing) Then
                MyBase.Tables.Add(New Product_CategoriesDataTable(ds.Tables("Product_Categories")))
            End If
            If (Not (ds.Tables("Products")) Is Nothing) Then
                MyBase.Tables.Add(New ProductsDataTable(ds.Tables("Products")))
            End If
            If (Not (ds.Tables("Shippers")) Is Nothing) Then
                MyBase.Tables.Add(New ShippersDataTable(ds.Tables("Shippers")))
            End If
            If (Not (ds.Tables("Suppliers")) Is Nothing) Then
                MyBase.Tables.Add(New SuppliersDataTable(ds.Tables("Suppliers")))
            End If
            If (Not (ds.Tables("EmployeeList")) Is Nothing) Then
                MyBase.Tables.Add(New EmployeeListDataTable(ds.Tables("EmployeeList")))
            End If
            If (Not (ds.Tables("OrdersExtended")) Is Nothing) Then
                MyBase.Tables.Add(New OrdersExtendedDataTable(ds.Tables("OrdersExtended")))
            End If
            If (Not (ds.Tables("Suppliers_Products")) Is Nothing) Then
                MyBase.Tables.Add(New Suppliers_ProductsDataTable(ds.Tables("Suppliers_Products")))
            End If
            If (Not (ds.Tables("SuppliersList")) Is Nothing) Then
                MyBase.Tables.Add(New SuppliersListDataTable(ds.Tables("SuppliersList")))
            End If
            If (Not (ds.Tables("CustomerList")) Is Nothing) Then
                MyBase.Tables.Add(New CustomerListDataTable(ds.Tables("CustomerList")))
            End If
            If (Not (ds.Tables("ProductList")) Is Nothing) Then
                MyBase.Tables.Add(New ProductListDataTable(ds.Tables("ProductList")))
            End If
            If (Not (ds.Tables("OrderDetailsExtended")) Is Nothing) Then
                MyBase.Tables.Add(New OrderDetailsExtendedDataTable(ds.Tables("OrderDetailsExtended")))
            End If
            Me.DataSetName = ds.DataSetName
            Me.Prefix = ds.Prefix
            Me.Namespace = ds.Namespace
            Me.Locale = ds.Locale
            Me.CaseSensitive = ds.CaseSensitive
            Me.EnforceConstraints = ds.EnforceConstraints
            Me.Merge(ds, false, Global.System.Data.MissingSchemaAction.Add)
            Me.InitVars
        Else
            Me.ReadXmlSchema(New Global.System.Xml.XmlTextReader(New Global.System.IO.StringReader(strSchema)))
        End If
        Me.GetSerializationData(info, context)
        Dim schemaChangedHandler As Global.System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler Me.Relations.CollectionChanged, schemaChangedHandler
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property AppointmentCategories() As AppointmentCategoriesDataTable
        Get
            Return Me.tableAppointmentCategories
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property Appointments() As AppointmentsDataTable
        Get
            Return Me.tableAppointments
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property Categories() As CategoriesDataTable
        Get
            Return Me.tableCategories
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property CountriesFlag() As CountriesFlagDataTable
        Get
            Return Me.tableCountriesFlag
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property Customers() As CustomersDataTable
        Get
            Return Me.tableCustomers
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property Employees() As EmployeesDataTable
        Get
            Return Me.tableEmployees
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property Order_Details() As Order_DetailsDataTable
        Get
            Return Me.tableOrder_Details
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property Orders() As OrdersDataTable
        Get
            Return Me.tableOrders
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property Product_Categories() As Product_CategoriesDataTable
        Get
            Return Me.tableProduct_Categories
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property Products() As ProductsDataTable
        Get
            Return Me.tableProducts
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property Shippers() As ShippersDataTable
        Get
            Return Me.tableShippers
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property Suppliers() As SuppliersDataTable
        Get
            Return Me.tableSuppliers
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property EmployeeList() As EmployeeListDataTable
        Get
            Return Me.tableEmployeeList
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property OrdersExtended() As OrdersExtendedDataTable
        Get
            Return Me.tableOrdersExtended
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property Suppliers_Products() As Suppliers_ProductsDataTable
        Get
            Return Me.tableSuppliers_Products
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property SuppliersList() As SuppliersListDataTable
        Get
            Return Me.tableSuppliersList
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property CustomerList() As CustomerListDataTable
        Get
            Return Me.tableCustomerList
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property ProductList() As ProductListDataTable
        Get
            Return Me.tableProductList
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property OrderDetailsExtended() As OrderDetailsExtendedDataTable
        Get
            Return Me.tableOrderDetailsExtended
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.ComponentModel.BrowsableAttribute(true),  _
     Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Visible)>  _
    Public Overrides Property SchemaSerializationMode() As Global.System.Data.SchemaSerializationMode
        Get
            Return Me._schemaSerializationMode
        End Get
        Set
            Me._schemaSerializationMode = value
        End Set
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden)>  _
    Public Shadows ReadOnly Property Tables() As Global.System.Data.DataTableCollection
        Get
            Return MyBase.Tables
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden)>  _
    Public Shadows ReadOnly Property Relations() As Global.System.Data.DataRelationCollection
        Get
            Return MyBase.Relations
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Protected Overrides Sub InitializeDerivedDataSet()
        Me.BeginInit
        Me.InitClass
        Me.EndInit
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Public Overrides Function Clone() As Global.System.Data.DataSet
        Dim cln As NorthwindData = CType(MyBase.Clone,NorthwindData)
        cln.InitVars
        cln.SchemaSerializationMode = Me.SchemaSerializationMode
        Return cln
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Protected Overrides Function ShouldSerializeTables() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Protected Overrides Function ShouldSerializeRelations() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Protected Overrides Sub ReadXmlSerializable(ByVal reader As Global.System.Xml.XmlReader)
        If (Me.DetermineSchemaSerializationMode(reader) = Global.System.Data.SchemaSerializationMode.IncludeSchema) Then
            Me.Reset
            Dim ds As Global.System.Data.DataSet = New Global.System.Data.DataSet()
            ds.ReadXml(reader)
            If (Not (ds.Tables("AppointmentCategories")) Is Nothing) Then
                MyBase.Tables.Add(New AppointmentCategoriesDataTable(ds.Tables("AppointmentCategories")))
            End If
            If (Not (ds.Tables("Appointments")) Is Nothing) Then
                MyBase.Tables.Add(New AppointmentsDataTable(ds.Tables("Appointments")))
            End If
            If (Not (ds.Tables("Categories")) Is Nothing) Then
                MyBase.Tables.Add(New CategoriesDataTable(ds.Tables("Categories")))
            End If
            If (Not (ds.Tables("CountriesFlag")) Is Nothing) Then
                MyBase.Tables.Add(New CountriesFlagDataTable(ds.Tables("CountriesFlag")))
            End If
            If (Not (ds.Tables("Customers")) Is Nothing) Then
                MyBase.Tables.Add(New CustomersDataTable(ds.Tables("Customers")))
            End If
            If (Not (ds.Tables("Employees")) Is Nothing) Then
                MyBase.Tables.Add(New EmployeesDataTable(ds.Tables("Employees")))
            End If
            If (Not (ds.Tables("Order Details")) Is Nothing) Then
                MyBase.Tables.Add(New Order_DetailsDataTable(ds.Tables("Order Details")))
            End If
            If (Not (ds.Tables("Orders")) Is Nothing) Then
                MyBase.Tables.Add(New OrdersDataTable(ds.Tables("Orders")))
            End If
            If (Not (ds.Tables("Product_Categories")) Is Nothing) Then
                MyBase.Tables.Add(New Product_CategoriesDataTable(ds.Tables("Product_Categories")))
            End If
            If (Not (ds.Tables("Products")) Is Nothing) Then
                MyBase.Tables.Add(New ProductsDataTable(ds.Tables("Products")))
            End If
            If (Not (ds.Tables("Shippers")) Is Nothing) Then
                MyBase.Tables.Add(New ShippersDataTable(ds.Tables("Shippers")))
            End If
            If (Not (ds.Tables("Suppliers")) Is Nothing) Then
                MyBase.Tables.Add(New SuppliersDataTable(ds.Tables("Suppliers")))
            End If
            If (Not (ds.Tables("EmployeeList")) Is Nothing) Then
                MyBase.Tables.Add(New EmployeeListDataTable(ds.Tables("EmployeeList")))
            End If
            If (Not (ds.Tables("OrdersExtended")) Is Nothing) Then
                MyBase.Tables.Add(New OrdersExtendedDataTable(ds.Tables("OrdersExtended")))
            End If
            If (Not (ds.Tables("Suppliers_Products")) Is Nothing) Then
                MyBase.Tables.Add(New Suppliers_ProductsDataTable(ds.Tables("Suppliers_Products")))
            End If
            If (Not (ds.Tables("SuppliersList")) Is Nothing) Then
                MyBase.Tables.Add(New SuppliersListDataTable(ds.Tables("SuppliersList")))
            End If
            If (Not (ds.Tables("CustomerList")) Is Nothing) Then
                MyBase.Tables.Add(New CustomerListDataTable(ds.Tables("CustomerList")))
            End If
            If (Not (ds.Tables("ProductList")) Is Nothing) Then
                MyBase.Tables.Add(New ProductListDataTable(ds.Tables("ProductList")))
            End If
            If (Not (ds.Tables("OrderDetailsExtended")) Is Nothing) Then
                MyBase.Tables.Add(New OrderDetailsExtendedDataTable(ds.Tables("OrderDetailsExtended")))
            End If
            Me.DataSetName = ds.DataSetName
            Me.Prefix = ds.Prefix
            Me.Namespace = ds.Namespace
            Me.Locale = ds.Locale
            Me.CaseSensitive = ds.CaseSensitive
            Me.EnforceConstraints = ds.EnforceConstraints
            Me.Merge(ds, false, Global.System.Data.MissingSchemaAction.Add)
            Me.InitVars
        Else
            Me.ReadXml(reader)
            Me.InitVars
        End If
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Protected Overrides Function GetSchemaSerializable() As Global.System.Xml.Schema.XmlSchema
        Dim stream As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
        Me.WriteXmlSchema(New Global.System.Xml.XmlTextWriter(stream, Nothing))
        stream.Position = 0
        Return Global.System.Xml.Schema.XmlSchema.Read(New Global.System.Xml.XmlTextReader(stream), Nothing)
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Friend Overloads Sub InitVars()
        Me.InitVars(true)
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Friend Overloads Sub InitVars(ByVal initTable As Boolean)
        Me.tableAppointmentCategories = CType(MyBase.Tables("AppointmentCategories"),AppointmentCategoriesDataTable)
        If (initTable = true) Then
            If (Not (Me.tableAppointmentCategories) Is Nothing) Then
                Me.tableAppointmentCategories.InitVars
            End If
        End If
        Me.tableAppointments = CType(MyBase.Tables("Appointments"),AppointmentsDataTable)
        If (initTable = true) Then
            If (Not (Me.tableAppointments) Is Nothing) Then
                Me.tableAppointments.InitVars
            End If
        End If
        Me.tableCategories = CType(MyBase.Tables("Categories"),CategoriesDataTable)
        If (initTable = true) Then
            If (Not (Me.tableCategories) Is Nothing) Then
                Me.tableCategories.InitVars
            End If
        End If
        Me.tableCountriesFlag = CType(MyBase.Tables("CountriesFlag"),CountriesFlagDataTable)
        If (initTable = true) Then
            If (Not (Me.tableCountriesFlag) Is Nothing) Then
                Me.tableCountriesFlag.InitVars
            End If
        End If
        Me.tableCustomers = CType(MyBase.Tables("Customers"),CustomersDataTable)
        If (initTable = true) Then
            If (Not (Me.tableCustomers) Is Nothing) Then
                Me.tableCustomers.InitVars
            End If
        End If
        Me.tableEmployees = CType(MyBase.Tables("Employees"),EmployeesDataTable)
        If (initTable = true) Then
            If (Not (Me.tableEmployees) Is Nothing) Then
                Me.tableEmployees.InitVars
            End If
        End If
        Me.tableOrder_Details = CType(MyBase.Tables("Order Details"),Order_DetailsDataTable)
        If (initTable = true) Then
            If (Not (Me.tableOrder_Details) Is Nothing) Then
                Me.tableOrder_Details.InitVars
            End If
        End If
        Me.tableOrders = CType(MyBase.Tables("Orders"),OrdersDataTable)
        If (initTable = true) Then
            If (Not (Me.tableOrders) Is Nothing) Then
                Me.tableOrders.InitVars
            End If
        End If
        Me.tableProduct_Categories = CType(MyBase.Tables("Product_Categories"),Product_CategoriesDataTable)
        If (initTable = true) Then
            If (Not (Me.tableProduct_Categories) Is Nothing) Then
                Me.tableProduct_Categories.InitVars
            End If
        End If
        Me.tableProducts = CType(MyBase.Tables("Products"),ProductsDataTable)
        If (initTable = true) Then
            If (Not (Me.tableProducts) Is Nothing) Then
                Me.tableProducts.InitVars
            End If
        End If
        Me.tableShippers = CType(MyBase.Tables("Shippers"),ShippersDataTable)
        If (initTable = true) Then
            If (Not (Me.tableShippers) Is Nothing) Then
                Me.tableShippers.InitVars
            End If
        End If
        Me.tableSuppliers = CType(MyBase.Tables("Suppliers"),SuppliersDataTable)
        If (initTable = true) Then
            If (Not (Me.tableSuppliers) Is Nothing) Then
                Me.tableSuppliers.InitVars
            End If
        End If
        Me.tableEmployeeList = CType(MyBase.Tables("EmployeeList"),EmployeeListDataTable)
        If (initTable = true) Then
            If (Not (Me.tableEmployeeList) Is Nothing) Then
                Me.tableEmployeeList.InitVars
            End If
        End If
        Me.tableOrdersExtended = CType(MyBase.Tables("OrdersExtended"),OrdersExtendedDataTable)
        If (initTable = true) Then
            If (Not (Me.tableOrdersExtended) Is Nothing) Then
                Me.tableOrdersExtended.InitVars
            End If
        End If
        Me.tableSuppliers_Products = CType(MyBase.Tables("Suppliers_Products"),Suppliers_ProductsDataTable)
        If (initTable = true) Then
            If (Not (Me.tableSuppliers_Products) Is Nothing) Then
                Me.tableSuppliers_Products.InitVars
            End If
        End If
        Me.tableSuppliersList = CType(MyBase.Tables("SuppliersList"),SuppliersListDataTable)
        If (initTable = true) Then
            If (Not (Me.tableSuppliersList) Is Nothing) Then
                Me.tableSuppliersList.InitVars
            End If
        End If
        Me.tableCustomerList = CType(MyBase.Tables("CustomerList"),CustomerListDataTable)
        If (initTable = true) Then
            If (Not (Me.tableCustomerList) Is Nothing) Then
                Me.tableCustomerList.InitVars
            End If
        End If
        Me.tableProductList = CType(MyBase.Tables("ProductList"),ProductListDataTable)
        If (initTable = true) Then
            If (Not (Me.tableProductList) Is Nothing) Then
                Me.tableProductList.InitVars
            End If
        End If
        Me.tableOrderDetailsExtended = CType(MyBase.Tables("OrderDetailsExtended"),OrderDetailsExtendedDataTable)
        If (initTable = true) Then
            If (Not (Me.tableOrderDetailsExtended) Is Nothing) Then
                Me.tableOrderDetailsExtended.InitVars
            End If
        End If
        Me.relationAppointmentCategoriesAppointments = Me.Relations("AppointmentCategoriesAppointments")
        Me.relationCustomersAppointments = Me.Relations("CustomersAppointments")
        Me.relationEmployeesAppointments = Me.Relations("EmployeesAppointments")
        Me.relationOrders_OrderDetails = Me.Relations("Orders_OrderDetails")
        Me.relationProductsProduct_Categories = Me.Relations("ProductsProduct_Categories")
        Me.relationCategoriesProduct_Categories = Me.Relations("CategoriesProduct_Categories")
        Me.relationCustomers_Orders = Me.Relations("Customers_Orders")
        Me.relationEmployees_Orders = Me.Relations("Employees_Orders")
        Me.relationShippers_Orders = Me.Relations("Shippers_Orders")
        Me.relationProducts_OrderDetails = Me.Relations("Products_OrderDetails")
        Me.relationProductsSuppliers_Products = Me.Relations("ProductsSuppliers_Products")
        Me.relationSuppliersSuppliers_Products = Me.Relations("SuppliersSuppliers_Products")
        Me.relationSuppliersSuppliers_Products1 = Me.Relations("SuppliersSuppliers_Products1")
        Me.relationCustomersAppointments1 = Me.Relations("CustomersAppointments1")
        Me.relationProductsProduct_Categories1 = Me.Relations("ProductsProduct_Categories1")
        Me.relationProductsSuppliers_Products1 = Me.Relations("ProductsSuppliers_Products1")
        Me.relationOrderDetails_ProductCategories = Me.Relations("OrderDetails_ProductCategories")
    End Sub
    
End Class
