<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents tsCommands As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbNew As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbEdit As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbDelete As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbPrint As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbPrintPreview As System.Windows.Forms.ToolStripButton
    Friend WithEvents splitMain As System.Windows.Forms.SplitContainer
    Friend WithEvents tvFolders As System.Windows.Forms.TreeView
    Friend WithEvents lblViews As System.Windows.Forms.Label
    Friend WithEvents lstViews As System.Windows.Forms.ListBox
    Friend WithEvents splitContent As System.Windows.Forms.SplitContainer
    Friend WithEvents ssMain As System.Windows.Forms.StatusStrip
    Friend WithEvents sblInfo As System.Windows.Forms.ToolStripStatusLabel

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.tsCommands = New System.Windows.Forms.ToolStrip()
        Me.tsbNew = New System.Windows.Forms.ToolStripButton()
        Me.tsbEdit = New System.Windows.Forms.ToolStripButton()
        Me.tsbDelete = New System.Windows.Forms.ToolStripButton()
        Me.tsSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbPrint = New System.Windows.Forms.ToolStripButton()
        Me.tsbPrintPreview = New System.Windows.Forms.ToolStripButton()
        Me.splitMain = New System.Windows.Forms.SplitContainer()
        Me.tvFolders = New System.Windows.Forms.TreeView()
        Me.lblViews = New System.Windows.Forms.Label()
        Me.lstViews = New System.Windows.Forms.ListBox()
        Me.splitContent = New System.Windows.Forms.SplitContainer()
        Me.ssMain = New System.Windows.Forms.StatusStrip()
        Me.sblInfo = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tsCommands.SuspendLayout()
        Me.splitMain.Panel1.SuspendLayout()
        Me.splitMain.Panel2.SuspendLayout()
        Me.splitMain.SuspendLayout()
        Me.splitContent.SuspendLayout()
        Me.ssMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'tsCommands
        '
        Me.tsCommands.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbNew, Me.tsbEdit, Me.tsbDelete, Me.tsSeparator1, Me.tsbPrint, Me.tsbPrintPreview})
        Me.tsCommands.Name = "tsCommands"
        Me.tsbNew.Name = "tsbNew"
        Me.tsbNew.Text = "&New"
        Me.tsbEdit.Name = "tsbEdit"
        Me.tsbEdit.Text = "&Edit"
        Me.tsbDelete.Name = "tsbDelete"
        Me.tsbDelete.Text = "&Delete"
        Me.tsbPrint.Name = "tsbPrint"
        Me.tsbPrint.Text = "&Print"
        Me.tsbPrintPreview.Name = "tsbPrintPreview"
        Me.tsbPrintPreview.Text = "Print Pre&view"
        '
        'splitMain
        '
        Me.splitMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitMain.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.splitMain.Name = "splitMain"
        Me.splitMain.Panel1.Controls.Add(Me.tvFolders)
        Me.splitMain.Panel1.Controls.Add(Me.lblViews)
        Me.splitMain.Panel1.Controls.Add(Me.lstViews)
        Me.splitMain.Panel2.Controls.Add(Me.splitContent)
        Me.splitMain.Size = New System.Drawing.Size(984, 614)
        Me.splitMain.SplitterDistance = 220
        '
        'tvFolders
        '
        Me.tvFolders.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvFolders.HideSelection = False
        Me.tvFolders.Name = "tvFolders"
        '
        'lblViews
        '
        Me.lblViews.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblViews.Name = "lblViews"
        Me.lblViews.Size = New System.Drawing.Size(220, 20)
        Me.lblViews.Text = "Current View"
        '
        'lstViews
        '
        Me.lstViews.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lstViews.IntegralHeight = False
        Me.lstViews.Name = "lstViews"
        Me.lstViews.Size = New System.Drawing.Size(220, 140)
        '
        'splitContent
        '
        Me.splitContent.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitContent.Name = "splitContent"
        Me.splitContent.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.splitContent.Size = New System.Drawing.Size(760, 614)
        Me.splitContent.SplitterDistance = 400
        '
        'ssMain
        '
        Me.ssMain.AutoSize = False
        Me.ssMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.sblInfo})
        Me.ssMain.Name = "ssMain"
        Me.ssMain.Size = New System.Drawing.Size(984, 22)
        Me.sblInfo.Name = "sblInfo"
        '
        'MainForm
        '
        Me.ClientSize = New System.Drawing.Size(984, 661)
        Me.Controls.Add(Me.splitMain)
        Me.Controls.Add(Me.tsCommands)
        Me.Controls.Add(Me.ssMain)
        Me.Name = "MainForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Northwind"
        Me.tsCommands.ResumeLayout(False)
        Me.tsCommands.PerformLayout()
        Me.splitMain.Panel1.ResumeLayout(False)
        Me.splitMain.Panel2.ResumeLayout(False)
        Me.splitMain.ResumeLayout(False)
        Me.splitContent.ResumeLayout(False)
        Me.ssMain.ResumeLayout(False)
        Me.ssMain.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
