Namespace Global.Janus

    ''' <summary>
    ''' The application: the folder tree, the main form and the view settings, which are read at
    ''' start and written when the main form has closed.
    ''' </summary>
    Partial Public Class NorthwindApp

        Public Const MessageCaption As String = "Northwind Demo"

        Public Shared MainForm As NorthwindDemo.MainForm
        Public Shared RootFolder As NorthwindDemo.RootFolder
        Public Shared ConfigDataSet As NorthwindDemo.ConfigDataSet
        Public Shared ReadSettingsFromDS As Boolean

        Public Shared ReadOnly Property ConfigFile() As String
            Get
                Return IO.Path.Combine(Application.LocalUserAppDataPath, "ConfigDataSet.xml")
            End Get
        End Property

        <STAThread()> _
        Public Shared Sub Main()
            Application.EnableVisualStyles()
            Start()
            Application.Run(MainForm)
            SaveSettings()
        End Sub

        ''' <summary>Builds the folder tree, reads the saved view settings and creates the main form.</summary>
        Public Shared Sub Start()
            RootFolder = New NorthwindDemo.RootFolder
            ConfigDataSet = New NorthwindDemo.ConfigDataSet
            ReadSettingsFromDS = IO.File.Exists(ConfigFile)
            If ReadSettingsFromDS Then ConfigDataSet.ReadXml(ConfigFile)
            MainForm = New NorthwindDemo.MainForm
        End Sub

        Public Shared Sub SaveSettings()
            ConfigDataSet.WriteXml(ConfigFile)
        End Sub
    End Class
End Namespace
