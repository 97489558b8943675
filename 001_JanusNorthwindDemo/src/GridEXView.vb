' A data-bound view that puts a Janus GridEX grid inside the app's content-view framework. It
' feeds the grid from the inherited data source and exposes the grid's named layouts as selectable
' folder views. It routes toolbar and column-header menu commands through one command manager to
' sort, group, align and hide columns. It saves the grid layout as Base64 text in the app's config
' dataset, keyed by this type's full name. Each dialog gets the grid and applies its changes to
' the grid directly.
Imports Janus.Windows
Imports Janus.Windows.GridEX
Imports System.Data.Odbc
Imports Janus.Windows.CalendarCombo
Imports System.Text
Imports Janus.Windows.UI.CommandBars
Imports Janus.Windows.GridEX.EditControls

Public Class GridEXView

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        '
        'make sure that the filter editor background color matches the one
        'the grid is using.
        '
        Me.FilterEditor1.BackColor = Me.GridEX.GroupByBoxFormatStyle.BackColor
    End Sub

    ''' <summary>
    ''' Column under the last right-click on a header, set by ShowHeaderMenu; the header-menu
    ''' command handlers act on this column.
    ''' </summary>
    Private mContextMenuColumn As GridEXColumn

    Protected Overrides Sub OnDataProviderChanged()
        'Connect the grid to the dataset
        GridEX.DataSource = Me.DataSource
    End Sub

    ''' <summary>
    ''' The result comes straight from the grid's UpdateData, so a failed save is reported as False
    ''' rather than raised.
    ''' </summary>
    Public Overrides Function UpdateChanges() As Boolean
        'Save any changes
        Return GridEX.UpdateData()
    End Function

    ''' <summary>
    ''' Flattens the grid's layout tree into folder views, each showing its layout's Description and
    ''' keyed by its Key so a view can be mapped back to its layout.
    ''' </summary>
    Public Overrides Function GetDefinedViews() As FolderView()
        Dim folderViews As New ArrayList()

        AddViews(Me.GridEX.Layouts, folderViews)

        ' With no layouts the count is 0, so the bounds are 0 To -1 and the method returns an
        ' empty array, not Nothing.
        Dim fViews(folderViews.Count - 1) As FolderView
        Dim i As Integer
        For i = 0 To folderViews.Count - 1
            Dim layout As GridEXLayout = CType(folderViews(i), GridEXLayout)

            fViews(i) = New FolderView(layout.Description, ContentViewType.GridView, layout.Key)
        Next
        Return fViews
    End Function

    ''' <summary>
    ''' Walks the tree depth-first, parents before children. A layout tagged "NOSHOW" is left out,
    ''' but its children are still visited: a hidden A with child B yields just B.
    ''' </summary>
    Private Sub AddViews(ByVal layouts As GridEXLayoutCollection, ByVal list As ArrayList)
        Dim layout As GridEXLayout
        For Each layout In layouts
            If Not "NOSHOW".Equals(layout.Tag) Then
                list.Add(layout)
            End If
            AddViews(layout.ChildLayouts, list)
        Next
    End Sub

    Public Overrides ReadOnly Property ItemCount() As Integer
        Get
            Return Me.GridEX.RecordCount
        End Get
    End Property

    Public Overrides ReadOnly Property Printable() As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Preview and printing both use the same printDocument, so both show the same output.
    ''' </summary>
    Public Overrides Sub PrintPreview(ByVal ownerForm As System.Windows.Forms.Form)
        Dim frm As New frmPrintPreview()
        frm.Show(printDocument, ownerForm)
    End Sub

    Public Overrides Sub Print()
        Try
            printDocument.Print()
        Catch ex As Exception
            MessageBox.Show(ex.Message, NorthwindApp.MessageCaption, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Each selection change raises the base class's current-item notification, so listeners
    ''' re-read CurrentItem.
    ''' </summary>
    Private Sub GridEX_SelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GridEX.SelectionChanged
        OnCurrentItemChanged(EventArgs.Empty)
    End Sub

    <System.ComponentModel.Browsable(True)> _
    Public Overrides ReadOnly Property CurrentItem() As Object
        Get
            ' Gives the DataRow behind the current grid row, or Nothing when no row is current,
            ' the row is not a record (a group header, for example), or its data is not a
            ' DataRowView.
            Dim row As GridEXRow = Nothing
            row = GridEX.GetRow()
            If Not row Is Nothing AndAlso row.RowType = RowType.Record Then
                Dim rowView As System.Data.DataRowView = TryCast(row.DataRow, DataRowView)
                If Not rowView Is Nothing Then
                    Return rowView.Row
                End If
            End If
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Deletion is offered only when the grid allows it and at least one selected item is a data
    ''' record, from any table level.
    ''' </summary>
    Public Overrides ReadOnly Property CanDelete() As Boolean
        Get
            If GridEX.AllowDelete = InheritableBoolean.True Then
                For Each item As GridEXSelectedItem In GridEX.SelectedItems
                    If item.RowType = RowType.Record Then
                        Return True
                    End If
                Next
            End If
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Unlike CanDelete, editing needs a selected record from the root table, so selections that
    ''' hold only child-table records cannot be edited.
    ''' </summary>
    Public Overrides ReadOnly Property CanEdit() As Boolean
        Get
            For Each item As GridEXSelectedItem In GridEX.SelectedItems
                If item.RowType = RowType.Record AndAlso item.Table Is Me.GridEX.RootTable Then
                    Return True
                End If
            Next
            Return False
        End Get
    End Property

    Public Overrides Sub Delete()
        ' The DataRows are captured before GridEX.Delete, because once the grid removes the
        ' records the selection no longer leads back to them.
        Dim rows As New List(Of DataRow)
        For Each item As GridEXSelectedItem In GridEX.SelectedItems
            If item.RowType = RowType.Record Then rows.Add(CType(item.GetRow().DataRow, DataRowView).Row)
        Next
        GridEX.Delete()
        ' The deletes are saved at once; the records the database keeps come back and the user is told why.
        If Not Me.DataProvider.Update() Then
            For Each row As DataRow In rows
                ' RejectChanges on a Deleted row restores it to Unchanged; rows in any other state
                ' are left alone.
                If row.RowState = DataRowState.Deleted Then row.RejectChanges()
            Next
            ' Refetch makes the grid show the restored rows again.
            GridEX.Refetch()
            DataForm.ShowMessage(Me.DataProvider.LastError)
        End If
    End Sub

    Public Overrides ReadOnly Property ControlCommandManager() As Janus.Windows.UI.CommandBars.UICommandManager
        Get
            Return Me.commandManager
        End Get
    End Property

    ''' <summary>
    ''' Toolbar keys open dialogs; any other key goes to cmHeader_CommandClick, so header-menu
    ''' commands are handled through this single CommandClick event.
    ''' </summary>
    Private Sub commandManager_CommandClick(ByVal sender As System.Object, ByVal e As CommandEventArgs) Handles commandManager.CommandClick
        Select Case e.Command.Key
            Case "cmdShowFields"
                ShowFieldsDialog()
            Case "cmdSort"
                ShowSortDialog()
            Case "cmdGroupBy"
                ShowGroupByDialog()
            Case "cmdFormatView"
                ShowFormatViewDialog()
            Case "cmdAutomaticFormatting"
                ShowFormatConditionsDialog()
            Case "cmdViewSummary"
                ShowViewSummaryDialog()
            Case Else
                cmHeader_CommandClick(cmHeader, e)
        End Select
    End Sub

    ''' <summary>
    ''' Every Show*Dialog method works the same way: create the form, show it modally with the grid
    ''' and the parent form, then dispose of it. The view-summary form also gets this view.
    ''' </summary>
    Public Sub ShowViewSummaryDialog()
        Dim frm As New frmViewSummary
        frm.ShowDialog(Me.GridEX, Me.ParentForm, Me)
        frm.Dispose()
    End Sub

    Public Sub ShowFilterDialog()
        Dim filterDialog As New frmFilter
        filterDialog.ShowDialog(Me.GridEX, Me.ParentForm)
        filterDialog.Dispose()
    End Sub

    Public Sub ShowSortDialog()
        Dim sortDialog As New frmSort
        sortDialog.ShowDialog(Me.GridEX, Me.ParentForm)
        sortDialog.Dispose()
    End Sub

    Public Sub ShowFieldsDialog()
        Dim fieldsDialog As New frmShowFields
        fieldsDialog.ShowDialog(Me.GridEX, Me.ParentForm)
        fieldsDialog.Dispose()
    End Sub

    Public Sub ShowFormatViewDialog()
        Dim formatViewDialog As New frmFormatView
        formatViewDialog.ShowDialog(Me.GridEX, Me.ParentForm)
        formatViewDialog.Dispose()
    End Sub

    Public Sub ShowFormatConditionsDialog()
        Dim formatConditions As New frmFormatConditions
        formatConditions.ShowDialog(Me.GridEX, Me.ParentForm)
        formatConditions.Dispose()
    End Sub

    Public Sub ShowGroupByDialog()
        Dim groupBy As New frmGroupBy
        groupBy.ShowDialog(Me.GridEX, Me.ParentForm)
        groupBy.Dispose()
    End Sub

    ''' <summary>
    ''' Only a right-click that lands on a column header opens the header menu; right-clicks
    ''' elsewhere in the grid do nothing here.
    ''' </summary>
    Private Sub GridEX_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles GridEX.MouseUp
        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            Dim area As GridArea = Me.GridEX.HitTest(e.X, e.Y)
            Select Case area
                Case GridArea.ColumnHeader
                    Dim column As GridEXColumn = Me.GridEX.ColumnFromPoint(e.X, e.Y)
                    If Not column Is Nothing Then
                        ShowHeaderMenu(column)
                    End If
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Brings the menu's check marks, captions and enabled states up to date with the clicked
    ''' column and the grid before the menu is shown.
    ''' </summary>
    Private Sub ShowHeaderMenu(ByVal column As GridEXColumn)
        mContextMenuColumn = column
        If mContextMenuColumn.SortOrder = SortOrder.Ascending Then
            Me.cmdSortAscending.IsChecked = True
        Else
            Me.cmdSortAscending.IsChecked = False
        End If
        If mContextMenuColumn.SortOrder = SortOrder.Descending Then
            Me.cmdSortDescending.IsChecked = True
        Else
            Me.cmdSortDescending.IsChecked = False
        End If
        If mContextMenuColumn.Group Is Nothing Then
            cmdGroupByThisField.Text = "&Group By This Field"
        Else
            cmdGroupByThisField.Text = "Don't &Group By This Field"
        End If
        If GridEX.GroupByBoxVisible Then
            Me.cmdGroupByBox.IsChecked = True
        Else
            Me.cmdGroupByBox.IsChecked = False
        End If
        If Me.mContextMenuColumn.ColumnType = ColumnType.CheckBox Then
            Me.cmdColumnAlignment.IsEnabled = False
        Else
            cmdColumnAlignment.IsEnabled = True
            cmdAlignRight.IsChecked = Me.mContextMenuColumn.TextAlignment = TextAlignment.Far
            cmdAlignCenter.IsChecked = Me.mContextMenuColumn.TextAlignment = TextAlignment.Center
            ' A column with no alignment set (Empty) shows as left-aligned.
            cmdAlignLeft.IsChecked = Me.mContextMenuColumn.TextAlignment = TextAlignment.Near Or Me.mContextMenuColumn.TextAlignment = TextAlignment.Empty

        End If
        ' The field chooser is enabled only in table view with a cell layout that is not
        ' FixedCells.
        If Me.GridEX.View <> View.TableView Or Me.GridEX.RootTable.CellLayoutMode = CellLayoutMode.FixedCells Then
            Me.cmdFieldChooser.IsEnabled = False
        Else
            Me.cmdFieldChooser.IsEnabled = True
        End If
        ' Removing a column is blocked when its table uses FixedCells.
        If Me.mContextMenuColumn.Table.CellLayoutMode = CellLayoutMode.FixedCells Then
            Me.cmdRemoveThisColumn.IsEnabled = False
        Else
            Me.cmdRemoveThisColumn.IsEnabled = True
        End If
        If GridEX.IsFieldChooserVisible Then
            commandManager.Commands("cmdFieldChooser").Checked = Janus.Windows.UI.InheritableBoolean.True
        Else
            commandManager.Commands("cmdFieldChooser").Checked = Janus.Windows.UI.InheritableBoolean.False
        End If
        Me.cmHeader.Show(Me.GridEX)
        mContextMenuColumn = Nothing
    End Sub


    ''' <summary>
    ''' Reached only from the Case Else branch of commandManager_CommandClick; keys not listed here
    ''' are ignored.
    ''' </summary>
    Private Sub cmHeader_CommandClick(ByVal sender As System.Object, ByVal e As CommandEventArgs)
        Select Case e.Command.Key
            Case "cmdSortAscending"
                OnSortAscendingCommand()
            Case "cmdSortDescending"
                OnSortDescendingCommand()
            Case "cmdGroupByThisField"
                OnGroupByThisFieldCommand()
            Case "cmdGroupByBox"
                OnGroupByBoxCommand()
            Case "cmdRemoveThisColumn"
                OnRemoveThisColumnCommand()
            Case "cmdFieldChooser"
                OnFieldChooserCommand()
            Case "cmdFilter"
                OnFilterCommand()
            Case "cmdBestFit"
                mContextMenuColumn.AutoSize()
            Case "cmdCustomizeView"
                ShowViewSummaryDialog()
            Case "cmdAlignLeft"
                mContextMenuColumn.TextAlignment = Janus.Windows.GridEX.TextAlignment.Near
            Case "cmdAlignRight"
                mContextMenuColumn.TextAlignment = Janus.Windows.GridEX.TextAlignment.Far
            Case "cmdAlignCenter"
                mContextMenuColumn.TextAlignment = Janus.Windows.GridEX.TextAlignment.Center
        End Select
    End Sub

    ''' <summary>
    ''' A grouped column changes its group's sort order, and a column that is already a sort key
    ''' changes that key in place. Any other column replaces every existing sort key: sorting by
    ''' Country while keys on City and Name exist leaves only Country ascending.
    ''' </summary>
    Private Sub OnSortAscendingCommand()
        If Not mContextMenuColumn.Group Is Nothing Then
            mContextMenuColumn.Group.SortOrder = SortOrder.Ascending
        ElseIf Not mContextMenuColumn.SortKey Is Nothing Then
            mContextMenuColumn.SortKey.SortOrder = SortOrder.Ascending
        Else
            mContextMenuColumn.Table.SortKeys.Clear()
            mContextMenuColumn.Table.SortKeys.Add(New GridEXSortKey(mContextMenuColumn, SortOrder.Ascending))
        End If
    End Sub

    Private Sub OnSortDescendingCommand()
        If Not mContextMenuColumn.Group Is Nothing Then
            mContextMenuColumn.Group.SortOrder = SortOrder.Descending
        ElseIf Not mContextMenuColumn.SortKey Is Nothing Then
            mContextMenuColumn.SortKey.SortOrder = SortOrder.Descending
        Else
            mContextMenuColumn.Table.SortKeys.Clear()
            mContextMenuColumn.Table.SortKeys.Add(New GridEXSortKey(mContextMenuColumn, SortOrder.Descending))
        End If
    End Sub

    ''' <summary>
    ''' Toggles grouping: the column is added as a new group in its own table, or its current group
    ''' is removed.
    ''' </summary>
    Private Sub OnGroupByThisFieldCommand()
        If mContextMenuColumn.Group Is Nothing Then
            mContextMenuColumn.Table.Groups.Add(New GridEXGroup(mContextMenuColumn))
        Else
            mContextMenuColumn.Table.Groups.Remove(mContextMenuColumn.Group)
        End If
    End Sub

    Private Sub OnGroupByBoxCommand()
        GridEX.GroupByBoxVisible = Not GridEX.GroupByBoxVisible
    End Sub

    ''' <summary>
    ''' The column is only hidden, so it can be shown again, for example from the field chooser.
    ''' </summary>
    Private Sub OnRemoveThisColumnCommand()
        mContextMenuColumn.Visible = False
    End Sub

    Private Sub OnFieldChooserCommand()
        If GridEX.IsFieldChooserVisible Then
            GridEX.HideFieldChooser()
        Else
            GridEX.ShowFieldChooser(Me.FindForm)
        End If
    End Sub

    Private Sub OnFilterCommand()
        ' The filter editor's visibility follows the check state of the Filter command.
        FilterEditor1.Visible = cmdFilter.IsChecked
    End Sub

    ''' <summary>
    ''' A double-click on the group-by box opens the grouping dialog, and one on a cell, row or
    ''' record selector opens the current item for editing; other areas are ignored.
    ''' </summary>
    Private Sub GridEX_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridEX.DoubleClick
        Dim area As GridArea = Me.GridEX.HitTest()

        Select Case area
            Case GridArea.GroupByBox, GridArea.GroupByBoxInfoText
                ShowGroupByDialog()
            Case GridArea.Cell, GridArea.Row, GridArea.RecordSelector
                Edit()
        End Select
    End Sub

    ''' <summary>
    ''' Empties every column's value list in every table before calling CurrentLayout.Update, so the
    ''' layout then stored holds no dropdown items. Nothing is done when no layout is current.
    ''' </summary>
    Private Sub UpdateLayout()
        'clear any dropdown definitions
        If GridEX.CurrentLayout IsNot Nothing Then
            Dim t As GridEXTable
            For Each t In GridEX.Tables
                Dim col As GridEXColumn
                For Each col In t.Columns
                    If col.HasValueList Then
                        col.ValueList.Clear()
                    End If
                Next
            Next
            GridEX.CurrentLayout.Update()
        End If
    End Sub

    ''' <summary>
    ''' Updating on a view change writes the grid's settings back into the current layout before
    ''' another one is used.
    ''' </summary>
    Protected Overrides Sub OnFolderViewChanged()
        UpdateLayout()
    End Sub

    ''' <summary>
    ''' Flow: update the layout, find or create the settings row keyed by this type's full name,
    ''' serialize the grid layout into memory, and store it as Base64. A new row starts with an
    ''' empty Layout, which LoadSettings skips.
    ''' </summary>
    Public Overrides Sub SaveSettings()
        'update the layout first
        UpdateLayout()

        'Save either the your settings or the grid settings.
        ' Remember to delete your custom settings when 
        ' deleting the content view.

        ' Save grid settings
        Dim rowContentViewSettings As ConfigDataSet.ContentViewSettingsRow = _
            NorthwindApp.ConfigDataSet.ContentViewSettings.FindByViewName(Me.GetType.FullName)
        If rowContentViewSettings Is Nothing Then
            rowContentViewSettings = CType(NorthwindApp.ConfigDataSet.ContentViewSettings.AddContentViewSettingsRow( _
                Me.GetType.FullName, ""), ConfigDataSet.ContentViewSettingsRow)
        End If
        ' BeginEdit and EndEdit wrap the change so the Layout column is committed as one edit to
        ' the row.
        rowContentViewSettings.BeginEdit()
        Dim stream As New System.IO.MemoryStream
        Me.GridEX.SaveLayoutFile(stream)
        rowContentViewSettings.Layout = System.Convert.ToBase64String(stream.ToArray)
        stream.Close()
        rowContentViewSettings.EndEdit()
    End Sub

    ''' <summary>
    ''' Mirrors SaveSettings: the Base64 text is decoded back into a stream for LoadLayoutFile.
    ''' Nothing loads when reading from the dataset is off, when there is no row for this type, or
    ''' when Layout is null or empty.
    ''' </summary>
    Public Overrides Sub LoadSettings()
        If NorthwindApp.ReadSettingsFromDS Then
            Dim rowContentViewSettings As ConfigDataSet.ContentViewSettingsRow = _
                NorthwindApp.ConfigDataSet.ContentViewSettings.FindByViewName(Me.GetType.FullName)
            If Not rowContentViewSettings Is Nothing Then
                'Load layout
                If Not rowContentViewSettings.IsLayoutNull AndAlso _
                        rowContentViewSettings.Layout.Length > 0 Then
                    Dim stream As New System.IO.MemoryStream( _
                        System.Convert.FromBase64String( _
                        rowContentViewSettings.Layout))
                    GridEX.LoadLayoutFile(stream)
                    stream.Close()
                End If
            End If
        End If
    End Sub

    Public Overrides ReadOnly Property StatusBarInfo() As String
        Get
            ' For example, 42 records give "42 Items".
            Return Me.GridEX.RecordCount & " Items"
        End Get
    End Property

    ''' <summary>
    ''' The status bar is refreshed whenever the grid's row count changes; the main form check skips
    ''' this before that form exists.
    ''' </summary>
    Private Sub GridEX_RowCountChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridEX.RowCountChanged
        If Not NorthwindApp.MainForm Is Nothing Then NorthwindApp.MainForm.ResetStatusBarInfo()
    End Sub

    ''' <summary>
    ''' The group-by box command works only in table view; in other views it is disabled and also
    ''' unchecked. The field chooser follows the same rule as in ShowHeaderMenu.
    ''' </summary>
    Protected Sub EnableCommands()
        If Me.GridEX.View = View.TableView Then
            cmdGroupByBox.IsChecked = GridEX.GroupByBoxVisible
            cmdGroupByBox.IsEnabled = True
        Else
            cmdGroupByBox.IsEnabled = False
            cmdGroupByBox.IsChecked = False
        End If
        If Me.GridEX.View <> View.TableView Or Me.GridEX.RootTable.CellLayoutMode = CellLayoutMode.FixedCells Then
            cmdFieldChooser.IsEnabled = False
        Else
            cmdFieldChooser.IsEnabled = True
        End If
    End Sub

    ''' <summary>
    ''' The color is copied on load, when system colors change and when the filter editor's color
    ''' scheme changes, so the editor keeps matching the grid's group-by box.
    ''' </summary>
    Private Sub GridEXView_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AddHandler FilterEditor1.VisualStyleManager.ColorSchemeChanged, AddressOf VisualStyleManager_ColorSchemeChanged
        Me.FilterEditor1.BackColor = Me.GridEX.GroupByBoxFormatStyle.BackColor
    End Sub

    Private Sub GridEXView_SystemColorsChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SystemColorsChanged
        Me.FilterEditor1.BackColor = Me.GridEX.GroupByBoxFormatStyle.BackColor
    End Sub

    Private Sub VisualStyleManager_ColorSchemeChanged(ByVal sender As Object, ByVal e As Janus.Windows.Common.ColorSchemeChangedEventArgs)
        Me.FilterEditor1.BackColor = Me.GridEX.GroupByBoxFormatStyle.BackColor
    End Sub

End Class
