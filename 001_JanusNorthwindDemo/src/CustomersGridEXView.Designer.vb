<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CustomersGridEXView
    Inherits GridEXView

    Private components As System.ComponentModel.IContainer
    Friend images As System.Windows.Forms.ImageList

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
        Dim GridEX_Layout_0 As Janus.Windows.GridEX.GridEXLayout = New Janus.Windows.GridEX.GridEXLayout
        Dim GridEX_Layout_0_0 As Janus.Windows.GridEX.GridEXLayout = New Janus.Windows.GridEX.GridEXLayout
        Dim GridEX_Layout_0_1 As Janus.Windows.GridEX.GridEXLayout = New Janus.Windows.GridEX.GridEXLayout
        Dim GridEX_Layout_0_2 As Janus.Windows.GridEX.GridEXLayout = New Janus.Windows.GridEX.GridEXLayout
        Dim GridEX_Layout_0_3 As Janus.Windows.GridEX.GridEXLayout = New Janus.Windows.GridEX.GridEXLayout
        Dim GridEXLayoutData_WatermarkImageImage_Reference_0 As Janus.Windows.Common.Layouts.JanusLayoutReference = New Janus.Windows.Common.Layouts.JanusLayoutReference("GridEXLayoutData.WatermarkImage.Image")
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CustomersGridEXView))
        Me.images = New System.Windows.Forms.ImageList(Me.components)
        CType(Me.GridEX, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TopRebar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TopRebar1.SuspendLayout()
        CType(Me.cmHeader, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.commandManager, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbMainMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbStandard, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GridEX
        '
        Me.GridEX.AllowDelete = Janus.Windows.GridEX.InheritableBoolean.True
        Me.GridEX.AllowRemoveColumns = Janus.Windows.GridEX.InheritableBoolean.True
        Me.GridEX.BuiltInTextsData = "<LocalizableData ID=""LocalizableStrings"" Collection=""true""><EmptyGridInfo>There " & _
        "are no items to show in this view</EmptyGridInfo></LocalizableData>"
        Me.GridEX.CardCaptionPrefix = "Customer:"
        Me.GridEX.DelayEditionOnClick = True
        Me.GridEX.FocusStyle = Janus.Windows.GridEX.FocusStyle.Dotted
        Me.GridEX.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.GridEX.FrozenColumns = -1
        Me.GridEX.GridLines = Janus.Windows.GridEX.GridLines.Vertical
        Me.GridEX.HideSelection = Janus.Windows.GridEX.HideSelection.WhenFocusLost
        Me.GridEX.ImageList = Me.images
        GridEX_Layout_0_0.DataMember = "Customers"
        GridEX_Layout_0_0.Description = "By Country"
        GridEX_Layout_0_0.Key = "ByCountry"
        GridEX_Layout_0_0.LayoutString = resources.GetString("GridEX_Layout_0_0.LayoutString")
        GridEX_Layout_0_1.Description = "Address Cards"
        GridEX_Layout_0_1.Key = "AddressCards"
        GridEX_Layout_0_1.LayoutString = resources.GetString("GridEX_Layout_0_1.LayoutString")
        GridEX_Layout_0_2.Description = "Directory"
        GridEX_Layout_0_2.Key = "Directory"
        GridEX_Layout_0_2.LayoutString = resources.GetString("GridEX_Layout_0_2.LayoutString")
        GridEX_Layout_0_3.Description = "By Contact Category"
        GridEX_Layout_0_3.Key = "ByContactType"
        GridEX_Layout_0_3.LayoutString = resources.GetString("GridEX_Layout_0_3.LayoutString")
        GridEX_Layout_0.ChildLayouts.AddRange(New Janus.Windows.GridEX.GridEXLayout() {GridEX_Layout_0_0, GridEX_Layout_0_1, GridEX_Layout_0_2, GridEX_Layout_0_3})
        GridEX_Layout_0.IsCurrentLayout = True
        GridEX_Layout_0.Key = "Customers"
        GridEXLayoutData_WatermarkImageImage_Reference_0.Instance = resources.GetObject("GridEX_Layout_0_Reference_0.Instance")
        GridEX_Layout_0.LayoutReferences.AddRange(New Janus.Windows.Common.Layouts.JanusLayoutReference() {GridEXLayoutData_WatermarkImageImage_Reference_0})
        GridEX_Layout_0.LayoutString = resources.GetString("GridEX_Layout_0.LayoutString")
        GridEX_Layout_0.Tag = "NOSHOW"
        Me.GridEX.Layouts.AddRange(New Janus.Windows.GridEX.GridEXLayout() {GridEX_Layout_0})
        Me.GridEX.Location = New System.Drawing.Point(0, 98)
        Me.GridEX.RowFormatStyle.BackColorAlphaMode = Janus.Windows.GridEX.AlphaMode.Colors
        Me.GridEX.SelectedFormatStyle.BackColorAlphaMode = Janus.Windows.GridEX.AlphaMode.VisualStyle
        Me.GridEX.SelectedInactiveFormatStyle.BackColorAlphaMode = Janus.Windows.GridEX.AlphaMode.VisualStyle
        Me.GridEX.SelectionMode = Janus.Windows.GridEX.SelectionMode.MultipleSelection
        Me.GridEX.Size = New System.Drawing.Size(528, 190)
        Me.GridEX.WatermarkImage.Image = CType(resources.GetObject("GridEX.WatermarkImage.Image"), System.Drawing.Image)
        Me.GridEX.WatermarkImage.Size = New System.Drawing.Size(128, 128)
        Me.GridEX.WatermarkImage.WashMode = Janus.Windows.GridEX.WashMode.Constant
        '
        'TopRebar1
        '
        Me.TopRebar1.Size = New System.Drawing.Size(528, 54)
        '
        'commandManager
        '
        Me.commandManager.EditContextMenu.SetUseJanusEditMenu(Me.GridEX, True)
        '
        'tbMainMenu
        '
        Me.tbMainMenu.Size = New System.Drawing.Size(528, 26)
        '
        'FilterEditor1
        '
        Me.FilterEditor1.MinSize = New System.Drawing.Size(16, 44)
        Me.FilterEditor1.Size = New System.Drawing.Size(528, 44)
        '
        'images
        '
        Me.images.ImageStream = CType(resources.GetObject("images.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.images.TransparentColor = System.Drawing.Color.Transparent
        Me.images.Images.SetKeyName(0, "")
        '
        'CustomersGridEXView
        '
        Me.Name = "CustomersGridEXView"
        Me.Size = New System.Drawing.Size(528, 288)
        CType(Me.GridEX, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TopRebar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TopRebar1.ResumeLayout(False)
        CType(Me.cmHeader, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.commandManager, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbMainMenu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbStandard, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
