''' <summary>
''' An application folder named "Orders" that turns on FolderFeatures.All and takes its icon from
''' MainForm.OrdersImageIndex. The grid view type resolves to OrdersGridEXView and the timeline view
''' type to OrdersTimelineView, and the base class resolves any other view type. A new
''' OrdersDataProvider is made for each CreateDataProvider call. AddNew opens an OrderDataForm with
''' Edit given no row.
''' </summary>
Public Class OrdersFolder
    Inherits ApplicationFolder

    Private Const cFolderName As String = "Orders"

    Public Sub New()
        mFolderName = cFolderName
        mSupportedFeatures = FolderFeatures.All
        ImageIndex = MainForm.OrdersImageIndex
    End Sub

    Protected Overrides Function GetTypeOfView(ByVal viewType As ContentViewType) As System.Type
        Select Case viewType
            Case ContentViewType.GridView
                Return GetType(OrdersGridEXView)
            Case ContentViewType.TimelineView
                Return GetType(OrdersTimelineView)
        End Select
        Return MyBase.GetTypeOfView(viewType)
    End Function

    Protected Overrides Function CreateDataProvider() As DataProvider
        Return New OrdersDataProvider
    End Function

    Public Overrides Sub AddNew()
        Dim dataForm As New OrderDataForm
        dataForm.Edit(Nothing)
    End Sub
End Class
