Imports Janus.Windows.GridEX
Public Class SuppliersGridEXView
    Inherits GridEXView

    Protected Overrides Sub OnFolderViewChanged()
        MyBase.OnFolderViewChanged()
        Dim l As GridEXLayout = MyBase.GridEX.FindLayout(Me.FolderView.LayoutName)
        l.SetDataBinding(Me.DataSource, "Suppliers")

        ' The value list below is set on RootTable, so this layout must be current first.
        MyBase.GridEX.CurrentLayout = l

        Me.FillCountriesValueList()
        MyBase.GridEX.Refetch()
        Me.EnableCommands()

    End Sub

    ''' <summary>
    ''' This is Editing Mode Value List example, unlike display
    ''' value list (that is usefull for display only), editing value list
    ''' allow to edit it's values. N.B. That the values will not be saved
    ''' to database.
    ''' </summary>
    Private Sub FillCountriesValueList()
        Dim dv As New DataView(NorthwindApp.NorthwindApplication.GetCountriesTable())
        MyBase.GridEX.RootTable.Columns("Country").HasValueList = True
        MyBase.GridEX.RootTable.Columns("Country").EditType = EditType.DropDownList
        MyBase.GridEX.RootTable.Columns("Country").ColumnType = ColumnType.ImageAndText
        ' Flag images use magenta as the transparent colour and are 19 by 13 pixels.
        MyBase.GridEX.RootTable.Columns("Country").ValueList.PopulateValueList(dv, "Country", "Country", "Flag", Color.Magenta, New Size(19, 13))
    End Sub

    Public Overrides Sub Edit()
        Dim form As SupplierDataForm
        For Each item As GridEXSelectedItem In Me.GridEX.SelectedItems
            ' Group headers and other non-record rows have no data row to edit.
            If item.RowType <> RowType.Record Then Continue For
            ' One form opens for each selected record.
            form = New SupplierDataForm()
            form.Edit(DirectCast(item.GetRow().DataRow, DataRowView).Row)
        Next
    End Sub

End Class
