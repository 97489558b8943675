Imports System.Data.Odbc

''' <summary>
''' Base of the folder data providers: owns a NorthwindData set, fills and saves it through the
''' Core methods of the derived class, and passes the RowUpdated events of its DataAdapter on to
''' OnRowUpdated.
''' </summary>
Public MustInherit Class DataProvider
    Private ReadOnly mDataSet As New NorthwindData()
    Private mDataAdapter As OdbcDataAdapter
    Protected mDataLoaded As Boolean
    Private mLastError As String

    Public ReadOnly Property DataSet() As NorthwindData
        Get
            Return mDataSet
        End Get
    End Property

    Protected Property DataAdapter() As OdbcDataAdapter
        Get
            Return mDataAdapter
        End Get
        Set(ByVal value As OdbcDataAdapter)
            If mDataAdapter IsNot Nothing Then RemoveHandler mDataAdapter.RowUpdated, AddressOf Adapter_RowUpdated
            mDataAdapter = value
            If value IsNot Nothing Then AddHandler value.RowUpdated, AddressOf Adapter_RowUpdated
        End Set
    End Property

    ' The message of the last failed fill or save.
    Public ReadOnly Property LastError() As String
        Get
            Return mLastError
        End Get
    End Property

    Public Function Fill() As Boolean
        mDataLoaded = Run(AddressOf FillCore)
        Return mDataLoaded
    End Function

    Public Function Update() As Boolean
        Return Saved(Run(AddressOf UpdateCore))
    End Function

    Public Function UpdateDataRow(ByVal row As DataRow) As Boolean
        Return Saved(Run(Function() UpdateDataRowCore(row)))
    End Function

    ' A successful save also drops the cached look-up lists, so they are read again.
    Private Shared Function Saved(ByVal ok As Boolean) As Boolean
        If ok Then Global.Janus.NorthwindApp.NorthwindApplication.ClearLists()
        Return ok
    End Function

    ' A failed fill or save is traced and reported as False.
    Private Function Run(ByVal work As Func(Of Boolean)) As Boolean
        Try
            Return work()
        Catch ex As Exception
            Trace.WriteLine(ex.ToString())
            mLastError = ex.Message
            Return False
        End Try
    End Function

    Protected MustOverride Function FillCore() As Boolean

    Protected MustOverride Function UpdateCore() As Boolean

    Protected MustOverride Function UpdateDataRowCore(ByVal row As DataRow) As Boolean

    Protected Overridable Sub OnRowUpdated(ByVal e As OdbcRowUpdatedEventArgs)
    End Sub

    ''' <summary>
    ''' When OnRowUpdated gives an inserted row its database key, rows of the same data set that
    ''' still hold the provisional key follow it, so link rows are saved under the new key.
    ''' </summary>
    Private Sub Adapter_RowUpdated(ByVal sender As Object, ByVal e As OdbcRowUpdatedEventArgs)
        Dim key() As DataColumn = e.Row.Table.PrimaryKey
        Dim oldKey As Object = Nothing
        If e.StatementType = StatementType.Insert AndAlso key.Length = 1 Then oldKey = e.Row(key(0))
        OnRowUpdated(e)
        If oldKey Is Nothing OrElse Object.Equals(oldKey, e.Row(key(0))) Then Return
        For Each relation As DataRelation In e.Row.Table.ChildRelations
            If relation.ParentColumns(0) IsNot key(0) Then Continue For
            Dim column As DataColumn = relation.ChildColumns(0)
            For Each child As DataRow In relation.ChildTable.Rows
                If child.RowState <> DataRowState.Deleted AndAlso Object.Equals(child(column), oldKey) Then child(column) = e.Row(key(0))
            Next
        Next
    End Sub
End Class

Public Class CustomersDataProvider
    Inherits DataProvider

    Friend CustomersTableAdapter1 As New NorthwindDataTableAdapters.NorthwindTableAdapter("Customers")

    Public Sub New()
        Me.DataAdapter = CustomersTableAdapter1.DataAdapter
    End Sub

    Protected Overrides Function FillCore() As Boolean
        CustomersTableAdapter1.Fill(DataSet.Customers)
        Return True
    End Function

    Protected Overrides Function UpdateCore() As Boolean
        CustomersTableAdapter1.Update(DataSet.Customers)
        Return True
    End Function

    Protected Overrides Function UpdateDataRowCore(ByVal row As DataRow) As Boolean
        CustomersTableAdapter1.Update(row)
        Return True
    End Function
End Class

Public Class EmployeesDataProvider
    Inherits DataProvider

    Friend EmployeesTableAdapter1 As New NorthwindDataTableAdapters.NorthwindTableAdapter("Employees")

    Public Sub New()
        Me.DataAdapter = EmployeesTableAdapter1.DataAdapter
    End Sub

    Protected Overrides Function FillCore() As Boolean
        EmployeesTableAdapter1.Fill(DataSet.Employees)
        Return True
    End Function

    Protected Overrides Function UpdateCore() As Boolean
        EmployeesTableAdapter1.Update(DataSet.Employees)
        Return True
    End Function

    Protected Overrides Function UpdateDataRowCore(ByVal row As DataRow) As Boolean
        EmployeesTableAdapter1.Update(row)
        Return True
    End Function

    ' A new employee takes the number the database gave it.
    Protected Overrides Sub OnRowUpdated(ByVal e As OdbcRowUpdatedEventArgs)
        If e.Status <> UpdateStatus.ErrorsOccurred AndAlso e.StatementType = StatementType.Insert Then
            Using command As New OdbcCommand("SELECT @@IDENTITY", EmployeesTableAdapter1.Connection)
                e.Row("EmployeeID") = Convert.ToInt32(command.ExecuteScalar())
            End Using
        End If
    End Sub
End Class
