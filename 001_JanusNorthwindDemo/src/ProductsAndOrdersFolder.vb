''' <summary>Groups the products and orders folders; it has no content of its own.</summary>
Public Class ProductsAndOrdersFolder
    Inherits ApplicationFolder

    Private Const cFolderName As String = "Products and Orders"

    Public Sub New()
        mFolderName = cFolderName
        mSupportedFeatures = FolderFeatures.None
        ImageIndex = MainForm.ProductsAndOrdersImageIndex

        AddChildFolder(New ProductsFolder)
        AddChildFolder(New OrdersFolder)
    End Sub
End Class
