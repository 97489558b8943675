<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProductDataForm
    Inherits DataForm

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents UiTabPage1 As Janus.Windows.UI.Tab.UITabPage
    Friend WithEvents jsgProducts As Janus.Windows.GridEX.GridEX
    Friend WithEvents ProductDataControl1 As Janus.NorthwindDemo.ProductDataControl
    Friend WithEvents lstCategories As System.Windows.Forms.CheckedListBox
    Friend WithEvents lstSuppliers As System.Windows.Forms.CheckedListBox

    Friend WithEvents uiTab1 As Janus.Windows.UI.Tab.UITab
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents tabOrders As Janus.Windows.UI.Tab.UITabPage
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents dsNorthwind As Janus.NorthwindDemo.NorthwindData
    Friend WithEvents Product_CategoriesTableAdapter1 As Janus.NorthwindDemo.NorthwindDataTableAdapters.Product_CategoriesTableAdapter
    Friend WithEvents Suppliers_ProductsTableAdapter1 As Janus.NorthwindDemo.NorthwindDataTableAdapters.Suppliers_ProductsTableAdapter
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim GridEXLayout1 As Janus.Windows.GridEX.GridEXLayout = New Janus.Windows.GridEX.GridEXLayout()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ProductDataForm))
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ProductDataControl1 = New Janus.NorthwindDemo.ProductDataControl()
        Me.lstCategories = New System.Windows.Forms.CheckedListBox()
        Me.lstSuppliers = New System.Windows.Forms.CheckedListBox()
        Me.uiTab1 = New Janus.Windows.UI.Tab.UITab()
        Me.UiTabPage1 = New Janus.Windows.UI.Tab.UITabPage()
        Me.tabOrders = New Janus.Windows.UI.Tab.UITabPage()
        Me.jsgProducts = New Janus.Windows.GridEX.GridEX()
        Me.dsNorthwind = New Janus.NorthwindDemo.NorthwindData()
        Me.Product_CategoriesTableAdapter1 = New Janus.NorthwindDemo.NorthwindDataTableAdapters.Product_CategoriesTableAdapter()
        Me.Suppliers_ProductsTableAdapter1 = New Janus.NorthwindDemo.NorthwindDataTableAdapters.Suppliers_ProductsTableAdapter()
        CType(Me.ButtonFrame, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ButtonFrame.SuspendLayout()
        CType(Me.uiBackground, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.uiBackground.SuspendLayout()
        CType(Me.uiTab1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.uiTab1.SuspendLayout()
        Me.UiTabPage1.SuspendLayout()
        Me.tabOrders.SuspendLayout()
        CType(Me.jsgProducts, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dsNorthwind, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ButtonFrame
        '
        Me.ButtonFrame.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonFrame.Location = New System.Drawing.Point(0, 299)
        '
        'btnDelete
        '
        Me.btnDelete.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'btnOK
        '
        Me.btnOK.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'btnCancel
        '
        Me.btnCancel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'uiBackground
        '
        Me.uiBackground.Controls.Add(Me.uiTab1)
        Me.uiBackground.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.uiBackground.Size = New System.Drawing.Size(554, 299)
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "")
        '
        'ProductDataControl1
        '
        Me.ProductDataControl1.AllowEdit = True
        Me.ProductDataControl1.DataSource = Nothing
        Me.ProductDataControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ProductDataControl1.IsAddNew = False
        Me.ProductDataControl1.Location = New System.Drawing.Point(0, 0)
        Me.ProductDataControl1.Name = "ProductDataControl1"
        Me.ProductDataControl1.Size = New System.Drawing.Size(552, 277)
        Me.ProductDataControl1.TabIndex = 0
        Me.ProductDataControl1.UseTabBackground = True
        '
        'lstCategories
        '
        Me.lstCategories.CheckOnClick = True
        Me.lstCategories.Dock = System.Windows.Forms.DockStyle.Right
        Me.lstCategories.Name = "lstCategories"
        Me.lstCategories.Size = New System.Drawing.Size(120, 277)
        '
        'lstSuppliers
        '
        Me.lstSuppliers.CheckOnClick = True
        Me.lstSuppliers.Dock = System.Windows.Forms.DockStyle.Right
        Me.lstSuppliers.Name = "lstSuppliers"
        Me.lstSuppliers.Size = New System.Drawing.Size(160, 277)
        '
        'uiTab1
        '
        Me.uiTab1.BackColor = System.Drawing.Color.Transparent
        Me.uiTab1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.uiTab1.Location = New System.Drawing.Point(0, 0)
        Me.uiTab1.Name = "uiTab1"
        Me.uiTab1.Size = New System.Drawing.Size(554, 299)
        Me.uiTab1.TabIndex = 28
        Me.uiTab1.TabPages.AddRange(New Janus.Windows.UI.Tab.UITabPage() {Me.UiTabPage1, Me.tabOrders})
        Me.uiTab1.VisualStyle = Janus.Windows.UI.Tab.TabVisualStyle.Office2003
        '
        'UiTabPage1
        '
        Me.UiTabPage1.Controls.Add(Me.ProductDataControl1)
        Me.UiTabPage1.Controls.Add(Me.lstCategories)
        Me.UiTabPage1.Controls.Add(Me.lstSuppliers)
        Me.UiTabPage1.Location = New System.Drawing.Point(1, 21)
        Me.UiTabPage1.Name = "UiTabPage1"
        Me.UiTabPage1.Size = New System.Drawing.Size(552, 277)
        Me.UiTabPage1.TabStop = True
        Me.UiTabPage1.Text = "Product Info"
        '
        'tabOrders
        '
        Me.tabOrders.Controls.Add(Me.jsgProducts)
        Me.tabOrders.Location = New System.Drawing.Point(1, 21)
        Me.tabOrders.Name = "tabOrders"
        Me.tabOrders.Padding = New System.Windows.Forms.Padding(8)
        Me.tabOrders.Size = New System.Drawing.Size(552, 277)
        Me.tabOrders.TabStop = True
        Me.tabOrders.Text = "Products Ordered"
        '
        'jsgProducts
        '
        Me.jsgProducts.AllowEdit = Janus.Windows.GridEX.InheritableBoolean.[False]
        Me.jsgProducts.Cursor = System.Windows.Forms.Cursors.Default
        Me.jsgProducts.DataMember = "OrderDetailsExtended"
        Me.jsgProducts.DataSource = Me.DataSet
        GridEXLayout1.LayoutString = resources.GetString("gridEXLayout1.LayoutString")
        Me.jsgProducts.DesignTimeLayout = GridEXLayout1
        Me.jsgProducts.Dock = System.Windows.Forms.DockStyle.Fill
        Me.jsgProducts.EditorsControlStyle.ButtonAppearance = Janus.Windows.GridEX.ButtonAppearance.Regular
        Me.jsgProducts.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.jsgProducts.GroupMode = Janus.Windows.GridEX.GroupMode.[Disabled]
        Me.jsgProducts.GroupTotals = Janus.Windows.GridEX.GroupTotals.Auto
        Me.jsgProducts.ImageList = Me.ImageList1
        Me.jsgProducts.Location = New System.Drawing.Point(8, 8)
        Me.jsgProducts.Name = "jsgProducts"
        Me.jsgProducts.SaveSettings = False
        Me.jsgProducts.ScrollBarWidth = 17
        Me.jsgProducts.Size = New System.Drawing.Size(536, 261)
        Me.jsgProducts.TabIndex = 1
        Me.jsgProducts.TotalRow = Janus.Windows.GridEX.InheritableBoolean.[True]
        Me.jsgProducts.TotalRowFormatStyle.FontBold = Janus.Windows.GridEX.TriState.[False]
        Me.jsgProducts.TotalRowPosition = Janus.Windows.GridEX.TotalRowPosition.BottomFixed
        Me.jsgProducts.VisualStyle = Janus.Windows.GridEX.VisualStyle.Office2003
        '
        'dsNorthwind
        '
        Me.dsNorthwind.DataSetName = "NorthwindData"
        Me.dsNorthwind.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema
        '
        'Product_CategoriesTableAdapter1
        '
        Me.Product_CategoriesTableAdapter1.ClearBeforeFill = True
        '
        'Suppliers_ProductsTableAdapter1
        '
        Me.Suppliers_ProductsTableAdapter1.ClearBeforeFill = True
        '
        'ProductDataForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.ClientSize = New System.Drawing.Size(554, 331)
        Me.DataMember = "Products"
        Me.DataProviderTypeName = "Janus.NorthwindDemo.ProductsDataProvider"
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "ProductDataForm"
        Me.Text = "Product"
        CType(Me.ButtonFrame, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ButtonFrame.ResumeLayout(False)
        CType(Me.uiBackground, System.ComponentModel.ISupportInitialize).EndInit()
        Me.uiBackground.ResumeLayout(False)
        CType(Me.uiTab1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.uiTab1.ResumeLayout(False)
        Me.UiTabPage1.ResumeLayout(False)
        Me.tabOrders.ResumeLayout(False)
        CType(Me.jsgProducts, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dsNorthwind, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
