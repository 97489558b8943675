' Defines the products folder, which enables all folder features. It shows products in a dedicated
' grid view, previews the selection with a product data control, and loads rows through a product
' data provider.
Imports Janus.Windows.UI.Dock

Public Class ProductsFolder
    Inherits ApplicationFolder

    Private Const cFolderName As String = "Products"

    Public Sub New()
        mFolderName = cFolderName
        mSupportedFeatures = FolderFeatures.All
        ImageIndex = MainForm.ProductsImageIndex
    End Sub

    Protected Overrides Function GetTypeOfView(ByVal viewType As ContentViewType) As System.Type
        Select Case viewType
            Case ContentViewType.GridView
                Return GetType(ProductsGridEXView)
        End Select

        ' View types other than the grid, such as the dashboard, use the base class mapping.
        Return MyBase.GetTypeOfView(viewType)
    End Function

    Protected Overrides ReadOnly Property GetPreviewControlType() As System.Type
        Get
            Return GetType(ProductDataControl)
        End Get
    End Property

    Protected Overrides Function CreateDataProvider() As Janus.NorthwindDemo.DataProvider
        Return New ProductsDataProvider
    End Function

    Public Overrides Sub AddNew()
        Dim dataForm As New ProductDataForm
        ' Edit is given Nothing because AddNew has no existing product to pass.
        dataForm.Edit(Nothing)
    End Sub

End Class
