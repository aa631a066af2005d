' Lets the user edit, test, save and reload proxy settings for the online update service, using
' the form's controls as the only working state. The test button validates the fields, builds a
' Service client whose proxy depends on the checkbox and radio buttons, attaches a SOAP
' authentication header and calls GetVersions. SaveProxySettings runs the same validation before
' writing the clsRegistry proxy properties, and LoadSettings reads them back, so both must agree
' that an empty hostname means no proxy and an empty username means Windows authentication.
Imports QuadeLix.QUAVOVEXOnlineUpdates

Public Class ucProxySettings

    Private Sub chkUseProxy_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkUseProxy.CheckedChanged
        Me.Panel1.Enabled = Me.chkUseProxy.Checked
        If (Me.chkUseProxy.Checked = True) Then
            Me.txtAddress.Focus()
        End If
    End Sub

    Private Sub btnTest_Click(sender As System.Object, e As System.EventArgs) Handles btnTest.Click
        If Not CheckProxySettingsAreValid() Then
            MessageBox.Show("The proxy settings are not valid.", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        ' The caption change and DoEvents let the window repaint before the blocking web call; the
        ' caption is restored after the Try block, both on success and after a caught exception.
        Me.btnTest.Text = "Please wait..."
        Dim srv As Service = Nothing
        Try
            Cursor = Cursors.WaitCursor
            Application.DoEvents()

            srv = New Service
            If Me.chkUseProxy.Checked = True Then
                If Not Me.rbBasicAuth.Checked Then
                    ' use windows auth
                    Dim proxy As New Net.WebProxy(Me.txtAddress.Text & ":" & Me.txtPort.Text & "/", True)
                    ' The proxy address is the address, a colon, the port and a slash, so
                    ' "proxyhost" and "8080" give "proxyhost:8080/"; the True argument bypasses
                    ' the proxy for local addresses.
                    proxy.Credentials = Net.CredentialCache.DefaultCredentials
                    srv.Proxy = proxy

                Else
                    ' basic auth
                    Dim proxy As New Net.WebProxy(Me.txtAddress.Text & ":" & Me.txtPort.Text & "/", True)
                    ' Same address as the Windows branch, but the credentials are the username and
                    ' password typed into the form.
                    Dim creds As New Net.NetworkCredential(Me.txtUsername.Text, Me.txtPassword.Text)
                    proxy.Credentials = creds
                    srv.Proxy = proxy
                End If

            Else
                ' uses proxy as configured in IE
                srv.Proxy = Net.WebRequest.DefaultWebProxy()
                ' With the checkbox off, the system default proxy is used with the current user's
                ' credentials.
                srv.Proxy.Credentials = Net.CredentialCache.DefaultCredentials

            End If

            ' before we can test the web site we have to prepare the authentication header
            Dim authHeader As New QuadeLix.QUAVOVEXOnlineUpdates.clsSoapHeaderAuth
            ' These values go into the SOAP header read by the service and are separate from the
            ' proxy credentials above.
            Dim username As String = "<service-username>"
            Dim password As String = "<service-password>"
            Dim key As String = "<service-key>"

            ' encode the username/password and the key
            username = Convert.ToBase64String(System.Text.Encoding.ASCII.GetBytes(username))
            password = Convert.ToBase64String(System.Text.Encoding.ASCII.GetBytes(password))
            Dim encodedKey As String = Convert.ToBase64String(System.Text.Encoding.ASCII.GetBytes(key))

            authHeader.Username = username
            authHeader.Password = password
            authHeader.KeyString = encodedKey

            ' The header is attached before the call so that it travels with the GetVersions
            ' request.
            srv.clsSoapHeaderAuthValue = authHeader

            Dim objResult As GetVersionsResultProduct() = srv.GetVersions()

            Cursor = Cursors.Default
            ' A Nothing result is reported as unverified rather than failed; network and proxy
            ' failures arrive as exceptions in the Catch block.
            If Not objResult Is Nothing Then
                MessageBox.Show("Connection test succeeded", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                MessageBox.Show("Unable to verify test connection.", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

        Catch ex As Exception
            Cursor = Cursors.Default
            Dim strMessage As String = "Unable to connect to remote server."
            If My.Computer.Network.IsAvailable = False Then
                strMessage = "Unable to detect network connection"
            End If
            ' Checked after the network test, so a message starting with HTTP status 407 (proxy
            ' authentication required) overrides the no-network text.
            If ex.Message.StartsWith("The request failed with HTTP status 407") Then
                strMessage = "Authentication has failed"
            End If

            MessageBox.Show(strMessage, "QUAVOVEX Perspective", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Finally
            If Not srv Is Nothing Then
                srv.Dispose()
                srv = Nothing
            End If
        End Try

        Me.btnTest.Text = "Test Connection"

    End Sub

    ''' <summary>
    ''' This checks that the fields are non-empty and that the port is a whole number. It does not
    ''' check the format of the address.
    ''' </summary>
    Private Function CheckProxySettingsAreValid() As Boolean
        ' With the proxy off there is nothing to validate.
        If Me.chkUseProxy.Checked = False Then
            Return True
        Else
            If Me.txtAddress.Text = "" Then
                Return False
            End If
            Dim port As Integer
            ' Only parseability is checked: "0" and "-1" pass, while "80a" or an empty port fails.
            If Not Integer.TryParse(Me.txtPort.Text, port) Then
                Return False
            End If

            ' basic authentication requires matching passwords
            If Me.rbBasicAuth.Checked Then
                ' Both password boxes must match, so an empty username with two empty passwords
                ' still passes.
                If Me.txtPassword.Text <> Me.txtPassword2.Text Then
                    Return False
                End If
            End If

            ' windows authentication requires nothing else.
            Return True
        End If
    End Function

    Public Function SaveProxySettings() As Boolean

        ' Nothing is written when validation fails, so the registry keeps its previous values.
        If CheckProxySettingsAreValid() Then
            ' save the user's entries to the registry
            If Me.chkUseProxy.Checked = True Then
                clsRegistry.ProxyHostname = Me.txtAddress.Text
                ' CInt is reached only after CheckProxySettingsAreValid has parsed the same text.
                clsRegistry.ProxyPort = CInt(Me.txtPort.Text)

                If Me.rbBasicAuth.Checked = True Then
                    clsRegistry.ProxyUsername = Me.txtUsername.Text
                    clsRegistry.ProxyPass = Me.txtPassword.Text
                ElseIf Me.rbWindowsAuth.Checked = True Then
                    clsRegistry.ProxyUsername = ""
                    clsRegistry.ProxyPass = ""
                End If
            Else
                ' Proxy off is stored as empty strings and port 0, which LoadSettings reads as no
                ' proxy.
                clsRegistry.ProxyHostname = ""
                clsRegistry.ProxyUsername = ""
                clsRegistry.ProxyPass = ""
                clsRegistry.ProxyPort = 0
            End If

            ' make sure that the proxy info is cleared
            ProxySettings.ProxyInformation = Nothing
            Return True

        Else
            Return False
        End If

    End Function

    Private Sub rbBasicAuth_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rbBasicAuth.CheckedChanged

        Dim boolBasicAuth As Boolean = Me.rbBasicAuth.Checked
        Me.lblUsername.Enabled = boolBasicAuth
        Me.txtUsername.Enabled = boolBasicAuth
        Me.lblPassword.Enabled = boolBasicAuth
        Me.txtPassword.Enabled = boolBasicAuth
        Me.lblPassword2.Enabled = boolBasicAuth
        Me.txtPassword2.Enabled = boolBasicAuth
        If boolBasicAuth = True Then
            Me.txtUsername.SelectAll()
            Me.txtUsername.Focus()
        End If

    End Sub

    Public Sub LoadSettings()

        If clsRegistry.ProxyHostname <> "" Then
            ' Setting Checked raises the CheckedChanged handlers, so the panel and credential
            ' fields are enabled as if the user had clicked them.
            Me.chkUseProxy.Checked = True
            Me.txtAddress.Text = clsRegistry.ProxyHostname
            Me.txtPort.Text = clsRegistry.ProxyPort

            If clsRegistry.ProxyUsername <> "" Then
                ' basic auth
                Me.rbBasicAuth.Checked = True
                Me.txtUsername.Text = clsRegistry.ProxyUsername
                Me.txtPassword.Text = clsRegistry.ProxyPass
                ' The stored password fills both boxes so that the match check passes on the next
                ' save.
                Me.txtPassword2.Text = Me.txtPassword.Text
            End If

        End If

    End Sub

End Class
