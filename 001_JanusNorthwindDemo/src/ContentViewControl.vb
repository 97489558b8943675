''' <summary>
''' Base of the folder content views. A folder sets DataProvider and the main form sets
''' FolderView; each setter tells the view through its On...Changed member.
''' </summary>
Public Class ContentViewControl
    Inherits System.Windows.Forms.UserControl

    Private mDataProvider As DataProvider
    Private mFolderView As FolderView

    Public Event CurrentItemChanged As EventHandler

    Public Property DataProvider() As DataProvider
        Get
            Return mDataProvider
        End Get
        Set(ByVal value As DataProvider)
            mDataProvider = value
            ' The field is set before the hook runs, so an override reads the new provider through
            ' DataProvider; ApplicationFolder.GetView sets it just before LoadSettings.
            OnDataProviderChanged()
        End Set
    End Property

    Public ReadOnly Property DataSource() As Object
        Get
            ' The provider's whole data set, or Nothing until a provider is set.
            If mDataProvider Is Nothing Then Return Nothing
            Return mDataProvider.DataSet
        End Get
    End Property

    Public Property FolderView() As FolderView
        Get
            Return mFolderView
        End Get
        Set(ByVal value As FolderView)
            mFolderView = value
            ' Assigning the same FolderView again still runs both hooks; DataForm.Save does this
            ' to refresh open views after a save.
            OnFolderViewChanged()
            ' The view shown anew, as after a save, may show its current item with other values.
            OnCurrentItemChanged(EventArgs.Empty)
        End Set
    End Property

    Protected Overridable Sub OnDataProviderChanged()
    End Sub

    Protected Overridable Sub OnFolderViewChanged()
    End Sub

    Protected Overridable Sub OnCurrentItemChanged(ByVal e As EventArgs)
        RaiseEvent CurrentItemChanged(Me, e)
    End Sub

    Public Overridable Function UpdateChanges() As Boolean
        ' A view with nothing of its own to save reports success.
        Return True
    End Function

    Public Overridable Function GetDefinedViews() As FolderView()
        ' An empty array, not Nothing, so callers can loop over it without a check.
        Return New FolderView() {}
    End Function

    Public Overridable ReadOnly Property ItemCount() As Integer
        Get
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' False here, and PrintPreview and Print do nothing, until a view overrides them.
    ''' </summary>
    Public Overridable ReadOnly Property Printable() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overridable Sub PrintPreview(ByVal ownerForm As System.Windows.Forms.Form)
    End Sub

    Public Overridable Sub Print()
    End Sub

    Public Overridable ReadOnly Property CurrentItem() As Object
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' CanDelete and CanEdit stay False, and Delete and Edit do nothing, unless overridden.
    ''' </summary>
    Public Overridable ReadOnly Property CanDelete() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overridable ReadOnly Property CanEdit() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overridable Sub Delete()
    End Sub

    Public Overridable Sub Edit()
    End Sub

    Public Overridable ReadOnly Property ControlCommandManager() As Janus.Windows.UI.CommandBars.UICommandManager
        Get
            ' Nothing when the view brings no commands of its own.
            Return Nothing
        End Get
    End Property

    Public Overridable Sub SaveSettings()
    End Sub

    ''' <summary>
    ''' Called by ApplicationFolder.GetView once, right after the view gets its provider.
    ''' </summary>
    Public Overridable Sub LoadSettings()
    End Sub

    Public Overridable ReadOnly Property StatusBarInfo() As String
        Get
            ' Empty, not Nothing, for a view with no status text.
            Return String.Empty
        End Get
    End Property
End Class
