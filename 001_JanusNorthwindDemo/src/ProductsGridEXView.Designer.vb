<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProductsGridEXView
    Inherits GridEXView

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

#Region " Windows Form Designer generated code "

    'Required by the Windows Form Designer
    Private Sub InitializeComponent()
        Dim GridEX_Layout_0 As Janus.Windows.GridEX.GridEXLayout = New Janus.Windows.GridEX.GridEXLayout
        Dim GridEX_Layout_0_0 As Janus.Windows.GridEX.GridEXLayout = New Janus.Windows.GridEX.GridEXLayout
        Dim GridEX_Layout_0_1 As Janus.Windows.GridEX.GridEXLayout = New Janus.Windows.GridEX.GridEXLayout
        Dim GridEX_Layout_0_2 As Janus.Windows.GridEX.GridEXLayout = New Janus.Windows.GridEX.GridEXLayout
        CType(Me.GridEX, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GridEX
        '
        Me.GridEX.AllowDelete = Janus.Windows.GridEX.InheritableBoolean.True
        Me.GridEX.CardCaptionPrefix = "Product:"
        Me.GridEX.Font = New System.Drawing.Font("Tahoma", 8.25!)
        GridEX_Layout_0_0.Description = "Product List"
        GridEX_Layout_0_0.Key = "ProductList"
        GridEX_Layout_0_0.LayoutString = "SortKey=ProductName; SortOrder=Ascending"
        GridEX_Layout_0_1.Description = "By Discontinued"
        GridEX_Layout_0_1.Key = "ByDiscontinued"
        GridEX_Layout_0_1.LayoutString = "Group=Discontinued; SortOrder=Ascending" & vbCrLf & "SortKey=ProductName; SortOrder=Ascending"
        GridEX_Layout_0_2.Description = "Product Cards"
        GridEX_Layout_0_2.Key = "ProductCards"
        GridEX_Layout_0_2.LayoutString = "View=CardView" & vbCrLf & "GroupByBoxVisible=False"
        GridEX_Layout_0.ChildLayouts.AddRange(New Janus.Windows.GridEX.GridEXLayout() {GridEX_Layout_0_0, GridEX_Layout_0_1, GridEX_Layout_0_2})
        GridEX_Layout_0.IsCurrentLayout = True
        GridEX_Layout_0.Key = "Products"
        GridEX_Layout_0.LayoutString = "DataMember=Products" & vbCrLf & "View=TableView" & vbCrLf & _
            "Column=ProductID; Caption=Product ID; Width=70" & vbCrLf & _
            "Column=ProductName; Caption=Product Name; Width=200" & vbCrLf & _
            "Column=QuantityPerUnit; Caption=Quantity Per Unit; Width=130" & vbCrLf & _
            "Column=UnitPrice; Caption=Unit Price; Width=75; Format=c; TextAlignment=Far" & vbCrLf & _
            "Column=UnitsInStock; Caption=In Stock; Width=60; TextAlignment=Far" & vbCrLf & _
            "Column=UnitsOnOrder; Caption=On Order; Width=60; TextAlignment=Far" & vbCrLf & _
            "Column=ReorderLevel; Caption=Reorder Level; Width=80; TextAlignment=Far" & vbCrLf & _
            "Column=Discontinued; Width=80; ColumnType=CheckBox"
        GridEX_Layout_0.Tag = "NOSHOW"
        Me.GridEX.Layouts.AddRange(New Janus.Windows.GridEX.GridEXLayout() {GridEX_Layout_0})
        '
        'ProductsGridEXView
        '
        Me.Name = "ProductsGridEXView"
        CType(Me.GridEX, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
