' Builds the top of the folder tree as a container that supports no features and is never loaded
' itself. Its constructor adds three child folders: contacts, calendar, and products and orders.
' The typed properties look each child up in Folders by its type.
Imports System

Public Class RootFolder
    Inherits ApplicationFolder

    Private Const cFolderName As String = "Root"

    Public Sub New()
        MyBase.New()

        mFolderName = cFolderName
        mSupportedFeatures = FolderFeatures.None
        ' The root is never loaded itself; only its child folders carry content.
        mLoadMode = FolderLoadMode.Never

        AddChildFolder(New ContactsFolder)
        AddChildFolder(New CalendarFolder)
        AddChildFolder(New ProductsAndOrdersFolder)
    End Sub

    Public ReadOnly Property ContactsFolder() As ContactsFolder
        Get
            ' TryCast gives Nothing instead of throwing if the entry found for this type is not a
            ' ContactsFolder.
            Return TryCast(Folders(GetType(ContactsFolder)), ContactsFolder)
        End Get
    End Property

    Public ReadOnly Property CalendarFolder() As CalendarFolder
        Get
            Return TryCast(Folders(GetType(CalendarFolder)), CalendarFolder)
        End Get
    End Property

    Public ReadOnly Property ProductsAndOrdersFolder() As ProductsAndOrdersFolder
        Get
            Return TryCast(Folders(GetType(ProductsAndOrdersFolder)), ProductsAndOrdersFolder)
        End Get
    End Property
End Class
