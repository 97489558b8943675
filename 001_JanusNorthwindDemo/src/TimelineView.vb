' Hosts a timeline control as a content view. The view's data source is passed to the timeline,
' and the timeline's layout tree is flattened into selectable folder views, leaving out layouts
' tagged "NOSHOW". Command-bar clicks open the grouping, formatting and timescale dialogs. Layouts
' are stored as a Base64 string in a settings row keyed by the view's full type name: SaveSettings
' first commits the current layout, and LoadSettings restores it only when the application's
' read-settings flag is set. Selection changes and double-clicks on items feed the base class's
' current-item and edit handling.
Imports Janus.Data
Imports Janus.Windows.TimeLine
Imports Janus.Windows.UI.CommandBars

Public Class TimelineView
  Inherits ContentViewControl

  Public Sub New()
    InitializeComponent()
  End Sub

  Protected Overrides Sub OnDataProviderChanged()
    Timeline.DataSource = Me.DataSource
  End Sub

  ''' <summary>
  ''' Each collected layout becomes one folder view holding its description and key, in depth-first
  ''' order; a root with two children yields root, child one, child two.
  ''' </summary>
  Public Overrides Function GetDefinedViews() As FolderView()
    Dim list As ArrayList = New ArrayList()
    AddViews(Timeline.Layouts, list)
    ' With no qualifying layouts, the upper bound is -1, which gives an empty array rather than an
    ' error.
    Dim ret(list.Count - 1) As FolderView
    Dim i As Integer
    For i = 0 To list.Count - 1
      Dim l As TimeLineLayout = CType(list(i), TimeLineLayout)
      ret(i) = New FolderView(l.Description, ContentViewType.TimelineView, l.Key)
    Next
    Return ret
  End Function

  Private Sub AddViews(ByVal layouts As TimeLineLayoutCollection, ByVal list As ArrayList)
    Dim l As TimeLineLayout
    For Each l In layouts
      ' Calling Equals on the literal keeps a Nothing tag from throwing. Children of a hidden
      ' layout are still visited, so a hidden parent can have visible descendants.
      If Not "NOSHOW".Equals(l.Tag) Then
        list.Add(l)
      End If
      AddViews(l.ChildLayouts, list)
    Next
  End Sub

  Public Overrides ReadOnly Property ItemCount() As Integer
    Get
      Return Timeline.Items.Count
    End Get
  End Property

  Public Sub ShowGroupByDialog()
    Dim dlg As TimeLineGroupByDialog = New TimeLineGroupByDialog()
    dlg.ShowDialog(Timeline)
    dlg.Dispose()
  End Sub

  Public Sub ShowFormattingDialog()
    Dim dlg As FormatsForm = New FormatsForm()
    dlg.ShowDialog(Timeline)
    dlg.Dispose()
  End Sub

  Public Sub ShowTimescaleDialog()
    Dim dlg As TimescaleForm = New TimescaleForm()
    dlg.ShowTimescaleFormDialog(Timeline)
  End Sub

  Private Sub commandManager_CommandClick(ByVal sender As Object, ByVal e As Janus.Windows.UI.CommandBars.CommandEventArgs)
    Select Case e.Command.Key
      Case "cmdGroupBy"
        ShowGroupByDialog()
      Case "cmdFormatting"
        ShowFormattingDialog()
      Case "cmdTimescale"
        ShowTimescaleDialog()
    End Select
  End Sub

  Public Overrides ReadOnly Property ControlCommandManager() As Janus.Windows.UI.CommandBars.UICommandManager
    Get
      Return commandManager
    End Get
  End Property


  Public Overrides Sub PrintPreview(ByVal ownerForm As System.Windows.Forms.Form)
    Dim frm As frmPrintPreview = New frmPrintPreview()
    frm.Show(printDocument, ownerForm)
  End Sub

  Public Overrides Sub Print()
    Try
      printDocument.Print()
    Catch ex As Exception
      MessageBox.Show(ex.Message, NorthwindApp.MessageCaption, MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Try
  End Sub

  Public Overrides ReadOnly Property Printable() As Boolean
    Get
      Return True
    End Get
  End Property

  ''' <summary>
  ''' Does nothing when no layout is current; otherwise it clears every field's value list before
  ''' committing the current layout.
  ''' </summary>
  Private Sub UpdateLayout()
    If Timeline.CurrentLayout IsNot Nothing Then
      Dim f As TimeLineField
      For Each f In Timeline.Fields
        If f.HasValueList Then
          f.ValueList.Clear()
        End If
      Next
      Timeline.CurrentLayout.Update()
    End If
  End Sub

  Protected Overrides Sub OnFolderViewChanged()
    UpdateLayout()
  End Sub

  Public Overrides Sub SaveSettings()
    UpdateLayout()

    ' On first save, a row is added with an empty layout and then filled inside the
    ' BeginEdit/EndEdit pair.
    Dim findRow As ConfigDataSet.ContentViewSettingsRow = NorthwindApp.ConfigDataSet.ContentViewSettings.FindByViewName(Me.GetType().FullName)
    If findRow Is Nothing Then
      findRow = NorthwindApp.ConfigDataSet.ContentViewSettings.AddContentViewSettingsRow(Me.GetType().FullName, "")
    End If
    findRow.BeginEdit()
    Dim s As New IO.MemoryStream
    Timeline.SaveLayoutFile(s)

    findRow.Layout = Convert.ToBase64String(s.ToArray())
    s.Close()
    findRow.EndEdit()
  End Sub

  Public Overrides Sub LoadSettings()
    If NorthwindApp.ReadSettingsFromDS Then
      Dim findRow As ConfigDataSet.ContentViewSettingsRow = NorthwindApp.ConfigDataSet.ContentViewSettings.FindByViewName(Me.GetType().FullName)
      If Not findRow Is Nothing Then
        ' A null or empty stored layout leaves the timeline's existing layouts untouched.
        If Not findRow.IsLayoutNull AndAlso findRow.Layout.Length > 0 Then
          Dim s As IO.MemoryStream = New IO.MemoryStream(Convert.FromBase64String(findRow.Layout))
          Timeline.LoadLayoutFile(s)
          s.Close()
        End If
      End If
    End If
  End Sub

  Public Overrides ReadOnly Property CanEdit() As Boolean
    Get
      ' Returns True at the first selected object that is a real timeline item; an empty selection
      ' gives False.
      For Each item As ITimeLineObject In Timeline.SelectedItems
        If item.ItemType = ItemType.TimeLineItem Then
          Return True
        End If
      Next
      Return False
    End Get
  End Property

  Private Sub Timeline_SelectedItemsChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    Me.OnCurrentItemChanged(EventArgs.Empty)
  End Sub

  Private Sub Timeline_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
    Dim hitTest As TimeLineArea = Timeline.HitTest()


    ' Only a double-click over the item area starts an edit; other areas are ignored.
    If hitTest = TimeLineArea.Items Then
      Me.Edit()
    End If
  End Sub


End Class
