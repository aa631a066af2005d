Option Strict On
Option Explicit On


Namespace My
    
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "10.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase
        
        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()),MySettings)
        
        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0.75")>  _
        Public Property ArZoom() As Single
            Get
                Return CType(Me("ArZoom"),Single)
            End Get
            Set
                Me("ArZoom") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("228")>  _
        Public Property DocViewerSplitterDistance() As Integer
            Get
                Return CType(Me("DocViewerSplitterDistance"),Integer)
            End Get
            Set
                Me("DocViewerSplitterDistance") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0, 0")>  _
        Public Property EditStructureSize() As Global.System.Drawing.Size
            Get
                Return CType(Me("EditStructureSize"),Global.System.Drawing.Size)
            End Get
            Set
                Me("EditStructureSize") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property NewProjWizLastProjectLoc() As String
            Get
                Return CType(Me("NewProjWizLastProjectLoc"),String)
            End Get
            Set
                Me("NewProjWizLastProjectLoc") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property NewProjWizLastBasedOnLoc() As String
            Get
                Return CType(Me("NewProjWizLastBasedOnLoc"),String)
            End Get
            Set
                Me("NewProjWizLastBasedOnLoc") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property CreatePerspWizLastLoc() As String
            Get
                Return CType(Me("CreatePerspWizLastLoc"),String)
            End Get
            Set
                Me("CreatePerspWizLastLoc") = value
            End Set
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://updates.example:180/VersionInfo.asmx")>  _
        Public ReadOnly Property QUAVOVEXDocumentViewer_QUAVOVEXOnlineUpdates_Service() As String
            Get
                Return CType(Me("QUAVOVEXDocumentViewer_QUAVOVEXOnlineUpdates_Service"),String)
            End Get
        End Property
    End Class
End Namespace

Namespace My

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
    Friend Module MySettingsProperty

        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")> _
        Friend ReadOnly Property Settings() As Global.RALLEDOR.My.MySettings
            Get
                Return Global.RALLEDOR.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
