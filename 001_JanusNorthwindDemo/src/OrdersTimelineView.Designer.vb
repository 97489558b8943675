<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class OrdersTimelineView
    Inherits Janus.NorthwindDemo.TimelineView

    'Form overrides dispose to clean up the component list.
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents imageList1 As System.Windows.Forms.ImageList
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim OrdersLayout1 As Janus.Windows.TimeLine.TimeLineLayout = New Janus.Windows.TimeLine.TimeLineLayout()
        Dim OrdersLayout2 As Janus.Windows.TimeLine.TimeLineLayout = New Janus.Windows.TimeLine.TimeLineLayout()
        Dim OrdersLayout3 As Janus.Windows.TimeLine.TimeLineLayout = New Janus.Windows.TimeLine.TimeLineLayout()
        Dim OrdersLayout4 As Janus.Windows.TimeLine.TimeLineLayout = New Janus.Windows.TimeLine.TimeLineLayout()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(OrdersTimelineView))
        Me.imageList1 = New System.Windows.Forms.ImageList(Me.components)
        CType(Me.Timeline, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TopRebar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TopRebar1.SuspendLayout()
        CType(Me.UiCommandBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.commandManager, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BottomRebar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LeftRebar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RightRebar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Timeline
        '
        Me.Timeline.AllowEdit = False
        Me.Timeline.BackgroundFormatStyle.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Timeline.DropDownCalendar.Name = ""
        Me.Timeline.EndTimeMember = "ShippedDate"
        Me.Timeline.FirstDate = New Date(2002, 4, 23, 0, 0, 0, 0)
        Me.Timeline.FlatBorderColor = System.Drawing.SystemColors.ControlDark
        Me.Timeline.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Timeline.GridLines = Janus.Windows.TimeLine.GridLines.None
        Me.Timeline.ImageList = Me.imageList1
        Me.Timeline.ItemsLineStyle = Janus.Windows.TimeLine.ItemsLineStyle.Symbol
        Me.Timeline.ItemsPrefix = "Order No:"
        OrdersLayout2.DataMember = "Orders"
        OrdersLayout2.Description = "Timeline By Employee-Ship Via"
        OrdersLayout2.Key = "Employee-ShipVia"
        OrdersLayout2.LayoutString = resources.GetString("timeLineLayout2.LayoutString")
        OrdersLayout3.Description = "Timeline By Employee-Customer"
        OrdersLayout3.Key = "Employee-Customer"
        OrdersLayout3.LayoutString = resources.GetString("timeLineLayout3.LayoutString")
        OrdersLayout4.Description = "Timeline By Country-Customer"
        OrdersLayout4.Key = "Country-Customer"
        OrdersLayout4.LayoutString = resources.GetString("timeLineLayout4.LayoutString")
        OrdersLayout1.ChildLayouts.AddRange(New Janus.Windows.TimeLine.TimeLineLayout() {OrdersLayout2, OrdersLayout3, OrdersLayout4})
        OrdersLayout1.IsCurrentLayout = True
        OrdersLayout1.Key = "Base"
        OrdersLayout1.LayoutString = resources.GetString("timeLineLayout1.LayoutString")
        OrdersLayout1.Tag = "NOSHOW"
        Me.Timeline.Layouts.AddRange(New Janus.Windows.TimeLine.TimeLineLayout() {OrdersLayout1})
        Me.Timeline.MiddleTier.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Timeline.MiddleTier.Interval = Janus.Windows.TimeLine.TimeLineInterval.Month
        Me.Timeline.RowHeaderWidth = 140
        Me.Timeline.ScrollBarStyle.ScrollBarColor = System.Drawing.SystemColors.ScrollBar
        Me.Timeline.ShowLastGroupAsRowHeader = True
        Me.Timeline.WorkingTimeFormatStyle.BackColor = System.Drawing.SystemColors.Window
        AddHandler Me.Timeline.ItemRead, AddressOf Me.Timeline_ItemRead
        '
        'TopRebar1
        '
        Me.TopRebar1.Size = New System.Drawing.Size(544, 54)
        '
        'commandManager
        '
        Me.commandManager.EditContextMenu.SetUseJanusEditMenu(Me.Timeline, True)
        '
        'imageList1
        '
        Me.imageList1.ImageStream = CType(resources.GetObject("imageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.imageList1.Images.SetKeyName(0, "")
        Me.imageList1.Images.SetKeyName(1, "")
        Me.imageList1.Images.SetKeyName(2, "")
        Me.imageList1.Images.SetKeyName(3, "")
        Me.imageList1.Images.SetKeyName(4, "")
        Me.imageList1.Images.SetKeyName(5, "")
        '
        'OrdersTimelineView
        '
        Me.Name = "OrdersTimelineView"
        CType(Me.Timeline, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TopRebar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TopRebar1.ResumeLayout(False)
        CType(Me.UiCommandBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.commandManager, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BottomRebar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LeftRebar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RightRebar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
