Public Enum DataFormEditMode
    AddNew
    Edit
End Enum

''' <summary>
''' Base of the record forms: Edit opens the form on a copy of the row in the form's own data set,
''' or on a new row. OK saves through the provider named by DataProviderTypeName, Delete deletes
''' and saves, Cancel drops the edits. The open views of that provider's type show a saved change.
''' </summary>
Public Class DataForm
    Inherits System.Windows.Forms.Form

    Protected ButtonFrame As FramePanel
    Protected uiBackground As FramePanel
    Protected btnOK As Button
    Protected btnCancel As Button
    Protected btnDelete As Button

    ''' <summary>Tells the user a message; a test may replace it, as a message box waits for a click.</summary>
    Public Shared ShowMessage As Action(Of String) = AddressOf ShowMessageBox

    Private mDataSet As New NorthwindData
    Private mDataMember As String
    Private mDataProviderTypeName As String
    Private mEditMode As DataFormEditMode
    Private mCurrencyManager As CurrencyManager

    ''' <summary>A panel that takes the designer's BeginInit/EndInit calls.</summary>
    Protected Class FramePanel
        Inherits Panel
        Implements System.ComponentModel.ISupportInitialize

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub
    End Class

    Public Sub New()
        MyBase.New()
        ButtonFrame = New FramePanel
        uiBackground = New FramePanel
        btnOK = New Button
        btnCancel = New Button
        btnDelete = New Button
        btnOK.Name = "btnOK"
        btnOK.Text = "OK"
        btnDelete.Name = "btnDelete"
        btnDelete.Text = "Delete"
        btnCancel.Name = "btnCancel"
        btnCancel.Text = "Cancel"
        btnDelete.SetBounds(8, 6, 75, 23)
        btnOK.SetBounds(300, 6, 75, 23)
        btnCancel.SetBounds(384, 6, 75, 23)
        btnOK.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnCancel.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        ButtonFrame.Size = New Size(467, 36)
        ButtonFrame.Controls.AddRange(New Control() {btnDelete, btnOK, btnCancel})
        ButtonFrame.Dock = DockStyle.Bottom
        uiBackground.Dock = DockStyle.Fill
        Me.Controls.Add(uiBackground)
        Me.Controls.Add(ButtonFrame)
        Me.CancelButton = btnCancel
        AddHandler btnOK.Click, AddressOf btnOK_Click
        AddHandler btnCancel.Click, AddressOf btnCancel_Click
        AddHandler btnDelete.Click, AddressOf btnDelete_Click
    End Sub

    Public Property DataMember() As String
        Get
            Return mDataMember
        End Get
        Set(ByVal value As String)
            mDataMember = value
        End Set
    End Property

    Public Property DataProviderTypeName() As String
        Get
            Return mDataProviderTypeName
        End Get
        Set(ByVal value As String)
            mDataProviderTypeName = value
        End Set
    End Property

    Public ReadOnly Property DataSet() As NorthwindData
        Get
            Return mDataSet
        End Get
    End Property

    Public ReadOnly Property EditMode() As DataFormEditMode
        Get
            Return mEditMode
        End Get
    End Property

    Public ReadOnly Property CurrencyManager() As CurrencyManager
        Get
            Return mCurrencyManager
        End Get
    End Property

    Public ReadOnly Property DataRowView() As DataRowView
        Get
            Return CType(mCurrencyManager.Current, DataRowView)
        End Get
    End Property

    Protected Overridable Sub StartEdition()
    End Sub

    ''' <summary>Ends the edits of the form's own parts before OK saves; an exception refuses the save with its message.</summary>
    Protected Overridable Sub EndEdition()
    End Sub

    ''' <summary>Opens the form on a copy of the row; Nothing opens it on a new row.</summary>
    Public Sub Edit(ByVal row As DataRow)
        Dim table As DataTable = mDataSet.Tables(mDataMember)
        ' The database fills its flags with False when a new record gives none.
        For Each column As DataColumn In table.Columns
            If column.DataType Is GetType(Boolean) Then column.DefaultValue = False
        Next
        mCurrencyManager = CType(Me.BindingContext(mDataSet, mDataMember), CurrencyManager)
        If row Is Nothing Then
            mEditMode = DataFormEditMode.AddNew
            mCurrencyManager.AddNew()
        Else
            mEditMode = DataFormEditMode.Edit
            table.ImportRow(row)
            mCurrencyManager.Position = mCurrencyManager.Count - 1
            ' As on a new row, the edits wait for OK, where the table's rules see them; a field
            ' cleared and left would otherwise be refused at once and keep the focus.
            Me.DataRowView.BeginEdit()
        End If
        btnDelete.Enabled = mEditMode = DataFormEditMode.Edit
        StartEdition()
        AddEmptyAsNull(Me)
        Me.Show()
    End Sub

    ' A text box left empty leaves its field without a value, so the table's and database's rules see it.
    Private Shared Sub AddEmptyAsNull(ByVal parent As Control)
        For Each child As Control In parent.Controls
            If TypeOf child Is TextBox Then
                For Each b As Binding In child.DataBindings
                    AddHandler b.Parse, AddressOf EmptyAsNull
                Next
            End If
            AddEmptyAsNull(child)
        Next
    End Sub

    Private Shared Sub EmptyAsNull(ByVal sender As Object, ByVal e As ConvertEventArgs)
        If "".Equals(e.Value) Then e.Value = DBNull.Value
    End Sub

    ''' <summary>Fills a table of this data set with the database rows that refer to the current record.</summary>
    Protected Sub FillRelated(ByVal table As DataTable, ByVal keyColumn As String)
        Dim adapter As New NorthwindDataTableAdapters.NorthwindTableAdapter(table.TableName)
        adapter.FillBy(keyColumn, Me.DataRowView(keyColumn), table)
    End Sub

    ''' <summary>
    ''' Lists the items of a look-up table, checked where the link table holds a row of the current
    ''' record and the item; checking or clearing an item adds or deletes that link row.
    ''' </summary>
    Protected Sub BindLinks(ByVal list As CheckedListBox, ByVal items As DataTable, ByVal itemKey As String, ByVal display As String, ByVal links As DataTable, ByVal recordKey As String)
        Dim record As Object = Me.DataRowView(recordKey)
        list.DisplayMember = display
        For Each item As DataRowView In items.DefaultView
            list.Items.Add(item, FindLink(links, recordKey, record, itemKey, item(itemKey)) IsNot Nothing)
        Next
        AddHandler list.ItemCheck, Sub(sender As Object, e As ItemCheckEventArgs)
                                       Dim id As Object = CType(list.Items(e.Index), DataRowView)(itemKey)
                                       Dim link As DataRow = FindLink(links, recordKey, record, itemKey, id)
                                       If e.NewValue = CheckState.Checked AndAlso link Is Nothing Then
                                           link = links.NewRow()
                                           link(recordKey) = record
                                           link(itemKey) = id
                                           links.Rows.Add(link)
                                       ElseIf e.NewValue = CheckState.Unchecked AndAlso link IsNot Nothing Then
                                           link.Delete()
                                       End If
                                   End Sub
    End Sub

    Private Shared Function FindLink(ByVal links As DataTable, ByVal recordKey As String, ByVal record As Object, ByVal itemKey As String, ByVal item As Object) As DataRow
        For Each link As DataRow In links.Rows
            If link.RowState <> DataRowState.Deleted AndAlso Object.Equals(link(recordKey), record) AndAlso Object.Equals(link(itemKey), item) Then Return link
        Next
        Return Nothing
    End Function

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            mCurrencyManager.EndCurrentEdit()
            EndEdition()
        Catch ex As Exception
            ShowMessage(ex.Message)
            Return
        End Try
        If Save(Me.DataRowView.Row, Nothing) Then Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs)
        If mCurrencyManager IsNot Nothing Then mCurrencyManager.CancelCurrentEdit()
        Me.Close()
    End Sub

    Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As EventArgs)
        mCurrencyManager.CancelCurrentEdit()
        Dim row As DataRow = Me.DataRowView.Row
        Dim key() As Object = Array.ConvertAll(row.Table.PrimaryKey, Function(c) row(c))
        row.Delete()
        If Save(row, key) Then
            Me.Close()
        Else
            row.RejectChanges()
        End If
    End Sub

    ''' <summary>
    ''' Saves the row, with the related rows its provider carries, through the provider of an open
    ''' view of that type, or a new one. On success the views' copy of the row follows; a refusal
    ''' is shown and False returned. deletedKey is the key of a deleted row.
    ''' </summary>
    Private Function Save(ByVal row As DataRow, ByVal deletedKey() As Object) As Boolean
        Dim views As New List(Of ContentViewControl)
        If NorthwindApp.RootFolder IsNot Nothing Then
            views = NorthwindApp.RootFolder.CreatedViews().FindAll(Function(v) v.DataProvider IsNot Nothing AndAlso v.DataProvider.GetType().FullName = mDataProviderTypeName)
        End If
        Dim provider As DataProvider
        If views.Count > 0 Then
            provider = views(0).DataProvider
        Else
            provider = CType(Activator.CreateInstance(Me.GetType().Assembly.GetType(mDataProviderTypeName)), DataProvider)
        End If
        If Not provider.UpdateDataRow(row) Then
            ShowMessage(provider.LastError)
            Return False
        End If
        ' The provider saved copies of the related rows, so this data set takes them as saved too.
        mDataSet.AcceptChanges()
        Dim shown As DataTable = provider.DataSet.Tables(mDataMember)
        If deletedKey Is Nothing Then
            shown.LoadDataRow(row.ItemArray, True)
        Else
            Dim gone As DataRow = shown.Rows.Find(deletedKey)
            If gone IsNot Nothing Then
                gone.Delete()
                gone.AcceptChanges()
            End If
        End If
        For Each view As ContentViewControl In views
            If view.FolderView IsNot Nothing Then view.FolderView = view.FolderView
        Next
        Return True
    End Function

    Private Shared Sub ShowMessageBox(ByVal text As String)
        MessageBox.Show(text, NorthwindApp.MessageCaption, MessageBoxButtons.OK, MessageBoxIcon.Warning)
    End Sub
End Class
