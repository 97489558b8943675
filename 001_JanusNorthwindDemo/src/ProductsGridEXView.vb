Imports Janus.Windows.GridEX

Public Class ProductsGridEXView

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Protected Overrides Sub OnFolderViewChanged()
        MyBase.OnFolderViewChanged()
        ' The grid must hold a layout named after each folder view. The layout is bound to the
        ' Products member before it becomes current, and Refetch then reloads its rows.
        Dim layout As GridEXLayout = GridEX.FindLayout(FolderView.LayoutName)
        layout.SetDataBinding(Me.DataSource, "Products")
        GridEX.CurrentLayout = layout
        GridEX.Refetch()
        Me.EnableCommands()
    End Sub

    Public Overrides Sub Edit()
        ' Each selected record row opens its own ProductDataForm, so three selected products open
        ' three forms. Group rows and other row types are skipped.
        For Each item As GridEXSelectedItem In GridEX.SelectedItems
            If item.RowType = RowType.Record Then
                Dim form As New ProductDataForm
                form.Edit(CType(item.GetRow().DataRow, DataRowView).Row)
            End If
        Next
    End Sub
End Class
