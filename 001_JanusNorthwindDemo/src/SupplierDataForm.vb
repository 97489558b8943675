''' <summary>The supplier record form: the supplier's fields and the products it supplies.</summary>
Public Class SupplierDataForm
    Inherits DataForm

    ''' <summary>
    ''' Lists every product with a check box. It is passed to BindLinks together with the
    ''' Suppliers_Products link table.
    ''' </summary>
    Private mProducts As CheckedListBox

    ''' <summary>
    ''' The eleven Suppliers columns that the form edits.
    ''' </summary>
    Private Class SupplierFields
        Inherits DataControl

        Public Sub New()
            MyBase.New("Suppliers", New String() {"CompanyName", "ContactName", "ContactTitle", "Address", "City", "Region", "PostalCode", "Country", "Phone", "Fax", "HomePage"})
        End Sub
    End Class

    Public Sub New()
        MyBase.New()
        Me.DataMember = "Suppliers"
        Me.DataProviderTypeName = "Janus.NorthwindDemo.SuppliersDataProvider"
        Me.ClientSize = New Size(640, 340)
        Dim fields As New SupplierFields
        fields.Dock = DockStyle.Fill
        fields.AllowEdit = True
        mProducts = New CheckedListBox
        mProducts.Name = "lstProducts"
        mProducts.Dock = DockStyle.Right
        mProducts.Width = 200
        mProducts.CheckOnClick = True
        uiBackground.Controls.Add(fields)
        ' This is added after the Fill-docked fields, so the right-docked list takes its 200
        ' pixels first and the fields fill the rest.
        uiBackground.Controls.Add(mProducts)
        fields.DataSource = Me.DataSet
    End Sub

    Protected Overrides Sub StartEdition()
        ' A new supplier has no SupplierID to look up, so only an existing supplier fetches its
        ' Suppliers_Products rows before the links are bound.
        If Me.EditMode = DataFormEditMode.AddNew Then
            Me.Text = "Suppliers - New Supplier"
        Else
            Me.Text = String.Concat("Supplier - ", Me.DataRowView("CompanyName"))
            FillRelated(Me.DataSet.Suppliers_Products, "SupplierID")
        End If
        ' This runs in both modes and pairs the ProductID/ProductName product list with the
        ' Suppliers_Products rows keyed on SupplierID.
        BindLinks(mProducts, NorthwindApp.NorthwindApplication.GetProductList(), "ProductID", "ProductName", Me.DataSet.Suppliers_Products, "SupplierID")
    End Sub
End Class
