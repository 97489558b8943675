''' <summary>
''' Base of the calendar views: a schedule bound to the Appointments table, with the command
''' manager, rebars and print document that derived designers fill in.
''' </summary>
Public Class ScheduleView
    Inherits ContentViewControl

    ''' <summary>
    ''' Owns the command manager, which is created with it, and is disposed in Dispose.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    Protected Schedule As Janus.Windows.Schedule.Schedule
    Protected commandManager As Janus.Windows.UI.CommandBars.UICommandManager
    Protected TopRebar1 As Janus.Windows.UI.CommandBars.UIRebar
    Protected BottomRebar1 As Janus.Windows.UI.CommandBars.UIRebar
    Protected LeftRebar1 As Janus.Windows.UI.CommandBars.UIRebar
    Protected RightRebar1 As Janus.Windows.UI.CommandBars.UIRebar
    Protected printDocument As Janus.Windows.Schedule.SchedulePrintDocument

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Schedule = New Janus.Windows.Schedule.Schedule()
        Me.commandManager = New Janus.Windows.UI.CommandBars.UICommandManager(Me.components)
        Me.TopRebar1 = New Janus.Windows.UI.CommandBars.UIRebar()
        Me.BottomRebar1 = New Janus.Windows.UI.CommandBars.UIRebar()
        Me.LeftRebar1 = New Janus.Windows.UI.CommandBars.UIRebar()
        Me.RightRebar1 = New Janus.Windows.UI.CommandBars.UIRebar()
        Me.printDocument = New Janus.Windows.Schedule.SchedulePrintDocument()
        Me.SuspendLayout()
        Me.Schedule.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Schedule.Name = "Schedule"
        Me.commandManager.ContainerControl = Me
        Me.commandManager.TopRebar = Me.TopRebar1
        Me.commandManager.BottomRebar = Me.BottomRebar1
        Me.commandManager.LeftRebar = Me.LeftRebar1
        Me.commandManager.RightRebar = Me.RightRebar1
        Me.TopRebar1.CommandManager = Me.commandManager
        Me.TopRebar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.printDocument.Schedule = Me.Schedule
        Me.Controls.Add(Me.Schedule)
        Me.Controls.Add(Me.TopRebar1)
        Me.Name = "ScheduleView"
        AddHandler Me.Schedule.SelectionChanged, AddressOf Me.Schedule_SelectionChanged
        Me.ResumeLayout(False)
    End Sub

    ''' <summary>
    ''' Any selection change in the schedule is passed on as a current-item change, so CanEdit and
    ''' the commands can be re-evaluated.
    ''' </summary>
    Private Sub Schedule_SelectionChanged(ByVal sender As Object, ByVal e As EventArgs)
        Me.OnCurrentItemChanged(EventArgs.Empty)
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' With disposing False, the call comes from finalization and the owned components are left
        ' alone.
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Protected Overrides Sub OnDataProviderChanged()
        ' This runs each time the data provider changes and rebinds the schedule to that
        ' provider's Appointments table.
        Schedule.DataMember = "Appointments"
        Schedule.DataSource = Me.DataSource
    End Sub

    Public Overrides Function GetDefinedViews() As FolderView()
        ' A single Calendar view with an empty layout name.
        Return New FolderView() {New FolderView("Calendar", ContentViewType.Calendar, "")}
    End Function

    Public Overrides ReadOnly Property ControlCommandManager() As Janus.Windows.UI.CommandBars.UICommandManager
        Get
            Return commandManager
        End Get
    End Property

    Public Overrides ReadOnly Property CanEdit() As Boolean
        Get
            ' The loop is only an emptiness test. The first selected appointment returns True, and
            ' an empty selection falls through to False.
            For Each appointment As Janus.Windows.Schedule.ScheduleAppointment In Schedule.SelectedAppointments
                Return True
            Next
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property Printable() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides Sub PrintPreview(ByVal ownerForm As System.Windows.Forms.Form)
        Dim frm As New frmPrintPreview()
        ' The preview shows printDocument, which InitializeComponent tied to this view's Schedule,
        ' so it reflects the schedule's current state.
        frm.Show(printDocument, ownerForm)
    End Sub

    Public Overrides Sub Print()
        Try
            ' Any exception while printing is shown in an error box instead of propagating to the
            ' caller.
            printDocument.Print()
        Catch ex As Exception
            MessageBox.Show(ex.Message, NorthwindApp.MessageCaption, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
