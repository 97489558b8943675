Imports Janus
Imports Janus.NorthwindDemo
Imports Janus.Windows.GridEX

''' <summary>The program as Sub Main starts it, driven through its controls as a user drives it.</summary>
Friend NotInheritable Class RunningApp
    Implements IDisposable

    Public Const ConnectionString As String = "Driver={MariaDB Unicode};Server=localhost;Database=northwind;User=northwind;Password=northwind;Option=3;"

    Public ReadOnly Form As MainForm

    ''' <summary>
    ''' Starts the program the way Sub Main does, then shows its main form and pumps pending
    ''' messages so the form's load and first layout have run before a test touches any control.
    ''' </summary>
    Public Sub New()
        NorthwindApp.Start()
        Form = NorthwindApp.MainForm
        Form.Show()
        Application.DoEvents()
    End Sub

    Public Function Find(Of T As Control)(ByVal name As String) As T
        ' Searches the whole control tree by name; First throws if no control has that name, and
        ' the cast throws if that control is not a T.
        Return CType(Form.Controls.Find(name, True).First(), T)
    End Function

    Public Function All(Of T As Control)(Optional ByVal parent As Control = Nothing) As IEnumerable(Of T)
        Dim children As IEnumerable(Of Control) = If(parent, Form).Controls.Cast(Of Control)()
        ' Depth-first: yields the direct children of type T, then recurses into every child, so
        ' nested matches come after their ancestors' siblings.
        Return children.OfType(Of T)().Concat(children.SelectMany(Function(c) All(Of T)(c)))
    End Function

    Public Sub ChooseFolder(ByVal name As String)
        Dim tree As TreeView = Find(Of TreeView)("tvFolders")
        ' FindNode returns Nothing for an unknown name, which clears the tree's selection instead
        ' of throwing.
        tree.SelectedNode = FindNode(tree.Nodes, name)
        Application.DoEvents()
    End Sub

    Private Function FindNode(ByVal nodes As TreeNodeCollection, ByVal name As String) As TreeNode
        ' Pre-order search: a node is tested before its children, so with duplicate texts the
        ' first one in display order wins.
        For Each node As TreeNode In nodes
            If node.Text = name Then Return node
            Dim found As TreeNode = FindNode(node.Nodes, name)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    Public ReadOnly Property Views() As String()
        Get
            Return Find(Of ListBox)("lstViews").Items.Cast(Of Object)().Select(Function(v) v.ToString()).ToArray()
        End Get
    End Property

    Public Sub ChooseView(ByVal description As String)
        Dim list As ListBox = Find(Of ListBox)("lstViews")
        ' FindStringExact ignores case and gives -1 for no match, and an index of -1 leaves the
        ' list with no selection.
        list.SelectedIndex = list.FindStringExact(description)
        Application.DoEvents()
    End Sub

    ''' <summary>Clicks a command of the toolbar: Mono's PerformClick does not raise the strip's ItemClicked, which a user's click does.</summary>
    Public Sub Command(ByVal name As String)
        Dim strip As ToolStrip = Find(Of ToolStrip)("tsCommands")
        ' OnItemClicked is protected, so it is called by reflection; Items(name) matches the
        ' item's Name, not its text.
        GetType(ToolStrip).GetMethod("OnItemClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(strip, {New ToolStripItemClickedEventArgs(strip.Items(name))})
        Application.DoEvents()
    End Sub

    Public Function Grid() As GridEX
        Return Find(Of GridEX)("GridEX")
    End Function

    ''' <summary>The shown records of the root table, or of the child table with this key.</summary>
    Public Function Records(Optional ByVal childTable As String = Nothing) As GridEXRow()
        Dim grid As GridEX = Me.Grid()
        ' With no key only root-table records count; otherwise group headers and other row types
        ' are dropped and rows are matched by table key.
        Return grid.GetRows().Where(Function(r) r.RowType = RowType.Record AndAlso
            If(childTable Is Nothing, r.Table Is grid.RootTable, r.Table.Key = childTable)).ToArray()
    End Function

    Public ReadOnly Property StatusText() As String
        Get
            Return Find(Of StatusStrip)("ssMain").Items(0).Text
        End Get
    End Property

    Public Shared Function Query(ByVal sql As String, ParamArray values() As Object) As DataTable
        Dim table As New DataTable
        Using adapter As New Odbc.OdbcDataAdapter(sql, ConnectionString)
            For Each value As Object In values
                ' ODBC binds parameters by position, so the values must follow the order of the
                ' question marks in sql.
                adapter.SelectCommand.Parameters.AddWithValue("?", value)
            Next
            adapter.Fill(table)
        End Using
        Return table
    End Function

    ' Every form of the program closes, also one that a failed test left open, so the next test starts afresh.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' The snapshot is needed because closing a form removes it from OpenForms; reversing
        ' closes the most recently opened forms first.
        For Each open As Form In Application.OpenForms.Cast(Of Form)().Reverse().ToArray()
            open.Close()
        Next
        Form.Dispose()
    End Sub
End Class
