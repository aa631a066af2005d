Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("MineVel.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property XSD_NBSReport() As String
            Get
                Return ResourceManager.GetString("XSD_NBSReport", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property XSD_NBSCommands() As String
            Get
                Return ResourceManager.GetString("XSD_NBSCommands", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property XSD_NBSResults() As String
            Get
                Return ResourceManager.GetString("XSD_NBSResults", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NBStNConvert() As String
            Get
                Return ResourceManager.GetString("NBStNConvert", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property XSL_NBSMRU() As String
            Get
                Return ResourceManager.GetString("XSL_NBSMRU", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property xslWelcomeMRU() As String
            Get
                Return ResourceManager.GetString("xslWelcomeMRU", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property GuidanceNotAvailable() As String
            Get
                Return ResourceManager.GetString("GuidanceNotAvailable", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pin_on() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("pin_on", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property pin_off() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("pin_off", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property back_active_16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("back_active_16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property forward_active_16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("forward_active_16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property home_active() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("home_active", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property search_active() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("search_active", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property sync_active() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("sync_active", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
