' Defines the employees folder, which enables all folder features. It shows employees in a
' dedicated grid view, previews the selection with an employee data control, and loads rows
' through an employee data provider.
Imports Janus.Windows.UI.Dock

Public Class EmployeesFolder
    Inherits ApplicationFolder

    Private Const cFolderName As String = "Employees"

    Public Sub New()
        mFolderName = cFolderName
        mSupportedFeatures = FolderFeatures.All
        ImageIndex = MainForm.EmployeesImageIndex
    End Sub


    Protected Overrides Function GetTypeOfView(ByVal viewType As ContentViewType) As System.Type
        Select Case viewType
            Case ContentViewType.GridView
                Return GetType(EmployeesGridEXView)
        End Select

        ' View types other than the grid, such as the dashboard, use the base class mapping.
        Return MyBase.GetTypeOfView(viewType)
    End Function

    Protected Overrides ReadOnly Property GetPreviewControlType() As System.Type
        Get
            Return GetType(EmployeeDataControl)
        End Get
    End Property


    Protected Overrides Function CreateDataProvider() As Janus.NorthwindDemo.DataProvider
        Return New EmployeesDataProvider
    End Function

    Public Overrides Sub AddNew()
        Dim dataForm As New EmployeeDataForm
        ' Edit is given Nothing because AddNew has no existing employee to pass.
        dataForm.Edit(Nothing)
    End Sub

End Class
