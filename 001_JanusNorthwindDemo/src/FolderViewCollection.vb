''' <summary>
''' Holds FolderView items in a CollectionBase list; Add and Contains take a FolderView, and Item
''' returns the entry at an index typed as FolderView.
''' </summary>
Public Class FolderViewCollection
    Inherits System.Collections.CollectionBase

    Public Sub Add(ByVal view As FolderView)
        List.Add(view)
    End Sub

    Default Public ReadOnly Property Item(ByVal index As Integer) As FolderView
        Get
            Return List.Item(index)
        End Get
    End Property

    Public Function Contains(ByVal view As FolderView) As Boolean
        Return List.Contains(view)
    End Function

End Class
