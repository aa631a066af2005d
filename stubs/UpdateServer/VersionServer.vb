' Stand-in for the update web service, which can't be had. It answers the two SOAP 1.1 calls the
' programs make, GetSpecificVersion(ProductName) and GetVersions(), over HTTP with HttpListener,
' from the Product elements of a versions file (see versions.xml). The authentication header is
' read by no one: the sign-in part of the service is not rebuilt.
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Xml

''' <summary>
''' Runs a background thread that takes one HTTP request at a time. It answers each request from the
''' versions file, which is loaded again on every call, and wraps the result in a SOAP envelope; if
''' anything fails, it sends a SOAP fault with status 500 instead. Stop closes the listener, so
''' GetContext throws and the loop ends.
''' </summary>
Public Class VersionServer

    Private Const NS_SOAP As String = "http://schemas.xmlsoap.org/soap/envelope/"
    Private Const NS_SERVICE As String = "http://tempuri.org/"

    Private ReadOnly m_strVersionsFile As String
    Private ReadOnly m_objListener As New HttpListener

    ''' <param name="strPrefix">For example http://127.0.0.1:8731/ (the path of a request is not checked).</param>
    Public Sub New(ByVal strPrefix As String, ByVal strVersionsFile As String)
        m_strVersionsFile = strVersionsFile
        m_objListener.Prefixes.Add(strPrefix)
    End Sub

    Public Sub Start()
        m_objListener.Start()
        Dim thread As New Threading.Thread(AddressOf Listen) With {.IsBackground = True}
        thread.Start()
    End Sub

    Public Sub [Stop]()
        m_objListener.Close()
    End Sub

    Private Sub Listen()
        While m_objListener.IsListening
            Dim objContext As HttpListenerContext
            Try
                objContext = m_objListener.GetContext()
            Catch ex As Exception
                Exit While
            End Try
            Dim intStatus As Integer = 200
            Dim strBody As String
            Try
                Dim objRequest As New XmlDocument
                objRequest.Load(objContext.Request.InputStream)
                strBody = Answer(objRequest)
            Catch ex As Exception
                intStatus = 500
                strBody = "<soap:Fault><faultcode>soap:Server</faultcode><faultstring>" & Global.System.Security.SecurityElement.Escape(ex.Message) & "</faultstring></soap:Fault>"
            End Try
            Dim abytBody As Byte() = Encoding.UTF8.GetBytes("<?xml version=""1.0"" encoding=""utf-8""?><soap:Envelope xmlns:soap=""" & NS_SOAP & """><soap:Body>" & strBody & "</soap:Body></soap:Envelope>")
            With objContext.Response
                .StatusCode = intStatus
                .ContentType = "text/xml; charset=utf-8"
                .ContentLength64 = abytBody.Length
                .OutputStream.Write(abytBody, 0, abytBody.Length)
                .Close()
            End With
        End While
    End Sub

    ''' <summary>
    ''' The body of the response to one call: the products it asks for, each as a Product element.
    ''' </summary>
    Private Function Answer(ByVal objRequest As XmlDocument) As String
        Dim nsm As New XmlNamespaceManager(objRequest.NameTable)
        nsm.AddNamespace("soap", NS_SOAP)
        Dim elemCall As XmlElement = CType(objRequest.SelectSingleNode("/soap:Envelope/soap:Body/*", nsm), XmlElement)
        If elemCall Is Nothing Then Throw New InvalidDataException("The request has no call in its body.")

        Dim strProduct As String = Nothing
        Select Case elemCall.LocalName
            Case "GetVersions"
            Case "GetSpecificVersion"
                strProduct = elemCall.InnerText.Trim()
            Case Else
                Throw New NotSupportedException("Unknown call: " & elemCall.LocalName)
        End Select

        Dim objVersions As New XmlDocument
        objVersions.Load(m_strVersionsFile)
        Dim sb As New StringBuilder
        Using xw As XmlWriter = XmlWriter.Create(sb, New XmlWriterSettings With {.OmitXmlDeclaration = True, .ConformanceLevel = ConformanceLevel.Fragment})
            xw.WriteStartElement(elemCall.LocalName & "Response", NS_SERVICE)
            xw.WriteStartElement(elemCall.LocalName & "Result", NS_SERVICE)
            For Each elemProduct As XmlElement In objVersions.SelectNodes("/Versions/Product")
                If strProduct Is Nothing OrElse String.Equals(elemProduct.Item("ID")?.InnerText, strProduct, StringComparison.OrdinalIgnoreCase) Then
                    WriteInServiceNamespace(xw, elemProduct)
                End If
            Next
            xw.WriteEndElement()
            xw.WriteEndElement()
        End Using
        Return sb.ToString()
    End Function

    Private Shared Sub WriteInServiceNamespace(ByVal xw As XmlWriter, ByVal elem As XmlElement)
        xw.WriteStartElement(elem.LocalName, NS_SERVICE)
        For Each objChild As XmlNode In elem.ChildNodes
            If TypeOf objChild Is XmlElement Then
                WriteInServiceNamespace(xw, CType(objChild, XmlElement))
            ElseIf objChild.NodeType = XmlNodeType.Text OrElse objChild.NodeType = XmlNodeType.CDATA Then
                xw.WriteString(objChild.Value)
            End If
        Next
        xw.WriteEndElement()
    End Sub

End Class
