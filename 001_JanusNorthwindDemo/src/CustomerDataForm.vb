''' <summary>The customer record form: the customer panel, editable.</summary>
Public Class CustomerDataForm
    Inherits DataForm

    Private mFields As CustomerDataControl

    Public Sub New()
        MyBase.New()
        ' Edit looks up its table by this name.
        Me.DataMember = "Customers"
        ' Save compares this with the full type name of each open view's provider to pick the one
        ' that saves.
        Me.DataProviderTypeName = "Janus.NorthwindDemo.CustomersDataProvider"
        Me.ClientSize = New Size(470, 330)
        mFields = New CustomerDataControl
        mFields.Dock = DockStyle.Fill
        mFields.AllowEdit = True
        uiBackground.Controls.Add(mFields)
        ' Bound to the form's own copy, so edits reach the views only after a save.
        mFields.DataSource = Me.DataSet
    End Sub

    Protected Overrides Sub StartEdition()
        If Me.EditMode = DataFormEditMode.AddNew Then
            Me.Text = "Customers - New Customer"
        Else
            Me.Text = String.Concat("Customer - ", Me.DataRowView("CompanyName"))
        End If
    End Sub
End Class
