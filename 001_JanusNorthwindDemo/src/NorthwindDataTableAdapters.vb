Imports System.Data.Odbc
Imports System.Text

Namespace NorthwindDataTableAdapters

    ''' <summary>
    ''' Fills a table from the database table or view of the same name, and saves its changes
    ''' through parameterised INSERT, UPDATE and DELETE commands built from the table's columns and
    ''' primary key. Columns the database numbers (AutoIncrement) are left out of the INSERT.
    ''' </summary>
    Public Class NorthwindTableAdapter
        Private ReadOnly mTableName As String
        Private ReadOnly mConnection As OdbcConnection
        Private ReadOnly mAdapter As OdbcDataAdapter
        ''' <summary>
        ''' True by default, so Fill and FillBy replace the table's rows instead of adding to them.
        ''' </summary>
        Private mClearBeforeFill As Boolean = True
        ''' <summary>
        ''' Rows whose DELETE matched nothing during the current Update call. The list is cleared
        ''' before the call and again in AcceptGoneRows.
        ''' </summary>
        Private ReadOnly mGoneRows As New System.Collections.Generic.List(Of DataRow)

        Public Sub New(ByVal tableName As String)
            mTableName = tableName
            ' DbDataAdapter opens a closed connection for Fill and Update and closes it again
            ' afterwards, so nothing here opens it explicitly.
            mConnection = New OdbcConnection(My.Settings.NorthwindConnectionString)
            mAdapter = New OdbcDataAdapter(SelectText(), mConnection)
            AddHandler mAdapter.RowUpdated, AddressOf Adapter_RowUpdated
        End Sub

        ' A row the database no longer holds (e.g. removed with its parent) counts as deleted;
        ' it is accepted once the update is over, after the other RowUpdated handlers ran.
        Private Sub Adapter_RowUpdated(ByVal sender As Object, ByVal e As OdbcRowUpdatedEventArgs)
            ' The adapter reports a DELETE that affected no row as a DBConcurrencyException.
            ' Clearing it and setting Continue lets the remaining rows still be sent, and the row
            ' is kept for AcceptGoneRows.
            If e.StatementType = StatementType.Delete AndAlso e.RecordsAffected = 0 AndAlso TypeOf e.Errors Is DBConcurrencyException Then
                e.Errors = Nothing
                e.Status = UpdateStatus.Continue
                mGoneRows.Add(e.Row)
            End If
        End Sub

        ''' <summary>
        ''' Accepting a row that is still deleted removes it from its table for good, and rows no
        ''' longer in the Deleted state are skipped. The count passes through unchanged, which lets
        ''' Update run the adapter call first and the accepting after it in one expression.
        ''' </summary>
        Private Function AcceptGoneRows(ByVal count As Integer) As Integer
            For Each row As DataRow In mGoneRows
                If row.RowState = DataRowState.Deleted Then row.AcceptChanges()
            Next
            mGoneRows.Clear()
            Return count
        End Function

        Public Property ClearBeforeFill() As Boolean
            Get
                Return mClearBeforeFill
            End Get
            Set(ByVal value As Boolean)
                mClearBeforeFill = value
            End Set
        End Property

        ' The adapter's commands run on this connection.
        Public ReadOnly Property Connection() As OdbcConnection
            Get
                Return mConnection
            End Get
        End Property

        Public ReadOnly Property DataAdapter() As OdbcDataAdapter
            Get
                Return mAdapter
            End Get
        End Property

        Private Function SelectText() As String
            ' Backticks let names with spaces, such as "Order Details", stand as one identifier.
            Return "SELECT * FROM `" & mTableName & "`"
        End Function

        Public Function Fill(ByVal table As DataTable) As Integer
            ' Fill returns the number of rows added or refreshed. With ClearBeforeFill off, rows
            ' whose primary key is already in the table are refreshed instead of added twice.
            If mClearBeforeFill Then table.Clear()
            Return mAdapter.Fill(table)
        End Function

        Public Function FillByProduct(ByVal productID As Integer, ByVal table As DataTable) As Integer
            Return FillBy("ProductID", productID, table)
        End Function

        ' Fills the table with the rows whose column holds the value.
        Public Function FillBy(ByVal column As String, ByVal value As Object, ByVal table As DataTable) As Integer
            ' The value is bound to the positional "?" parameter, and the column name goes into
            ' the SQL text as given.
            Using command As New OdbcCommand(SelectText() & " WHERE `" & column & "` = ?", mConnection)
                ' ODBC matches parameters by position, so the name given here has no effect on
                ' binding.
                command.Parameters.AddWithValue(column, value)
                If mClearBeforeFill Then table.Clear()
                ' This adapter is used only for reading and has no RowUpdated handler.
                Using adapter As New OdbcDataAdapter(command)
                    Return adapter.Fill(table)
                End Using
            End Using
        End Function

        Public Function Update(ByVal table As DataTable) As Integer
            ' The commands are built on the first Update from that table's columns, and later
            ' calls reuse them whatever table they pass.
            BuildCommands(table)
            mGoneRows.Clear()
            Return AcceptGoneRows(mAdapter.Update(table))
        End Function

        Public Function Update(ByVal row As DataRow) As Integer
            BuildCommands(row.Table)
            mGoneRows.Clear()
            ' Only this row's pending change is sent.
            Return AcceptGoneRows(mAdapter.Update(New DataRow() {row}))
        End Function

        Private Sub BuildCommands(ByVal table As DataTable)
            If mAdapter.InsertCommand IsNot Nothing Then Return
            Dim names As New StringBuilder(), values As New StringBuilder(), sets As New StringBuilder(), where As New StringBuilder()
            Dim insert As NewCommand = New NewCommand(mConnection)
            Dim update As NewCommand = New NewCommand(mConnection)
            Dim delete As NewCommand = New NewCommand(mConnection)
            For Each column As DataColumn In table.Columns
                ' Computed and database-numbered columns are left out of both the INSERT list and
                ' the SET list. For Orders that drops OrderID, leaving fourteen columns.
                If column.Expression.Length > 0 OrElse column.AutoIncrement Then Continue For
                names.Append(If(names.Length > 0, ", `", "`")).Append(column.ColumnName).Append("`")
                values.Append(If(values.Length > 0, ", ?", "?"))
                insert.Add(column, DataRowVersion.Current)
                sets.Append(If(sets.Length > 0, ", `", "`")).Append(column.ColumnName).Append("` = ?")
                update.Add(column, DataRowVersion.Current)
            Next
            ' The key is matched on its Original values, so a row whose key was edited is still
            ' found by its old key. The UPDATE parameters are the SET values followed by the key
            ' values, in the same order as the "?" marks. For Orders that is fourteen plus one,
            ' fifteen in all.
            For Each column As DataColumn In table.PrimaryKey
                where.Append(If(where.Length > 0, " AND `", " WHERE `")).Append(column.ColumnName).Append("` = ?")
                update.Add(column, DataRowVersion.Original)
                delete.Add(column, DataRowVersion.Original)
            Next
            Dim target As String = "`" & mTableName & "`"
            mAdapter.InsertCommand = insert.Finish("INSERT INTO " & target & " (" & names.ToString() & ") VALUES (" & values.ToString() & ")")
            ' Without a primary key there is no WHERE clause, so only the INSERT command is set.
            If where.Length = 0 Then Return
            mAdapter.UpdateCommand = update.Finish("UPDATE " & target & " SET " & sets.ToString() & where.ToString())
            mAdapter.DeleteCommand = delete.Finish("DELETE FROM " & target & where.ToString())
        End Sub

        Private Class NewCommand
            Private ReadOnly mCommand As New OdbcCommand()

            Public Sub New(ByVal connection As OdbcConnection)
                mCommand.Connection = connection
                ' Nothing from the command's results is copied back into the row.
                mCommand.UpdatedRowSource = UpdateRowSource.None
            End Sub

            Public Sub Add(ByVal column As DataColumn, ByVal version As DataRowVersion)
                ' Names run p0, p1 and so on in the order columns are added, which is also the
                ' order of the "?" marks in the text.
                Dim p As OdbcParameter = mCommand.Parameters.Add("p" & mCommand.Parameters.Count, OdbcTypeOf(column.DataType))
                p.SourceColumn = column.ColumnName
                p.SourceVersion = version
                ' Lets DBNull values in the row go to the database as NULL.
                p.IsNullable = True
            End Sub

            Public Function Finish(ByVal text As String) As OdbcCommand
                mCommand.CommandText = text
                Return mCommand
            End Function

            ''' <summary>
            ''' Maps the column types that the typed tables use. String and anything unlisted is
            ''' sent as NVarChar.
            ''' </summary>
            Private Shared Function OdbcTypeOf(ByVal type As System.Type) As OdbcType
                If type Is GetType(Integer) Then Return OdbcType.Int
                If type Is GetType(DateTime) Then Return OdbcType.DateTime
                If type Is GetType(Decimal) Then Return OdbcType.Decimal
                If type Is GetType(Single) Then Return OdbcType.Real
                If type Is GetType(Double) Then Return OdbcType.Double
                If type Is GetType(Boolean) Then Return OdbcType.Bit
                If type Is GetType(Byte()) Then Return OdbcType.VarBinary
                Return OdbcType.NVarChar
            End Function
        End Class
    End Class

    Public Class AppointmentsTableAdapter
        Inherits NorthwindTableAdapter
        Public Sub New()
            MyBase.New("Appointments")
        End Sub
    End Class

    Public Class OrdersTableAdapter
        Inherits NorthwindTableAdapter
        Public Sub New()
            MyBase.New("Orders")
        End Sub
    End Class

    ''' <summary>
    ''' SelectText and BuildCommands quote this table name, with its space, in backticks.
    ''' </summary>
    Public Class Order_DetailsTableAdapter
        Inherits NorthwindTableAdapter
        Public Sub New()
            MyBase.New("Order Details")
        End Sub
    End Class

    Public Class Product_CategoriesTableAdapter
        Inherits NorthwindTableAdapter
        Public Sub New()
            MyBase.New("Product_Categories")
        End Sub
    End Class

    Public Class Suppliers_ProductsTableAdapter
        Inherits NorthwindTableAdapter
        Public Sub New()
            MyBase.New("Suppliers_Products")
        End Sub
    End Class

    Public Class ProductsTableAdapter
        Inherits NorthwindTableAdapter
        Public Sub New()
            MyBase.New("Products")
        End Sub
    End Class

    Public Class SuppliersTableAdapter
        Inherits NorthwindTableAdapter
        Public Sub New()
            MyBase.New("Suppliers")
        End Sub
    End Class

    Public Class OrderDetailsExtendedTableAdapter
        Inherits NorthwindTableAdapter
        Public Sub New()
            MyBase.New("OrderDetailsExtended")
        End Sub
    End Class

End Namespace
