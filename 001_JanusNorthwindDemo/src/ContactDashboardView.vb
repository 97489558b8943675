' Presents one dashboard view whose explorer bar items either create a new item in, or switch to,
' the Customers, Suppliers or Employees folder. The click handler turns each item key into a
' folder name, and two helpers find that folder under the application's root folder, doing nothing
' when the lookup returns Nothing.
Imports Janus.Windows.ExplorerBar

Public Class ContactDashboardView

    Public Overrides Function GetDefinedViews() As FolderView()
        ' An array with upper bound 0 holds one element, so only the dashboard view is offered.
        Dim fv(0) As FolderView
        fv(0) = New FolderView("Northwind Contacts", ContentViewType.DashBoard, "")
        Return fv
    End Function

    Private Sub explorerBar_ItemClick(ByVal sender As System.Object, ByVal e As Janus.Windows.ExplorerBar.ItemEventArgs)
        ' Keys not listed below fall through with no action.
        Select Case e.Item.Key
            Case "NewCustomer"
                NewItem("Customers")

            Case "GoToCustomers"
                GoToFolder("Customers")

            Case "NewSupplier"
                NewItem("Suppliers")

            Case "GoToSuppliers"
                GoToFolder("Suppliers")

            Case "NewEmployee"
                NewItem("Employees")

            Case "GoToEmployees"
                GoToFolder("Employees")

        End Select
    End Sub

    Private Sub GoToFolder(ByVal folderName As String)
        Dim folder As ApplicationFolder = Nothing
        folder = NorthwindApp.RootFolder.Find(folderName)
        If Not folder Is Nothing Then
            NorthwindApp.MainForm.CurrentFolder = folder
        End If
    End Sub

    Private Sub NewItem(ByVal foldername As String)
        Dim folder As ApplicationFolder = Nothing
        folder = NorthwindApp.RootFolder.Find(foldername)
        If folder IsNot Nothing Then
            folder.AddNew()
        End If
    End Sub

    Public Sub New()
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

End Class
