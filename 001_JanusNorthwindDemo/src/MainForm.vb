''' <summary>
''' The shell: the folder tree, the current folder's views and content, the preview pane and the
''' status bar.
''' </summary>
Public Class MainForm

    Public Const ContactsImageIndex As Integer = 0
    Public Const CustomersImageIndex As Integer = 1
    Public Const SuppliersImageIndex As Integer = 2
    Public Const EmployeesImageIndex As Integer = 3
    Public Const CalendarImageIndex As Integer = 4
    Public Const ProductsAndOrdersImageIndex As Integer = 5
    Public Const ProductsImageIndex As Integer = 6
    Public Const OrdersImageIndex As Integer = 7

    Private mCurrentFolder As ApplicationFolder
    Private mCurrentView As ContentViewControl
    Private mPreview As DataControl
    ''' <summary>
    ''' Holds one preview control per folder, created on the folder's first visit and reused
    ''' afterwards. A folder without a preview is stored as Nothing, so TryGetValue succeeds and
    ''' creation is not tried again.
    ''' </summary>
    Private mPreviews As New Dictionary(Of ApplicationFolder, DataControl)
    ''' <summary>
    ''' This flag is set while lstViews is refilled, so the SelectedIndexChanged events raised by
    ''' clearing and adding do not switch views.
    ''' </summary>
    Private mFillingViews As Boolean

    Public Sub New()
        InitializeComponent()
        For Each folder As ApplicationFolder In NorthwindApp.RootFolder.ChildFolders
            tvFolders.Nodes.Add(CreateNode(folder))
        Next
        tvFolders.ExpandAll()
        ' No folder or view is set yet, so every command button starts disabled.
        EnableCommands()
    End Sub

    Private Function CreateNode(ByVal folder As ApplicationFolder) As TreeNode
        Dim node As New TreeNode(folder.FolderName)
        node.Tag = folder
        For Each child As ApplicationFolder In folder.ChildFolders
            node.Nodes.Add(CreateNode(child))
        Next
        Return node
    End Function

    ''' <summary>
    ''' Depth-first search that compares each node's Tag by reference; it returns Nothing when the
    ''' folder has no node in the tree.
    ''' </summary>
    Private Function FindNode(ByVal nodes As TreeNodeCollection, ByVal folder As ApplicationFolder) As TreeNode
        For Each node As TreeNode In nodes
            If node.Tag Is folder Then Return node
            Dim found As TreeNode = FindNode(node.Nodes, folder)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        ' On load the first top-level folder is shown, unless a folder was already set before the
        ' form appeared.
        If mCurrentFolder Is Nothing AndAlso tvFolders.Nodes.Count > 0 Then
            CurrentFolder = CType(tvFolders.Nodes(0).Tag, ApplicationFolder)
        End If
    End Sub

    ''' <summary>Setting a folder selects it in the tree and shows its first defined view.</summary>
    Public Property CurrentFolder() As ApplicationFolder
        Get
            Return mCurrentFolder
        End Get
        Set(ByVal value As ApplicationFolder)
            ' Setting SelectedNode below raises AfterSelect, which sets this property again with
            ' the same folder; this early return ends that round trip.
            If value Is mCurrentFolder Then Return
            mCurrentFolder = value
            ' A folder that is not in the tree clears the tree selection but is still shown.
            tvFolders.SelectedNode = FindNode(tvFolders.Nodes, value)
            ShowFolder()
        End Set
    End Property

    Private Sub ShowFolder()
        mFillingViews = True
        lstViews.Items.Clear()
        ' Views are gathered in the order of the ContentViewType values, so index 0 is the first
        ' defined view of the first view type the folder has.
        For Each viewType As ContentViewType In [Enum].GetValues(GetType(ContentViewType))
            Dim view As ContentViewControl = mCurrentFolder.GetView(viewType)
            If view IsNot Nothing Then lstViews.Items.AddRange(view.GetDefinedViews())
        Next
        mFillingViews = False

        If Not mPreviews.TryGetValue(mCurrentFolder, mPreview) Then
            mPreview = TryCast(mCurrentFolder.CreatePreviewControl(), DataControl)
            If mPreview IsNot Nothing Then
                ' The preview follows the view's current item, not the grid's own position.
                mPreview.BindingContext = New BindingContext()
                mPreview.Dock = DockStyle.Fill
            End If
            mPreviews(mCurrentFolder) = mPreview
        End If
        splitContent.Panel2.Controls.Clear()
        If mPreview IsNot Nothing Then splitContent.Panel2.Controls.Add(mPreview)
        ' The preview pane collapses when the folder has no preview control.
        splitContent.Panel2Collapsed = mPreview Is Nothing

        If lstViews.Items.Count > 0 Then
            ' The Clear above left the index at -1, so this change raises SelectedIndexChanged.
            ' With mFillingViews now False, that event shows the first view.
            lstViews.SelectedIndex = 0
        Else
            ' With no views, passing Nothing removes the content view, clears the status text and
            ' disables the view commands.
            ShowFolderView(Nothing)
        End If
    End Sub

    Private Sub ShowFolderView(ByVal folderView As FolderView)
        Dim view As ContentViewControl = Nothing
        If folderView IsNot Nothing Then view = mCurrentFolder.GetView(folderView.ViewType)
        ' The control is swapped only when the view type changes. Two defined views of the same
        ' type share one control, and only its FolderView is replaced.
        If view IsNot mCurrentView Then
            If mCurrentView IsNot Nothing Then
                RemoveHandler mCurrentView.CurrentItemChanged, AddressOf View_CurrentItemChanged
                splitContent.Panel1.Controls.Remove(mCurrentView)
            End If
            mCurrentView = view
            If view IsNot Nothing Then
                view.Dock = DockStyle.Fill
                splitContent.Panel1.Controls.Add(view)
                AddHandler view.CurrentItemChanged, AddressOf View_CurrentItemChanged
            End If
        End If
        ' FolderView is assigned on every call, even when the control stays the same, so picking
        ' another defined view of the same type takes effect.
        If view IsNot Nothing Then view.FolderView = folderView
        ResetStatusBarInfo()
        UpdatePreview()
        EnableCommands()
    End Sub

    Public Sub ResetStatusBarInfo()
        If mCurrentView Is Nothing Then
            sblInfo.Text = String.Empty
        Else
            sblInfo.Text = mCurrentView.StatusBarInfo
        End If
    End Sub

    ''' <summary>Moves the preview to the view's current row; with no row the preview is hidden.</summary>
    Private Sub UpdatePreview()
        If mPreview Is Nothing Then Return
        Dim row As DataRow = Nothing
        ' Only a DataRow item moves the preview; any other item, or no view at all, hides it.
        If mCurrentView IsNot Nothing Then row = TryCast(mCurrentView.CurrentItem, DataRow)
        mPreview.Visible = row IsNot Nothing
        If row Is Nothing Then Return
        ' The data source is reset only when the row comes from another data set, so an ordinary
        ' move does not rebind the preview.
        If mPreview.DataSource IsNot row.Table.DataSet Then mPreview.DataSource = row.Table.DataSet
        Dim cm As CurrencyManager = CType(mPreview.BindingContext(row.Table.DataSet, row.Table.TableName), CurrencyManager)
        ' A linear search finds the row in the manager's list. If the row is not in that list, the
        ' position stays where it was.
        For i As Integer = 0 To cm.Count - 1
            If CType(cm.List(i), DataRowView).Row Is row Then
                cm.Position = i
                Exit For
            End If
        Next
        ' The row's values are read again, as a save may have changed them.
        cm.Refresh()
    End Sub

    Private Sub EnableCommands()
        ' FolderFeatures is tested as a bit flag: New is enabled only when the AddNew bit is set
        ' in the folder's features.
        tsbNew.Enabled = mCurrentFolder IsNot Nothing AndAlso (mCurrentFolder.SupportedFeatures And FolderFeatures.AddNew) <> 0
        tsbEdit.Enabled = mCurrentView IsNot Nothing AndAlso mCurrentView.CanEdit
        tsbDelete.Enabled = mCurrentView IsNot Nothing AndAlso mCurrentView.CanDelete
        tsbPrint.Enabled = mCurrentView IsNot Nothing AndAlso mCurrentView.Printable
        ' Print preview is always enabled together with Print.
        tsbPrintPreview.Enabled = tsbPrint.Enabled
    End Sub

    Private Sub View_CurrentItemChanged(ByVal sender As Object, ByVal e As EventArgs)
        UpdatePreview()
        EnableCommands()
    End Sub

    Private Sub tvFolders_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles tvFolders.AfterSelect
        CurrentFolder = CType(e.Node.Tag, ApplicationFolder)
    End Sub

    Private Sub lstViews_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lstViews.SelectedIndexChanged
        If Not mFillingViews AndAlso lstViews.SelectedItem IsNot Nothing Then ShowFolderView(CType(lstViews.SelectedItem, FolderView))
    End Sub

    Private Sub tsCommands_ItemClicked(ByVal sender As Object, ByVal e As ToolStripItemClickedEventArgs) Handles tsCommands.ItemClicked
        ' Each command calls the current folder or view directly. It relies on EnableCommands
        ' having disabled the button whenever that folder or view is Nothing.
        If e.ClickedItem Is tsbNew Then
            mCurrentFolder.AddNew()
        ElseIf e.ClickedItem Is tsbEdit Then
            mCurrentView.Edit()
        ElseIf e.ClickedItem Is tsbDelete Then
            mCurrentView.Delete()
        ElseIf e.ClickedItem Is tsbPrint Then
            mCurrentView.Print()
        ElseIf e.ClickedItem Is tsbPrintPreview Then
            mCurrentView.PrintPreview(Me)
        End If
    End Sub

    ''' <summary>Every view shown in this session writes its layout into the settings data set.</summary>
    Protected Overrides Sub OnFormClosing(ByVal e As FormClosingEventArgs)
        MyBase.OnFormClosing(e)
        ' These calls only fill ConfigDataSet. The file on disk is written later, by
        ' NorthwindApp.SaveSettings, after Application.Run returns in Main.
        For Each view As ContentViewControl In NorthwindApp.RootFolder.CreatedViews()
            view.SaveSettings()
        Next
    End Sub
End Class
