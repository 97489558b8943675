<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ContactDashboardView
    Inherits DashboardView

    Private components As System.ComponentModel.IContainer
    Friend ImageList1 As System.Windows.Forms.ImageList

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

#Region " Windows Form Designer generated code "

    'Required by the Windows Form Designer
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim ExplorerBarItem1 As Janus.Windows.ExplorerBar.ExplorerBarItem = New Janus.Windows.ExplorerBar.ExplorerBarItem
        Dim ExplorerBarItem2 As Janus.Windows.ExplorerBar.ExplorerBarItem = New Janus.Windows.ExplorerBar.ExplorerBarItem
        Dim ExplorerBarItem5 As Janus.Windows.ExplorerBar.ExplorerBarItem = New Janus.Windows.ExplorerBar.ExplorerBarItem
        Dim ExplorerBarItem6 As Janus.Windows.ExplorerBar.ExplorerBarItem = New Janus.Windows.ExplorerBar.ExplorerBarItem
        Dim ExplorerBarItem7 As Janus.Windows.ExplorerBar.ExplorerBarItem = New Janus.Windows.ExplorerBar.ExplorerBarItem
        Dim ExplorerBarItem8 As Janus.Windows.ExplorerBar.ExplorerBarItem = New Janus.Windows.ExplorerBar.ExplorerBarItem
        Dim ExplorerBarGroup2 As Janus.Windows.ExplorerBar.ExplorerBarGroup = New Janus.Windows.ExplorerBar.ExplorerBarGroup
        Dim ExplorerBarGroup1 As Janus.Windows.ExplorerBar.ExplorerBarGroup = New Janus.Windows.ExplorerBar.ExplorerBarGroup
        Dim ExplorerBarGroup3 As Janus.Windows.ExplorerBar.ExplorerBarGroup = New Janus.Windows.ExplorerBar.ExplorerBarGroup
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ContactDashboardView))
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        CType(Me.explorerBar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'explorerBar
        '
        Me.explorerBar.Columns = 3
        ExplorerBarGroup2.Expandable = False
        ExplorerBarItem1.ImageIndex = 3
        ExplorerBarItem1.Key = "NewCustomer"
        ExplorerBarItem1.Text = "New Customer..."
        ExplorerBarItem2.ImageIndex = 0
        ExplorerBarItem2.Key = "GoToCustomers"
        ExplorerBarItem2.Text = "Customers"
        ExplorerBarGroup2.Items.AddRange(New Janus.Windows.ExplorerBar.ExplorerBarItem() {ExplorerBarItem1, ExplorerBarItem2})
        ExplorerBarGroup2.Key = "Customers"
        ExplorerBarGroup2.Text = "Customers"
        ExplorerBarGroup1.Expandable = False
        ExplorerBarItem5.ImageIndex = 4
        ExplorerBarItem5.Key = "NewSupplier"
        ExplorerBarItem5.Text = "New Supplier..."
        ExplorerBarItem6.ImageIndex = 1
        ExplorerBarItem6.Key = "GoToSuppliers"
        ExplorerBarItem6.Text = "Suppliers"
        ExplorerBarGroup1.Items.AddRange(New Janus.Windows.ExplorerBar.ExplorerBarItem() {ExplorerBarItem5, ExplorerBarItem6})
        ExplorerBarGroup1.Key = "Suppliers"
        ExplorerBarGroup1.Text = "Suppliers"
        ExplorerBarGroup3.Expandable = False
        ExplorerBarItem7.ImageIndex = 5
        ExplorerBarItem7.Key = "NewEmployee"
        ExplorerBarItem7.Text = "New Employee"
        ExplorerBarItem8.ImageIndex = 2
        ExplorerBarItem8.Key = "GoToEmployees"
        ExplorerBarItem8.Text = "Employees"
        ExplorerBarGroup3.Items.AddRange(New Janus.Windows.ExplorerBar.ExplorerBarItem() {ExplorerBarItem7, ExplorerBarItem8})
        ExplorerBarGroup3.Key = "Employees"
        ExplorerBarGroup3.Text = "Employees"
        Me.explorerBar.Groups.AddRange(New Janus.Windows.ExplorerBar.ExplorerBarGroup() {ExplorerBarGroup2, ExplorerBarGroup1, ExplorerBarGroup3})
        Me.explorerBar.ImageList = Me.ImageList1
        Me.explorerBar.Size = New System.Drawing.Size(584, 288)
        Me.explorerBar.WatermarkImage.Alpha = 48
        Me.explorerBar.WatermarkImage.Image = CType(resources.GetObject("explorerBar.WatermarkImage.Image"), System.Drawing.Image)
        Me.explorerBar.WatermarkImage.Size = New System.Drawing.Size(128, 128)
        AddHandler Me.explorerBar.ItemClick, AddressOf Me.explorerBar_ItemClick
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "")
        Me.ImageList1.Images.SetKeyName(2, "")
        Me.ImageList1.Images.SetKeyName(3, "")
        Me.ImageList1.Images.SetKeyName(4, "")
        Me.ImageList1.Images.SetKeyName(5, "")
        '
        'ContactDashboardView
        '
        Me.Name = "ContactDashboardView"
        Me.Size = New System.Drawing.Size(584, 288)
        CType(Me.explorerBar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
