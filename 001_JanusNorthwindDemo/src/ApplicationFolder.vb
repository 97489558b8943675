Imports System.Collections.Generic

<Flags()> _
Public Enum FolderFeatures
    None = 0
    AddNew = 1
    All = AddNew
End Enum

Public Enum FolderLoadMode
    OnDemand
    Never
End Enum

Public Enum ContentViewType
    GridView
    TimelineView
    Calendar
    DashBoard
End Enum

''' <summary>
''' A node of the folder tree: it names the view types, data provider and preview control of its
''' content and keeps one view per type once shown.
''' </summary>
Public Class ApplicationFolder

    Protected mFolderName As String
    Protected mSupportedFeatures As FolderFeatures
    Protected mLoadMode As FolderLoadMode
    Private mImageIndex As Integer
    Private mChildFolders As New List(Of ApplicationFolder)
    Private mDataProvider As DataProvider
    Private mViews As New Dictionary(Of ContentViewType, ContentViewControl)

    Public Sub New()
    End Sub

    Public Property FolderName() As String
        Get
            Return mFolderName
        End Get
        Set(ByVal value As String)
            mFolderName = value
        End Set
    End Property

    Public Property ImageIndex() As Integer
        Get
            Return mImageIndex
        End Get
        Set(ByVal value As Integer)
            mImageIndex = value
        End Set
    End Property

    Public ReadOnly Property SupportedFeatures() As FolderFeatures
        Get
            Return mSupportedFeatures
        End Get
    End Property

    Public ReadOnly Property ChildFolders() As List(Of ApplicationFolder)
        Get
            Return mChildFolders
        End Get
    End Property

    Protected Sub AddChildFolder(ByVal folder As ApplicationFolder)
        mChildFolders.Add(folder)
    End Sub

    Public ReadOnly Property Folders(ByVal folderType As Type) As ApplicationFolder
        Get
            For Each folder As ApplicationFolder In mChildFolders
                If folder.GetType() Is folderType Then Return folder
            Next
            Return Nothing
        End Get
    End Property

    ''' <summary>Searches this folder and all folders below it by name.</summary>
    Public Function Find(ByVal name As String) As ApplicationFolder
        If String.Equals(mFolderName, name) Then Return Me
        For Each folder As ApplicationFolder In mChildFolders
            Dim found As ApplicationFolder = folder.Find(name)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    Public Overridable Sub AddNew()
    End Sub

    Protected Overridable Function GetTypeOfView(ByVal viewType As ContentViewType) As System.Type
        Return Nothing
    End Function

    Protected Overridable Function CreateDataProvider() As DataProvider
        Return Nothing
    End Function

    Protected Overridable ReadOnly Property GetPreviewControlType() As System.Type
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>The provider is created and filled the first time it is asked for.</summary>
    Public ReadOnly Property DataProvider() As DataProvider
        Get
            If mDataProvider Is Nothing AndAlso mLoadMode <> FolderLoadMode.Never Then
                mDataProvider = CreateDataProvider()
                If mDataProvider IsNot Nothing Then mDataProvider.Fill()
            End If
            Return mDataProvider
        End Get
    End Property

    ''' <summary>
    ''' The view of this type, created on first use with the folder's data provider and the
    ''' saved settings; Nothing when the folder has no view of this type.
    ''' </summary>
    Public Function GetView(ByVal viewType As ContentViewType) As ContentViewControl
        Dim view As ContentViewControl = Nothing
        If Not mViews.TryGetValue(viewType, view) Then
            Dim t As Type = GetTypeOfView(viewType)
            If t IsNot Nothing Then
                view = CType(Activator.CreateInstance(t), ContentViewControl)
                view.DataProvider = Me.DataProvider
                view.LoadSettings()
            End If
            mViews(viewType) = view
        End If
        Return view
    End Function

    ''' <summary>The views already created in this folder and the folders below it.</summary>
    Public Function CreatedViews() As List(Of ContentViewControl)
        Dim views As New List(Of ContentViewControl)
        For Each view As ContentViewControl In mViews.Values
            If view IsNot Nothing Then views.Add(view)
        Next
        For Each child As ApplicationFolder In mChildFolders
            views.AddRange(child.CreatedViews())
        Next
        Return views
    End Function

    Public Function CreatePreviewControl() As Control
        Dim t As Type = GetPreviewControlType
        If t Is Nothing Then Return Nothing
        Return CType(Activator.CreateInstance(t), Control)
    End Function
End Class
