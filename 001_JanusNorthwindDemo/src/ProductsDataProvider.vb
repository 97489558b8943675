' Loads and saves products together with their product-category and supplier-product link tables
' in the provider's dataset. A fill loads both link tables and then Products, while a full update
' writes Products first and then the link tables. Saving a single product also merges the
' link-table changes made in that row's own dataset into the provider's dataset and sends them to
' the database. After each successful insert, the new ProductID is read back from the database
' into the row.
Imports System.Data.Odbc

Public Class ProductsDataProvider
    Inherits DataProvider

#Region "Inner table adapters"

    Friend ProductsTableAdapter1 As NorthwindDataTableAdapters.ProductsTableAdapter = New NorthwindDataTableAdapters.ProductsTableAdapter()
    Friend ProductCategoriesAdapter As NorthwindDataTableAdapters.Product_CategoriesTableAdapter = New NorthwindDataTableAdapters.Product_CategoriesTableAdapter()
    Friend ProductSuppliersAdapter As NorthwindDataTableAdapters.Suppliers_ProductsTableAdapter = New NorthwindDataTableAdapters.Suppliers_ProductsTableAdapter()

#End Region

#Region "Constructor"

    Public Sub New()


        ' All three adapters replace, rather than merge into, the rows left by an earlier fill.
        ProductsTableAdapter1.ClearBeforeFill = True

        ProductCategoriesAdapter.ClearBeforeFill = True

        ProductSuppliersAdapter.ClearBeforeFill = True


        Me.DataAdapter = Me.ProductsTableAdapter1.DataAdapter
    End Sub

#End Region

#Region "Data operations"

    Protected Overrides Function FillCore() As Boolean


        ProductCategoriesAdapter.Fill(Me.DataSet.Product_Categories)
        ProductSuppliersAdapter.Fill(Me.DataSet.Suppliers_Products)
        ProductsTableAdapter1.Fill(Me.DataSet.Products)

        Return True
    End Function

    Protected Overrides Function UpdateCore() As Boolean
        ' Products goes first so that a newly inserted product has its identity ProductID set by
        ' OnRowUpdated before the link tables are written.
        ProductsTableAdapter1.Update(Me.DataSet.Products)
        ProductCategoriesAdapter.Update(Me.DataSet.Product_Categories)
        ProductSuppliersAdapter.Update(Me.DataSet.Suppliers_Products)

        Return True
    End Function

    Protected Overrides Function UpdateDataRowCore(ByVal row As DataRow) As Boolean
        ProductsTableAdapter1.Update(row)
        UpdateCategories(row)
        UpdateSuppliers(row)
        Return True
    End Function
    Private Sub UpdateSuppliers(ByVal row As DataRow)
        Dim ds As NorthwindData = Nothing
        ' Changes are taken from the dataset that holds the edited row, which may be a separate
        ' copy from Me.DataSet.
        ds = DirectCast(row.Table.DataSet, NorthwindData)
        Dim changes As DataTable
        ' GetChanges returns a copy holding only the added, modified and deleted rows, or Nothing
        ' when there are none, in which case nothing is saved.
        changes = ds.Suppliers_Products.GetChanges
        If Not changes Is Nothing Then
            ' Deleted rows are removed from the provider's table, and added or edited rows are
            ' loaded into it by key with acceptChanges True. Either way, the provider's copy
            ' mirrors the edit with nothing left pending.
            For Each rowChange As DataRow In changes.Rows
                If rowChange.RowState = DataRowState.Deleted Then
                    ' Existing Row
                    ' Get the row version Original from the Single DataTable.
                    If rowChange.HasVersion(DataRowVersion.Original) Then
                        Dim sourceRow As DataRow = Nothing
                        ' A deleted row keeps only its Original values, so the composite
                        ' SupplierID/ProductId key is read from that version to find the matching
                        ' row in the provider's own table.
                        sourceRow = Me.DataSet.Suppliers_Products.FindBySupplierIDProductID( _
                                                DirectCast(rowChange("SupplierID", DataRowVersion.Original), Int32), _
                                                DirectCast(rowChange("ProductId", DataRowVersion.Original), Int32))

                        ' Mark a Row for Deletion.
                        If Not sourceRow Is Nothing Then
                            sourceRow.Delete()
                            ' Calling AcceptChanges right after Delete removes the row from the
                            ' provider's table without leaving a pending delete, because the
                            ' database delete is sent from the changes copy below.
                            sourceRow.AcceptChanges()
                        End If
                    End If
                    ' The Row if deleted will be updated in the Data.
                Else
                    ' New and edited Rows go into the Single Parent DataSet
                    Me.DataSet.Suppliers_Products.LoadDataRow(rowChange.ItemArray, True)
                End If
            Next

            ' The database is written from the changes copy, which still carries each row's Added,
            ' Modified or Deleted state.
            ProductSuppliersAdapter.Update(DirectCast(changes, NorthwindData.Suppliers_ProductsDataTable))
        End If
    End Sub
    Private Sub UpdateCategories(ByVal row As DataRow)
        Dim ds As NorthwindData = Nothing
        ds = DirectCast(row.Table.DataSet, NorthwindData)
        Dim changes As DataTable
        changes = ds.Product_Categories.GetChanges
        If Not changes Is Nothing Then
            For Each rowChange As DataRow In changes.Rows
                If rowChange.RowState = DataRowState.Deleted Then
                    ' Existing Row
                    ' Get the row version Original from the Single DataTable.
                    If rowChange.HasVersion(DataRowVersion.Original) Then
                        Dim sourceRow As DataRow = Nothing
                        ' Same steps as UpdateSuppliers, keyed by ProductID and CategoryID.
                        sourceRow = Me.DataSet.Product_Categories.FindByProductIDCategoryID( _
                                                DirectCast(rowChange("ProductID", DataRowVersion.Original), Int32), _
                                                DirectCast(rowChange("CategoryID", DataRowVersion.Original), Int32))

                        ' Mark a Row for Deletion.
                        If Not sourceRow Is Nothing Then
                            sourceRow.Delete()
                            sourceRow.AcceptChanges()
                        End If
                    End If
                    ' The Row if deleted will be updated in the Data.
                Else
                    ' New and edited Rows go into the Single Parent DataSet
                    Me.DataSet.Product_Categories.LoadDataRow(rowChange.ItemArray, True)
                End If
            Next

            ProductCategoriesAdapter.Update(DirectCast(changes, NorthwindData.Product_CategoriesDataTable))
        End If
    End Sub

    Protected Overrides Sub OnRowUpdated(ByVal e As System.Data.Odbc.OdbcRowUpdatedEventArgs)
        If e.Status <> UpdateStatus.ErrorsOccurred Then
            Dim identityValue As Int32 = 0
            Dim selectIdentity As OdbcCommand = Nothing
            If e.StatementType = StatementType.Insert Then
                ' Reads the key on the Products adapter's connection right after the insert, so
                ' @@IDENTITY belongs to that insert.
                selectIdentity = New OdbcCommand("SELECT @@IDENTITY", ProductsTableAdapter1.Connection)
                identityValue = Convert.ToInt32(selectIdentity.ExecuteScalar())
                e.Row("ProductID") = identityValue
                selectIdentity.Dispose()
            End If
        End If
        MyBase.OnRowUpdated(e)
    End Sub


#End Region

End Class
