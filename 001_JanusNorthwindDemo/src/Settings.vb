Namespace My

    ''' <summary>
    ''' Application settings. NorthwindConnectionString points at the local MariaDB set up by
    ''' db/start-db.sh.
    ''' </summary>
    Friend NotInheritable Class MySettings
        ''' <summary>
        ''' A single shared instance. Both Default and My.Settings return it, so a value set through
        ''' one is seen through the other for the rest of the run.
        ''' </summary>
        Private Shared ReadOnly sDefault As New MySettings()
        ''' <summary>
        ''' Held only in memory; nothing in this class reads it from a file or saves it.
        ''' </summary>
        Private mConnectionString As String = "Driver={MariaDB Unicode};Server=localhost;Database=northwind;User=northwind;Password=northwind;Option=3;"

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return sDefault
            End Get
        End Property

        Public Property NorthwindConnectionString() As String
            Get
                Return mConnectionString
            End Get
            Set(ByVal value As String)
                mConnectionString = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' HideModuleName lets callers write My.Settings instead of naming the module.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module MySettingsProperty
        Friend ReadOnly Property Settings() As MySettings
            Get
                Return MySettings.Default
            End Get
        End Property
    End Module

End Namespace
