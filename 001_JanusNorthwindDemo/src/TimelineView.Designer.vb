<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TimelineView
  Inherits Janus.NorthwindDemo.ContentViewControl

  'UserControl overrides dispose to clean up the component list.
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
  Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TimelineView))
    Me.cmdCurrentView1 = New Janus.Windows.UI.CommandBars.UICommand("cmdCurrentView")
    Me.cmdView = New Janus.Windows.UI.CommandBars.UICommand("cmdView")
    Me.cmdCurrentView2 = New Janus.Windows.UI.CommandBars.UICommand("cmdCurrentView")
    Me.cmdGroupBy1 = New Janus.Windows.UI.CommandBars.UICommand("cmdGroupBy")
    Me.cmdFormatting1 = New Janus.Windows.UI.CommandBars.UICommand("cmdFormatting")
    Me.cmdCurrentView = New Janus.Windows.UI.CommandBars.UICommand("cmdCurrentView")
    Me.cmdTimescale1 = New Janus.Windows.UI.CommandBars.UICommand("cmdTimescale")
    Me.cmdGroupBy = New Janus.Windows.UI.CommandBars.UICommand("cmdGroupBy")
    Me.cmdFormatting = New Janus.Windows.UI.CommandBars.UICommand("cmdFormatting")
    Me.cmdView1 = New Janus.Windows.UI.CommandBars.UICommand("cmdView")
    Me.Timeline = New Janus.Windows.TimeLine.TimeLine()
    Me.printDocument = New Janus.Windows.TimeLine.TimeLinePrintDocument()
    Me.commandManager = New Janus.Windows.UI.CommandBars.UICommandManager(Me.components)
    Me.BottomRebar1 = New Janus.Windows.UI.CommandBars.UIRebar()
    Me.UiCommandBar1 = New Janus.Windows.UI.CommandBars.UICommandBar()
    Me.UiCommandBar2 = New Janus.Windows.UI.CommandBars.UICommandBar()
    Me.cmdGroupBy2 = New Janus.Windows.UI.CommandBars.UICommand("cmdGroupBy")
    Me.cmdFormatting2 = New Janus.Windows.UI.CommandBars.UICommand("cmdFormatting")
    Me.cmdTimescale2 = New Janus.Windows.UI.CommandBars.UICommand("cmdTimescale")
    Me.cmdTimescale = New Janus.Windows.UI.CommandBars.UICommand("cmdTimescale")
    Me.LeftRebar1 = New Janus.Windows.UI.CommandBars.UIRebar()
    Me.RightRebar1 = New Janus.Windows.UI.CommandBars.UIRebar()
    Me.TopRebar1 = New Janus.Windows.UI.CommandBars.UIRebar()
    Me.FilterEditor1 = New Janus.Windows.FilterEditor.FilterEditor()
    CType(Me.Timeline, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.commandManager, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.BottomRebar1, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.UiCommandBar1, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.UiCommandBar2, System.ComponentModel.ISupportInitialize).BeginInit()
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
    Me.cmdView.Commands.AddRange(New Janus.Windows.UI.CommandBars.UICommand() {Me.cmdCurrentView2})
    Me.cmdView.Key = "cmdView"
    Me.cmdView.MergeOrder = 1
    Me.cmdView.MergeType = Janus.Windows.UI.CommandBars.CommandMergeType.Add
    Me.cmdView.Name = "cmdView"
    Me.cmdView.Text = "View"
    '
    'cmdCurrentView2
    '
    Me.cmdCurrentView2.Key = "cmdCurrentView"
    Me.cmdCurrentView2.Name = "cmdCurrentView2"
    '
    'cmdGroupBy1
    '
    Me.cmdGroupBy1.Key = "cmdGroupBy"
    Me.cmdGroupBy1.Name = "cmdGroupBy1"
    '
    'cmdFormatting1
    '
    Me.cmdFormatting1.Key = "cmdFormatting"
    Me.cmdFormatting1.Name = "cmdFormatting1"
    '
    'cmdCurrentView
    '
    Me.cmdCurrentView.Commands.AddRange(New Janus.Windows.UI.CommandBars.UICommand() {Me.cmdGroupBy1, Me.cmdFormatting1, Me.cmdTimescale1})
    Me.cmdCurrentView.Key = "cmdCurrentView"
    Me.cmdCurrentView.Name = "cmdCurrentView"
    Me.cmdCurrentView.Text = "Current View"
    '
    'cmdTimescale1
    '
    Me.cmdTimescale1.Key = "cmdTimescale"
    Me.cmdTimescale1.Name = "cmdTimescale1"
    '
    'cmdGroupBy
    '
    Me.cmdGroupBy.Image = CType(resources.GetObject("cmdGroupBy.Image"), System.Drawing.Image)
    Me.cmdGroupBy.Key = "cmdGroupBy"
    Me.cmdGroupBy.Name = "cmdGroupBy"
    Me.cmdGroupBy.Text = "Group By..."
    Me.cmdGroupBy.ToolTipText = "Group By..."
    '
    'cmdFormatting
    '
    Me.cmdFormatting.Image = CType(resources.GetObject("cmdFormatting.Image"), System.Drawing.Image)
    Me.cmdFormatting.Key = "cmdFormatting"
    Me.cmdFormatting.Name = "cmdFormatting"
    Me.cmdFormatting.Text = "Automatic Formatting..."
    Me.cmdFormatting.ToolTipText = "Automatic Formatting..."
    '
    'cmdView1
    '
    Me.cmdView1.Key = "cmdView"
    Me.cmdView1.Name = "cmdView1"
    '
    'Timeline
    '
    Me.Timeline.BorderStyle = Janus.Windows.TimeLine.BorderStyle.None
    Me.Timeline.Dock = System.Windows.Forms.DockStyle.Fill
    Me.Timeline.DropDownCalendar.Name = ""
    Me.Timeline.FirstDate = New Date(2004, 3, 10, 0, 0, 0, 0)
    Me.Timeline.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Timeline.Location = New System.Drawing.Point(0, 98)
    Me.Timeline.MaxDate = New Date(9998, 12, 31, 23, 59, 59, 0)
    Me.Timeline.MiddleTier.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Timeline.MiddleTier.Interval = Janus.Windows.TimeLine.TimeLineInterval.Days
    Me.Timeline.Name = "Timeline"
    Me.Timeline.Size = New System.Drawing.Size(544, 230)
    Me.Timeline.StartTimeMember = "OrderDate"
    Me.Timeline.TabIndex = 0
    Me.Timeline.Text = "TimeLine1"
    Me.Timeline.TextMember = "OrderID"
    Me.Timeline.VisualStyle = Janus.Windows.TimeLine.VisualStyle.VS2005
    AddHandler Me.Timeline.DoubleClick, AddressOf Me.Timeline_DoubleClick
    AddHandler Me.Timeline.SelectedItemsChanged, AddressOf Me.Timeline_SelectedItemsChanged
    '
    'printDocument
    '
    Me.printDocument.PrintCollapsedRows = False
    Me.printDocument.TimeLine = Me.Timeline
    '
    'commandManager
    '
    Me.commandManager.BottomRebar = Me.BottomRebar1
    Me.commandManager.CommandBars.AddRange(New Janus.Windows.UI.CommandBars.UICommandBar() {Me.UiCommandBar1, Me.UiCommandBar2})
    Me.commandManager.Commands.AddRange(New Janus.Windows.UI.CommandBars.UICommand() {Me.cmdView, Me.cmdCurrentView, Me.cmdGroupBy, Me.cmdFormatting, Me.cmdTimescale})
    Me.commandManager.ContainerControl = Me
    Me.commandManager.EditContextMenu.SetUseJanusEditMenu(Me.Timeline, True)
    Me.commandManager.Id = New System.Guid("4ff96e90-9b0c-49a4-988f-d37b740ec04e")
    Me.commandManager.LeftRebar = Me.LeftRebar1
    Me.commandManager.RightRebar = Me.RightRebar1
    Me.commandManager.TopRebar = Me.TopRebar1
    AddHandler Me.commandManager.CommandClick, AddressOf Me.commandManager_CommandClick
    '
    'BottomRebar1
    '
    Me.BottomRebar1.CommandManager = Me.commandManager
    Me.BottomRebar1.Dock = System.Windows.Forms.DockStyle.Bottom
    Me.BottomRebar1.Location = New System.Drawing.Point(0, 0)
    Me.BottomRebar1.Name = "BottomRebar1"
    Me.BottomRebar1.Size = New System.Drawing.Size(0, 0)
    '
    'UiCommandBar1
    '
    Me.UiCommandBar1.CommandBarType = Janus.Windows.UI.CommandBars.CommandBarType.MenuBar
    Me.UiCommandBar1.CommandManager = Me.commandManager
    Me.UiCommandBar1.Commands.AddRange(New Janus.Windows.UI.CommandBars.UICommand() {Me.cmdView1})
    Me.UiCommandBar1.Key = "MainMenu"
    Me.UiCommandBar1.Location = New System.Drawing.Point(0, 0)
    Me.UiCommandBar1.Name = "UiCommandBar1"
    Me.UiCommandBar1.RowIndex = 0
    Me.UiCommandBar1.Size = New System.Drawing.Size(544, 26)
    Me.UiCommandBar1.Text = "CommandBar1"
    '
    'UiCommandBar2
    '
    Me.UiCommandBar2.CommandManager = Me.commandManager
    Me.UiCommandBar2.Commands.AddRange(New Janus.Windows.UI.CommandBars.UICommand() {Me.cmdGroupBy2, Me.cmdFormatting2, Me.cmdTimescale2})
    Me.UiCommandBar2.CommandsStyle = Janus.Windows.UI.CommandBars.CommandStyle.Text
    Me.UiCommandBar2.Key = "Timeline"
    Me.UiCommandBar2.Location = New System.Drawing.Point(3, 26)
    Me.UiCommandBar2.MergeRowOrder = 1
    Me.UiCommandBar2.Name = "UiCommandBar2"
    Me.UiCommandBar2.RowIndex = 1
    Me.UiCommandBar2.Size = New System.Drawing.Size(149, 28)
    Me.UiCommandBar2.Text = "Timeline"
    '
    'cmdGroupBy2
    '
    Me.cmdGroupBy2.Key = "cmdGroupBy"
    Me.cmdGroupBy2.Name = "cmdGroupBy2"
    '
    'cmdFormatting2
    '
    Me.cmdFormatting2.Key = "cmdFormatting"
    Me.cmdFormatting2.Name = "cmdFormatting2"
    '
    'cmdTimescale2
    '
    Me.cmdTimescale2.Key = "cmdTimescale"
    Me.cmdTimescale2.Name = "cmdTimescale2"
    '
    'cmdTimescale
    '
    Me.cmdTimescale.CommandStyle = Janus.Windows.UI.CommandBars.CommandStyle.ImageAndText
    Me.cmdTimescale.Image = CType(resources.GetObject("cmdTimescale.Image"), System.Drawing.Image)
    Me.cmdTimescale.Key = "cmdTimescale"
    Me.cmdTimescale.Name = "cmdTimescale"
    Me.cmdTimescale.Text = "Timescale"
    Me.cmdTimescale.ToolTipText = "Timescale"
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
    Me.TopRebar1.CommandBars.AddRange(New Janus.Windows.UI.CommandBars.UICommandBar() {Me.UiCommandBar1, Me.UiCommandBar2})
    Me.TopRebar1.CommandManager = Me.commandManager
    Me.TopRebar1.Controls.Add(Me.UiCommandBar1)
    Me.TopRebar1.Controls.Add(Me.UiCommandBar2)
    Me.TopRebar1.Dock = System.Windows.Forms.DockStyle.Top
    Me.TopRebar1.Location = New System.Drawing.Point(0, 0)
    Me.TopRebar1.Name = "TopRebar1"
    Me.TopRebar1.Size = New System.Drawing.Size(544, 54)
    '
    'FilterEditor1
    '
    Me.FilterEditor1.AutoApply = True
    Me.FilterEditor1.AutomaticHeightResize = True
    Me.FilterEditor1.BackColor = System.Drawing.Color.Transparent
    Me.FilterEditor1.Dock = System.Windows.Forms.DockStyle.Top
    Me.FilterEditor1.InnerAreaStyle = Janus.Windows.UI.Dock.PanelInnerAreaStyle.UseFormatStyle
    Me.FilterEditor1.Location = New System.Drawing.Point(0, 54)
    Me.FilterEditor1.MinSize = New System.Drawing.Size(16, 44)
    Me.FilterEditor1.Name = "FilterEditor1"
    Me.FilterEditor1.ScrollMode = Janus.Windows.UI.Dock.ScrollMode.Pager
    Me.FilterEditor1.ScrollStep = 15
    Me.FilterEditor1.Size = New System.Drawing.Size(544, 44)
    Me.FilterEditor1.SourceControl = Me.Timeline
    '
    'TimelineView
    '
    Me.Controls.Add(Me.Timeline)
    Me.Controls.Add(Me.FilterEditor1)
    Me.Controls.Add(Me.TopRebar1)
    Me.Name = "TimelineView"
    Me.Size = New System.Drawing.Size(544, 328)
    CType(Me.Timeline, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.commandManager, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.BottomRebar1, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.UiCommandBar1, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.UiCommandBar2, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.LeftRebar1, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.RightRebar1, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.TopRebar1, System.ComponentModel.ISupportInitialize).EndInit()
    Me.TopRebar1.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub

  Protected Timeline As Janus.Windows.TimeLine.TimeLine
  Protected printDocument As Janus.Windows.TimeLine.TimeLinePrintDocument
  Protected TopRebar1 As Janus.Windows.UI.CommandBars.UIRebar
  Protected UiCommandBar1 As Janus.Windows.UI.CommandBars.UICommandBar
  Protected commandManager As Janus.Windows.UI.CommandBars.UICommandManager
  Protected cmdCurrentView1 As Janus.Windows.UI.CommandBars.UICommand
  Protected cmdView As Janus.Windows.UI.CommandBars.UICommand
  Protected cmdGroupBy1 As Janus.Windows.UI.CommandBars.UICommand
  Protected cmdFormatting1 As Janus.Windows.UI.CommandBars.UICommand
  Protected cmdCurrentView As Janus.Windows.UI.CommandBars.UICommand
  Protected cmdGroupBy As Janus.Windows.UI.CommandBars.UICommand
  Protected cmdFormatting As Janus.Windows.UI.CommandBars.UICommand
  Protected cmdView1 As Janus.Windows.UI.CommandBars.UICommand
  Protected BottomRebar1 As Janus.Windows.UI.CommandBars.UIRebar
  Protected LeftRebar1 As Janus.Windows.UI.CommandBars.UIRebar
  Protected RightRebar1 As Janus.Windows.UI.CommandBars.UIRebar
  Protected cmdCurrentView2 As Janus.Windows.UI.CommandBars.UICommand
  Friend cmdTimescale As Janus.Windows.UI.CommandBars.UICommand
  Friend cmdTimescale1 As Janus.Windows.UI.CommandBars.UICommand
  Friend UiCommandBar2 As Janus.Windows.UI.CommandBars.UICommandBar
  Friend cmdGroupBy2 As Janus.Windows.UI.CommandBars.UICommand
  Friend cmdFormatting2 As Janus.Windows.UI.CommandBars.UICommand
  Friend cmdTimescale2 As Janus.Windows.UI.CommandBars.UICommand
  Friend FilterEditor1 As Janus.Windows.FilterEditor.FilterEditor

End Class
