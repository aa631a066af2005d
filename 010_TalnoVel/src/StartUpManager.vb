' Runs a startup page inside a WebBrowser that page script drives through this object. Init starts
' navigation. The DocumentCompleted handler then finishes setup once: it exposes this object to
' script, rewrites the stylesheet and image addresses through MakeResource, stores the document
' and raises DocumentComplete. PopulateMRUList and SetPerspectiveStartPage work on that stored
' document, so they have effect only after this event. Script calls the public OFS_ methods, which
' raise NewSpreadSheet or OpenSpreadSheet for the host, start a web update link or open help.
Imports QuadeLix

<System.Runtime.InteropServices.ComVisible(True)> _
<System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
Public Class StartUpManager
    ''' <summary>
    ''' Once this is True, later DocumentCompleted events are ignored, so addresses already
    ''' rewritten are not rewritten again.
    ''' </summary>
    Private m_boolSetUpComplete As Boolean = False

    Private WithEvents m_wbStartUp As WebBrowser
    Private WithEvents m_objDocument As HtmlDocument

    ''' <summary>
    ''' An event that is raised when the user indicates they want 
    ''' to create a new spreadsheet via this class.
    ''' </summary>
    Public Event NewSpreadSheet()

    ''' <summary>
    ''' An event that is raised when the user indicates they want 
    ''' to open an existing spreadsheet via this class.
    ''' </summary>
    Public Event OpenSpreadSheet(ByVal strFileName As String)

    ''' <summary>
    ''' An event that is raised when the underlying WebBrowser component and 
    ''' document is created.
    ''' </summary>
    Public Event DocumentComplete()

    ''' <summary>
    ''' Creates a new startup manager, taking control of the specified 
    ''' WebBrowser control to be the base of the startup screen.
    ''' </summary>
    ''' <param name="objWB">WebBrowser control to be used to display the startup screen.</param>
    Friend Sub New(ByVal objWB As WebBrowser)
        m_wbStartUp = objWB
    End Sub


    Friend ReadOnly Property WBStartUp() As WebBrowser
        Get
            Return m_wbStartUp
        End Get
    End Property

    Private Sub m_wbStartUp_DocumentCompleted(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles m_wbStartUp.DocumentCompleted
        If Not m_boolSetUpComplete Then
            With m_wbStartUp
                If .Document IsNot Nothing AndAlso .Document.DomDocument IsNot Nothing Then
                    ' DomDocument is late bound here, and setup waits until the page reports
                    ' "complete".
                    If .Document.DomDocument.readyState.ToLower = "complete" Then
                        ' Makes this object's public members callable from page script through
                        ' window.external, which is how the OFS_ methods are reached.
                        .ObjectForScripting = Me
                        m_objDocument = .Document
                        Dim eHelpCSS As HtmlElement = .Document.GetElementsByTagName("Link")(0)
                        If eHelpCSS IsNot Nothing AndAlso eHelpCSS.DomElement IsNot Nothing Then
                            Dim strLink As String = eHelpCSS.GetAttribute("href")
                            eHelpCSS.SetAttribute("href", MakeResource(enResType.RES_PAGE, strLink))
                        End If

                        For Each eImage As HtmlElement In .Document.GetElementsByTagName("img")
                            If eImage IsNot Nothing AndAlso eImage.DomElement IsNot Nothing Then
                                Dim strImage As String = eImage.GetAttribute("src")
                                strImage = strImage.Replace("nbso://file/", "")
                                strImage = My.Computer.FileSystem.GetName(strImage)
                                eImage.SetAttribute("src", MakeResource(enResType.RES_FILE, strImage))
                            End If
                        Next eImage
                        ' The flag is set before the event is raised, so handlers run against a
                        ' finished setup.
                        m_boolSetUpComplete = True
                        RaiseEvent DocumentComplete()
                    End If
                End If
            End With
        End If
    End Sub


    Friend Sub Init()
        m_wbStartUp.BringToFront()
        ' Navigation is asynchronous, and the rest of setup happens in the DocumentCompleted
        ' handler.
        m_wbStartUp.Navigate(MakeResource(enResType.RES_PAGE, "NBSCT_StartUp.htm"))
    End Sub


    Friend Sub PopulateMRUList(ByVal alMRU As ArrayList)
        ' Until the document is stored, this call does nothing.
        If m_objDocument IsNot Nothing AndAlso m_objDocument.DomDocument IsNot Nothing Then
            Dim alFiles As New ArrayList
            Dim fiMRU As IO.FileInfo
            Dim strFile As String = Nothing
            ' Entries whose files no longer exist are dropped without notice, and the rest keep
            ' the list's order.
            For Each strFile In alMRU
                fiMRU = New IO.FileInfo(strFile)
                If fiMRU IsNot Nothing AndAlso fiMRU.Exists Then alFiles.Add(fiMRU)
            Next strFile
            fiMRU = Nothing
            If alFiles.Count <= 0 Then
                m_objDocument.GetElementById("divMRU").InnerHtml = "<i>No recently used spreadsheets...</i><br />"
            Else
                Dim objBuilder As New System.Text.StringBuilder
                With objBuilder
                    .Append("<table style='width: 400px; padding: 0px; spacing: 0px; border-collapse: collapse; vertical-align: top;'>")
                    .Append("<tr><td colspan=""2""><strong>Recent spreadsheet</strong></td><td><strong>Last edited</strong></td></tr>")

                    For Each fiMRU In alFiles
                        .Append("<tr>")

                        ' Image.
                        .Append("<td style='width: 25px; padding-left:1px; vertical-align: top; padding-top: 1px;'>")
                        .Append("<img style='width:16px; height:16px;' src='" & MakeResource(enResType.RES_FILE, "ctd.gif") & "' />")
                        .Append("</td>")

                        ' Filename.
                        Dim strAnchor As String = fiMRU.FullName
                        ' The path is embedded in a single-quoted JavaScript string inside an
                        ' href, so backslashes and quotes are escaped and the result is
                        ' percent-encoded. OFS_OpenSpreadSheet reverses the percent-encoding with
                        ' UnescapeDataString.
                        strAnchor = strAnchor.Replace("\", "\\")
                        strAnchor = strAnchor.Replace("'", "\'")
                        strAnchor = Uri.EscapeDataString(strAnchor)
                        .Append("<td style='width: 250px; padding-top: 3px;'>")
                        .Append("<a title=""Click to open spreadsheet " & fiMRU.FullName & """ href=""javascript:OpenSpreadSheet('" & strAnchor & "')"" class=""aMRU"">" & fiMRU.Name & "</a>")
                        .Append("</td>")

                        ' Date.
                        .Append("<td style='width: 136px; padding-top: 3px;'>")
                        .Append("<nobr>")
                        ' The file's last write time is shown in the current culture's long date
                        ' format.
                        .Append(FormatDateTime(fiMRU.LastWriteTime, DateFormat.LongDate))
                        .Append("</nobr>")
                        .Append("</td></tr>")
                    Next fiMRU
                    .Append("</table>")
                End With
                m_objDocument.GetElementById("divMRU").InnerHtml = objBuilder.ToString
            End If
        End If
    End Sub


    Public Sub SetPerspectiveStartPage()
        Try
            ' These elements hide the create-new option. If any element is missing, the exception
            ' stops the loop, the remaining elements stay visible, and the error is swallowed.
            Dim strNodes() As String = {"trCreateNew", "trCreateNew_Help", "hrCreateNew"}
            For Each strNode In strNodes
                m_objDocument.GetElementById(strNode).Style = "display: none;"
            Next strNode
        Catch ex As Exception
            ' Doesn't matter...
        End Try
    End Sub


    Public Sub OFS_NewSpreadSheet()
        RaiseEvent NewSpreadSheet()
    End Sub
    Public Sub OFS_OpenSpreadSheet(Optional ByVal strFileName As String = Nothing)
        ' An empty value, or the text "undefined" that script sends when it has no argument, is
        ' passed on as Nothing.
        If Not String.IsNullOrEmpty(strFileName) AndAlso Not String.Equals(strFileName, "undefined") Then
            strFileName = Uri.UnescapeDataString(strFileName)
        Else
            strFileName = Nothing
        End If
        RaiseEvent OpenSpreadSheet(strFileName)
    End Sub

    Public Sub OFS_UpdateLaunch(ByVal updateURL As String)
        Dim uriUpdate As Uri = Nothing
        ' Only absolute http or https addresses are started, so the page cannot make Process.Start
        ' launch files or other schemes.
        If Uri.TryCreate(updateURL, UriKind.Absolute, uriUpdate) AndAlso (uriUpdate.Scheme = Uri.UriSchemeHttp OrElse uriUpdate.Scheme = Uri.UriSchemeHttps) Then
            Process.Start(updateURL)
        End If
    End Sub

    Public Sub OFS_NavigateHelp(Optional ByVal strPage As String = Nothing)
        If strPage Is Nothing Then
            ' A missing page and "All" both open the welcome topic. "Search" opens the help Find
            ' view, and any other string is used as a topic name.
            Help.ShowHelp(m_wbStartUp, MakeResource(enResType.RES_HELP, ""), HelpNavigator.Topic, "CostTrackingWelcome.htm")
            Return
        End If
        Select Case strPage
            Case "All"
                Help.ShowHelp(m_wbStartUp, MakeResource(enResType.RES_HELP, ""), HelpNavigator.Topic, "CostTrackingWelcome.htm")
            Case "Search"
                Help.ShowHelp(m_wbStartUp, MakeResource(enResType.RES_HELP, ""), HelpNavigator.Find, "CostTrackingWelcome.htm")
            Case Else
                Help.ShowHelp(m_wbStartUp, MakeResource(enResType.RES_HELP, ""), HelpNavigator.Topic, strPage)
        End Select
    End Sub

End Class
