' Shows the Customers table in a GridEX grid and opens a CustomerDataForm for each selected
' record. When the folder view changes, the layout named by that view is bound to the Customers
' member of the data source and made current. Its Country column then becomes a drop-down of
' country names with flags, after which the grid refetches and commands are enabled.
Imports Janus.Windows.GridEX
Imports Janus.Windows.ExplorerBar
Public Class CustomersGridEXView

    Protected Overrides Sub OnFolderViewChanged()
        MyBase.OnFolderViewChanged()
        ' The result is used without a Nothing check, so LayoutName must match a layout defined in
        ' the grid.
        Dim layout As GridEXLayout = GridEX.FindLayout(FolderView.LayoutName)
        layout.SetDataBinding(Me.DataSource, "Customers")
        GridEX.CurrentLayout = layout

        FillCountriesValueList()

        GridEX.Refetch()
        Me.EnableCommands()
    End Sub

    Private Sub FillCountriesValueList()
        Dim dv As DataView = New DataView(NorthwindApp.NorthwindApplication.GetCountriesTable())

        GridEX.RootTable.Columns("Country").HasValueList = True
        GridEX.RootTable.Columns("Country").EditType = EditType.DropDownList
        GridEX.RootTable.Columns("Country").ColumnType = ColumnType.ImageAndText

        GridEX.RootTable.Columns("Country").ValueList. _
            PopulateValueList(dv, "Country", "Country", "Flag", Color.Magenta, New Size(19, 13))
    End Sub

    Public Overrides Sub Edit()
        Dim gxi As GridEXSelectedItem
        For Each gxi In GridEX.SelectedItems
            ' Rows other than records are skipped, and each selected record gets its own form.
            If (gxi.RowType = RowType.Record) Then
                Dim cf As New CustomerDataForm
                cf.Edit(CType(gxi.GetRow.DataRow, DataRowView).Row)
            End If
        Next
    End Sub

    Public Sub New()
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

End Class
