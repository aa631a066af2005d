' Drives a start page hosted in a WebBrowser control. Init loads the page resource, and the
' DocumentCompleted handler, once the DOM is complete, exposes this object to page script, points
' the stylesheet and images at resource locations, and raises DocumentComplete. PopulateMRUList
' writes into the document captured by that handler, so it has no effect before then. The public
' OFS_ methods are reachable from page script through ObjectForScripting and turn page actions
' into events, a launched URL or a help window.
Option Explicit On

<System.Runtime.InteropServices.ComVisibleAttribute(True), _
System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
Public Class StartUpManager

    ''' <summary>
    ''' Set once the page has been processed, so later DocumentCompleted events do not rewrite the
    ''' stylesheet and image sources a second time.
    ''' </summary>
    Private m_boolSetUpComplete As Boolean = False
    Private WithEvents m_wbStartUp As System.Windows.Forms.WebBrowser
    Private WithEvents m_objDocument As System.Windows.Forms.HtmlDocument

    Public Event NewSpreadSheet()
    Public Event OpenDocument(ByVal strFileName As String)
    Public Event DocumentComplete()

    ''' <summary>
    ''' Only stores the browser. Init must be called to load the page.
    ''' </summary>
    Friend Sub New(objWB As WebBrowser)
        m_wbStartUp = objWB
    End Sub
    Friend ReadOnly Property WBStartUp As WebBrowser
        Get
            Return m_wbStartUp
        End Get
    End Property
    Private Sub m_wbStartUp_DocumentCompleted(sender As Object, e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles m_wbStartUp.DocumentCompleted

        If Not m_boolSetUpComplete Then
            With m_wbStartUp
                ' DocumentCompleted can fire while the DOM is not yet complete. Those events are
                ' ignored, and setup waits for one whose readyState reads complete.
                If Not .Document Is Nothing AndAlso Not .Document.DomDocument Is Nothing AndAlso .Document.DomDocument.readyState.ToLower() = "complete" Then
                    ' Page script can call this object's public members only because the class is
                    ' ComVisible.
                    .ObjectForScripting = Me
                    m_objDocument = .Document
                    ' Only the first Link element is rewritten. Its original href is passed
                    ' unchanged to MakeResource.
                    Dim elemLink As HtmlElement = .Document.GetElementsByTagName("Link")(0)
                    If Not elemLink Is Nothing AndAlso Not elemLink.DomElement Is Nothing Then
                        Dim src As String = elemLink.GetAttribute("href")
                        elemLink.SetAttribute("href", QuadeLix.modMakeResource.MakeResource(QuadeLix.modMakeResource.enResType.Styles, src))
                    End If

                    For Each elemImage As HtmlElement In .Document.GetElementsByTagName("img")
                        If Not elemImage Is Nothing AndAlso Not elemImage.DomElement Is Nothing Then
                            Dim src As String = elemImage.GetAttribute("src")
                            src = src.Replace("nbso://file/", "")
                            src = My.Computer.FileSystem.GetName(src)
                            elemImage.SetAttribute("src", QuadeLix.modMakeResource.MakeResource(QuadeLix.modMakeResource.enResType.Images, src))

                        End If
                    Next
                    ' The flag is set before the event is raised, so a handler that calls
                    ' PopulateMRUList already finds m_objDocument assigned.
                    m_boolSetUpComplete = True
                    RaiseEvent DocumentComplete()
                End If
            End With
        End If

    End Sub

    Friend Sub Init()
        m_wbStartUp.BringToFront()
        m_wbStartUp.Navigate(QuadeLix.modMakeResource.MakeResource(QuadeLix.modMakeResource.enResType.Styles, "viewer_Startup.htm"))
    End Sub

    Friend Sub PopulateMRUList(ByVal alMRU As List(Of clsMRUItem))
        ' Does nothing if the page has not finished setup.
        If Not m_objDocument Is Nothing AndAlso Not m_objDocument.DomDocument Is Nothing Then
            ' Stays True unless at least one listed file still exists on disk. Entries for missing
            ' files are skipped, so a list of only missing files shows the empty message.
            Dim nothingAdded As Boolean = True
            ' Generate Recent Documents screen from List of MRU
            Dim objStringBuilder As New Text.StringBuilder
            With objStringBuilder
                .Append("<table style='width: 400px; padding: 0px; spacing: 0px; border-collapse: collapse; vertical-align: top;'>")
                .Append("<tr><td colspan=""2""><strong>Recent documents</strong></td><td><strong>Last edited</strong></td></tr>")
                Dim objInfo As IO.FileInfo
                For Each objFileItem In alMRU
                    objInfo = New IO.FileInfo(objFileItem.FullName)
                    If Not objInfo Is Nothing AndAlso objInfo.Exists Then
                        nothingAdded = False
                        .Append("<tr><td style='width: 25px; padding-left:1px; vertical-align: top; padding-top: 1px;'><img style='width:16px; height:16px;' src='" + QuadeLix.modMakeResource.MakeResource(QuadeLix.modMakeResource.enResType.Images, objFileItem.Image) + "' /></td>")
                        Dim strEncode As String = objInfo.FullName
                        ' The browser percent-decodes the script link before running it, so
                        ' backslashes are doubled and apostrophes escaped for the JavaScript string
                        ' literal. Percent-escaping keeps quotes and spaces from breaking the href.
                        ' For example, C:\a b.doc becomes C%3A%5C%5Ca%20b.doc.
                        strEncode = strEncode.Replace("\", "\\")
                        strEncode = strEncode.Replace("'", "\'")
                        strEncode = Uri.EscapeDataString(strEncode)
                        .Append("<td style='width: 250px; padding-top: 3px;'><a title=""" + "Click to view document " + objFileItem.ShortName + """ href=""javascript:OpenFile('" + strEncode _
                                + "')"" class=""aMRU"">" + objFileItem.ShortName + "</a></td>")
                        ' The date shown is the file's last write time, not when it was last
                        ' opened.
                        .Append("<td style='width: 136px; padding-top: 3px;'><nobr>" + FormatDateTime(objInfo.LastWriteTime, DateFormat.LongDate) + "</nobr></td></tr>")
                    End If
                Next
                .Append("</table>")

            End With
            ' Both branches replace the whole content of the divMRU element.
            If nothingAdded Then
                m_objDocument.GetElementById("divMRU").InnerHtml = "<i>No recently used documents...</i><br />"
            Else
                m_objDocument.GetElementById("divMRU").InnerHtml = objStringBuilder.ToString()
            End If
        End If
    End Sub

    Public Sub OFS_OpenFile(Optional ByVal strFileName As String = Nothing)
        ' An empty value and the literal string "undefined" both become Nothing, so OpenDocument
        ' then carries no file name. Any other value is percent-decoded, reversing the escaping
        ' applied when the MRU links were built.
        If Not String.IsNullOrEmpty(strFileName) AndAlso Not String.Equals(strFileName, "undefined") Then
            strFileName = Uri.UnescapeDataString(strFileName)
        Else
            strFileName = Nothing
        End If
        RaiseEvent OpenDocument(strFileName)
    End Sub

    ''' <summary>
    ''' Only absolute http or https URLs are passed to Process.Start. Anything else is dropped
    ''' without notice.
    ''' </summary>
    Public Sub OFS_UpdateLaunch(ByVal updateURL As String)
        Dim objUri As Uri = Nothing
        If String.IsNullOrEmpty(updateURL) OrElse Not Uri.TryCreate(updateURL, UriKind.Absolute, objUri) Then
            Exit Sub
        End If
        If objUri.Scheme <> Uri.UriSchemeHttp AndAlso objUri.Scheme <> Uri.UriSchemeHttps Then
            Exit Sub
        End If
        Process.Start(objUri.AbsoluteUri)
    End Sub

    Public Sub OFS_NavigateHelp(Optional ByVal strPage As String = Nothing)

        ' Nothing and "All" both open the welcome topic. "Search" opens the help file's search
        ' view. Any other value is used as a topic name in the help file that MakeResource returns
        ' for the Help type.
        If strPage Is Nothing Then
            Help.ShowHelp(m_wbStartUp, QuadeLix.modMakeResource.MakeResource(QuadeLix.modMakeResource.enResType.Help, ""), HelpNavigator.Topic, "ViewerWelcome.htm")
            Exit Sub
        End If

        Select Case strPage
            Case "All"
                Help.ShowHelp(m_wbStartUp, QuadeLix.modMakeResource.MakeResource(QuadeLix.modMakeResource.enResType.Help, ""), HelpNavigator.Topic, "ViewerWelcome.htm")
            Case "Search"
                Help.ShowHelp(m_wbStartUp, QuadeLix.modMakeResource.MakeResource(QuadeLix.modMakeResource.enResType.Help, ""), HelpNavigator.Find, "ViewerWelcome.htm")
            Case Else
                Help.ShowHelp(m_wbStartUp, QuadeLix.modMakeResource.MakeResource(QuadeLix.modMakeResource.enResType.Help, ""), HelpNavigator.Topic, strPage)
        End Select

    End Sub

End Class
