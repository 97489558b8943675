''' <summary>
''' Base dashboard: one explorer bar filling the control, which derived views populate.
''' </summary>
Public Class DashboardView

    Public Sub New()
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

End Class
