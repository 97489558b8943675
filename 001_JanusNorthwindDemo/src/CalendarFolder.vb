''' <summary>
''' Gives the Calendar folder its name, its image and its single view type, an AppointmentsView
''' backed by an AppointmentsDataProvider that the base class creates and fills on first use. AddNew
''' creates or reuses that view and passes the request on to it.
''' </summary>
Public Class CalendarFolder
    Inherits ApplicationFolder

    Private Const cFolderName As String = "Calendar"

    Public Sub New()
        mFolderName = cFolderName
        mSupportedFeatures = FolderFeatures.All
        ImageIndex = MainForm.CalendarImageIndex
    End Sub

    Protected Overrides Function GetTypeOfView(ByVal viewType As ContentViewType) As System.Type
        If viewType = ContentViewType.Calendar Then Return GetType(AppointmentsView)
        Return MyBase.GetTypeOfView(viewType)
    End Function

    Protected Overrides Function CreateDataProvider() As DataProvider
        Return New AppointmentsDataProvider
    End Function

    Public Overrides Sub AddNew()
        DirectCast(GetView(ContentViewType.Calendar), AppointmentsView).AddNew()
    End Sub
End Class
