Option Strict On
Option Explicit On

Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources
        
        Private resourceMan As Global.System.Resources.ResourceManager
        
        Private resourceCulture As Global.System.Globalization.CultureInfo
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("TalnoVel.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property compare_wizard_step1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("compare_wizard_step1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property compare_wizard_step2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("compare_wizard_step2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property compare_wizard_step3_left() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("compare_wizard_step3_left", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property compare_wizard_step3_right() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("compare_wizard_step3_right", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property help_icon() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("help_icon", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property QuickNav_ScrollDn() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("QuickNav_ScrollDn", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to &lt;?xml version=&quot;1.0&quot; encoding=&quot;utf-8&quot; ?&gt;
        '''&lt;xsl:stylesheet version=&quot;1.0&quot;
        '''                xmlns:xsl=&quot;http://www.w3.org/1999/XSL/Transform&quot;
        '''                xmlns:d=&quot;http://schemas.microsoft.com/office/2004/12/omml&quot;
        '''                xmlns:m=&quot;http://schemas.openxmlformats.org/officeDocument/2006/math&quot;
        '''                xmlns:v=&quot;urn:schemas-microsoft-com:vml&quot;
        '''                xmlns:o=&quot;urn:schemas-microsoft-com:office:office&quot;
        '''    [rest of string was truncated]&quot;;.
        '''</summary>
        Friend ReadOnly Property XSL_CSVTransform() As String
            Get
                Return ResourceManager.GetString("XSL_CSVTransform", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to &lt;?xml version = &quot;1.0&quot; encoding=&quot;utf-8&quot;?&gt;
        '''&lt;xsl:stylesheet version=&quot;1.0&quot; xmlns:xsl=&quot;http://www.w3.org/1999/XSL/Transform&quot;
        '''  xmlns:ss=&quot;urn:schemas-microsoft-com:office:spreadsheet&quot;
        '''  xmlns:c=&quot;urn:schemas-microsoft-com:office:component:spreadsheet&quot;
        '''  xmlns:msxsl=&quot;urn:schemas-microsoft-com:xslt&quot;
        '''  xmlns:msxml=&quot;urn:schemas-microsoft-com:xml&quot; 
        '''  xmlns:user=&quot;urn:schemas-microsoft-com:xml-analysis:user&quot;
        '''  xmlns:sp=&quot;http://schemas.microsoft.com/sharepoint/&quot;
        '''&gt;
        '''  &lt;xsl:output method=&quot;xml&quot; version=&quot;1.0&quot; encoding=&quot;UTF-8&quot; omit-xml-decl [rest of string was truncated]&quot;;.
        '''</summary>
        Friend ReadOnly Property XSL_CSVTransform_Spec() As String
            Get
                Return ResourceManager.GetString("XSL_CSVTransform_Spec", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to &lt;?xml version = &quot;1.0&quot; encoding=&quot;utf-8&quot;?&gt;
        '''&lt;xsl:stylesheet version=&quot;1.0&quot; xmlns:xsl=&quot;http://www.w3.org/1999/XSL/Transform&quot;
        '''  xmlns:ss=&quot;urn:schemas-microsoft-com:office:spreadsheet&quot; xmlns:msxml2=&quot;urn:schemas-microsoft-com:office:msxml&quot;
        '''  xmlns:c=&quot;urn:schemas-microsoft-com:office:component:spreadsheet&quot;
        '''  xmlns:msxsl=&quot;urn:schemas-microsoft-com:xslt&quot;
        '''  xmlns:msxml=&quot;urn:schemas-microsoft-com:xml&quot; 
        '''  xmlns:user=&quot;urn:schemas-microsoft-com:xml-analysis:user&quot;
        '''  xmlns:sp=&quot;http://schemas.microsoft.com/sharepoint/&quot;
        '''[rest of string was truncated]&quot;;.
        '''</summary>
        Friend ReadOnly Property XSL_QUAVOVEXCosting() As String
            Get
                Return ResourceManager.GetString("XSL_QUAVOVEXCosting", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to &lt;?xml version = &quot;1.0&quot; encoding=&quot;utf-8&quot;?&gt;
        '''&lt;xsl:stylesheet version=&quot;1.0&quot; xmlns:xsl=&quot;http://www.w3.org/1999/XSL/Transform&quot;
        '''  xmlns:ss=&quot;urn:schemas-microsoft-com:office:spreadsheet&quot; xmlns:msxml2=&quot;urn:schemas-microsoft-com:office:msxml&quot;
        '''  xmlns:c=&quot;urn:schemas-microsoft-com:office:component:spreadsheet&quot;
        '''  xmlns:msxsl=&quot;urn:schemas-microsoft-com:xslt&quot;
        '''  xmlns:msxml=&quot;urn:schemas-microsoft-com:xml&quot; 
        '''  xmlns:user=&quot;urn:schemas-microsoft-com:xml-analysis:user&quot;
        '''  xmlns:sp=&quot;http://schemas.microsoft.com/sharepoint/&quot;
        '''[rest of string was truncated]&quot;;.
        '''</summary>
        Friend ReadOnly Property XSL_QuickNavigation() As String
            Get
                Return ResourceManager.GetString("XSL_QuickNavigation", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to &lt;?xml version=&quot;1.0&quot;?&gt;
        '''&lt;!DOCTYPE Workbook [
        '''  &lt;!ENTITY nbsp &quot;&amp;#xA0;&quot;&gt;
        ''']&gt;
        '''
        '''&lt;?mso-application progid=&quot;Excel.Sheet&quot;?&gt;
        '''&lt;xsl:stylesheet version=&quot;1.0&quot;
        '''                xmlns:xsl=&quot;http://www.w3.org/1999/XSL/Transform&quot;
        '''                xmlns=&quot;urn:schemas-microsoft-com:office:spreadsheet&quot;
        '''                xmlns:o=&quot;urn:schemas-microsoft-com:office:office&quot;
        '''                xmlns:x=&quot;urn:schemas-microsoft-com:office:Excel&quot;
        '''  [rest of string was truncated]&quot;;.
        '''</summary>
        Friend ReadOnly Property XSL_TenderComparisons() As String
            Get
                Return ResourceManager.GetString("XSL_TenderComparisons", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to &lt;?xml version = &quot;1.0&quot; encoding=&quot;utf-8&quot;?&gt;
        '''&lt;xsl:stylesheet version=&quot;1.0&quot; xmlns:xsl=&quot;http://www.w3.org/1999/XSL/Transform&quot;  xmlns:ss=&quot;urn:schemas-microsoft-com:office:spreadsheet&quot;
        '''  xmlns:c=&quot;urn:schemas-microsoft-com:office:component:spreadsheet&quot;
        '''  xmlns:msxsl=&quot;urn:schemas-microsoft-com:xslt&quot;
        '''  xmlns:msxml=&quot;urn:schemas-microsoft-com:xml&quot; 
        ''' [rest of string was truncated]&quot;;.
        '''</summary>
        Friend ReadOnly Property XSL_TenderComparisonsCSV() As String
            Get
                Return ResourceManager.GetString("XSL_TenderComparisonsCSV", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
