Option Strict On
Option Explicit On


Namespace My.Resources
    
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources
        
        Private resourceMan As Global.System.Resources.ResourceManager
        
        Private resourceCulture As Global.System.Globalization.CultureInfo
        
        '<summary>
        '  Returns the cached ResourceManager instance used by this class.
        '</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("BrasaRa.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '<summary>
        '  Overrides the current thread's CurrentUICulture property for all
        '  resource lookups using this strongly typed resource class.
        '</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property
        
        '<summary>
        '  Looks up a localized resource of type System.Byte[].
        '</summary>
        Friend ReadOnly Property KeynotesTemplate() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("KeynotesTemplate", resourceCulture)
                Return CType(obj, Byte())
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '</summary>
        Friend ReadOnly Property quavovex_scheduler() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("quavovex_scheduler", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property stylesPreview() As String
            Get
                Return ResourceManager.GetString("stylesPreview", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property XSL_ExportTextPrelims() As String
            Get
                Return ResourceManager.GetString("XSL_ExportTextPrelims", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property XSL_ExportTextRefSpec() As String
            Get
                Return ResourceManager.GetString("XSL_ExportTextRefSpec", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property XSL_ExportTextSchedule() As String
            Get
                Return ResourceManager.GetString("XSL_ExportTextSchedule", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property XSL_Prelims() As String
            Get
                Return ResourceManager.GetString("XSL_Prelims", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property XSL_RefSpec() As String
            Get
                Return ResourceManager.GetString("XSL_RefSpec", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property XSL_Schedule() As String
            Get
                Return ResourceManager.GetString("XSL_Schedule", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property XSL_Trades() As String
            Get
                Return ResourceManager.GetString("XSL_Trades", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
