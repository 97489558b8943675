' Defines the Customers folder: the constructor sets its name, enables every folder feature and
' picks the customers icon from the main form. The overrides then tell the base folder which grid
' view class, data provider and preview control to use for customer data. New customers are
' created through a separate data entry form.
Imports System
Imports Janus.NorthwindApp

Public Class CustomersFolder
    Inherits ApplicationFolder

    Private Const cFolderName As String = "Customers"

    Public Sub New()
        MyBase.New()

        mFolderName = cFolderName
        mSupportedFeatures = FolderFeatures.All

        ImageIndex = MainForm.CustomersImageIndex
    End Sub

    Protected Overrides Function GetTypeOfView(ByVal viewType As ContentViewType) As Type
        Select Case viewType
            Case ContentViewType.GridView
                Return GetType(CustomersGridEXView)
            ' Any view type other than GridView falls back to the base class choice.
            Case Else
                Return MyBase.GetTypeOfView(viewType)
        End Select
    End Function

    Protected Overrides Function CreateDataProvider() As DataProvider
        Return New CustomersDataProvider()
    End Function

    Protected Overrides ReadOnly Property GetPreviewControlType() As Type
        Get
            Return GetType(CustomerDataControl)
        End Get
    End Property

    Public Overrides Sub AddNew()
        Dim form As New CustomerDataForm()
        ' Nothing is passed instead of a DataRow, unlike the grid views' Edit, so the form starts
        ' without an existing customer record.
        form.Edit(Nothing)
    End Sub
End Class
