Option Strict On
Option Explicit On


Namespace My

    ''' <summary>
    ''' The HMI's application settings.
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        ''' <summary>
        ''' The plant's run-mode tag, taken when a screen is saved with no run-mode tag set.
        ''' </summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("TAGGROUP::STREAMBLOCK::TAG::Stream Mode")>
        Public ReadOnly Property PlantModeTag() As String
            Get
                Return CType(Me("PlantModeTag"), String)
            End Get
        End Property

        ''' <summary>
        ''' The folder the software updates are published in, its version.txt naming the latest one: a web
        ''' address or a local folder (file:///...). Set in SeldaVex.exe.config.
        ''' </summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("https://softwareupdate.example/DSE%203.0%20Latest%20Binaries/")>
        Public ReadOnly Property UpdateSource() As String
            Get
                Return CType(Me("UpdateSource"), String)
            End Get
        End Property
    End Class
End Namespace

Namespace My

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As Global.SeldaVex.My.MySettings
            Get
                Return Global.SeldaVex.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
