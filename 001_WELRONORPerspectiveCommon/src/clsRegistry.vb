' Wraps Microsoft.Win32 registry access for the application's settings. The generic WriteRegistry
' and ReadRegistry overloads open a subkey under a hive, or under HKEY_CURRENT_USER when no hive
' is given. They read or write one named value and swallow exceptions, so a failure leaves the
' caller's variable unchanged or empty. The typed shared properties build on these helpers: each
' getter reads text from HKEY_CURRENT_USER, converts it and falls back to a fixed default, and
' each setter writes the value back under one of the two subkey paths below. FindCLSID separately
' reads a class ID from HKEY_CLASSES_ROOT.
Option Explicit On
Option Strict On

Imports System
Imports Microsoft.Win32

Public Class clsRegistry

#Region "Constants"

#Region "Registry Locations"

    ''' <summary>
    ''' Subkey path relative to the hive; DefaultPerspective and TemplateLocation keep their values
    ''' directly here rather than under the Settings child below.
    ''' </summary>
    Public Const REGLOC_PERSPECTIVE As String = "Software\QUAVABEX Ltd.\QUAVOVEXPerspective"
    ''' <summary>
    ''' Child of the path above that holds every other typed property; WriteRegistry creates it on
    ''' the first write if it is absent.
    ''' </summary>
    Public Const REGLOC_SETTINGS As String = "Software\QUAVABEX Ltd.\QUAVOVEXPerspective\Settings"

#End Region

#Region "Registry Names"

    ''' <summary>
    ''' The Boolean properties store these values as the text True or False, because their setters
    ''' write Value.ToString() rather than a number.
    ''' </summary>
    Public Const REGNAME_DONT_SHOW_DOWNLOAD_PACK As String = "DontShowAgainDownloadPack"
    Public Const REGNAME_DONT_SHOW_UPLOAD_PACK As String = "DontShowAgainUploadPack"
    Public Const REGNAME_DONT_SHOW_BCC_WARNING As String = "DontShowAgainBCC"
    Public Const REGNAME_DONT_SHOW_ONLINE_UPDATES As String = "DontShowAgainOnlineUpdates"
    Public Const REGNAME_PROXY_HOSTNAME As String = "ProxyHostname"
    Public Const REGNAME_PROXY_PORT As String = "ProxyPort"
    Public Const REGNAME_PROXY_USERNAME As String = "ProxyUsername"
    Public Const REGNAME_PROXY_PASS As String = "ProxyPass"
    ''' <summary>
    ''' These two value names do not match the properties that use them: DefaultPerspective reads
    ''' "XML File" and TemplateLocation reads "Template Location".
    ''' </summary>
    Public Const REGNAME_DEFAULT_PERSPECTIVE As String = "XML File"
    Public Const REGNAME_TEMPLATE_PATH As String = "Template Location"
    Public Const REGNAME_PROJECT_PATH As String = "ProjectPath"
    Public Const REGNAME_OFFICE_PROJECT_PATH As String = "OfficeProjectPath"
    Public Const REGNAME_VIEWER_ON_TOP As String = "ViewerOnTop"
    Public Const REGNAME_DONT_SHOW_EMAIL_MANAGER_LICENSING_ERROR As String = "DontShowAgainEmailManagerLicensing"

#End Region

#End Region

#Region "Generic Registry Functions"

    ''' <summary>
    ''' Opens ParentKey\SubKey for writing and creates it when absent; CreateSubKey also creates any
    ''' missing intermediate keys. The registry type follows the .NET type of Value, so a String is
    ''' stored as REG_SZ and an Integer as REG_DWORD. Every exception, such as denied access, is
    ''' caught and discarded, so a failed write gives the caller no signal.
    ''' </summary>
    Public Shared Sub WriteRegistry(ByVal ParentKey As RegistryKey, ByVal SubKey As String, ByVal ValueName As String, ByVal Value As Object)

        Dim objKey As RegistryKey

        Try

            ' Open the SubKey for the current user
            objKey = ParentKey.OpenSubKey(SubKey, True)

            ' If the SubKey does not exist then create the key
            If objKey Is Nothing Then
                objKey = ParentKey.CreateSubKey(SubKey)
            End If

            ' Set the value for the registry key
            objKey.SetValue(ValueName, Value)
            objKey.Close()

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Same steps as the overload above with the hive fixed to Registry.CurrentUser; the typed
    ''' properties in this class do not use it, because they pass the hive explicitly.
    ''' </summary>
    Public Shared Sub WriteRegistry(ByVal SubKey As String, ByVal ValueName As String, ByVal Value As Object)

        Dim objKey As RegistryKey
        Dim ParentKey As RegistryKey

        ParentKey = Registry.CurrentUser

        Try

            ' Open the SubKey for the current user
            objKey = ParentKey.OpenSubKey(SubKey, True)

            ' If the SubKey does not exist then create the key
            If objKey Is Nothing Then
                objKey = ParentKey.CreateSubKey(SubKey)
            End If

            ' Set the value for the registry key
            objKey.SetValue(ValueName, Value)
            objKey.Close()

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Opens the key read-only. A missing subkey becomes an exception that the Catch absorbs, as
    ''' does any other failure, so in those cases Value keeps whatever the caller passed in. An
    ''' existing key without the named value makes GetValue return Nothing.
    ''' </summary>
    Public Shared Sub ReadRegistry(ByVal ParentKey As RegistryKey, ByVal SubKey As String, ByVal ValueName As String, ByRef Value As Object)

        Dim objKey As RegistryKey

        Try

            objKey = ParentKey.OpenSubKey(SubKey, False)
            If objKey Is Nothing Then
                Throw New System.Exception("The registry key doesn't exist")
            End If

            Value = objKey.GetValue(ValueName)
            objKey.Close()

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' The typed properties use this String variant. CStr turns a stored DWORD 8080 into "8080",
    ''' and a missing value into Nothing, which is why callers test with String.IsNullOrEmpty.
    ''' </summary>
    Public Shared Sub ReadRegistry(ByVal ParentKey As RegistryKey, ByVal SubKey As String, ByVal ValueName As String, ByRef Value As String)

        Dim objKey As RegistryKey

        Try

            objKey = ParentKey.OpenSubKey(SubKey, False)
            If objKey Is Nothing Then
                Throw New System.Exception("The registry key doesn't exist")
            End If

            Value = CStr(objKey.GetValue(ValueName))
            objKey.Close()

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' A missing key or value leaves obj as Nothing and maps to -1. DirectCast needs a boxed
    ''' Integer such as a REG_DWORD, and a REG_SZ string raises InvalidCastException outside any
    ''' Try.
    ''' </summary>
    Public Shared Sub ReadRegistry(ByVal ParentKey As RegistryKey, ByVal SubKey As String, ByVal ValueName As String, ByRef Value As Integer)

        Dim obj As Object = Nothing

        ReadRegistry(ParentKey, SubKey, ValueName, obj)
        If Not obj Is Nothing Then
            Value = DirectCast(obj, Integer)
        Else
            Value = -1
        End If

    End Sub

    ''' <summary>
    ''' Tries HKEY_CURRENT_USER first and reads HKEY_LOCAL_MACHINE only when that gave Nothing or
    ''' "", so a per-user value overrides a machine-wide one. When neither hive holds the value, the
    ''' result can be either "" or Nothing.
    ''' </summary>
    Public Shared Function ReadRegistry(ByVal SubKey As String, ByVal ValueName As String) As String

        Dim ParentKey As RegistryKey
        Dim str As String = ""

        ParentKey = Registry.CurrentUser
        ReadRegistry(ParentKey, SubKey, ValueName, str)

        If String.IsNullOrEmpty(str) Then
            ParentKey = Registry.LocalMachine
            ReadRegistry(ParentKey, SubKey, ValueName, str)
        End If

        Return str

    End Function

    ''' <summary>
    ''' Runs the same two-hive lookup, then substitutes strDefValue when both reads came back empty;
    ''' strDefValue is ByRef but only read.
    ''' </summary>
    Public Shared Function ReadRegistry(ByVal SubKey As String, ByVal ValueName As String, ByRef strDefValue As String) As String

        Dim ParentKey As RegistryKey
        Dim str As String = ""

        ParentKey = Registry.CurrentUser
        ReadRegistry(ParentKey, SubKey, ValueName, str)

        If String.IsNullOrEmpty(str) Then
            ParentKey = Registry.LocalMachine
            ReadRegistry(ParentKey, SubKey, ValueName, str)
        End If

        If String.IsNullOrEmpty(str) Then
            str = strDefValue
        End If

        Return str

    End Function

#End Region

#Region "Registry GUID Lookup Functions"

    ''' <summary>
    ''' Returns the default value of HKEY_CLASSES_ROOT\&lt;strAssembly&gt;\CLSID with braces trimmed
    ''' from both ends, so {guid} becomes the bare guid text. A missing key makes OpenSubKey return
    ''' Nothing and the next call throw, and the Catch turns that into String.Empty. This is an
    ''' instance method, so callers need a clsRegistry object.
    ''' </summary>
    Public Function FindCLSID(ByVal strAssembly As String) As String

        Dim myBaseKey As RegistryKey
        Dim mySubKey As RegistryKey

        Try
            myBaseKey = Registry.ClassesRoot.OpenSubKey(strAssembly, False)
            mySubKey = myBaseKey.OpenSubKey("CLSID")

            Return mySubKey.GetValue("").ToString.Trim("{"c, "}"c)

        Catch Ex As Exception

            Return String.Empty

        End Try

    End Function

#End Region

#Region "Custom Registry Functions"

#Region "Dont Show Again Download Pack"

    ''' <summary>
    ''' Inside Get, assigning to the property name sets the return value, so the False default
    ''' stands unless the stored text parses. Convert.ToBoolean accepts True or False in any letter
    ''' case; other text such as "1" throws FormatException, which is caught and keeps the default.
    ''' </summary>
    Public Shared Property DontShowAgainDownloadPack() As Boolean

        Get
            Dim str As String = ""
            DontShowAgainDownloadPack = False
            ReadRegistry(Registry.CurrentUser, REGLOC_SETTINGS, REGNAME_DONT_SHOW_DOWNLOAD_PACK, str)
            If Not String.IsNullOrEmpty(str) Then
                Try
                    DontShowAgainDownloadPack = Convert.ToBoolean(str)
                Catch ex As System.Exception

                End Try
            End If

        End Get

        Set(ByVal Value As Boolean)
            Try
                ' Stores "True" or "False" as a string value, which is the form the getter parses
                ' back.
                WriteRegistry(Registry.CurrentUser, REGLOC_SETTINGS, REGNAME_DONT_SHOW_DOWNLOAD_PACK, Value.ToString())
            Catch ex As System.Exception
            End Try
        End Set

    End Property

#End Region

#Region "Dont Show Again Upload Pack"

    Public Shared Property DontShowAgainUploadPack() As Boolean

        Get
            Dim str As String = ""
            DontShowAgainUploadPack = False
            ReadRegistry(Registry.CurrentUser, REGLOC_SETTINGS, REGNAME_DONT_SHOW_UPLOAD_PACK, str)
            If Not String.IsNullOrEmpty(str) Then
                Try
                    DontShowAgainUploadPack = Convert.ToBoolean(str)
                Catch ex As System.Exception

                End Try
            End If

        End Get

        Set(ByVal Value As Boolean)
            Try
                WriteRegistry(Registry.CurrentUser, REGLOC_SETTINGS, REGNAME_DONT_SHOW_UPLOAD_PACK, Value.ToString())
            Catch ex As System.Exception
            End Try
        End Set

    End Property

#End Region

#Region "Dont Show Again BCC Warning"

    Public Shared Property DontShowAgainBCCWarning() As Boolean

        Get
            Dim str As String = ""
            DontShowAgainBCCWarning = False
            ReadRegistry(Registry.CurrentUser, REGLOC_SETTINGS, REGNAME_DONT_SHOW_BCC_WARNING, str)
            If Not String.IsNullOrEmpty(str) Then
                Try
                    DontShowAgainBCCWarning = Convert.ToBoolean(str)
                Catch ex As System.Exception

                End Try
            End If

        End Get

        Set(ByVal Value As Boolean)
            Try
                WriteRegistry(Registry.CurrentUser, REGLOC_SETTINGS, REGNAME_DONT_SHOW_BCC_WARNING, Value.ToString())
            Catch ex As System.Exception
            End Try
        End Set

    End Property

#End Region

#Region "Dont Show Online Updates"

    Public Shared Property DontShowAgainOnlineUpdates() As Boolean

        Get
            Dim str As String = ""
            DontShowAgainOnlineUpdates = False
            ReadRegistry(Registry.CurrentUser, REGLOC_SETTINGS, REGNAME_DONT_SHOW_ONLINE_UPDATES, str)
            If Not String.IsNullOrEmpty(str) Then
                Try
                    DontShowAgainOnlineUpdates = Convert.ToBoolean(str)
                Catch ex As System.Exception

                End Try
            End If

        End Get

        Set(ByVal Value As Boolean)
            Try
                WriteRegistry(Registry.CurrentUser, REGLOC_SETTINGS, REGNAME_DONT_SHOW_ONLINE_UPDATES, Value.ToString())
            Catch ex As System.Exception
            End Try
        End Set

    End Property

#End Region

#Region "Proxy Hostname"

    ''' <summary>
    ''' The string getters return String.Empty rather than Nothing, because the String ReadRegistry
    ''' overload can leave str as Nothing.
    ''' </summary>
    Public Shared Property ProxyHostname() As String

        Get
            Dim str As String = ""
            ReadRegistry(Registry.CurrentUser, REGLOC_SETTINGS, REGNAME_PROXY_HOSTNAME, str)
            If (Not (String.IsNullOrEmpty(str))) Then
                Return str
            End If
            Return String.Empty
        End Get

        Set(ByVal Value As String)
            Try
                WriteRegistry(Registry.CurrentUser, REGLOC_SETTINGS, REGNAME_PROXY_HOSTNAME, Value)
            Catch ex As System.Exception
            End Try
        End Set

    End Property

#End Region

#Region "Proxy Port"

    ''' <summary>
    ''' The setter stores an Integer, which WriteRegistry writes as a REG_DWORD. The getter reads it
    ''' through the String overload: CStr turns 8080 into "8080", and Convert.ToInt32 turns that
    ''' back into 8080. A missing value, or text that is not a valid Int32, leaves 0.
    ''' </summary>
    Public Shared Property ProxyPort() As Integer

        Get
            Dim str As String = ""
            ProxyPort = 0
            ReadRegistry(Registry.CurrentUser, REGLOC_SETTINGS, REGNAME_PROXY_PORT, str)
            If Not String.IsNullOrEmpty(str) Then
                Try
                    ProxyPort = Convert.ToInt32(str)
                Catch ex As System.Exception

                End Try
            End If

        End Get

        Set(ByVal Value As Integer)
            Try
                WriteRegistry(Registry.CurrentUser, REGLOC_SETTINGS, REGNAME_PROXY_PORT, Value)
            Catch ex As System.Exception
            End Try
        End Set

    End Property

#End Region

#Region "Proxy Username"

    Public Shared Property ProxyUsername() As String

        Get
            Dim str As String = ""
            ReadRegistry(Registry.CurrentUser, REGLOC_SETTINGS, REGNAME_PROXY_USERNAME, str)
            If (Not (String.IsNullOrEmpty(str))) Then
                Return str
            End If
            Return String.Empty
        End Get

        Set(ByVal Value As String)
            Try
                WriteRegistry(Registry.CurrentUser, REGLOC_SETTINGS, REGNAME_PROXY_USERNAME, Value.ToString)
            Catch ex As System.Exception
            End Try
        End Set

    End Property

#End Region

#Region "Proxy Password"

    ''' <summary>
    ''' The stored text is the output of clsQUAVOVEXEncrypt.Encrypt, and the getter hands it back
    ''' through Decrypt, so the two calls must stay paired. An absent value returns String.Empty
    ''' without calling Decrypt.
    ''' </summary>
    Public Shared Property ProxyPass() As String

        Get
            Dim str As String = ""
            ReadRegistry(Registry.CurrentUser, REGLOC_SETTINGS, REGNAME_PROXY_PASS, str)
            If (Not (String.IsNullOrEmpty(str))) Then
                Return clsQUAVOVEXEncrypt.Decrypt(str)
            End If
            Return String.Empty
        End Get

        Set(ByVal Value As String)
            Try
                ' Encrypt runs inside the Try, so any exception it raises is discarded and nothing
                ' is written.
                WriteRegistry(Registry.CurrentUser, REGLOC_SETTINGS, REGNAME_PROXY_PASS, clsQUAVOVEXEncrypt.Encrypt(Value))
            Catch ex As System.Exception
            End Try
        End Set

    End Property

#End Region

#Region "Default Perspective"

    ''' <summary>
    ''' Reads from REGLOC_PERSPECTIVE, not from Settings, under the value name "XML File".
    ''' </summary>
    Public Shared Property DefaultPerspective() As String

        Get
            Dim str As String = ""
            ReadRegistry(Registry.CurrentUser, REGLOC_PERSPECTIVE, REGNAME_DEFAULT_PERSPECTIVE, str)
            If (Not (String.IsNullOrEmpty(str))) Then
                Return str
            End If
            Return String.Empty
        End Get

        Set(ByVal Value As String)
            Try
                WriteRegistry(Registry.CurrentUser, REGLOC_PERSPECTIVE, REGNAME_DEFAULT_PERSPECTIVE, Value)
            Catch ex As System.Exception
            End Try
        End Set

    End Property

#End Region

#Region "Template Location"

    Public Shared Property TemplateLocation() As String

        Get
            Dim str As String = ""
            ReadRegistry(Registry.CurrentUser, REGLOC_PERSPECTIVE, REGNAME_TEMPLATE_PATH, str)
            If (Not (String.IsNullOrEmpty(str))) Then
                Return str
            End If
            Return String.Empty
        End Get

        Set(ByVal Value As String)
            Try
                WriteRegistry(Registry.CurrentUser, REGLOC_PERSPECTIVE, REGNAME_TEMPLATE_PATH, Value)
            Catch ex As System.Exception
            End Try
        End Set

    End Property

#End Region

#Region "Project Path"

    Public Shared Property ProjectPath() As String

        Get
            Dim str As String = ""
            ReadRegistry(Registry.CurrentUser, REGLOC_SETTINGS, REGNAME_PROJECT_PATH, str)
            If (Not (String.IsNullOrEmpty(str))) Then
                Return str
            End If
            Return String.Empty
        End Get

        Set(ByVal Value As String)
            Try
                WriteRegistry(Registry.CurrentUser, REGLOC_SETTINGS, REGNAME_PROJECT_PATH, Value)
            Catch ex As System.Exception
            End Try
        End Set

    End Property

#End Region

#Region "Office Project Path"

    Public Shared Property OfficeProjectPath() As String

        Get
            Dim str As String = ""
            ReadRegistry(Registry.CurrentUser, REGLOC_SETTINGS, REGNAME_OFFICE_PROJECT_PATH, str)
            If (Not (String.IsNullOrEmpty(str))) Then
                Return str
            End If
            Return String.Empty
        End Get

        Set(ByVal Value As String)
            Try
                WriteRegistry(Registry.CurrentUser, REGLOC_SETTINGS, REGNAME_OFFICE_PROJECT_PATH, Value)
            Catch ex As System.Exception
            End Try
        End Set

    End Property

#End Region

#Region "Viewer On Top"

    ''' <summary>
    ''' Unlike the other Boolean properties, this one defaults to True, so an absent or unparseable
    ''' value yields True.
    ''' </summary>
    Public Shared Property ViewerOnTop() As Boolean

        Get
            Dim str As String = ""
            ViewerOnTop = True
            ReadRegistry(Registry.CurrentUser, REGLOC_SETTINGS, REGNAME_VIEWER_ON_TOP, str)
            If Not String.IsNullOrEmpty(str) Then
                Try
                    ViewerOnTop = Convert.ToBoolean(str)
                Catch ex As System.Exception

                End Try
            End If

        End Get

        Set(ByVal Value As Boolean)
            Try
                WriteRegistry(Registry.CurrentUser, REGLOC_SETTINGS, REGNAME_VIEWER_ON_TOP, Value.ToString())
            Catch ex As System.Exception
            End Try
        End Set

    End Property

#End Region

#Region "Dont Show Again Email Manager"

    ''' <summary>
    ''' Uses the same Boolean pattern with a False default. The constant name ends in
    ''' LICENSING_ERROR while the stored value name ends in Licensing.
    ''' </summary>
    Public Shared Property DontShowAgainEmailManagerLicensing() As Boolean

        Get
            Dim str As String = ""
            DontShowAgainEmailManagerLicensing = False
            ReadRegistry(Registry.CurrentUser, REGLOC_SETTINGS, REGNAME_DONT_SHOW_EMAIL_MANAGER_LICENSING_ERROR, str)
            If Not String.IsNullOrEmpty(str) Then
                Try
                    DontShowAgainEmailManagerLicensing = Convert.ToBoolean(str)
                Catch ex As System.Exception

                End Try
            End If

        End Get

        Set(ByVal Value As Boolean)
            Try
                WriteRegistry(Registry.CurrentUser, REGLOC_SETTINGS, REGNAME_DONT_SHOW_EMAIL_MANAGER_LICENSING_ERROR, Value.ToString())
            Catch ex As System.Exception
            End Try
        End Set

    End Property

#End Region

#End Region

End Class
