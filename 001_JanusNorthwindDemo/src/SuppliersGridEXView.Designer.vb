<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class SuppliersGridEXView
    Inherits Janus.NorthwindDemo.GridEXView

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList

    Public Sub New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim GridEX_Layout_0 As Janus.Windows.GridEX.GridEXLayout = New Janus.Windows.GridEX.GridEXLayout()
        Dim GridEXLayout2 As Janus.Windows.GridEX.GridEXLayout = New Janus.Windows.GridEX.GridEXLayout()
        Dim GridEXLayout3 As Janus.Windows.GridEX.GridEXLayout = New Janus.Windows.GridEX.GridEXLayout()
        Dim GridEXLayout4 As Janus.Windows.GridEX.GridEXLayout = New Janus.Windows.GridEX.GridEXLayout()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SuppliersGridEXView))
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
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
        Me.GridEX.BuiltInTextsData = "<LocalizableData ID=""LocalizableStrings"" Collection=""true""><EmptyGridInfo>There a" & _
            "re no items to show in this view</EmptyGridInfo></LocalizableData>"
        Me.GridEX.CardCaptionFormatStyle.FontBold = Janus.Windows.GridEX.TriState.[True]
        Me.GridEX.CardCaptionPrefix = "Supplier:"
        Me.GridEX.CardInnerSpacing = 4
        Me.GridEX.CardSpacing = 11
        Me.GridEX.CardViewGridlines = Janus.Windows.GridEX.CardViewGridlines.Both
        Me.GridEX.DelayEditionOnClick = True
        Me.GridEX.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.GridEX.GroupByBoxVisible = False
        Me.GridEX.ImageList = Me.ImageList1
        GridEXLayout2.Description = "Address Cards"
        GridEXLayout2.IsCurrentLayout = True
        GridEXLayout2.Key = "Address Cards"
        GridEXLayout2.LayoutString = resources.GetString("gridEXLayout2.LayoutString")
        GridEXLayout2.Tag = ""
        GridEXLayout3.Description = "By Country"
        GridEXLayout3.Key = "ByCountry"
        GridEXLayout3.LayoutString = resources.GetString("gridEXLayout3.LayoutString")
        GridEXLayout4.Description = "Alphabetical List"
        GridEXLayout4.Key = "AlphabeticalList"
        GridEXLayout4.LayoutString = resources.GetString("gridEXLayout4.LayoutString")
        GridEX_Layout_0.ChildLayouts.AddRange(New Janus.Windows.GridEX.GridEXLayout() {GridEXLayout2, GridEXLayout3, GridEXLayout4})
        GridEX_Layout_0.Key = "Suppliers"
        GridEX_Layout_0.LayoutString = resources.GetString("gridEXLayout1.LayoutString")
        GridEX_Layout_0.Tag = "NOSHOW"
        Me.GridEX.Layouts.AddRange(New Janus.Windows.GridEX.GridEXLayout() {GridEX_Layout_0})
        Me.GridEX.Location = New System.Drawing.Point(0, 98)
        Me.GridEX.SelectedFormatStyle.Blend = 0.5!
        Me.GridEX.SelectedFormatStyle.ForeColor = System.Drawing.SystemColors.WindowText
        Me.GridEX.Size = New System.Drawing.Size(560, 190)
        Me.GridEX.View = Janus.Windows.GridEX.View.CardView
        '
        'TopRebar1
        '
        Me.TopRebar1.Size = New System.Drawing.Size(560, 54)
        '
        'commandManager
        '
        Me.commandManager.EditContextMenu.SetUseJanusEditMenu(Me.GridEX, True)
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
        '
        'SuppliersGridEXView
        '
        Me.Name = "SuppliersGridEXView"
        CType(Me.GridEX, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TopRebar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TopRebar1.ResumeLayout(False)
        CType(Me.cmHeader, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.commandManager, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbMainMenu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbStandard, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
