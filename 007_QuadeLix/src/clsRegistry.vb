Imports Microsoft.Win32

''' <summary>
''' Class to provide access to the registry
''' </summary>
Public Class clsRegistry

#Region "Class Constants"

    ''' <summary>
    ''' All settings live under this subkey of HKEY_CURRENT_USER.
    ''' </summary>
    Public Const REGLOC_SETTINGS As String = "Software\QUAVABEX Ltd.\QUAVOVEX Tools"
    Public Const REGNAME_PROXY_HOSTNAME As String = "ProxyHostname"
    Public Const REGNAME_PROXY_PORT As String = "ProxyPort"
    Public Const REGNAME_PROXY_USERNAME As String = "ProxyUsername"
    Public Const REGNAME_PROXY_PASS As String = "ProxyPass"

#End Region

#Region "Registry Functions"

    ''' <summary>
    ''' Writes a setting to the registry.
    ''' </summary>
    ''' <param name="ParentKey">Parent key object to write to</param>
    ''' <param name="SubKey">Subkey location</param>
    ''' <param name="ValueName">Name of the value to set</param>
    ''' <param name="Value">Value to set</param>
    Public Shared Sub WriteRegistry(ByVal ParentKey As RegistryKey, _
                                    ByVal SubKey As String, _
                                    ByVal ValueName As String, _
                                    ByVal Value As Object)
        Try
            Dim objReg As RegistryKey
            ' Opened writable, and created if missing. Any failure is swallowed, so a caller gets
            ' no sign that the write did not happen.
            objReg = ParentKey.OpenSubKey(SubKey, True)
            If objReg Is Nothing Then
                objReg = ParentKey.CreateSubKey(SubKey)
            End If

            ' The registry type follows the .NET type: a String is written as REG_SZ and an
            ' Integer as REG_DWORD.
            objReg.SetValue(ValueName, Value)
            objReg.Close()

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Reads a specified value from the registry
    ''' </summary>
    ''' <param name="ParentKey">Key to search from</param>
    ''' <param name="SubKey">Subkey location</param>
    ''' <param name="ValueName">Value name to search for</param>
    ''' <param name="Value">Object that will be returned from the search.</param>
    Public Shared Sub ReadRegistry(ByVal ParentKey As RegistryKey, _
                                   ByVal SubKey As String, _
                                   ByVal ValueName As String, _
                                   ByRef Value As Object)
        Try
            Dim objReg As RegistryKey
            ' A missing key jumps to the Catch and leaves Value unchanged, so callers
            ' pre-initialise it.
            objReg = ParentKey.OpenSubKey(SubKey, False)
            If objReg Is Nothing Then
                Throw New Exception("The registry key doesn't exist")
            End If

            ' GetValue returns Nothing when the value name is absent.
            Value = objReg.GetValue(ValueName)
            objReg.Close()

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Reads a specified value from the registry
    ''' </summary>
    ''' <param name="ParentKey">Key to search from</param>
    ''' <param name="SubKey">Subkey location</param>
    ''' <param name="ValueName">Value name to search for</param>
    ''' <param name="Value">Value to be returned from the search, typed as a string</param>
    Public Shared Sub ReadRegistry(ByVal ParentKey As RegistryKey, _
                                   ByVal SubKey As String, _
                                   ByVal ValueName As String, _
                                   ByRef Value As String)
        Try
            Dim objReg As RegistryKey
            objReg = ParentKey.OpenSubKey(SubKey, False)
            If objReg Is Nothing Then
                Throw New Exception("The registry key doesn't exist")
            End If

            ' CStr turns a DWORD into text, e.g. 8080 becomes "8080". The ProxyPort getter relies
            ' on this.
            Value = CStr(objReg.GetValue(ValueName))
            objReg.Close()

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Reads a specified value from the registry
    ''' </summary>
    ''' <param name="ParentKey">Key to search from</param>
    ''' <param name="SubKey">Subkey location</param>
    ''' <param name="ValueName">Value name to search for</param>
    ''' <param name="Value">Value to be returned from the search, typed as an integer</param>
    Public Shared Sub ReadRegistry(ByVal ParentKey As RegistryKey, _
                                   ByVal SubKey As String, _
                                   ByVal ValueName As String, _
                                   ByRef Value As Integer)
        Dim objValue As Object = Nothing
        ' Delegates to the Object overload. A missing key or value gives -1.
        ReadRegistry(ParentKey, SubKey, ValueName, objValue)
        If Not (objValue Is Nothing) Then
            ' DirectCast does not convert, so the stored value must be a DWORD. A string value
            ' throws here, outside any Try.
            Value = DirectCast(objValue, Integer)
        Else
            Value = -1
        End If
    End Sub

#End Region

#Region "Class specific calls"

    ''' <summary>
    ''' Reads or sets the hostname of the proxy server from the registry
    ''' </summary>
    Public Shared Property ProxyHostname() As String
        Get
            Dim strReturn As String
            Dim strTemp As String = ""
            ReadRegistry(Registry.CurrentUser, REGLOC_SETTINGS, clsRegistry.REGNAME_PROXY_HOSTNAME, strTemp)
            ' Nothing and "" both become String.Empty, so callers can compare with "".
            If Not String.IsNullOrEmpty(strTemp) Then
                strReturn = strTemp
            Else
                strReturn = String.Empty
            End If
            Return strReturn
        End Get
        Set(ByVal value As String)
            Try
                ' A Nothing value makes ToString throw, and the Catch means nothing is written.
                WriteRegistry(Registry.CurrentUser, REGLOC_SETTINGS, REGNAME_PROXY_HOSTNAME, value.ToString)
            Catch ex As Exception
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Reads or sets the port for the proxy server from the registry
    ''' </summary>
    Public Shared Property ProxyPort() As Integer
        Get
            Dim strTemp As String = ""
            Dim intReturn As Integer = 0
            ' strTemp is a String, so the String overload is used and the DWORD comes back as
            ' text. A missing value gives 0 rather than the Integer overload's -1.
            ReadRegistry(Registry.CurrentUser, REGLOC_SETTINGS, clsRegistry.REGNAME_PROXY_PORT, strTemp)
            If Not String.IsNullOrEmpty(strTemp) Then
                Try
                    ' Text that cannot be parsed leaves the port at 0.
                    intReturn = Convert.ToInt32(strTemp)
                Catch ex As Exception
                End Try
            End If
            Return intReturn
        End Get
        Set(ByVal value As Integer)
            Try
                ' Written as an Integer, so it is stored as a DWORD.
                WriteRegistry(Registry.CurrentUser, REGLOC_SETTINGS, REGNAME_PROXY_PORT, value)
            Catch ex As Exception
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Reads or sets the username for the proxy server from the registry
    ''' </summary>
    Public Shared Property ProxyUsername() As String
        Get
            Dim strReturn As String
            Dim strTemp As String = ""
            ReadRegistry(Registry.CurrentUser, REGLOC_SETTINGS, clsRegistry.REGNAME_PROXY_USERNAME, strTemp)
            If Not String.IsNullOrEmpty(strTemp) Then
                strReturn = strTemp
            Else
                strReturn = String.Empty
            End If
            Return strReturn
        End Get
        Set(ByVal value As String)
            Try
                WriteRegistry(Registry.CurrentUser, REGLOC_SETTINGS, REGNAME_PROXY_USERNAME, value.ToString)
            Catch ex As Exception
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Reads or sets the password for the proxy server from the registry
    ''' </summary>
    Public Shared Property ProxyPass() As String
        Get
            Dim strReturn As String
            Dim strTemp As String = ""
            ReadRegistry(Registry.CurrentUser, REGLOC_SETTINGS, clsRegistry.REGNAME_PROXY_PASS, strTemp)
            If Not String.IsNullOrEmpty(strTemp) Then
                ' The value is stored encrypted by the setter and decrypted here. An empty value
                ' is returned without calling Decrypt.
                strReturn = clsQUAVOVEXEncrypt.Decrypt(strTemp)
            Else
                strReturn = String.Empty
            End If
            Return strReturn
        End Get
        Set(ByVal value As String)
            Try
                WriteRegistry(Registry.CurrentUser, REGLOC_SETTINGS, REGNAME_PROXY_PASS, _
                          clsQUAVOVEXEncrypt.Encrypt(value.ToString))
            Catch ex As Exception
            End Try
        End Set
    End Property

#End Region

End Class
