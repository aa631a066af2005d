Option Strict On
Option Explicit On

Namespace My

    ''' <summary>
    ''' The annotator's user settings: the last folder a document was opened from, always on top,
    ''' hide excluded clauses, and the date before which cached trees (.tan files) are rebuilt.
    ''' </summary>
    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "10.0.0.0")> _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property strFilePath() As String
            Get
                Return CType(Me("strFilePath"), String)
            End Get
            Set(ByVal value As String)
                Me("strFilePath") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property boolAlwaysOnTop() As Boolean
            Get
                Return CType(Me("boolAlwaysOnTop"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("boolAlwaysOnTop") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property boolHideExcludedClauses() As Boolean
            Get
                Return CType(Me("boolHideExcludedClauses"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("boolHideExcludedClauses") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("2000-01-01")> _
        Public Property tanDate() As Date
            Get
                Return CType(Me("tanDate"), Date)
            End Get
            Set(ByVal value As Date)
                Me("tanDate") = value
            End Set
        End Property
    End Class
End Namespace

Namespace My

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
    Friend Module MySettingsProperty

        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")> _
        Friend ReadOnly Property Settings() As Global.MineVel.My.MySettings
            Get
                Return Global.MineVel.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
