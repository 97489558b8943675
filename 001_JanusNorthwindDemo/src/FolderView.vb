''' <summary>One defined view of a content view: its display text, view type and layout key.</summary>
Public Class FolderView
    Private mDescription As String
    Private mViewType As ContentViewType
    Private mLayoutName As String

    ''' <summary>
    ''' The values are set only here and the class has no setters, so a FolderView never changes
    ''' after it is built.
    ''' </summary>
    Public Sub New(ByVal description As String, ByVal viewType As ContentViewType, ByVal layoutName As String)
        mDescription = description
        mViewType = viewType
        mLayoutName = layoutName
    End Sub

    Public ReadOnly Property Description() As String
        Get
            Return mDescription
        End Get
    End Property

    Public ReadOnly Property ViewType() As ContentViewType
        Get
            Return mViewType
        End Get
    End Property

    Public ReadOnly Property LayoutName() As String
        Get
            Return mLayoutName
        End Get
    End Property

    ''' <summary>
    ''' A list box holding FolderView items shows this description text for each item.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return mDescription
    End Function
End Class
