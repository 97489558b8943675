Imports System.Collections.Generic
Imports System.Data
Imports System.Drawing
Imports System.Windows.Forms
Imports Janus.NorthwindApp
Imports Janus.Windows.GridEX

Partial Public Class EmployeesGridEXView
    Inherits GridEXView
    
    ''' <summary>
    ''' Bind the layout before making it current; the value list and ReportsTo drop-down are filled
    ''' before Refetch so fetched rows use them.
    ''' </summary>
    Protected Overrides Sub OnFolderViewChanged()
        ' LayoutName must match a layout key from the designer, e.g. PreviewRows.
        Dim layout As GridEXLayout = gridEX.FindLayout(Me.FolderView.LayoutName)

        layout.SetDataBinding(DataSource, "Employees")
        gridEX.CurrentLayout = layout

        FillCountriesValueList()
        'set the datasource for the ReportsTo drop down
        Dim g As Janus.Windows.GridEX.GridEX = gridEX.DropDowns("ReportsTo")
        g.SetDataBinding(NorthwindApplication.GetEmployeeList(), "")

        gridEX.Refetch()
        gridEX.ExpandRecords()
        EnableCommands()
    End Sub


    ''' <summary>
    ''' Fills the countries value list.
    ''' </summary>
    Private Sub FillCountriesValueList()
        Dim dvCountries As New DataView(NorthwindApplication.GetCountriesTable())
        gridEX.RootTable.Columns("Country").HasValueList = True
        gridEX.RootTable.Columns("Country").EditType = Janus.Windows.GridEX.EditType.Combo
        gridEX.RootTable.Columns("Country").ColumnType = Janus.Windows.GridEX.ColumnType.ImageAndText
        ' Flags show at 19 by 13 pixels, magenta drawn transparent.
        gridEX.RootTable.Columns("Country").ValueList.PopulateValueList(dvCountries, "Country", "Country", "Flag", Color.Magenta, New Size(19, 13))
    End Sub

    'Implement the Edit method to show the EmployeeDataForm
    'when editing employee records
    Public Overrides Sub Edit()
        For Each item As GridEXSelectedItem In gridEX.SelectedItems
            ' Non-record rows are skipped; each selected record opens its own form.
            If Not item.RowType = RowType.Record Then
                Continue For
            End If
            Dim row As DataRow = CType(item.GetRow().DataRow, DataRowView).Row

            Dim form As New EmployeeDataForm()
            form.Edit(row)
        Next item
    End Sub

    ''' <summary>
    ''' Initializes a new instance of the <see cref="EmployeesGridEXView"/> class.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
