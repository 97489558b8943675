''' <summary>The order record form: the order's fields, its customer, employee and shipper chosen from their lists, and its lines.</summary>
Public Class OrderDataForm
    Inherits DataForm

    Private mLookups As TableLayoutPanel
    Private mLines As DataGridView
    Private mBlankLine As DataRow

    Private Class OrderFields
        Inherits DataControl

        Public Sub New()
            MyBase.New("Orders", New String() {"OrderDate", "RequiredDate", "ShippedDate", "Freight", "ShipName", "ShipAddress", "ShipCity", "ShipRegion", "ShipPostalCode", "ShipCountry"})
        End Sub
    End Class

    Public Sub New()
        MyBase.New()
        Me.DataMember = "Orders"
        Me.DataProviderTypeName = "Janus.NorthwindDemo.OrdersDataProvider"
        Me.ClientSize = New Size(760, 380)
        Dim fields As New OrderFields
        fields.Dock = DockStyle.Left
        fields.Width = 300
        fields.AllowEdit = True
        mLookups = New TableLayoutPanel
        mLookups.Dock = DockStyle.Top
        mLookups.Height = 112
        mLookups.ColumnCount = 2
        mLookups.ColumnStyles.Add(New ColumnStyle(SizeType.AutoSize))
        mLookups.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100))
        mLines = New DataGridView
        mLines.Name = "gridLines"
        mLines.Dock = DockStyle.Fill
        mLines.AutoGenerateColumns = False
        uiBackground.Controls.Add(mLines)
        uiBackground.Controls.Add(mLookups)
        uiBackground.Controls.Add(fields)
        fields.DataSource = Me.DataSet
    End Sub

    Protected Overrides Sub StartEdition()
        AddLookup("Customer:", "CustomerID", NorthwindApp.NorthwindApplication.GetCustomersList(), "CustomerID", "CompanyName")
        AddLookup("Employee:", "EmployeeID", NorthwindApp.NorthwindApplication.GetEmployeeList(), "EmployeeID", "Name")
        AddLookup("Ship Via:", "ShipVia", NorthwindApp.NorthwindApplication.GetShippersList(), "ShipperID", "CompanyName")
        Dim paid As New CheckBox
        paid.Name = "Paid"
        paid.Text = "Paid"
        paid.DataBindings.Add("Checked", Me.DataSet, "Orders.Paid", True)
        mLookups.Controls.Add(New Label())
        mLookups.Controls.Add(paid)
        If Me.EditMode = DataFormEditMode.AddNew Then
            Me.Text = "Orders - New Order"
        Else
            Me.Text = String.Concat("Order - ", Me.DataRowView("OrderID"))
            FillRelated(Me.DataSet.Order_Details, "OrderID")
        End If
        ' New lines belong to this order and start from the database's defaults.
        Dim lines As NorthwindData.Order_DetailsDataTable = Me.DataSet.Order_Details
        lines.Columns("OrderID").DefaultValue = Me.DataRowView("OrderID")
        lines.Columns("UnitPrice").DefaultValue = 0D
        lines.Columns("Quantity").DefaultValue = 1
        lines.Columns("Discount").DefaultValue = 0.0F
        Dim product As New DataGridViewComboBoxColumn
        product.CellTemplate = New ProductCell
        product.HeaderText = "Product"
        product.DataPropertyName = "ProductID"
        product.DataSource = NorthwindApp.NorthwindApplication.GetProductList()
        product.ValueMember = "ProductID"
        product.DisplayMember = "ProductName"
        product.Width = 200
        mLines.Columns.Add(product)
        For Each column As String In New String() {"UnitPrice", "Quantity", "Discount"}
            mLines.Columns.Add(column, column)
            mLines.Columns(column).DataPropertyName = column
        Next
        ' Mono's grid ends or drops the row it adds to a bound list while adding it, so the form keeps a blank line at the end itself.
        mLines.AllowUserToAddRows = False
        mLines.DataSource = lines
        AddBlankLine()
        AddHandler lines.ColumnChanged, AddressOf Lines_ColumnChanged
        AddHandler mLines.Enter, AddressOf AddBlankLine
        AddHandler mLines.CellFormatting, AddressOf Lines_CellFormatting
    End Sub

    ' The blank line has no product yet, so the lines' key and its rule wait until the order is saved.
    Private Sub AddBlankLine()
        If mBlankLine IsNot Nothing Then Return
        Dim lines As DataTable = Me.DataSet.Order_Details
        lines.PrimaryKey = Nothing
        lines.Columns("ProductID").AllowDBNull = True
        mBlankLine = lines.NewRow()
        lines.Rows.Add(mBlankLine)
    End Sub

    ' A product chosen in the blank line makes it a line, and a new blank line follows.
    Private Sub Lines_ColumnChanged(ByVal sender As Object, ByVal e As DataColumnChangeEventArgs)
        If e.Row Is mBlankLine AndAlso Not e.Row.IsNull("ProductID") Then
            mBlankLine = Nothing
            AddBlankLine()
        End If
    End Sub

    ' OK ends the edit of the current line and drops the blank line if untouched; the key then refuses a line without a product, or a product twice.
    Protected Overrides Sub EndEdition()
        Dim lines As DataTable = Me.DataSet.Order_Details
        Me.BindingContext(lines).EndCurrentEdit()
        If mBlankLine IsNot Nothing AndAlso IsBlank(mBlankLine) Then
            lines.Rows.Remove(mBlankLine)
            mBlankLine = Nothing
        End If
        lines.PrimaryKey = New DataColumn() {lines.Columns("OrderID"), lines.Columns("ProductID")}
    End Sub

    Private Shared Function IsBlank(ByVal line As DataRow) As Boolean
        For Each column As DataColumn In line.Table.Columns
            If Not Object.Equals(line(column), column.DefaultValue) Then Return False
        Next
        Return True
    End Function

    ' The product column shows the product's name for its ID.
    Private Sub Lines_CellFormatting(ByVal sender As Object, ByVal e As DataGridViewCellFormattingEventArgs)
        If e.ColumnIndex <> 0 OrElse Not TypeOf e.Value Is Integer Then Return
        Dim product As DataRow = NorthwindApp.NorthwindApplication.GetProductList().Rows.Find(e.Value)
        If product IsNot Nothing Then
            e.Value = product("ProductName")
            e.FormattingApplied = True
        End If
    End Sub

    ' Mono's combo cell neither opens on the line's product nor reads the chosen one back: it would take the shown name for the ID.
    Private Class ProductCell
        Inherits DataGridViewComboBoxCell

        Public Overrides Sub InitializeEditingControl(ByVal rowIndex As Integer, ByVal initialFormattedValue As Object, ByVal dataGridViewCellStyle As DataGridViewCellStyle)
            MyBase.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle)
            Dim box As ComboBox = CType(Me.DataGridView.EditingControl, ComboBox)
            If TypeOf Me.Value Is Integer Then box.SelectedValue = Me.Value Else box.SelectedIndex = -1
        End Sub

        Public Overrides Function ParseFormattedValue(ByVal formattedValue As Object, ByVal cellStyle As DataGridViewCellStyle, ByVal formattedValueTypeConverter As System.ComponentModel.TypeConverter, ByVal valueTypeConverter As System.ComponentModel.TypeConverter) As Object
            Return If(CType(Me.DataGridView.EditingControl, ComboBox).SelectedValue, DBNull.Value)
        End Function
    End Class

    Private Sub AddLookup(ByVal caption As String, ByVal column As String, ByVal list As DataTable, ByVal valueMember As String, ByVal displayMember As String)
        Dim label As New Label
        label.Text = caption
        label.AutoSize = True
        label.Anchor = AnchorStyles.Left
        Dim box As New ComboBox
        box.Name = column
        box.Dock = DockStyle.Fill
        box.DropDownStyle = ComboBoxStyle.DropDownList
        mLookups.Controls.Add(label)
        mLookups.Controls.Add(box)
        box.DisplayMember = displayMember
        box.ValueMember = valueMember
        box.DataSource = list
        box.DataBindings.Add("SelectedValue", Me.DataSet, "Orders." & column, True, DataSourceUpdateMode.OnPropertyChanged)
    End Sub
End Class
