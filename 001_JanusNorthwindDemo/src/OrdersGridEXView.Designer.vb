<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OrdersGridEXView
    Inherits Janus.NorthwindDemo.GridEXView

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend ImageList1 As System.Windows.Forms.ImageList
    Friend NorthwindData1 As NorthwindData

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim OrdersGridEXView_Layout_0 As Janus.Windows.GridEX.GridEXLayout = New Janus.Windows.GridEX.GridEXLayout
        Dim OrdersGridEXView_Layout_0_0 As Janus.Windows.GridEX.GridEXLayout = New Janus.Windows.GridEX.GridEXLayout
        Dim JanusLayoutReference1 As Janus.Windows.Common.Layouts.JanusLayoutReference = New Janus.Windows.Common.Layouts.JanusLayoutReference("GridEXLayoutData.RootTable.Columns.Column4.ValueList.Item0.Image")
        Dim JanusLayoutReference2 As Janus.Windows.Common.Layouts.JanusLayoutReference = New Janus.Windows.Common.Layouts.JanusLayoutReference("GridEXLayoutData.RootTable.Columns.Column4.ValueList.Item1.Image")
        Dim JanusLayoutReference3 As Janus.Windows.Common.Layouts.JanusLayoutReference = New Janus.Windows.Common.Layouts.JanusLayoutReference("GridEXLayoutData.RootTable.Columns.Column4.ValueList.Item2.Image")
        Dim OrdersGridEXView_Layout_0_1 As Janus.Windows.GridEX.GridEXLayout = New Janus.Windows.GridEX.GridEXLayout
        Dim JanusLayoutReference4 As Janus.Windows.Common.Layouts.JanusLayoutReference = New Janus.Windows.Common.Layouts.JanusLayoutReference("GridEXLayoutData.RootTable.Columns.Column4.ValueList.Item0.Image")
        Dim JanusLayoutReference5 As Janus.Windows.Common.Layouts.JanusLayoutReference = New Janus.Windows.Common.Layouts.JanusLayoutReference("GridEXLayoutData.RootTable.Columns.Column4.ValueList.Item1.Image")
        Dim JanusLayoutReference6 As Janus.Windows.Common.Layouts.JanusLayoutReference = New Janus.Windows.Common.Layouts.JanusLayoutReference("GridEXLayoutData.RootTable.Columns.Column4.ValueList.Item2.Image")
        Dim OrdersGridEXView_Layout_0_2 As Janus.Windows.GridEX.GridEXLayout = New Janus.Windows.GridEX.GridEXLayout
        Dim OrdersGridEXView_Layout_0_3 As Janus.Windows.GridEX.GridEXLayout = New Janus.Windows.GridEX.GridEXLayout
        Dim OrdersGridEXView_Layout_1 As Janus.Windows.GridEX.GridEXLayout = New Janus.Windows.GridEX.GridEXLayout
        Dim OrdersGridEXView_Layout_1_0 As Janus.Windows.GridEX.GridEXLayout = New Janus.Windows.GridEX.GridEXLayout
        Dim OrdersGridEXView_Layout_1_1 As Janus.Windows.GridEX.GridEXLayout = New Janus.Windows.GridEX.GridEXLayout
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(OrdersGridEXView))
        Me.NorthwindData1 = New NorthwindData
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        CType(Me.GridEX, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TopRebar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TopRebar1.SuspendLayout()
        CType(Me.cmHeader, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.commandManager, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbMainMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbStandard, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NorthwindData1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GridEX
        '
        Me.GridEX.AlternatingColors = True
        Me.GridEX.AlternatingRowFormatStyle.Blend = CType(0.8!, Single)
        Me.GridEX.BuiltInTextsData = "<LocalizableData ID=""LocalizableStrings"" Collection=""true""><EmptyGridInfo>There" & _
            " are no items to show in this view</EmptyGridInfo></LocalizableData>"
        Me.GridEX.CellToolTip = Janus.Windows.GridEX.CellToolTip.Show
        Me.GridEX.DelayEditionOnClick = True
        Me.GridEX.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.GridEX.FrozenColumns = -1
        Me.GridEX.HeaderFormatStyle.FontBold = Janus.Windows.GridEX.TriState.[True]
        Me.GridEX.ImageList = Me.ImageList1
        OrdersGridEXView_Layout_0_0.Description = "Order List"
        OrdersGridEXView_Layout_0_0.Key = "OrdersList"
        JanusLayoutReference1.Instance = CType(resources.GetObject("GridEX_Layout_0_0_Reference_0.Instance"), Object)
        JanusLayoutReference2.Instance = CType(resources.GetObject("GridEX_Layout_0_0_Reference_1.Instance"), Object)
        JanusLayoutReference3.Instance = CType(resources.GetObject("GridEX_Layout_0_0_Reference_2.Instance"), Object)
        OrdersGridEXView_Layout_0_0.LayoutReferences.AddRange(New Janus.Windows.Common.Layouts.JanusLayoutReference() {JanusLayoutReference1, JanusLayoutReference2, JanusLayoutReference3})
        OrdersGridEXView_Layout_0_0.LayoutString = CType(resources.GetString("GridEX_Layout_0_0.LayoutString"), String)
        OrdersGridEXView_Layout_0_1.DataMember = "Orders"
        OrdersGridEXView_Layout_0_1.Description = "Orders by Employee"
        OrdersGridEXView_Layout_0_1.Key = "ByEmployee"
        JanusLayoutReference4.Instance = CType(resources.GetObject("GridEX_Layout_0_1_Reference_0.Instance"), Object)
        JanusLayoutReference5.Instance = CType(resources.GetObject("GridEX_Layout_0_1_Reference_1.Instance"), Object)
        JanusLayoutReference6.Instance = CType(resources.GetObject("GridEX_Layout_0_1_Reference_2.Instance"), Object)
        OrdersGridEXView_Layout_0_1.LayoutReferences.AddRange(New Janus.Windows.Common.Layouts.JanusLayoutReference() {JanusLayoutReference4, JanusLayoutReference5, JanusLayoutReference6})
        OrdersGridEXView_Layout_0_1.LayoutString = CType(resources.GetString("GridEX_Layout_0_1.LayoutString"), String)
        OrdersGridEXView_Layout_0_2.Description = "Orders by Month"
        OrdersGridEXView_Layout_0_2.Key = "ByMonth"
        OrdersGridEXView_Layout_0_2.LayoutString = CType(resources.GetString("GridEX_Layout_0_2.LayoutString"), String)
        OrdersGridEXView_Layout_0_3.Description = "Shipped Month / Via"
        OrdersGridEXView_Layout_0_3.Key = "OrderShippedDate"
        OrdersGridEXView_Layout_0_3.LayoutString = CType(resources.GetString("GridEX_Layout_0_3.LayoutString"), String)
        OrdersGridEXView_Layout_0.ChildLayouts.AddRange(New Janus.Windows.GridEX.GridEXLayout() {OrdersGridEXView_Layout_0_0, OrdersGridEXView_Layout_0_1, OrdersGridEXView_Layout_0_2, OrdersGridEXView_Layout_0_3})
        OrdersGridEXView_Layout_0.IsCurrentLayout = True
        OrdersGridEXView_Layout_0.Key = "Orders"
        OrdersGridEXView_Layout_0.LayoutString = CType(resources.GetString("GridEX_Layout_0.LayoutString"), String)
        OrdersGridEXView_Layout_0.Tag = "NOSHOW"
        OrdersGridEXView_Layout_1_0.DataMember = "Orders"
        OrdersGridEXView_Layout_1_0.Description = "Orders with Details"
        OrdersGridEXView_Layout_1_0.Key = "OrdersHierarchical"
        OrdersGridEXView_Layout_1_0.LayoutString = CType(resources.GetString("GridEX_Layout_1_0.LayoutString"), String)
        OrdersGridEXView_Layout_1_1.Description = "Orders by Product"
        OrdersGridEXView_Layout_1_1.Key = "OrdersByProduct"
        OrdersGridEXView_Layout_1_1.LayoutString = CType(resources.GetString("GridEX_Layout_1_1.LayoutString"), String)
        OrdersGridEXView_Layout_1.ChildLayouts.AddRange(New Janus.Windows.GridEX.GridEXLayout() {OrdersGridEXView_Layout_1_0, OrdersGridEXView_Layout_1_1})
        OrdersGridEXView_Layout_1.DataMember = "Orders"
        OrdersGridEXView_Layout_1.DataSource = Me.NorthwindData1
        OrdersGridEXView_Layout_1.Key = "HierarchicalBase"
        OrdersGridEXView_Layout_1.LayoutString = CType(resources.GetString("GridEX_Layout_1.LayoutString"), String)
        OrdersGridEXView_Layout_1.Tag = "NOSHOW"
        Me.GridEX.Layouts.AddRange(New Janus.Windows.GridEX.GridEXLayout() {OrdersGridEXView_Layout_0, OrdersGridEXView_Layout_1})
        Me.GridEX.Location = New System.Drawing.Point(0, 98)
        Me.GridEX.SelectedFormatStyle.Blend = CType(0.5!, Single)
        Me.GridEX.SelectedFormatStyle.ForeColor = System.Drawing.SystemColors.WindowText
        Me.GridEX.Size = New System.Drawing.Size(656, 190)
        AddHandler Me.GridEX.LoadingRow, AddressOf Me.GridEX_LoadingRow
        AddHandler Me.GridEX.SelectionChanged, AddressOf Me.GridEX_SelectionChanged
        '
        'TopRebar1
        '
        Me.TopRebar1.Size = New System.Drawing.Size(656, 54)
        '
        'commandManager
        '
        Me.commandManager.EditContextMenu.SetUseJanusEditMenu(Me.GridEX, True)
        '
        'tbMainMenu
        '
        Me.tbMainMenu.Size = New System.Drawing.Size(656, 26)
        '
        'FilterEditor1
        '
        Me.FilterEditor1.MinSize = New System.Drawing.Size(16, 44)
        Me.FilterEditor1.Size = New System.Drawing.Size(656, 44)
        '
        'NorthwindData1
        '
        Me.NorthwindData1.DataSetName = "NorthwindData"
        Me.NorthwindData1.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "")
        Me.ImageList1.Images.SetKeyName(2, "")
        Me.ImageList1.Images.SetKeyName(3, "")
        '
        'OrdersGridEXView
        '
        Me.Name = "OrdersGridEXView"
        Me.Size = New System.Drawing.Size(656, 288)
        CType(Me.GridEX, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TopRebar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TopRebar1.ResumeLayout(False)
        CType(Me.cmHeader, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.commandManager, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbMainMenu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbStandard, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NorthwindData1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
