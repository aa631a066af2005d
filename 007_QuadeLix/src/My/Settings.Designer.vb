Option Strict On
Option Explicit On

Namespace My

    ''' <summary>
    ''' The settings of the library; a program overrides them in its .config file under
    ''' applicationSettings/QuadeLix.My.MySettings.
    ''' </summary>
    Partial Public NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        ''' <summary>
        ''' Address of the update web service (by default the update-server stand-in on this machine).
        ''' </summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),
         Global.System.Configuration.DefaultSettingValueAttribute("http://127.0.0.1:8731/VersionInfo.asmx")>
        Public ReadOnly Property QuadeLix_QUAVOVEXOnlineUpdates_Service() As String
            Get
                Return CType(Me("QuadeLix_QUAVOVEXOnlineUpdates_Service"), String)
            End Get
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module MySettingsProperty
        Friend ReadOnly Property Settings() As Global.QuadeLix.My.MySettings
            Get
                Return Global.QuadeLix.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
