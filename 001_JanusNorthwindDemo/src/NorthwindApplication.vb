Namespace Global.Janus

    Partial Public Class NorthwindApp

        ''' <summary>
        ''' Look-up lists read from the database once and kept until a provider saves changes.
        ''' </summary>
        Public Class NorthwindApplication
            ''' <summary>
            ''' Shared by all callers. GetList creates it on first use. ClearLists sets it back to
            ''' Nothing, so the next request builds a new data set and reads the lists again.
            ''' </summary>
            Private Shared sLists As Janus.NorthwindDemo.NorthwindData

            Private Shared Function GetList(ByVal name As String) As DataTable
                If sLists Is Nothing Then sLists = New Janus.NorthwindDemo.NorthwindData()
                ' The name must be one of the tables that NorthwindData adds in InitClass, and the
                ' six getters below pass such names.
                Dim table As DataTable = sLists.Tables(name)
                ' An empty table is read again on every call, so a list that failed to load or has
                ' no rows in the database is retried the next time it is asked for.
                If table.Rows.Count = 0 Then
                    ' Without a database the list stays empty and the views still open.
                    Try
                        ' The adapter reads the database table or view of the same name.
                        Dim adapter As New Janus.NorthwindDemo.NorthwindDataTableAdapters.NorthwindTableAdapter(name)
                        adapter.Fill(table)
                    Catch ex As Exception
                        Trace.WriteLine(ex.ToString())
                    End Try
                End If
                Return table
            End Function

            ''' <summary>Drops the cached lists.</summary>
            Friend Shared Sub ClearLists()
                ' Tables already handed out stay with their callers, and later calls get newly
                ' read copies.
                sLists = Nothing
            End Sub

            Public Shared Function GetCountriesTable() As DataTable
                Return GetList("CountriesFlag")
            End Function

            Public Shared Function GetEmployeeList() As DataTable
                Return GetList("EmployeeList")
            End Function

            Public Shared Function GetCustomersList() As DataTable
                Return GetList("CustomerList")
            End Function

            Public Shared Function GetProductList() As DataTable
                Return GetList("ProductList")
            End Function

            Public Shared Function GetShippersList() As DataTable
                Return GetList("Shippers")
            End Function

            Public Shared Function GetProductCategoryList() As DataTable
                Return GetList("Categories")
            End Function
        End Class

    End Class

End Namespace
