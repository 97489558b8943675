''' <summary>
''' Employee panel that passes the base DataControl the table name "Employees" and a list of
''' thirteen employee column names.
''' </summary>
Public Class EmployeeDataControl
    Inherits DataControl

    Public Sub New()
        MyBase.New("Employees", New String() {"FirstName", "LastName", "Title", "TitleOfCourtesy", "BirthDate", "HireDate", "Address", "City", "Region", "PostalCode", "Country", "HomePhone", "Extension"})
    End Sub
End Class
