<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GridEXView
    Inherits ContentViewControl

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Protected WithEvents cmdCurrentView1 As Janus.Windows.UI.CommandBars.UICommand
    Protected WithEvents cmdView As Janus.Windows.UI.CommandBars.UICommand
    Protected WithEvents cmdShowFields1 As Janus.Windows.UI.CommandBars.UICommand
    Protected WithEvents cmdSort1 As Janus.Windows.UI.CommandBars.UICommand
    Protected WithEvents cmdCurrentView As Janus.Windows.UI.CommandBars.UICommand
    Protected WithEvents cmdShowFields As Janus.Windows.UI.CommandBars.UICommand
    Protected WithEvents cmdSort As Janus.Windows.UI.CommandBars.UICommand
    Protected WithEvents cmdGroupBy As Janus.Windows.UI.CommandBars.UICommand
    Protected WithEvents cmdFormatView As Janus.Windows.UI.CommandBars.UICommand
    Protected WithEvents cmdAutomaticFormatting As Janus.Windows.UI.CommandBars.UICommand
    Protected WithEvents cmdViewSummary As Janus.Windows.UI.CommandBars.UICommand
    Protected WithEvents cmdSortAscending As Janus.Windows.UI.CommandBars.UICommand
    Protected WithEvents cmdSortDescending As Janus.Windows.UI.CommandBars.UICommand
    Protected WithEvents cmdGroupByThisField As Janus.Windows.UI.CommandBars.UICommand
    Protected WithEvents cmdGroupByBox As Janus.Windows.UI.CommandBars.UICommand
    Protected WithEvents cmdRemoveThisColumn As Janus.Windows.UI.CommandBars.UICommand
    Protected WithEvents cmdFieldChooser As Janus.Windows.UI.CommandBars.UICommand
    Protected WithEvents cmdColumnAlignment As Janus.Windows.UI.CommandBars.UICommand
    Protected WithEvents cmdBestFit As Janus.Windows.UI.CommandBars.UICommand
    Protected WithEvents cmdCustomizeView As Janus.Windows.UI.CommandBars.UICommand
    Protected WithEvents cmdAlignLeft As Janus.Windows.UI.CommandBars.UICommand
    Protected WithEvents cmdAlignRight As Janus.Windows.UI.CommandBars.UICommand
    Protected WithEvents cmdAlignCenter As Janus.Windows.UI.CommandBars.UICommand
    Protected WithEvents cmdGroupBy1 As Janus.Windows.UI.CommandBars.UICommand
    Protected WithEvents cmdFormatView1 As Janus.Windows.UI.CommandBars.UICommand
    Protected WithEvents cmdAutomaticFormatting1 As Janus.Windows.UI.CommandBars.UICommand
    Protected WithEvents cmdViewSummary1 As Janus.Windows.UI.CommandBars.UICommand
    Protected WithEvents cmdView1 As Janus.Windows.UI.CommandBars.UICommand
    Protected WithEvents cmdAlignLeft1 As Janus.Windows.UI.CommandBars.UICommand
    Protected WithEvents cmdAlignRight1 As Janus.Windows.UI.CommandBars.UICommand
    Protected WithEvents cmdAlignCenter1 As Janus.Windows.UI.CommandBars.UICommand
    Protected WithEvents cmdSortAscending1 As Janus.Windows.UI.CommandBars.UICommand
    Protected WithEvents cmdSortDescending1 As Janus.Windows.UI.CommandBars.UICommand
    Protected WithEvents cmdSeparator1 As Janus.Windows.UI.CommandBars.UICommand
    Protected WithEvents cmdGroupByThisField1 As Janus.Windows.UI.CommandBars.UICommand
    Protected WithEvents cmdGroupByBox1 As Janus.Windows.UI.CommandBars.UICommand
    Protected WithEvents cmdSeparator2 As Janus.Windows.UI.CommandBars.UICommand
    Protected WithEvents cmdRemoveThisColumn1 As Janus.Windows.UI.CommandBars.UICommand
    Protected WithEvents cmdFieldChooser1 As Janus.Windows.UI.CommandBars.UICommand
    Protected WithEvents cmdSeparator3 As Janus.Windows.UI.CommandBars.UICommand
    Protected WithEvents cmdColumnAlignment1 As Janus.Windows.UI.CommandBars.UICommand
    Protected WithEvents cmdBestFit1 As Janus.Windows.UI.CommandBars.UICommand
    Protected WithEvents cmdSeparator4 As Janus.Windows.UI.CommandBars.UICommand
    Protected WithEvents cmdCustomizeView1 As Janus.Windows.UI.CommandBars.UICommand
    Protected WithEvents GridEX As Janus.Windows.GridEX.GridEX
    Protected WithEvents printDocument As Janus.Windows.GridEX.GridEXPrintDocument
    Protected WithEvents TopRebar1 As Janus.Windows.UI.CommandBars.UIRebar
    Protected WithEvents cmHeader As Janus.Windows.UI.CommandBars.UIContextMenu
    Protected WithEvents commandManager As Janus.Windows.UI.CommandBars.UICommandManager
    Protected WithEvents tbMainMenu As Janus.Windows.UI.CommandBars.UICommandBar
    Private WithEvents imgToolbar As System.Windows.Forms.ImageList
    Protected WithEvents Separator1 As Janus.Windows.UI.CommandBars.UICommand
    Protected WithEvents tbStandard As Janus.Windows.UI.CommandBars.UICommandBar
    Protected WithEvents cmdGroupByBox2 As Janus.Windows.UI.CommandBars.UICommand
    Protected WithEvents cmdFieldChooser2 As Janus.Windows.UI.CommandBars.UICommand
    Friend WithEvents BottomRebar1 As Janus.Windows.UI.CommandBars.UIRebar
    Friend WithEvents LeftRebar1 As Janus.Windows.UI.CommandBars.UIRebar
    Friend WithEvents RightRebar1 As Janus.Windows.UI.CommandBars.UIRebar
    Friend WithEvents cmdFilter1 As Janus.Windows.UI.CommandBars.UICommand
    Friend WithEvents cmdFilter As Janus.Windows.UI.CommandBars.UICommand
    Friend WithEvents cmdFilter2 As Janus.Windows.UI.CommandBars.UICommand
    Protected WithEvents FilterEditor1 As Janus.Windows.FilterEditor.FilterEditor
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GridEXView))
        Me.cmdCurrentView1 = New Janus.Windows.UI.CommandBars.UICommand("cmdCurrentView")
        Me.cmdView = New Janus.Windows.UI.CommandBars.UICommand("cmdView")
        Me.cmdShowFields1 = New Janus.Windows.UI.CommandBars.UICommand("cmdShowFields")
        Me.cmdSort1 = New Janus.Windows.UI.CommandBars.UICommand("cmdSort")
        Me.cmdGroupBy1 = New Janus.Windows.UI.CommandBars.UICommand("cmdGroupBy")
        Me.cmdFormatView1 = New Janus.Windows.UI.CommandBars.UICommand("cmdFormatView")
        Me.cmdAutomaticFormatting1 = New Janus.Windows.UI.CommandBars.UICommand("cmdAutomaticFormatting")
        Me.cmdViewSummary1 = New Janus.Windows.UI.CommandBars.UICommand("cmdViewSummary")
        Me.cmdCurrentView = New Janus.Windows.UI.CommandBars.UICommand("cmdCurrentView")
        Me.Separator1 = New Janus.Windows.UI.CommandBars.UICommand("Separator")
        Me.cmdShowFields = New Janus.Windows.UI.CommandBars.UICommand("cmdShowFields")
        Me.cmdSort = New Janus.Windows.UI.CommandBars.UICommand("cmdSort")
        Me.cmdGroupBy = New Janus.Windows.UI.CommandBars.UICommand("cmdGroupBy")
        Me.cmdFormatView = New Janus.Windows.UI.CommandBars.UICommand("cmdFormatView")
        Me.cmdAutomaticFormatting = New Janus.Windows.UI.CommandBars.UICommand("cmdAutomaticFormatting")
        Me.cmdViewSummary = New Janus.Windows.UI.CommandBars.UICommand("cmdViewSummary")
        Me.cmdSortAscending = New Janus.Windows.UI.CommandBars.UICommand("cmdSortAscending")
        Me.cmdSortDescending = New Janus.Windows.UI.CommandBars.UICommand("cmdSortDescending")
        Me.cmdGroupByThisField = New Janus.Windows.UI.CommandBars.UICommand("cmdGroupByThisField")
        Me.cmdGroupByBox = New Janus.Windows.UI.CommandBars.UICommand("cmdGroupByBox")
        Me.cmdRemoveThisColumn = New Janus.Windows.UI.CommandBars.UICommand("cmdRemoveThisColumn")
        Me.cmdFieldChooser = New Janus.Windows.UI.CommandBars.UICommand("cmdFieldChooser")
        Me.cmdAlignLeft1 = New Janus.Windows.UI.CommandBars.UICommand("cmdAlignLeft")
        Me.cmdAlignRight1 = New Janus.Windows.UI.CommandBars.UICommand("cmdAlignRight")
        Me.cmdAlignCenter1 = New Janus.Windows.UI.CommandBars.UICommand("cmdAlignCenter")
        Me.cmdColumnAlignment = New Janus.Windows.UI.CommandBars.UICommand("cmdColumnAlignment")
        Me.cmdBestFit = New Janus.Windows.UI.CommandBars.UICommand("cmdBestFit")
        Me.cmdCustomizeView = New Janus.Windows.UI.CommandBars.UICommand("cmdCustomizeView")
        Me.cmdAlignLeft = New Janus.Windows.UI.CommandBars.UICommand("cmdAlignLeft")
        Me.cmdAlignRight = New Janus.Windows.UI.CommandBars.UICommand("cmdAlignRight")
        Me.cmdAlignCenter = New Janus.Windows.UI.CommandBars.UICommand("cmdAlignCenter")
        Me.cmdView1 = New Janus.Windows.UI.CommandBars.UICommand("cmdView")
        Me.cmdSortAscending1 = New Janus.Windows.UI.CommandBars.UICommand("cmdSortAscending")
        Me.cmdSortDescending1 = New Janus.Windows.UI.CommandBars.UICommand("cmdSortDescending")
        Me.cmdSeparator1 = New Janus.Windows.UI.CommandBars.UICommand("Separator")
        Me.cmdGroupByThisField1 = New Janus.Windows.UI.CommandBars.UICommand("cmdGroupByThisField")
        Me.cmdGroupByBox1 = New Janus.Windows.UI.CommandBars.UICommand("cmdGroupByBox")
        Me.cmdSeparator2 = New Janus.Windows.UI.CommandBars.UICommand("Separator")
        Me.cmdRemoveThisColumn1 = New Janus.Windows.UI.CommandBars.UICommand("cmdRemoveThisColumn")
        Me.cmdFieldChooser1 = New Janus.Windows.UI.CommandBars.UICommand("cmdFieldChooser")
        Me.cmdSeparator3 = New Janus.Windows.UI.CommandBars.UICommand("Separator")
        Me.cmdColumnAlignment1 = New Janus.Windows.UI.CommandBars.UICommand("cmdColumnAlignment")
        Me.cmdBestFit1 = New Janus.Windows.UI.CommandBars.UICommand("cmdBestFit")
        Me.cmdSeparator4 = New Janus.Windows.UI.CommandBars.UICommand("Separator")
        Me.cmdCustomizeView1 = New Janus.Windows.UI.CommandBars.UICommand("cmdCustomizeView")
        Me.GridEX = New Janus.Windows.GridEX.GridEX()
        Me.printDocument = New Janus.Windows.GridEX.GridEXPrintDocument()
        Me.commandManager = New Janus.Windows.UI.CommandBars.UICommandManager(Me.components)
        Me.BottomRebar1 = New Janus.Windows.UI.CommandBars.UIRebar()
        Me.tbMainMenu = New Janus.Windows.UI.CommandBars.UICommandBar()
        Me.tbStandard = New Janus.Windows.UI.CommandBars.UICommandBar()
        Me.cmdGroupByBox2 = New Janus.Windows.UI.CommandBars.UICommand("cmdGroupByBox")
        Me.cmdFieldChooser2 = New Janus.Windows.UI.CommandBars.UICommand("cmdFieldChooser")
        Me.cmdFilter1 = New Janus.Windows.UI.CommandBars.UICommand("cmdFilter")
        Me.cmdFilter = New Janus.Windows.UI.CommandBars.UICommand("cmdFilter")
        Me.cmHeader = New Janus.Windows.UI.CommandBars.UIContextMenu()
        Me.cmdFilter2 = New Janus.Windows.UI.CommandBars.UICommand("cmdFilter")
        Me.imgToolbar = New System.Windows.Forms.ImageList(Me.components)
        Me.LeftRebar1 = New Janus.Windows.UI.CommandBars.UIRebar()
        Me.RightRebar1 = New Janus.Windows.UI.CommandBars.UIRebar()
        Me.TopRebar1 = New Janus.Windows.UI.CommandBars.UIRebar()
        Me.FilterEditor1 = New Janus.Windows.FilterEditor.FilterEditor()
        CType(Me.GridEX, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.commandManager, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BottomRebar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbMainMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbStandard, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmHeader, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LeftRebar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RightRebar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TopRebar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TopRebar1.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdCurrentView1
        '
        Me.cmdCurrentView1.Key = "cmdCurrentView"
        Me.cmdCurrentView1.Name = "cmdCurrentView1"
        '
        'cmdView
        '
        Me.cmdView.Commands.AddRange(New Janus.Windows.UI.CommandBars.UICommand() {Me.cmdCurrentView1})
        Me.cmdView.Key = "cmdView"
        Me.cmdView.MergeType = Janus.Windows.UI.CommandBars.CommandMergeType.Add
        Me.cmdView.Name = "cmdView"
        Me.cmdView.Text = "View"
        '
        'cmdShowFields1
        '
        Me.cmdShowFields1.Key = "cmdShowFields"
        Me.cmdShowFields1.Name = "cmdShowFields1"
        '
        'cmdSort1
        '
        Me.cmdSort1.Key = "cmdSort"
        Me.cmdSort1.Name = "cmdSort1"
        '
        'cmdGroupBy1
        '
        Me.cmdGroupBy1.Key = "cmdGroupBy"
        Me.cmdGroupBy1.Name = "cmdGroupBy1"
        '
        'cmdFormatView1
        '
        Me.cmdFormatView1.Key = "cmdFormatView"
        Me.cmdFormatView1.Name = "cmdFormatView1"
        '
        'cmdAutomaticFormatting1
        '
        Me.cmdAutomaticFormatting1.Key = "cmdAutomaticFormatting"
        Me.cmdAutomaticFormatting1.Name = "cmdAutomaticFormatting1"
        '
        'cmdViewSummary1
        '
        Me.cmdViewSummary1.Key = "cmdViewSummary"
        Me.cmdViewSummary1.Name = "cmdViewSummary1"
        '
        'cmdCurrentView
        '
        Me.cmdCurrentView.Commands.AddRange(New Janus.Windows.UI.CommandBars.UICommand() {Me.cmdShowFields1, Me.cmdSort1, Me.cmdGroupBy1, Me.cmdFormatView1, Me.cmdAutomaticFormatting1, Me.Separator1, Me.cmdViewSummary1})
        Me.cmdCurrentView.Key = "cmdCurrentView"
        Me.cmdCurrentView.Name = "cmdCurrentView"
        Me.cmdCurrentView.Text = "Current View"
        '
        'Separator1
        '
        Me.Separator1.CommandType = Janus.Windows.UI.CommandBars.CommandType.Separator
        Me.Separator1.Key = "Separator"
        Me.Separator1.Name = "Separator1"
        '
        'cmdShowFields
        '
        Me.cmdShowFields.Key = "cmdShowFields"
        Me.cmdShowFields.Name = "cmdShowFields"
        Me.cmdShowFields.Text = "Show Fields..."
        '
        'cmdSort
        '
        Me.cmdSort.Key = "cmdSort"
        Me.cmdSort.Name = "cmdSort"
        Me.cmdSort.Text = "Sort..."
        '
        'cmdGroupBy
        '
        Me.cmdGroupBy.Key = "cmdGroupBy"
        Me.cmdGroupBy.Name = "cmdGroupBy"
        Me.cmdGroupBy.Text = "Group By..."
        '
        'cmdFormatView
        '
        Me.cmdFormatView.Key = "cmdFormatView"
        Me.cmdFormatView.Name = "cmdFormatView"
        Me.cmdFormatView.Text = "Format View..."
        '
        'cmdAutomaticFormatting
        '
        Me.cmdAutomaticFormatting.Key = "cmdAutomaticFormatting"
        Me.cmdAutomaticFormatting.Name = "cmdAutomaticFormatting"
        Me.cmdAutomaticFormatting.Text = "Automatic Formatting"
        '
        'cmdViewSummary
        '
        Me.cmdViewSummary.Key = "cmdViewSummary"
        Me.cmdViewSummary.Name = "cmdViewSummary"
        Me.cmdViewSummary.Text = "View Summary..."
        '
        'cmdSortAscending
        '
        Me.cmdSortAscending.ImageIndex = 6
        Me.cmdSortAscending.Key = "cmdSortAscending"
        Me.cmdSortAscending.Name = "cmdSortAscending"
        Me.cmdSortAscending.Text = "Sort &Ascending"
        '
        'cmdSortDescending
        '
        Me.cmdSortDescending.ImageIndex = 7
        Me.cmdSortDescending.Key = "cmdSortDescending"
        Me.cmdSortDescending.Name = "cmdSortDescending"
        Me.cmdSortDescending.Text = "Sort &Descending"
        '
        'cmdGroupByThisField
        '
        Me.cmdGroupByThisField.ImageIndex = 0
        Me.cmdGroupByThisField.Key = "cmdGroupByThisField"
        Me.cmdGroupByThisField.Name = "cmdGroupByThisField"
        Me.cmdGroupByThisField.Text = "&Group By This Field"
        '
        'cmdGroupByBox
        '
        Me.cmdGroupByBox.CommandType = Janus.Windows.UI.CommandBars.CommandType.Check
        Me.cmdGroupByBox.Image = CType(resources.GetObject("cmdGroupByBox.Image"), System.Drawing.Image)
        Me.cmdGroupByBox.Key = "cmdGroupByBox"
        Me.cmdGroupByBox.Name = "cmdGroupByBox"
        Me.cmdGroupByBox.Text = "Group &By Box"
        Me.cmdGroupByBox.ToolTipText = "Group By Box"
        '
        'cmdRemoveThisColumn
        '
        Me.cmdRemoveThisColumn.Key = "cmdRemoveThisColumn"
        Me.cmdRemoveThisColumn.Name = "cmdRemoveThisColumn"
        Me.cmdRemoveThisColumn.Text = "&Remove This Column"
        '
        'cmdFieldChooser
        '
        Me.cmdFieldChooser.CommandType = Janus.Windows.UI.CommandBars.CommandType.Check
        Me.cmdFieldChooser.Image = CType(resources.GetObject("cmdFieldChooser.Image"), System.Drawing.Image)
        Me.cmdFieldChooser.Key = "cmdFieldChooser"
        Me.cmdFieldChooser.Name = "cmdFieldChooser"
        Me.cmdFieldChooser.Text = "Field &Chooser"
        Me.cmdFieldChooser.ToolTipText = "Field Chooser"
        '
        'cmdAlignLeft1
        '
        Me.cmdAlignLeft1.Key = "cmdAlignLeft"
        Me.cmdAlignLeft1.Name = "cmdAlignLeft1"
        '
        'cmdAlignRight1
        '
        Me.cmdAlignRight1.Key = "cmdAlignRight"
        Me.cmdAlignRight1.Name = "cmdAlignRight1"
        '
        'cmdAlignCenter1
        '
        Me.cmdAlignCenter1.Key = "cmdAlignCenter"
        Me.cmdAlignCenter1.Name = "cmdAlignCenter1"
        '
        'cmdColumnAlignment
        '
        Me.cmdColumnAlignment.Commands.AddRange(New Janus.Windows.UI.CommandBars.UICommand() {Me.cmdAlignLeft1, Me.cmdAlignRight1, Me.cmdAlignCenter1})
        Me.cmdColumnAlignment.Key = "cmdColumnAlignment"
        Me.cmdColumnAlignment.Name = "cmdColumnAlignment"
        Me.cmdColumnAlignment.Text = "A&lignment"
        '
        'cmdBestFit
        '
        Me.cmdBestFit.Key = "cmdBestFit"
        Me.cmdBestFit.Name = "cmdBestFit"
        Me.cmdBestFit.Text = "Best &Fit"
        '
        'cmdCustomizeView
        '
        Me.cmdCustomizeView.Key = "cmdCustomizeView"
        Me.cmdCustomizeView.Name = "cmdCustomizeView"
        Me.cmdCustomizeView.Text = "&Customize"
        '
        'cmdAlignLeft
        '
        Me.cmdAlignLeft.ImageIndex = 3
        Me.cmdAlignLeft.Key = "cmdAlignLeft"
        Me.cmdAlignLeft.Name = "cmdAlignLeft"
        Me.cmdAlignLeft.Text = "Align &Left"
        '
        'cmdAlignRight
        '
        Me.cmdAlignRight.ImageIndex = 5
        Me.cmdAlignRight.Key = "cmdAlignRight"
        Me.cmdAlignRight.Name = "cmdAlignRight"
        Me.cmdAlignRight.Text = "Align &Right"
        '
        'cmdAlignCenter
        '
        Me.cmdAlignCenter.ImageIndex = 4
        Me.cmdAlignCenter.Key = "cmdAlignCenter"
        Me.cmdAlignCenter.Name = "cmdAlignCenter"
        Me.cmdAlignCenter.Text = "&Center"
        '
        'cmdView1
        '
        Me.cmdView1.Key = "cmdView"
        Me.cmdView1.Name = "cmdView1"
        '
        'cmdSortAscending1
        '
        Me.cmdSortAscending1.Key = "cmdSortAscending"
        Me.cmdSortAscending1.Name = "cmdSortAscending1"
        '
        'cmdSortDescending1
        '
        Me.cmdSortDescending1.Key = "cmdSortDescending"
        Me.cmdSortDescending1.Name = "cmdSortDescending1"
        '
        'cmdSeparator1
        '
        Me.cmdSeparator1.CommandType = Janus.Windows.UI.CommandBars.CommandType.Separator
        Me.cmdSeparator1.Key = "Separator"
        Me.cmdSeparator1.Name = "cmdSeparator1"
        '
        'cmdGroupByThisField1
        '
        Me.cmdGroupByThisField1.Key = "cmdGroupByThisField"
        Me.cmdGroupByThisField1.Name = "cmdGroupByThisField1"
        '
        'cmdGroupByBox1
        '
        Me.cmdGroupByBox1.Key = "cmdGroupByBox"
        Me.cmdGroupByBox1.Name = "cmdGroupByBox1"
        '
        'cmdSeparator2
        '
        Me.cmdSeparator2.CommandType = Janus.Windows.UI.CommandBars.CommandType.Separator
        Me.cmdSeparator2.Key = "Separator"
        Me.cmdSeparator2.Name = "cmdSeparator2"
        '
        'cmdRemoveThisColumn1
        '
        Me.cmdRemoveThisColumn1.Key = "cmdRemoveThisColumn"
        Me.cmdRemoveThisColumn1.Name = "cmdRemoveThisColumn1"
        '
        'cmdFieldChooser1
        '
        Me.cmdFieldChooser1.Key = "cmdFieldChooser"
        Me.cmdFieldChooser1.Name = "cmdFieldChooser1"
        '
        'cmdSeparator3
        '
        Me.cmdSeparator3.CommandType = Janus.Windows.UI.CommandBars.CommandType.Separator
        Me.cmdSeparator3.Key = "Separator"
        Me.cmdSeparator3.Name = "cmdSeparator3"
        '
        'cmdColumnAlignment1
        '
        Me.cmdColumnAlignment1.Key = "cmdColumnAlignment"
        Me.cmdColumnAlignment1.Name = "cmdColumnAlignment1"
        '
        'cmdBestFit1
        '
        Me.cmdBestFit1.Key = "cmdBestFit"
        Me.cmdBestFit1.Name = "cmdBestFit1"
        '
        'cmdSeparator4
        '
        Me.cmdSeparator4.CommandType = Janus.Windows.UI.CommandBars.CommandType.Separator
        Me.cmdSeparator4.Key = "Separator"
        Me.cmdSeparator4.Name = "cmdSeparator4"
        '
        'cmdCustomizeView1
        '
        Me.cmdCustomizeView1.Key = "cmdCustomizeView"
        Me.cmdCustomizeView1.Name = "cmdCustomizeView1"
        Me.cmdCustomizeView1.Text = "&Customize Current View..."
        '
        'GridEX
        '
        Me.GridEX.BorderStyle = Janus.Windows.GridEX.BorderStyle.None
        Me.GridEX.BuiltInTextsData = "<LocalizableData ID=""LocalizableStrings"" Collection=""true""><EmptyGridInfo>There" &
    " are no items to show in this view.</EmptyGridInfo></LocalizableData>"
        Me.GridEX.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridEX.EditorsControlStyle.ButtonAppearance = Janus.Windows.GridEX.ButtonAppearance.Regular
        Me.GridEX.Location = New System.Drawing.Point(0, 86)
        Me.GridEX.Name = "GridEX"
        Me.GridEX.SaveSettings = False
        Me.GridEX.ScrollBarWidth = 17
        Me.GridEX.Size = New System.Drawing.Size(560, 202)
        Me.GridEX.TabIndex = 0
        Me.GridEX.VisualStyle = Janus.Windows.GridEX.VisualStyle.Office2003
        '
        'printDocument
        '
        Me.printDocument.GridEX = Me.GridEX
        Me.printDocument.PrintCellBackground = False
        '
        'commandManager
        '
        Me.commandManager.BottomRebar = Me.BottomRebar1
        Me.commandManager.CommandBars.AddRange(New Janus.Windows.UI.CommandBars.UICommandBar() {Me.tbMainMenu, Me.tbStandard})
        Me.commandManager.Commands.AddRange(New Janus.Windows.UI.CommandBars.UICommand() {Me.cmdView, Me.cmdCurrentView, Me.cmdShowFields, Me.cmdSort, Me.cmdGroupBy, Me.cmdFormatView, Me.cmdAutomaticFormatting, Me.cmdViewSummary, Me.cmdSortAscending, Me.cmdSortDescending, Me.cmdGroupByThisField, Me.cmdGroupByBox, Me.cmdRemoveThisColumn, Me.cmdFieldChooser, Me.cmdColumnAlignment, Me.cmdBestFit, Me.cmdCustomizeView, Me.cmdAlignLeft, Me.cmdAlignRight, Me.cmdAlignCenter, Me.cmdFilter})
        Me.commandManager.ContainerControl = Me
        Me.commandManager.ContextMenus.AddRange(New Janus.Windows.UI.CommandBars.UIContextMenu() {Me.cmHeader})
        Me.commandManager.EditContextMenu.SetUseJanusEditMenu(Me.GridEX, True)
        Me.commandManager.Id = New System.Guid("deb99014-92e4-4dbc-b2ca-598d67fccefe")
        Me.commandManager.ImageList = Me.imgToolbar
        Me.commandManager.LeftRebar = Me.LeftRebar1
        Me.commandManager.RightRebar = Me.RightRebar1
        Me.commandManager.TopRebar = Me.TopRebar1
        '
        'BottomRebar1
        '
        Me.BottomRebar1.CommandManager = Me.commandManager
        Me.BottomRebar1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.BottomRebar1.Location = New System.Drawing.Point(0, 0)
        Me.BottomRebar1.Name = "BottomRebar1"
        Me.BottomRebar1.Size = New System.Drawing.Size(0, 0)
        '
        'tbMainMenu
        '
        Me.tbMainMenu.CommandBarType = Janus.Windows.UI.CommandBars.CommandBarType.MenuBar
        Me.tbMainMenu.CommandManager = Me.commandManager
        Me.tbMainMenu.Commands.AddRange(New Janus.Windows.UI.CommandBars.UICommand() {Me.cmdView1})
        Me.tbMainMenu.Key = "MainMenu"
        Me.tbMainMenu.Location = New System.Drawing.Point(0, 0)
        Me.tbMainMenu.Name = "tbMainMenu"
        Me.tbMainMenu.RowIndex = 0
        Me.tbMainMenu.Size = New System.Drawing.Size(560, 26)
        Me.tbMainMenu.Text = "CommandBar1"
        '
        'tbStandard
        '
        Me.tbStandard.CommandManager = Me.commandManager
        Me.tbStandard.Commands.AddRange(New Janus.Windows.UI.CommandBars.UICommand() {Me.cmdGroupByBox2, Me.cmdFieldChooser2, Me.cmdFilter1})
        Me.tbStandard.Key = "Standard"
        Me.tbStandard.Location = New System.Drawing.Point(0, 26)
        Me.tbStandard.Name = "tbStandard"
        Me.tbStandard.RowIndex = 1
        Me.tbStandard.Size = New System.Drawing.Size(92, 28)
        Me.tbStandard.Text = "CommandBar1"
        '
        'cmdGroupByBox2
        '
        Me.cmdGroupByBox2.CommandStyle = Janus.Windows.UI.CommandBars.CommandStyle.Image
        Me.cmdGroupByBox2.Key = "cmdGroupByBox"
        Me.cmdGroupByBox2.MergeOrder = 3
        Me.cmdGroupByBox2.Name = "cmdGroupByBox2"
        '
        'cmdFieldChooser2
        '
        Me.cmdFieldChooser2.CommandStyle = Janus.Windows.UI.CommandBars.CommandStyle.Image
        Me.cmdFieldChooser2.Key = "cmdFieldChooser"
        Me.cmdFieldChooser2.MergeOrder = 3
        Me.cmdFieldChooser2.Name = "cmdFieldChooser2"
        '
        'cmdFilter1
        '
        Me.cmdFilter1.CommandStyle = Janus.Windows.UI.CommandBars.CommandStyle.Image
        Me.cmdFilter1.Key = "cmdFilter"
        Me.cmdFilter1.MergeOrder = 3
        Me.cmdFilter1.Name = "cmdFilter1"
        '
        'cmdFilter
        '
        Me.cmdFilter.Checked = Janus.Windows.UI.InheritableBoolean.[True]
        Me.cmdFilter.CommandType = Janus.Windows.UI.CommandBars.CommandType.Check
        Me.cmdFilter.ImageIndex = 8
        Me.cmdFilter.Key = "cmdFilter"
        Me.cmdFilter.Name = "cmdFilter"
        Me.cmdFilter.Text = "&Filter"
        Me.cmdFilter.ToolTipText = "Filter By"
        '
        'cmHeader
        '
        Me.cmHeader.CommandManager = Me.commandManager
        Me.cmHeader.Commands.AddRange(New Janus.Windows.UI.CommandBars.UICommand() {Me.cmdSortAscending1, Me.cmdSortDescending1, Me.cmdSeparator1, Me.cmdGroupByThisField1, Me.cmdGroupByBox1, Me.cmdFilter2, Me.cmdSeparator2, Me.cmdRemoveThisColumn1, Me.cmdFieldChooser1, Me.cmdSeparator3, Me.cmdColumnAlignment1, Me.cmdBestFit1, Me.cmdSeparator4, Me.cmdCustomizeView1})
        Me.cmHeader.Key = "HeaderMenu"
        '
        'cmdFilter2
        '
        Me.cmdFilter2.Key = "cmdFilter"
        Me.cmdFilter2.Name = "cmdFilter2"
        '
        'imgToolbar
        '
        Me.imgToolbar.ImageStream = CType(resources.GetObject("imgToolbar.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgToolbar.TransparentColor = System.Drawing.Color.Transparent
        Me.imgToolbar.Images.SetKeyName(0, "")
        Me.imgToolbar.Images.SetKeyName(1, "")
        Me.imgToolbar.Images.SetKeyName(2, "")
        Me.imgToolbar.Images.SetKeyName(3, "")
        Me.imgToolbar.Images.SetKeyName(4, "")
        Me.imgToolbar.Images.SetKeyName(5, "")
        Me.imgToolbar.Images.SetKeyName(6, "")
        Me.imgToolbar.Images.SetKeyName(7, "")
        Me.imgToolbar.Images.SetKeyName(8, "Filter.ico")
        '
        'LeftRebar1
        '
        Me.LeftRebar1.CommandManager = Me.commandManager
        Me.LeftRebar1.Dock = System.Windows.Forms.DockStyle.Left
        Me.LeftRebar1.Location = New System.Drawing.Point(0, 0)
        Me.LeftRebar1.Name = "LeftRebar1"
        Me.LeftRebar1.Size = New System.Drawing.Size(0, 0)
        '
        'RightRebar1
        '
        Me.RightRebar1.CommandManager = Me.commandManager
        Me.RightRebar1.Dock = System.Windows.Forms.DockStyle.Right
        Me.RightRebar1.Location = New System.Drawing.Point(0, 0)
        Me.RightRebar1.Name = "RightRebar1"
        Me.RightRebar1.Size = New System.Drawing.Size(0, 0)
        '
        'TopRebar1
        '
        Me.TopRebar1.CommandBars.AddRange(New Janus.Windows.UI.CommandBars.UICommandBar() {Me.tbMainMenu, Me.tbStandard})
        Me.TopRebar1.CommandManager = Me.commandManager
        Me.TopRebar1.Controls.Add(Me.tbMainMenu)
        Me.TopRebar1.Controls.Add(Me.tbStandard)
        Me.TopRebar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.TopRebar1.Location = New System.Drawing.Point(0, 0)
        Me.TopRebar1.Name = "TopRebar1"
        Me.TopRebar1.Size = New System.Drawing.Size(560, 54)
        '
        'FilterEditor1
        '
        Me.FilterEditor1.AutoApply = True
        Me.FilterEditor1.AutomaticHeightResize = True
        Me.FilterEditor1.BackColor = System.Drawing.Color.Transparent
        Me.FilterEditor1.Dock = System.Windows.Forms.DockStyle.Top
        Me.FilterEditor1.InnerAreaStyle = Janus.Windows.UI.Dock.PanelInnerAreaStyle.DefaultGroupBoxForm
        Me.FilterEditor1.Location = New System.Drawing.Point(0, 54)
        Me.FilterEditor1.MinSize = New System.Drawing.Size(0, 0)
        Me.FilterEditor1.Name = "FilterEditor1"
        Me.FilterEditor1.ScrollMode = Janus.Windows.UI.Dock.ScrollMode.Vertical
        Me.FilterEditor1.ScrollStep = 15
        Me.FilterEditor1.Size = New System.Drawing.Size(560, 32)
        Me.FilterEditor1.SourceControl = Me.GridEX
        '
        'GridEXView
        '
        Me.Controls.Add(Me.GridEX)
        Me.Controls.Add(Me.FilterEditor1)
        Me.Controls.Add(Me.TopRebar1)
        Me.Name = "GridEXView"
        Me.Size = New System.Drawing.Size(560, 288)
        CType(Me.GridEX, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.commandManager, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BottomRebar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbMainMenu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbStandard, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmHeader, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LeftRebar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RightRebar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TopRebar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TopRebar1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
