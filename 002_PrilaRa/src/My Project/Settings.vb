' Holds the program's user-scoped settings, read and written by name through
' ApplicationSettingsBase and stored per user. One synchronized instance serves as Default, and
' My.Settings hands out that same instance, so the forms, modmain and the tests all see one set of
' values until Save or Reload.
Imports System.Configuration

Namespace My

    Partial Friend NotInheritable Class MySettings
        Inherits ApplicationSettingsBase

        ''' <summary>
        ''' Synchronized wraps the instance so that access from several threads is serialized.
        ''' </summary>
        Private Shared defaultInstance As MySettings = CType(ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        ''' <summary>
        ''' An empty default leaves the folder unset, and jLog then combines it to the bare log file
        ''' name.
        ''' </summary>
        <UserScopedSetting(), DefaultSettingValue("")> _
        Public Property LogPath() As String
            Get
                Return CType(Me("LogPath"), String)
            End Get
            Set(ByVal value As String)
                Me("LogPath") = value
            End Set
        End Property

        <UserScopedSetting(), DefaultSettingValue("")> _
        Public Property CrashPath() As String
            Get
                Return CType(Me("CrashPath"), String)
            End Get
            Set(ByVal value As String)
                Me("CrashPath") = value
            End Set
        End Property

        <UserScopedSetting(), DefaultSettingValue("")> _
        Public Property ScannerPath() As String
            Get
                Return CType(Me("ScannerPath"), String)
            End Get
            Set(ByVal value As String)
                Me("ScannerPath") = value
            End Set
        End Property

        <UserScopedSetting(), DefaultSettingValue("False")> _
        Public Property UseVirusScanner() As Boolean
            Get
                Return CType(Me("UseVirusScanner"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("UseVirusScanner") = value
            End Set
        End Property

        ''' <summary>
        ''' Zero is the default, and the timer tests expect zero minutes to mean memory management
        ''' never runs.
        ''' </summary>
        <UserScopedSetting(), DefaultSettingValue("0")> _
        Public Property SchedMinutes() As Integer
            Get
                Return CType(Me("SchedMinutes"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("SchedMinutes") = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' HideModuleName lets callers write My.Settings without the module name.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleName()> _
    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As Global.PrilaRa.My.MySettings
            Get
                Return Global.PrilaRa.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
