#Region "Imported Namespaces"

Imports System.Net
Imports System.Security.Cryptography
#End Region

''' <summary>
''' Holds one shared proxy for the whole process, built lazily from the registry settings the
''' first time it is read.
''' </summary>
Public Class ProxySettings

#Region "Class Variables"

    Private Shared m_objProxy As IWebProxy = Nothing 'Local storage for the proxy information
    Private Shared ReadOnly m_objProxyLock As New Object() 'Guards building of the proxy information

#End Region

#Region "Class Functions/Subs/Properties"

    ''' <summary>
    ''' Returns the proxy information stored in the class. If it iss nothing then it
    ''' sets the proxy information prior to returning. 
    ''' </summary>
    Public Shared Property ProxyInformation As IWebProxy
        Get
            SyncLock m_objProxyLock
                'test to see if the proxy information has been set/created
                If m_objProxy Is Nothing Then
                    ' SetProxyInformation also writes the values back, so the registry ends up
                    ' matching the proxy that was built. If it throws before assigning, Nothing is
                    ' returned and the next read tries again.
                    SetProxyInformation(clsRegistry.ProxyHostname, clsRegistry.ProxyPort, clsRegistry.ProxyUsername, clsRegistry.ProxyPass)
                End If
                Return m_objProxy
            End SyncLock
        End Get
        Set(ByVal value As IWebProxy)
            m_objProxy = value
        End Set
    End Property

    ''' <summary>
    ''' Sets the values of the proxy information object instance.
    ''' </summary>
    ''' <param name="strHostname">The hostname of the proxy server.</param>
    ''' <param name="intPort">The port to be used on the proxy server.</param>
    ''' <param name="strUserName">Proxy user name.</param>
    ''' <param name="strPassword">Proxy password.</param>
    Private Shared Sub SetProxyInformation(ByVal strHostname As String, ByVal intPort As Integer, ByVal strUserName As String, ByVal strPassword As String)
        Try
            ' With no hostname the system default proxy is used, and the stored host and port
            ' are reset so the registry agrees with it.
            If String.IsNullOrEmpty(strHostname) Then
                'Hostname is empty - use the default system proxy settings.
                m_objProxy = WebRequest.DefaultWebProxy
                If m_objProxy Is Nothing Then
                    'No system proxy configured - use an empty proxy, which connects directly.
                    m_objProxy = New WebProxy()
                End If
                ' Writes only when the value differs, so a plain read of the property does not
                ' rewrite the registry each time.
                If clsRegistry.ProxyHostname <> "" Then
                    clsRegistry.ProxyHostname = ""
                End If
                If clsRegistry.ProxyPort <> 0 Then
                    clsRegistry.ProxyPort = 0
                End If
            Else
                'create a new proxy
                m_objProxy = New WebProxy(strHostname, intPort)
                clsRegistry.ProxyHostname = strHostname
                clsRegistry.ProxyPort = intPort
            End If

            'Lets now set the credentials
            If Not String.IsNullOrEmpty(strUserName) Then
                'yes - create the object and assign it to the proxy object.
                If strUserName.Contains("\") Then
                    'The user name contains the domain information.
                    Dim straUser As String() = strUserName.Split(New Char() {"\"c}, StringSplitOptions.RemoveEmptyEntries)
                    If straUser.Length > 1 Then
                        m_objProxy.Credentials = New NetworkCredential(straUser(1), strPassword, straUser(0))
                    Else
                        m_objProxy.Credentials = New NetworkCredential(strUserName, strPassword)
                    End If
                Else
                    'No domain information.
                    m_objProxy.Credentials = New NetworkCredential(strUserName, strPassword)
                End If
                ' The raw name, domain included, is stored so the next build splits it the
                ' same way. The ProxyPass setter encrypts the password before it is stored.
                clsRegistry.ProxyUsername = strUserName
                clsRegistry.ProxyPass = strPassword
            Else
                'no user name - use the default credentials on this workstation.
                m_objProxy.Credentials = CredentialCache.DefaultCredentials
                If clsRegistry.ProxyUsername <> "" Then
                    clsRegistry.ProxyUsername = ""
                End If
                If clsRegistry.ProxyPass <> "" Then
                    clsRegistry.ProxyPass = ""
                End If
            End If
        Catch ex As Exception
            ' Errors are only traced. The proxy keeps whatever was assigned before the
            ' failure.
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub

#End Region

End Class
