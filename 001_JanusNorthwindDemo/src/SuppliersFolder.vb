''' <summary>
''' An application folder named "Suppliers" that turns on FolderFeatures.All. Only the grid view
''' type is resolved here, to SuppliersGridEXView, and other view types go to the base class. Its
''' data comes from a new SuppliersDataProvider, and AddNew opens a SupplierDataForm with Edit given
''' no row.
''' </summary>
Public Class SuppliersFolder
    Inherits ApplicationFolder

    Private Const cFolderName As String = "Suppliers"

    Public Sub New()
        mFolderName = cFolderName
        mSupportedFeatures = FolderFeatures.All
        ImageIndex = MainForm.SuppliersImageIndex
    End Sub

    Protected Overrides Function GetTypeOfView(ByVal viewType As ContentViewType) As System.Type
        If viewType = ContentViewType.GridView Then Return GetType(SuppliersGridEXView)
        Return MyBase.GetTypeOfView(viewType)
    End Function

    Protected Overrides Function CreateDataProvider() As DataProvider
        Return New SuppliersDataProvider
    End Function

    Public Overrides Sub AddNew()
        Dim dataForm As New SupplierDataForm
        dataForm.Edit(Nothing)
    End Sub
End Class
