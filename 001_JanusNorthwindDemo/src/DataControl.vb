''' <summary>
''' Shows the fields of one table's current row in text boxes bound to DataSource, a data set
''' that holds the table; the row is the current one of the BindingContext.
''' </summary>
Public Class DataControl
    Inherits System.Windows.Forms.UserControl

    Private mDataSource As Object
    Private mAllowEdit As Boolean
    Private mMember As String
    Private mColumns As String()
    Private mBoxes As New List(Of TextBox)

    Protected Sub New(ByVal member As String, ByVal columns As String())
        mMember = member
        mColumns = columns
        Dim layout As New TableLayoutPanel
        layout.Dock = DockStyle.Fill
        layout.AutoScroll = True
        layout.ColumnCount = 2
        layout.ColumnStyles.Add(New ColumnStyle(SizeType.AutoSize))
        layout.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100))
        For Each column As String In columns
            Dim caption As New Label
            caption.Text = System.Text.RegularExpressions.Regex.Replace(column, "(?<=[a-z])(?=[A-Z])", " ") & ":"
            caption.AutoSize = True
            caption.Anchor = AnchorStyles.Left
            Dim box As New TextBox
            box.Name = column
            box.ReadOnly = True
            box.Dock = DockStyle.Fill
            layout.Controls.Add(caption)
            layout.Controls.Add(box)
            mBoxes.Add(box)
        Next
        ' An empty last row takes the room left below the fields, so the last field's label stays beside its box.
        layout.RowCount = columns.Length + 1
        Me.Controls.Add(layout)
    End Sub

    Public Property AllowEdit() As Boolean
        Get
            Return mAllowEdit
        End Get
        Set(ByVal value As Boolean)
            mAllowEdit = value
            For Each box As TextBox In mBoxes
                box.ReadOnly = Not value
            Next
        End Set
    End Property

    Public Property DataSource() As Object
        Get
            Return mDataSource
        End Get
        Set(ByVal value As Object)
            mDataSource = value
            For i As Integer = 0 To mBoxes.Count - 1
                mBoxes(i).DataBindings.Clear()
                If value IsNot Nothing Then
                    mBoxes(i).DataBindings.Add("Text", value, mMember & "." & mColumns(i), True)
                End If
            Next
        End Set
    End Property
End Class
