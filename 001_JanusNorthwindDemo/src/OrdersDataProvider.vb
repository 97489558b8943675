Imports System
Imports System.Data
Imports System.Windows.Forms
Imports System.Data.Odbc

Public Class OrdersDataProvider
	Inherits DataProvider

	Friend OrdersTableAdapter1 As NorthwindDataTableAdapters.OrdersTableAdapter = New NorthwindDataTableAdapters.OrdersTableAdapter
	Friend OrderDetailsTableAdapter1 As NorthwindDataTableAdapters.Order_DetailsTableAdapter = New NorthwindDataTableAdapters.Order_DetailsTableAdapter
	Friend productCategoriesAdapter As NorthwindDataTableAdapters.Product_CategoriesTableAdapter = New NorthwindDataTableAdapters.Product_CategoriesTableAdapter()

	''' <summary>
	''' Flag to track when detail records are loaded
	''' </summary>
	Private mDetailsLoaded As Boolean

	''' <summary>
	''' Flag to track whether detail records should be loaded
	''' </summary>
	Private mIncludeDetails As Boolean

	''' <summary>
	''' Ctor
	''' </summary>
	Public Sub New()
		' Set Data Adapter used by base class
		Me.DataAdapter = OrdersTableAdapter1.DataAdapter()

		AddHandler OrderDetailsTableAdapter1.DataAdapter().RowUpdated, AddressOf DetailsAdapter_RowUpdated
	End Sub

	''' <summary>
	''' Fills DataSet
	''' </summary>
	Protected Overrides Function FillCore() As Boolean
		' Load Order records
		Me.OrdersTableAdapter1.Fill(DataSet.Orders)

		' Load detail records
		If IncludeDetails Then
			LoadOrderDetails()
		End If

		Return True
	End Function

	''' <summary>
	''' Updates DataSet
	''' </summary>
	Protected Overrides Function UpdateCore() As Boolean
		' Update Orders records
		Me.OrdersTableAdapter1.Update(DataSet.Orders)

		' Update Order_Details records
		If mIncludeDetails Then
			If Not UpdateOrderDetails() Then
				Return False
			End If
		End If

		Return True
	End Function



	Private Function UpdateOrderDetails() As Boolean
		Me.OrderDetailsTableAdapter1.Update(DataSet.Order_Details)
		Return True
	End Function

	''' <summary>
	''' Updates a single DataRow
	''' </summary>
	Protected Overrides Function UpdateDataRowCore(ByVal row As DataRow) As Boolean
		Me.OrdersTableAdapter1.Update(row)

		' Also update any pending Order Details changes
		Dim ds As NorthwindData = row.Table.DataSet
		Dim dt As DataTable = ds.Order_Details.GetChanges()

		' GetChanges returns Nothing when no line item has pending changes.
		If dt Is Nothing Then
			Return True
		End If

		' The changes are saved first, from a copy whose rows DetailsAdapter_RowUpdated accepts or
		' rejects as they are sent, so the loaded rows below take them, deletions included, only
		' once the save has succeeded.
		Me.OrderDetailsTableAdapter1.Update(dt.Copy())

		If Me.mDetailsLoaded Then
               For Each r As DataRow In dt.Rows
                   If r.RowState = DataRowState.Deleted Then
                       If r.HasVersion(DataRowVersion.Original) Then
                           ' A deleted row in the GetChanges copy only has its Original version,
                           ' so the loaded row is found by its original OrderID and ProductID.
                           Dim orig As DataRow = DataSet.Order_Details.FindByOrderIDProductID(CInt(r("OrderId", DataRowVersion.Original)), CInt(r("ProductId", DataRowVersion.Original)))

                           ' Delete dataset row that was actually loaded by user
                           orig.Delete()
                           ' Accept so RowState of dataset reverts back to Unchanged.
                           orig.AcceptChanges()
                       End If
                   Else
                       ' Merges the edited row into the loaded table by primary key and marks it
                       ' Unchanged, so a later full update does not send it again.
                       DataSet.Order_Details.LoadDataRow(r.ItemArray, True)
                   End If
               Next
           End If

		Return True
	End Function

	''' <summary>
	''' Gets/sets flag to track whether child Order_Details records should 
	''' be loaded. Setter triggers load of Order_Details when set to True 
	''' and if Orders records have already been loaded.
	''' </summary>
	Public Property IncludeDetails() As Boolean
		Get
			Return mIncludeDetails
		End Get
		Set(ByVal Value As Boolean)
			If mIncludeDetails <> Value Then
				mIncludeDetails = Value

				If mDataLoaded Then
					If mIncludeDetails Then
						LoadOrderDetails()
					Else
						' Pending changes, the line items' too, are saved first; line items are
						' cleared and left out only if that save succeeds, so on failure they stay
						' loaded and included, and a later save sends their edits.
						mIncludeDetails = True
						If Update() Then
							DataSet.Order_Details.Clear()
							mDetailsLoaded = False
							mIncludeDetails = False
						End If
					End If
				End If
			End If
		End Set
	End Property

	''' <summary>
	''' Loads related Order_Details records
	''' </summary>
	Private Sub LoadOrderDetails()
		' Constraints stay off until the line items and categories are both filled, so rows
		' are not checked against a half-loaded DataSet.
		DataSet.EnforceConstraints = False
		OrderDetailsTableAdapter1.Fill(DataSet.Order_Details)
           productCategoriesAdapter.Fill(DataSet.Product_Categories)
		mDetailsLoaded = True

		DataSet.EnforceConstraints = True
	End Sub

	''' <summary>
	''' Accepts/Rejects rows as they are updated.  This
	''' is necessary because updates happen in a separate
	''' dialog from the Orders screen.
	''' </summary>
	Private Sub DetailsAdapter_RowUpdated(ByVal sender As Object, ByVal e As OdbcRowUpdatedEventArgs)
		If e.Status <> UpdateStatus.ErrorsOccurred Then
			e.Row.AcceptChanges()
		Else
			e.Row.RejectChanges()
		End If
	End Sub

	''' <summary>
	''' Gets new IDENTITY value to DataSet
	''' </summary>
	Protected Overrides Sub OnRowUpdated(ByVal e As OdbcRowUpdatedEventArgs)
		If e.Status <> UpdateStatus.ErrorsOccurred Then
			Dim id As Integer = 0

			Dim cmd As OdbcCommand = Nothing
			If e.StatementType = StatementType.Insert Then
				' Runs on the adapter's own connection right after the insert, so @@IDENTITY
				' returns the number the database just assigned to this order.
				cmd = New OdbcCommand("SELECT @@IDENTITY", Me.OrdersTableAdapter1.Connection)
				id = Convert.ToInt32(cmd.ExecuteScalar())
				' Replaces the provisional key with the database-assigned number.
				e.Row("OrderID") = id
				cmd.Dispose()
			End If
		End If
		MyBase.OnRowUpdated(e)
	End Sub

End Class
