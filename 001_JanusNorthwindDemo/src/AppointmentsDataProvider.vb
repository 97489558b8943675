' Loads and saves the Appointments table of the shared Northwind dataset through a generated table
' adapter, using the FillCore, UpdateCore and UpdateDataRowCore hooks of the DataProvider base
' class. After each successful insert, it reads back the key the database generated so the
' in-memory row matches the stored one.
Imports System.Data.Odbc

Public Class AppointmentsDataProvider
    Inherits DataProvider


#Region "Inner Table adapter"
    Friend AppointmentsTableAdapter1 As NorthwindDataTableAdapters.AppointmentsTableAdapter = New NorthwindDataTableAdapters.AppointmentsTableAdapter()
#End Region

#Region " Constructors "
    ' Constructors
    Public Sub New()
        ' Each fill replaces the table's rows instead of merging them into what an earlier fill
        ' left.
        AppointmentsTableAdapter1.ClearBeforeFill = True
        Me.DataAdapter = Me.AppointmentsTableAdapter1.DataAdapter
    End Sub
#End Region


#Region "Fill and update"

    Protected Overrides Function FillCore() As Boolean

        AppointmentsTableAdapter1.Fill(Me.DataSet.Appointments)

        Return True
    End Function
    Protected Overrides Function UpdateCore() As Boolean
        AppointmentsTableAdapter1.Update(Me.DataSet.Appointments)

        Return True
    End Function
    Protected Overrides Function UpdateDataRowCore(ByVal row As DataRow) As Boolean
        AppointmentsTableAdapter1.Update(row)

        Return True
    End Function

    Protected Overrides Sub OnRowUpdated(ByVal e As System.Data.Odbc.OdbcRowUpdatedEventArgs)
        If e.Status <> UpdateStatus.ErrorsOccurred Then
            Dim identityValue As Int32 = 0
            Dim selectIdentity As OdbcCommand = Nothing
            If e.StatementType = StatementType.Insert Then
                ' The query runs on the adapter's own connection, so @@IDENTITY returns the key
                ' created by the insert that was just sent.
                selectIdentity = New OdbcCommand("SELECT @@IDENTITY", AppointmentsTableAdapter1.Connection)
                identityValue = Convert.ToInt32(selectIdentity.ExecuteScalar())
                e.Row("AppointmentID") = identityValue
                selectIdentity.Dispose()
            End If
        End If
        MyBase.OnRowUpdated(e)
    End Sub

#End Region


End Class
