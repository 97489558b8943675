''' <summary>The employee record form: the employee panel, editable, and the manager chosen from the employee list.</summary>
Public Class EmployeeDataForm
    Inherits DataForm

    Private mFields As EmployeeDataControl
    ''' <summary>
    ''' In StartEdition this combo is bound to the ReportsTo column, listing the employees by Name
    ''' with EmployeeID as each item's value.
    ''' </summary>
    Private mReportsTo As ComboBox

    Public Sub New()
        MyBase.New()
        Me.DataMember = "Employees"
        Me.DataProviderTypeName = "Janus.NorthwindDemo.EmployeesDataProvider"
        Me.ClientSize = New Size(470, 400)
        mFields = New EmployeeDataControl
        mFields.Dock = DockStyle.Fill
        mFields.AllowEdit = True
        Dim caption As New Label
        caption.Text = "Reports To:"
        caption.Dock = DockStyle.Left
        caption.Width = 100
        mReportsTo = New ComboBox
        mReportsTo.Name = "ReportsTo"
        mReportsTo.Dock = DockStyle.Fill
        mReportsTo.DropDownStyle = ComboBoxStyle.DropDownList
        Dim line As New Panel
        line.Dock = DockStyle.Bottom
        line.Height = 26
        ' The combo is added before the caption. Controls added later are docked first, so the
        ' caption takes the left 100 pixels and the combo fills the rest. The same rule lets the
        ' bottom line dock before mFields fills what remains.
        line.Controls.Add(mReportsTo)
        line.Controls.Add(caption)
        uiBackground.Controls.Add(mFields)
        uiBackground.Controls.Add(line)
        mFields.DataSource = Me.DataSet
    End Sub

    Protected Overrides Sub StartEdition()
        mReportsTo.DisplayMember = "Name"
        mReportsTo.ValueMember = "EmployeeID"
        ' DisplayMember and ValueMember are set before the DataSource, so the list is bound once
        ' with both already in place.
        mReportsTo.DataSource = NorthwindApp.NorthwindApplication.GetEmployeeList()
        ' OnPropertyChanged writes each choice into ReportsTo as soon as SelectedValue changes,
        ' instead of waiting for validation.
        mReportsTo.DataBindings.Add("SelectedValue", Me.DataSet, "Employees.ReportsTo", True, DataSourceUpdateMode.OnPropertyChanged)
        If Me.EditMode = DataFormEditMode.AddNew Then
            Me.Text = "Employees - New Employee"
        Else
            Me.Text = "Employee - " & CStr(Me.DataRowView("FirstName")) & " " & CStr(Me.DataRowView("LastName"))
        End If
    End Sub
End Class
