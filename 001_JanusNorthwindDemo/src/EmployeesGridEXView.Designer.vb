<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EmployeesGridEXView
    Inherits Janus.NorthwindDemo.GridEXView

    'Control overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer. 
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim EmployeesGridEX_DesignTimeLayout As Janus.Windows.GridEX.GridEXLayout = New Janus.Windows.GridEX.GridEXLayout
        Dim ListColumnsets_Presentation__ As Janus.Windows.GridEX.GridEXLayout = New Janus.Windows.GridEX.GridEXLayout
        Dim DetailedCards_Presentation__ As Janus.Windows.GridEX.GridEXLayout = New Janus.Windows.GridEX.GridEXLayout
        Dim PreviewRows_Presentation__ As Janus.Windows.GridEX.GridEXLayout = New Janus.Windows.GridEX.GridEXLayout
        Dim EmployeeHierarchy_Presentation__ As Janus.Windows.GridEX.GridEXLayout = New Janus.Windows.GridEX.GridEXLayout
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EmployeesGridEXView))
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        CType(Me.gridEX, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TopRebar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TopRebar1.SuspendLayout()
        CType(Me.cmHeader, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.commandManager, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbMainMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbStandard, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'gridEX
        '
        Me.gridEX.AllowDelete = Janus.Windows.GridEX.InheritableBoolean.[True]
        Me.gridEX.AllowRemoveColumns = Janus.Windows.GridEX.InheritableBoolean.[True]
        Me.gridEX.BuiltInTextsData = "<LocalizableData ID=""LocalizableStrings"" Collection=""true""><EmptyGridInfo>There" & _
            " are no items to show in this view</EmptyGridInfo></LocalizableData>"
        Me.gridEX.DelayEditionOnClick = True
        Me.gridEX.FocusStyle = Janus.Windows.GridEX.FocusStyle.Solid
        Me.gridEX.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.gridEX.GridLines = Janus.Windows.GridEX.GridLines.Both
        Me.gridEX.GroupByBoxVisible = False
        Me.gridEX.HideSelection = Janus.Windows.GridEX.HideSelection.Highlight
        Me.gridEX.ImageList = Me.ImageList1
        ListColumnsets_Presentation__.Description = "List (Column Sets)"
        ListColumnsets_Presentation__.Key = "ListColumnsets"
        ListColumnsets_Presentation__.LayoutString = resources.GetString("GridEX_Layout_0_0.LayoutString")
        DetailedCards_Presentation__.Description = "Detailed Cards"
        DetailedCards_Presentation__.Key = "DetailedCards"
        DetailedCards_Presentation__.LayoutString = resources.GetString("GridEX_Layout_0_1.LayoutString")
        PreviewRows_Presentation__.Description = "Preview Rows"
        PreviewRows_Presentation__.IsCurrentLayout = True
        PreviewRows_Presentation__.Key = "PreviewRows"
        PreviewRows_Presentation__.LayoutString = resources.GetString("GridEX_Layout_0_2.LayoutString")
        EmployeeHierarchy_Presentation__.Description = "Employee Hierarchy"
        EmployeeHierarchy_Presentation__.Key = "EmployeeHierarchy"
        EmployeeHierarchy_Presentation__.LayoutString = resources.GetString("GridEX_Layout_0_3.LayoutString")
        EmployeesGridEX_DesignTimeLayout.ChildLayouts.AddRange(New Janus.Windows.GridEX.GridEXLayout() {ListColumnsets_Presentation__, DetailedCards_Presentation__, PreviewRows_Presentation__, EmployeeHierarchy_Presentation__})
        EmployeesGridEX_DesignTimeLayout.Key = "Employees"
        EmployeesGridEX_DesignTimeLayout.LayoutString = resources.GetString("GridEX_Layout_0.LayoutString")
        EmployeesGridEX_DesignTimeLayout.Tag = "NOSHOW"
        Me.gridEX.Layouts.AddRange(New Janus.Windows.GridEX.GridEXLayout() {EmployeesGridEX_DesignTimeLayout})
        Me.gridEX.Location = New System.Drawing.Point(0, 98)
        Me.gridEX.SelectedFormatStyle.Blend = 0.5!
        Me.gridEX.SelectedFormatStyle.ForeColor = System.Drawing.SystemColors.WindowText
        Me.gridEX.Size = New System.Drawing.Size(560, 190)
        '
        'TopRebar1
        '
        Me.TopRebar1.Size = New System.Drawing.Size(560, 54)
        '
        'commandManager
        '
        Me.commandManager.EditContextMenu.SetUseJanusEditMenu(Me.gridEX, True)
        '
        'FilterEditor1
        '
        Me.FilterEditor1.MinSize = New System.Drawing.Size(16, 44)
        Me.FilterEditor1.Size = New System.Drawing.Size(560, 44)
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "")
        Me.ImageList1.Images.SetKeyName(2, "")
        '
        'EmployeesGridEXView
        '
        Me.Name = "EmployeesGridEXView"
        CType(Me.gridEX, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TopRebar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TopRebar1.ResumeLayout(False)
        CType(Me.cmHeader, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.commandManager, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbMainMenu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbStandard, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend ImageList1 As System.Windows.Forms.ImageList

End Class
