''' <summary>
''' Settings kept between runs: one ContentViewSettings row per view class with its saved
''' layout (NorthwindApp reads and writes it as XML).
''' </summary>
<System.ComponentModel.DesignerCategory("code")>
Public Class ConfigDataSet
    Inherits DataSet

    Private ReadOnly mContentViewSettings As ContentViewSettingsDataTable

    Public Sub New()
        ' The data set's name becomes the root element when it is written as XML.
        MyBase.New("ConfigDataSet")
        mContentViewSettings = New ContentViewSettingsDataTable()
        Me.Tables.Add(mContentViewSettings)
    End Sub

    Public ReadOnly Property ContentViewSettings() As ContentViewSettingsDataTable
        Get
            Return mContentViewSettings
        End Get
    End Property

    Public Class ContentViewSettingsDataTable
        Inherits DataTable

        Public Sub New()
            MyBase.New("ContentViewSettings")
            ' ViewName is the primary key: Rows.Find looks rows up by it, and adding a second row
            ' with the same name throws a ConstraintException.
            Dim key As DataColumn = Me.Columns.Add("ViewName", GetType(String))
            Me.Columns.Add("Layout", GetType(String))
            Me.PrimaryKey = New DataColumn() {key}
        End Sub

        Public Function FindByViewName(ByVal viewName As String) As ContentViewSettingsRow
            ' Nothing when no row has that view name.
            Return CType(Me.Rows.Find(viewName), ContentViewSettingsRow)
        End Function

        Public Function AddContentViewSettingsRow(ByVal viewName As String, ByVal layout As String) As ContentViewSettingsRow
            Dim row As ContentViewSettingsRow = CType(Me.NewRow(), ContentViewSettingsRow)
            row("ViewName") = viewName
            ' Set through Layout so that Nothing is stored as DBNull.
            row.Layout = layout
            Me.Rows.Add(row)
            Return row
        End Function

        ''' <summary>
        ''' Every row this table creates is a ContentViewSettingsRow, so the CType in
        ''' AddContentViewSettingsRow succeeds.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New ContentViewSettingsRow(builder)
        End Function

        Protected Overrides Function GetRowType() As System.Type
            Return GetType(ContentViewSettingsRow)
        End Function

        ''' <summary>
        ''' Copies made by Clone or Copy keep the typed table.
        ''' </summary>
        Protected Overrides Function CreateInstance() As DataTable
            Return New ContentViewSettingsDataTable()
        End Function
    End Class

    Public Class ContentViewSettingsRow
        Inherits DataRow

        Friend Sub New(ByVal builder As DataRowBuilder)
            MyBase.New(builder)
        End Sub

        Public Property Layout() As String
            Get
                ' A DBNull layout reads as Nothing instead of failing in CStr.
                Return If(IsLayoutNull(), Nothing, CStr(Me("Layout")))
            End Get
            Set(ByVal value As String)
                Me("Layout") = If(value Is Nothing, CObj(DBNull.Value), value)
            End Set
        End Property

        Public Function IsLayoutNull() As Boolean
            Return Me.IsNull("Layout")
        End Function
    End Class
End Class
