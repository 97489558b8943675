' Defines the top-level contacts folder, which supports no folder features itself and groups child
' folders for customers, suppliers and employees.
Imports Janus.Windows.UI.Dock

Public Class ContactsFolder
    Inherits ApplicationFolder

    Private Const cFolderName As String = "Northwind Contacts"


    Public Sub New()
        mSupportedFeatures = FolderFeatures.None
        FolderName = cFolderName
        ImageIndex = MainForm.ContactsImageIndex

        'creates contact sub folder

        AddChildFolder(New CustomersFolder)
        AddChildFolder(New SuppliersFolder)
        AddChildFolder(New EmployeesFolder)
    End Sub


    Protected Overrides Function GetTypeOfView(ByVal viewType As ContentViewType) As System.Type
        Select Case viewType
            ' Only the dashboard view is mapped here; every other view type falls through to the
            ' base class choice.
            Case ContentViewType.DashBoard
                Return GetType(ContactDashboardView)
        End Select

        Return MyBase.GetTypeOfView(viewType)
    End Function
End Class
