''' <summary>
''' Shows the current Customers row as eleven labelled text boxes, read-only unless AllowEdit is
''' set.
''' </summary>
Public Class CustomerDataControl
    Inherits DataControl

    Public Sub New()
        MyBase.New("Customers", New String() {"CustomerID", "CompanyName", "ContactName", "ContactTitle", "Address", "City", "Region", "PostalCode", "Country", "Phone", "Fax"})
    End Sub
End Class
