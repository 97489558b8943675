' Shows orders on a Janus timeline. When the folder view changes, it switches to the layout named
' by that view, binds it to the "Orders" member of the data source, fills value lists so stored
' codes show as names and images, and starts the timeline at today. The ItemRead handler adds an
' order-date tooltip to each item, and Edit opens an order form for each selected item.
Partial Public Class OrdersTimelineView

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Protected Overrides Sub OnFolderViewChanged()
        Dim l As Janus.Windows.TimeLine.TimeLineLayout = Me.Timeline.FindLayout(Me.FolderView.LayoutName)
        Timeline.CurrentLayout = l
        l.SetDataBinding(Me.DataSource, "Orders")
        ' Value lists are filled after binding, and SetFieldsValueList ends with Refetch, so the
        ' bound rows are re-read with the new lists.
        Me.SetFieldsValueList()
        Me.Timeline.FirstDate = DateTime.Today
    End Sub

    Private Sub SetFieldsValueList()
        Dim table As New DataView(NorthwindApp.NorthwindApplication.GetShippersList)

        Me.Timeline.Fields("ShipVia").HasValueList = True
        ' Magenta is passed as the transparent image color. Shipper icons are sized 16x16, while
        ' flags further down use 19x13.
        Me.Timeline.Fields("ShipVia").ValueList.PopulateValueList(table, "ShipperID", "CompanyName", "SmallIcon", Color.Magenta, New Size(16, 16))

        table = New DataView(NorthwindApp.NorthwindApplication.GetCountriesTable)

        Me.Timeline.Fields("ShipCountry").HasValueList = True
        Me.Timeline.Fields("ShipCountry").ValueList.PopulateValueList(table, "Country", "Country", "Flag", Color.Magenta, New Size(19, 13))

        Me.Timeline.Fields("Paid").HasValueList = True
        ' Paid has no source table. Its two items map True and False to image indexes 3 and 4,
        ' which show because ItemsImage is on.
        Me.Timeline.Fields("Paid").ItemsImage = True
        With Me.Timeline.Fields("Paid").ValueList
            .Add(New Janus.Windows.TimeLine.TimeLineValueListItem(True, "Paid", 3))
            .Add(New Janus.Windows.TimeLine.TimeLineValueListItem(False, "UnPaid", 4))
        End With

        table = New DataView(NorthwindApp.NorthwindApplication.GetEmployeeList)

        Me.Timeline.Fields("EmployeeID").HasValueList = True
        Me.Timeline.Fields("EmployeeID").ValueList.PopulateValueList(table, "EmployeeID", "Name", "Photo", Color.Magenta, New Size(16, 16))

        table = New DataView(NorthwindApp.NorthwindApplication.GetCustomersList)

        Me.Timeline.Fields("CustomerID").HasValueList = True
        ' Customers get names only, with no image column.
        Me.Timeline.Fields("CustomerID").ValueList.PopulateValueList(table, "CustomerID", "CompanyName")
        Me.Timeline.Refetch()
    End Sub
    Private Sub Timeline_ItemRead(ByVal sender As Object, ByVal e As Janus.Windows.TimeLine.ItemEventArgs)
        ' A null OrderDate leaves the tooltip unset. Otherwise the short "d" format gives, for
        ' example, 7/4/1996 under en-US.
        If Not Convert.IsDBNull(e.Item.GetValue("OrderDate")) Then
            Dim d As DateTime = Convert.ToDateTime(e.Item.GetValue("OrderDate"))
            e.Item.ToolTipText = "Order Date: " & d.ToString("d")
        End If
    End Sub
    Public Overrides Sub Edit()
        Dim oi As Janus.Windows.TimeLine.ITimeLineObject
        For Each oi In Me.Timeline.SelectedItems
            ' Selected objects with no Item are skipped. Each row gets its own OrderDataForm, and
            ' the cast needs the bound rows to be DataRowView.
            If Not oi.Item Is Nothing Then
                Dim odf As New OrderDataForm
                odf.Edit(CType(oi.Item.DataRow, System.Data.DataRowView).Row)
            End If
        Next
    End Sub
End Class
