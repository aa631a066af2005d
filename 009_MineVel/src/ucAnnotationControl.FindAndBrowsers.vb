' Handles the annotation control's tree browsing, its find bar and the side browsers that show
' guidance, manufacturer pages and the start page. Selecting a tree node sets the copy buttons
' and, when the side panel is shown, reloads the current guidance or manufacturer tab for that
' node through SelectedTabDetails. The find box filters m_listKeys, a flat list of node full
' paths, into m_listResults; the highlight, next and previous routines then use both lists to
' colour and step through matches. Guidance display checks a licence and a network restriction,
' and it writes HTML messages straight into the browser through memory streams when it cannot
' navigate. The start page comes from the MRU XML run through an embedded XSLT stylesheet, and the
' public WB_ methods open an MRU entry, the open dialog or help.
Imports System.IO
Imports System.Xml
Imports System.Xml.Xsl

Imports SchedData
Imports QuadeLix

Partial Public Class ucAnnotationControl
    Inherits UserControl


#Region " File Menu "

    ''' <summary>
    ''' Shows help from the form level, through a separate routine from the one that WB_OpenHelp
    ''' calls.
    ''' </summary>
    Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHelp.Click

        ViewHelpFromForm()

    End Sub


#End Region

    ' =======================================================
    ' Context Menu
    ' =======================================================

    Private Sub tvFilePreview_NodeMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs)
        ' A double-click copies the clicked node in the same way as the copy button.
        CopyToClipboard()
    End Sub

    ' ---------------------------------------------------------------------------------------
    ' Procedure : SelectedTabDetails
    ' ---------------------------------------------------------------------------------------

    Private Sub SelectedTabDetails(ByVal TabName As String)

        ' Switches on the tab page name. Any name other than tpClause, tpGuidance or tpManuf falls
        ' through and changes nothing.
        Select Case TabName

            Case "tpClause"

                ' Keeps the toolbar and menu toggles in step, so that only the clause view shows
                ' as checked.
                tsbClause.Checked = True
                tsbGuidance.Checked = False
                tsbManuf.Checked = False

                mnuToolsClause.Checked = True
                mnuToolsGuidance.Checked = False
                mnuToolsManuf.Checked = False

                tsbFind.Enabled = True
                mnuToolsFind.Enabled = True

                ' This can turn the copy buttons on but never off, so the state left by
                ' tvFilePreview_AfterSelect stands otherwise.
                CheckIsAnnotationPossible()

            Case "tpGuidance"
                ' The title is used only to add an "Attempting to display guidance for" line to
                ' the error messages. It is empty when no node is selected.
                Dim strSectionRef As String = ReturnClauseInformationFromSelectedNode()
                ' url also carries a marker: the "IsCostTracking" value set in the unlicensed
                ' branch is read again further down to choose the cost-tracking message.
                Dim url As String = ""

                'check the licence for the guidance file
                If m_bValidLicence = False Then 'assume invalid it may be installed for a specific node
                    ' Stays Nothing for anything other than a specifier document, so the licence
                    ' check then gets no perspective workspace.
                    Dim nbsp As SpecData2.QuavovexPerspective = Nothing
                    'check for association of spec
                    If GetDocType(m_strFilename) = FileTypes.Specifier Then
                        Dim tmpDoc As clsSpecDoc = TryCast(tvFilePreview.QUAVOVEXDoc, clsSpecDoc)
                        If tmpDoc IsNot Nothing Then
                            nbsp = tmpDoc.QuavovexPerspectiveWorkspace
                        End If
                    ElseIf GetDocType(m_strFilename) = FileTypes.CostTracking Then
                        url = "IsCostTracking"
                    End If
                    'check licence
                    If QuadeLix.QUAVOVEXLicensingWrapper.CheckForLicenceForSpecificFile(m_strFilename, nbsp, False) Then
                        m_bValidLicence = True
                    End If
                End If
                If m_bValidLicence = True Then 'otherwise show an alternative message
                    EnableGuidance()
                    Dim gErr As GuidanceError = GuidanceError.NoError
                    ' GetGuidanceURL returns either the marker text "InvalidRegistry" or
                    ' "NoGuidFile", a real URL, or an empty string. Each marker has its own
                    ' message branch below.
                    url = tvFilePreview.GetGuidanceURL(False, gErr)
                    If url = "InvalidRegistry" Then
                        Dim sMsg As String = String.Concat(CONST_HTML_STARTDIV, "<p>It has not been possible to read the registry information on your machine. ", CONST_HTML_CUSTOMERCENTREDETAILS, "</p>")
                        If strSectionRef <> "" Then
                            sMsg = String.Concat(sMsg, "<p>Attempting to display guidance for ", strSectionRef, "</p>")
                        End If
                        sMsg = String.Concat(sMsg, CONST_HTML_ENDDIV)
                        ' DocumentStream loads the HTML from memory instead of a URL. The bytes
                        ' are encoded with the system default code page.
                        Dim ms As New MemoryStream(System.Text.Encoding.Default.GetBytes(sMsg))
                        wbGuidance.DocumentStream = ms
                        SetButtonsForGuidanceTab()
                        ' Exits early after setting the toggles itself, so the shared
                        ' SetButtonsForGuidanceTab call at the end is not reached.
                        Exit Sub
                    ElseIf url = "NoGuidFile" Then
                        Dim sMsg As String = String.Concat(CONST_HTML_STARTDIV, "<p>It has not been possible to locate the guidance file. ", CONST_HTML_CUSTOMERCENTREDETAILS, "</p>")
                        If strSectionRef <> "" Then
                            sMsg = String.Concat(sMsg, "<p>Attempting to display guidance for ", strSectionRef, "</p>")
                        End If
                        sMsg = String.Concat(sMsg, CONST_HTML_ENDDIV)
                        Dim ms As New MemoryStream(System.Text.Encoding.Default.GetBytes(sMsg))
                        wbGuidance.DocumentStream = ms
                        SetButtonsForGuidanceTab()
                        Exit Sub
                    ElseIf url <> "" Then
                        ' Keeps the last guidance URL that was navigated to.
                        m_strGUID_URL = url
                        'see if we can navigate - test check for network drive
                        'NB on Win7 it seems as though XP service pack 3 hack might be taken notice of
                        'resulting in warning when trying to access network files :-(
                        Dim blnIsNetwork As Boolean = False
                        ' An HTML Help store path that begins with a double backslash is a UNC
                        ' share, so it counts as network without checking the drive.
                        If m_strGUID_URL.StartsWith("mk:@MSITStore:\\") Then
                            'will always give a warning
                            blnIsNetwork = True
                        Else 'must be on a mapped network drive or not a network file
                            'can we check if on network?
                            Try
                                If m_strGUID_URL.StartsWith("mk:@MSITStore:") Then
                                    ' For example, "mk:@MSITStore:N:\guide.chm" becomes
                                    ' "N:\guide.chm" and then "N", and that drive letter's type is
                                    ' looked up. Any failure in the lookup leaves blnIsNetwork
                                    ' False.
                                    Dim strDrive As String = m_strGUID_URL.Replace("mk:@MSITStore:", "")
                                    strDrive = strDrive.Chars(0)
                                    If My.Computer.FileSystem.GetDriveInfo(strDrive).DriveType = DriveType.Network Then
                                        blnIsNetwork = True
                                    End If
                                End If
                            Catch ex As Exception
                                'network
                            End Try
                        End If
                        ' The network warning is shown at most once. After it has been shown, the
                        ' flag makes later selections navigate directly even if the restriction is
                        ' still missing.
                        If Not m_boolCheckNetGuidance Then
                            If blnIsNetwork Then
                                Dim boolCheckOK As Boolean = False
                                Try
                                    ' Only the presence of MaxAllowedZone under the HTML Help
                                    ' restrictions key counts; its value is not read. A missing
                                    ' key or a registry error leaves boolCheckOK False, so the
                                    ' warning appears.
                                    Using hypRegKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\HTMLHelp\1.x\HHRestrictions")
                                    If hypRegKey IsNot Nothing Then
                                        'read max allowed
                                        If hypRegKey.GetValue("MaxAllowedZone", Nothing) IsNot Nothing Then
                                            'we need to check beyond just present
                                            'at this stage just check present- we need to test to see how we can change the
                                            'values we might be looking for other things!
                                            boolCheckOK = True
                                        End If
                                    End If
                                    End Using
                                Catch ex2 As Exception
                                End Try
                                If Not boolCheckOK Then
                                    ' The first link calls OFS_CACHE through window.external, the
                                    ' host's scripting object; the second opens a support article
                                    ' in a new window.
                                    Dim sMsg As String = String.Concat(CONST_HTML_STARTDIV, "<p>When Contoso Guidance is installed to the network, it may be necessary to adjust your settings in order to view guidance.</P>")
                                    sMsg = String.Concat(sMsg, "<p><a href='javascript:window.external.OFS_CACHE()' >Cache Guidance Locally</a></p>")
                                    sMsg = String.Concat(sMsg, "<p>For an alternative solution please see the following support article on our website:</p>")
                                    sMsg = String.Concat(sMsg, "<p><a href='http://www.support.example/support/softwareSupport/knowledgeBase/kb10051desk.asp' target='_blank'>Support Article KB10051</a></p>")
                                    If strSectionRef <> "" Then
                                        sMsg = String.Concat(sMsg, "<p>Attempting to display guidance for ", strSectionRef, "</p>")
                                    End If
                                    sMsg = String.Concat(sMsg, CONST_HTML_ENDDIV)
                                    Dim ms As New MemoryStream(System.Text.Encoding.Default.GetBytes(sMsg))
                                    wbGuidance.DocumentStream = ms
                                    'set flag to prevent infinite loop
                                    m_boolCheckNetGuidance = True
                                    Exit Sub
                                End If
                            End If
                        End If
                        ' Reached for local stores, for network stores that have the restriction
                        ' value, and once the warning has already been shown.
                        wbGuidance.Navigate(m_strGUID_URL)
                    Else
                        ' An empty node URL falls back to GetGuidanceURL(True), the same call the
                        ' guidance home button uses, so the home page is shown.
                        url = tvFilePreview.GetGuidanceURL(True)
                        m_strGUID_URL = url
                        wbGuidance.Navigate(m_strGUID_URL)
                    End If
                Else
                    'there might be no valid licence
                    Dim sMsg As String = ""
                    ' The marker is set only for cost-tracking files whose licence check failed.
                    ' They get a fixed message that leaves out the section reference.
                    If url = "IsCostTracking" Then
                        sMsg = String.Concat(CONST_HTML_STARTDIV, "<p>It is not possible to view Guidance for Cost Tracking documents.</p>")
                        sMsg = String.Concat(sMsg, CONST_HTML_ENDDIV)
                        Dim msC As New MemoryStream(System.Text.Encoding.Default.GetBytes(sMsg))
                        wbGuidance.DocumentStream = msC
                        SetButtonsForGuidanceTab()
                        Exit Sub
                    Else
                        ' Any other unlicensed document gets the subscription message, with the
                        ' section reference when one is available.
                        sMsg = String.Concat(CONST_HTML_STARTDIV, "<p>No valid Contoso licence could be found. To view the Contoso guidance you must have a valid subscription to the respective Contoso product. ", CONST_HTML_CUSTOMERCENTREDETAILS, "</p>")
                        If strSectionRef <> "" Then
                            sMsg = String.Concat(sMsg, "<p>Attempting to display guidance for ", strSectionRef, "</p>")
                        End If
                        sMsg = String.Concat(sMsg, CONST_HTML_ENDDIV)

                        Dim msC As New MemoryStream(System.Text.Encoding.Default.GetBytes(sMsg))
                        wbGuidance.DocumentStream = msC
                    End If

                End If

                ' Reached after navigation and after the general no-licence message, and marks the
                ' guidance toggles as checked.
                SetButtonsForGuidanceTab()

            Case "tpManuf"
                ' The node-specific manufacturer URL is tried first. When it is empty, the home
                ' page is shown and m_strManuf_URL is set to "no", the same as in SyncManuf.
                Dim url As String = tvFilePreview.GetManufURL(False)
                If url <> "" Then
                    m_strManuf_URL = url
                    wbManuf.Navigate(m_strManuf_URL)
                Else
                    wbManuf.Navigate(tvFilePreview.GetManufURL(True))
                    m_strManuf_URL = "no"
                End If

                tsbClause.Checked = False
                tsbGuidance.Checked = False
                tsbManuf.Checked = True

                mnuToolsClause.Checked = False
                mnuToolsGuidance.Checked = False
                mnuToolsManuf.Checked = True


        End Select

    End Sub

    ''' <summary>
    ''' Enables copying for clause, schedule and cost-tracking nodes and for the Create node types.
    ''' The global g_bDisableAnnotationButton overrides this for every node.
    ''' </summary>
    Private Sub tvFilePreview_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvFilePreview.AfterSelect

        Dim bIsCopyableNode As Boolean = False
        If tvFilePreview.SelectedNode IsNot Nothing Then
            ' Assumes every node's Tag holds a clsNodeTag.
            Select Case (CType(tvFilePreview.SelectedNode.Tag, clsNodeTag).NodeType)
                Case clsNodeTag.NodeTypes.SpecClause, clsNodeTag.NodeTypes.SchedConstruction, clsNodeTag.NodeTypes.SchedPrelimClause, clsNodeTag.NodeTypes.CostTrackingParent, clsNodeTag.NodeTypes.CostTrackingChild
                    bIsCopyableNode = True
                Case clsNodeTag.NodeTypes.CreatePrelim, clsNodeTag.NodeTypes.CreateGroup, clsNodeTag.NodeTypes.CreateSubGroup, clsNodeTag.NodeTypes.CreateWorkSection, clsNodeTag.NodeTypes.CreateSystem, clsNodeTag.NodeTypes.CreateProduct
                    bIsCopyableNode = True
                Case Else
                    bIsCopyableNode = False
            End Select
        End If

        If g_bDisableAnnotationButton Then
            bIsCopyableNode = False
        End If

        btnCopy.Enabled = bIsCopyableNode
        tsbCopy.Enabled = bIsCopyableNode

        ' The side tab is refreshed only while the show/hide toggle is checked, so hidden browsers
        ' are not navigated on every selection.
        If btn_ShowHideGuMa.Checked = True Then
            SelectedTabDetails(tcGuMa.SelectedTab.Name)
        End If

    End Sub

    ' =======================================================
    ' Highlighting Phrases
    '=======================================================

    '----------------------------------------------------
    ' Control Text box Changed
    '----------------------------------------------------

    ''' <summary>
    ''' Fills the m_listResults array for the given query
    ''' </summary>
    Private Sub tsCFQuery_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsCFQuery.TextChanged

        ' The query is lowercased once here, so FindQuery only has to lowercase each key.
        m_strSearchQuery = tsCFQuery.Text.ToLower 'SAVE Our query as a lowercase value
        ' At least three characters are needed to search. For example, "ab" clears the results and
        ' disables Next and Previous, while "abc" runs the search.
        If tsCFQuery.Text.Length > 2 Then
            tsCFNext.Enabled = True
            tsCFPrevious.Enabled = True
            ' m_listKeys holds the full path of each node, and FindAll keeps the paths that
            ' FindQuery accepts.
            m_listResults = m_listKeys.FindAll(AddressOf FindQuery)
            tsCFCount.Visible = True
            tsCFCount.Text = m_listResults.Count & " Matches"
        Else
            m_listResults.Clear()
            tsCFNext.Enabled = False
            tsCFPrevious.Enabled = False
            tsCFCount.Visible = False

        End If
        ' Runs for short queries too, so that clearing the box removes the earlier yellow
        ' highlights.
        HighlightList(tvFilePreview.Nodes)

    End Sub

    Private Function FindQuery(ByVal s As String) As Boolean
        ' Only the last path segment is matched. The substring starts at the last separator, so
        ' the separator itself is included. For example, with "\" as the separator, the key
        ' "A10\Bricks" and the query "a10" test "\bricks" and do not match.
        If s.Contains(tvFilePreview.PathSeparator) Then
            If s.Substring(s.LastIndexOf(tvFilePreview.PathSeparator)).ToLower.Contains(m_strSearchQuery) Then Return True
            Return False
        Else
            If s.ToLower.Contains(m_strSearchQuery) Then Return True
            Return False
        End If
    End Function

    ''' <summary>
    ''' Finds a node by its full path
    ''' </summary>
    ''' <param name="path">The full path to find (Clause Number \ MM \ MMM  \ Clause Description)</param>
    ''' <param name="nodeColl">The collection or nodes to search within</param>
    ''' <returns></returns>
    Private Function GetNodeByFullPath(ByVal path As String, ByVal nodeColl As TreeNodeCollection) As System.Windows.Forms.TreeNode

        ' Walks down one tree level per path segment, matching node text exactly.
        Dim sep As String = tvFilePreview.PathSeparator

        ' CType of the separator string to Char takes its first character. The trim removes the
        ' separator left at the front by the recursive call below.
        If path.StartsWith(sep) Then path = path.TrimStart(CType(sep, Char))

        If Not path.Contains(sep) Then
            For Each n As TreeNode In nodeColl
                If n.Text = path Then Return n
            Next
            Return Nothing
        Else

            ' For example, "A\B\C" matches "A" at this level, then recurses with "\B\C", which the
            ' next call trims to "B\C". Only the first sibling whose text matches is followed, and
            ' if its subtree lacks the rest of the path, the result is Nothing.
            Dim partToLookFor As String = path.Split(CType(sep, Char))(0)
            For Each n As TreeNode In nodeColl
                If n.Text = partToLookFor Then
                    Return GetNodeByFullPath(path.Substring(path.IndexOf(sep)), n.Nodes)
                End If
            Next
            Return Nothing

        End If

    End Function

    ''' <summary>
    ''' Moves to the previous match to the given query relative to the currently selected node.
    ''' </summary>
    Private Sub tsCFPrevious_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsCFPrevious.Click

        Try
            ' Works on a copy of the keys so that m_listKeys keeps its tree order.
            Dim listBefore As New List(Of String)
            listBefore.AddRange(m_listKeys)
            ' Removes the selected node and everything after it. For example, with keys [a,b,c,d]
            ' and c selected at index 2, RemoveRange(2, 2) leaves [a,b]. Any exception in this
            ' handler is swallowed, leaving the selection as it was.
            If (tvFilePreview.SelectedNode IsNot Nothing) Then listBefore.RemoveRange(m_listKeys.IndexOf(tvFilePreview.SelectedNode.FullPath), m_listKeys.Count - m_listKeys.IndexOf(tvFilePreview.SelectedNode.FullPath))
            Dim pos As Integer = listBefore.FindLastIndex(AddressOf FindQuery)

            If pos <> -1 Then
                Dim prevNodeName As String = listBefore.Item(pos)
                Dim prevNode As TreeNode = GetNodeByFullPath(prevNodeName, tvFilePreview.Nodes)
                If prevNode IsNot Nothing Then
                    tvFilePreview.SelectedNode = prevNode
                    prevNode.EnsureVisible()
                End If
            ElseIf Not (tsCFCount.Text.StartsWith("0")) Then
                'Nothing Before this node, so start from the bottom
                listBefore = New List(Of String)
                ' Unless the count label reads zero matches, wraps around and takes the last match
                ' in the whole list.
                listBefore.AddRange(m_listKeys)
                pos = listBefore.FindLastIndex(AddressOf FindQuery)
                Dim prevNodeName As String = listBefore.Item(pos)
                Dim prevNode As TreeNode = GetNodeByFullPath(prevNodeName, tvFilePreview.Nodes)
                If prevNode IsNot Nothing Then
                    tvFilePreview.SelectedNode = prevNode
                    prevNode.EnsureVisible()
                End If

            End If
        Catch ex As Exception
            'Do Nothing if there was an error
        End Try


    End Sub

    ''' <summary>
    ''' Moves to the next match to the given query relative to the currently selected node.
    ''' </summary>
    Private Sub tsCFNext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsCFNext.Click


        Try
            Dim listAfter As New List(Of String)
            listAfter.AddRange(m_listKeys)
            ' Removes everything up to and including the selected node. For example, with keys
            ' [a,b,c,d] and b selected at index 1, RemoveRange(0, 2) leaves [c,d].
            If tvFilePreview.SelectedNode IsNot Nothing Then listAfter.RemoveRange(0, m_listKeys.IndexOf(tvFilePreview.SelectedNode.FullPath) + 1)
            Dim pos As Integer = listAfter.FindIndex(AddressOf FindQuery)

            If pos <> -1 Then
                Dim nextNodeName As String = listAfter.Item(pos)
                Dim nextNode As TreeNode = GetNodeByFullPath(nextNodeName, tvFilePreview.Nodes)
                If nextNode IsNot Nothing Then
                    tvFilePreview.SelectedNode = nextNode
                    nextNode.EnsureVisible()
                End If
            ElseIf Not (tsCFCount.Text.StartsWith("0")) Then
                'Nothing after this node, so start from the top
                listAfter = New List(Of String)
                ' Unless the count label reads zero matches, wraps around and takes the first
                ' match from the top.
                listAfter.AddRange(m_listKeys)
                pos = listAfter.FindIndex(AddressOf FindQuery)
                Dim nextNodeName As String = listAfter.Item(pos)
                Dim nextNode As TreeNode = GetNodeByFullPath(nextNodeName, tvFilePreview.Nodes)
                If nextNode IsNot Nothing Then
                    tvFilePreview.SelectedNode = nextNode
                    nextNode.EnsureVisible()
                End If
            End If

        Catch ex As Exception
            'Do Nothing if there was an error
        End Try

    End Sub

    ''' <summary>
    ''' Recursivley iterates through all child nodes and background color depending on if they are found in the list of results
    ''' </summary>
    ''' <param name="colNodes">The collection of nodes to process</param>
    Private Sub HighlightList(ByVal colNodes As TreeNodeCollection)

        ' Visits every descendant, including collapsed ones, so that hidden matches are coloured
        ' or cleared too.
        For Each n As TreeNode In colNodes

            ' Yellow is applied only while Highlight All is checked and there are results.
            ' Color.Empty returns a node to the tree's default background.
            If tsCFHighlightAll.Checked AndAlso m_listResults.Count > 0 Then
                ' Compares exact full paths, a linear search per node.
                If m_listResults.Contains(n.FullPath) Then
                    n.BackColor = Color.Yellow
                Else
                    n.BackColor = Color.Empty
                End If
            Else
                n.BackColor = Color.Empty
            End If


            If n.Nodes.Count > 0 Then
                HighlightList(n.Nodes)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Called when the checkstate of the 'all' checkbox changes, causing a highlight (or clear)
    ''' of all the results.
    ''' </summary>
    Private Sub tsCFHighlightAll_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsCFHighlightAll.CheckStateChanged
        ' Errors while recolouring are ignored and leave the colours partly updated.
        Try
            HighlightList(tvFilePreview.Nodes)
        Catch ex As Exception
            'do nothing.
        End Try

    End Sub

    '----------------------------------------------------
    ' Guidance & Manuf Functions
    '----------------------------------------------------

    Private Sub GenerateStartupPage()
        Dim mru As XmlDocument = New XmlDocument
        ' The new XmlDocument is replaced by the one getMruXml returns.
        mru = m_MRU.getMruXml
        wbStartUp.DocumentStream = TransformXMLDom(mru)

    End Sub

    Private Function TransformXMLDom(ByVal xmlDoc As XmlDocument) As MemoryStream

        'TransformXMLDom - Takes an Xml Doc and transforms it to HTML in a memory stream 
        'that is returned to the calling procedure.
        Dim msBuilder As MemoryStream = New MemoryStream

        Dim xsl As XslCompiledTransform = New XslCompiledTransform()
        Dim tw As IO.TextWriter
        ' The first argument turns off the XSLT document() function and the second allows script
        ' blocks in the stylesheet.
        Dim xslSettings As XsltSettings = New XsltSettings(False, True)
        Dim xslDoc As XmlDocument = New XmlDocument()
        ' The stylesheet comes from the XSL_NBSMRU resource.
        xslDoc.LoadXml(My.Resources.XSL_NBSMRU)
        xsl.Load(xslDoc.DocumentElement, xslSettings, Nothing) 'load the XSLT stylesheet

        ' The writer is not disposed, because disposing a StreamWriter would also close msBuilder
        ' before the caller reads it.
        tw = New IO.StreamWriter(msBuilder, System.Text.Encoding.Default)

        If Not xmlDoc Is Nothing Then
            'Apply transform while writing to the string writer
            xsl.Transform(xmlDoc, Nothing, tw)

        Else
            ' A missing document produces an error paragraph instead of the MRU page.
            tw.WriteLine("<p>Error</p>")
        End If

        ' Flushes the buffered text into the stream and rewinds it. Without the rewind, the
        ' browser would start reading at the end and get nothing.
        tw.Flush()
        msBuilder.Seek(0, SeekOrigin.Begin)
        Return msBuilder

    End Function

    Private Sub GenerateMRU()
        Try

            ' Needs the loaded page to contain elements with the ids Title and mruBody. If either
            ' is missing, the exception is shown in a message box.
            Dim doc As HtmlDocument = wbStartUp.Document

            doc.GetElementById("Title").InnerText = "Recently Used Documents"
            doc.GetElementById("mruBody").InnerHtml = ""
            doc.GetElementById("mruBody").InnerHtml = m_MRU.getMRUStartPageString

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub wbStartUp_DocumentCompleted(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles wbStartUp.DocumentCompleted

        ' The first time the start page finishes loading, the online-updates object is created.
        ' Every later load only refreshes the update text.
        If Not m_boolStartupUpdateChecked Then
            Dim strMode As String = ""
            ' The mode is "API" when the control was opened through the API, and an empty string
            ' otherwise.
            If m_enumOpenMode = OpeningMode.API Then
                strMode = "API"
            End If
            m_objOnlineUpdates = New QuadeLix.clsQUAVOVEXOnlineUpdates(True, "NorroVio", strMode)
            m_boolStartupUpdateChecked = True
        Else
            StampUpdatesText()
        End If

    End Sub

    Public Sub WB_OFSOpenLaunch(ByVal uniqueId As String)

        'OK we've got Mru ID so what's the file?
        Dim strFilename As String = m_MRU.GetFileNameByLocation(CInt(uniqueId))

        OpenFile(strFilename)

    End Sub

    Public Sub WB_OpenDoc()

        mnuFileOpen.PerformClick()

    End Sub

    Public Sub WB_OpenHelp()
        ViewHelp()
    End Sub

    Private Sub OFSOpen(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' Reads the MRUid attribute of the OFSMRU element. A value of "none" or one that is not an
        ' integer opens nothing.
        Dim mruid As String = Me.wbStartUp.Document.GetElementById("OFSMRU").GetAttribute("MRUid")
        Dim iOut As Integer
        If mruid <> "none" Then
            If Integer.TryParse(mruid, iOut) Then
                'OK we've got Mru ID so what's the file?
                Dim strFilename As String = m_MRU.GetFileNameByLocation(iOut)

                OpenFile(strFilename)
            End If
        End If

    End Sub

    Private Sub OFSOpenDoc(ByVal sender As System.Object, ByVal e As System.EventArgs)

        mnuFileOpen.PerformClick()

    End Sub

    Private Sub OFSHelp(ByVal sender As System.Object, ByVal e As System.EventArgs)

        mnuHelpContents.PerformClick()

    End Sub


    ''' <summary>
    ''' Spots the browser's built-in error page by its leading text and replaces it with the
    ''' GuidanceNotAvailable resource.
    ''' </summary>
    Private Sub wbGuidance_DocumentCompleted(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles wbGuidance.DocumentCompleted
        Try
            ' Checks the ready state and checks that the body text is not Nothing before testing
            ' the prefix. Any remaining error, such as during shutdown, is ignored.
            If wbGuidance.ReadyState = WebBrowserReadyState.Complete AndAlso _
                wbGuidance.Document.Body.InnerText IsNot Nothing AndAlso _
                wbGuidance.Document.Body.InnerText.StartsWith(" This program cannot display the webpage") Then
                Dim ms As New MemoryStream(System.Text.Encoding.Default.GetBytes(My.Resources.GuidanceNotAvailable))
                wbGuidance.DocumentStream = ms
            End If

        Catch ex As Exception
            'some error when no cleanly closed - do nothing
        End Try
    End Sub

    Private Sub wbManuf_DocumentCompleted(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles wbManuf.DocumentCompleted
        Try
            ' Unlike the guidance handler, there is no ready-state check here. A missing body
            ' raises an exception, which is swallowed.
            If wbManuf.Document.Body.InnerText.StartsWith(" This program cannot display the webpage") Then
                Dim sMsg As String = CONST_HTML_STARTDIV + "<p> Sorry, there has been a problem loading this document. To view Contoso Manufacturer information you must be connected to the Internet.</p>"
                Dim ms As New MemoryStream(System.Text.Encoding.Default.GetBytes(sMsg))
                wbManuf.DocumentStream = ms
            End If
        Catch ex As Exception
            'some error when no cleanly closed - do nothing
        End Try
    End Sub

    ''' <summary>
    ''' Selecting fires before the change takes effect, so the incoming e.TabPage is used rather
    ''' than SelectedTab.
    ''' </summary>
    Private Sub tcGuMa_Selecting(ByVal sender As Object, ByVal e As System.Windows.Forms.TabControlCancelEventArgs) Handles tcGuMa.Selecting
        If tcGuMa.TabCount <> 0 Then
            SelectedTabDetails(e.TabPage.Name)
        End If

    End Sub

    Private Sub tcMain_Selecting(ByVal sender As Object, ByVal e As System.Windows.Forms.TabControlCancelEventArgs) Handles tcMain.Selecting

        ' Main tab pages go through the same routine. Only the three known page names have any
        ' effect.
        SelectedTabDetails(e.TabPage.Name)

    End Sub

    '----------------------------------------------------
    ' Guidance Utility Functions
    '----------------------------------------------------

    Private Function ReturnClauseInformationFromSelectedNode() As String

        ' Returns an empty string when nothing is selected. Otherwise it returns the annotation
        ' display title from the node's clsNodeTag.
        Dim strSectionRef As String = ""

        If tvFilePreview.SelectedNode Is Nothing Then
            Return strSectionRef
        Else
            Return CType(tvFilePreview.SelectedNode.Tag, clsNodeTag).Annotation.DisplayTitle
        End If

    End Function

    Private Sub CheckIsAnnotationPossible()

        ' Only childless spec-clause, schedule-construction and schedule-prelim nodes qualify.
        ' This is a narrower set than the one tvFilePreview_AfterSelect enables.
        If g_bDisableAnnotationButton = False Then
            If tvFilePreview.SelectedNode IsNot Nothing Then

                Dim nodeTag As clsNodeTag = CType(tvFilePreview.SelectedNode.Tag, clsNodeTag)

                If tvFilePreview.SelectedNode.Nodes.Count = 0 Then
                    Select Case nodeTag.NodeType

                        Case clsNodeTag.NodeTypes.SpecClause, clsNodeTag.NodeTypes.SchedConstruction, clsNodeTag.NodeTypes.SchedPrelimClause
                            btnCopy.Enabled = True
                            tsbCopy.Enabled = True
                    End Select
                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Sets only the toolbar and menu check marks, leaving the Find buttons untouched.
    ''' </summary>
    Private Sub SetButtonsForGuidanceTab()

        tsbClause.Checked = False
        tsbGuidance.Checked = True
        tsbManuf.Checked = False

        mnuToolsClause.Checked = False
        mnuToolsGuidance.Checked = True
        mnuToolsManuf.Checked = False

    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' disposedValue makes sure the managed cleanup runs once. The base Dispose is still called
        ' on every call.
        If Not Me.disposedValue Then
            If disposing Then
                ' The document is closed before the tree is disposed, and the field is cleared so
                ' the tree can be collected.
                tvFilePreview.CloseDoc()
                tvFilePreview.Dispose()
                tvFilePreview = Nothing
                If components IsNot Nothing Then components.Dispose()
                ' Forces a full collection so that the closed document's memory is released at
                ' once.
                GC.Collect()
            End If
        End If
        Me.disposedValue = True
        MyBase.Dispose(disposing)
    End Sub


    Private Sub tvFilePreview_progressBarUpdate(ByVal intCurrent As Integer, ByVal intTotal As Integer) Handles tvFilePreview.progressBarUpdate

        ' A (0, 0) report hides the bar. For other reports, Maximum is set before Value so that a
        ' value within the new total is accepted.
        If intTotal = 0 And intCurrent = 0 Then
            ProgressBar1.Visible = False
        Else
            ProgressBar1.Visible = True
            ProgressBar1.Maximum = intTotal
            ProgressBar1.Value = intCurrent
        End If

        ' Pumps pending messages so that the bar repaints during long tree operations. Other
        ' queued input is handled here too.
        Application.DoEvents()
    End Sub

    Public Sub ResetTanFileDate()

        ' Stores the current date and time as tanDate and saves the settings.
        My.Settings.tanDate = Now()
        My.Settings.Save()

    End Sub

    Private Sub mnuToolsHideExcluded_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolsHideExcluded.Click

        ' The menu's check state is saved. The tree is rebuilt only while the start page browser
        ' is hidden.
        My.Settings.boolHideExcludedClauses = mnuToolsHideExcluded.Checked
        My.Settings.Save()
        If Not Me.wbStartUp.Visible Then
            tvFilePreview.PopulateTreeNodes()
        End If

    End Sub

    Private Sub tsCFQuery_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tsCFQuery.KeyDown
        ' Enter acts like Next, but only when there are results.
        If e.KeyCode = Keys.Enter AndAlso m_listResults.Count > 0 Then
            tsCFNext_Click(sender, e)
        End If
    End Sub

    Private Sub wbGuidance_CanGoForwardChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles wbGuidance.CanGoForwardChanged

        ' The toolbar forward button follows the browser's own history state. The three handlers
        ' below do the same for the other buttons.
        If wbGuidance.CanGoForward = True Then
            tsbGoForwardGuidance.Enabled = True

        Else
            tsbGoForwardGuidance.Enabled = False

        End If

    End Sub

    Private Sub wbGuidance_CanGoBackChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles wbGuidance.CanGoBackChanged

        If wbGuidance.CanGoBack = True Then
            tsbGoBackGuidance.Enabled = True
        Else
            tsbGoBackGuidance.Enabled = False
        End If

    End Sub

    Private Sub wbManuf_CanGoForwardChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles wbManuf.CanGoForwardChanged

        If wbManuf.CanGoForward = True Then
            tsbGoForwardManuf.Enabled = True
        Else
            tsbGoForwardManuf.Enabled = False
        End If

    End Sub

    Private Sub wbManuf_CanGoBackChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles wbManuf.CanGoBackChanged

        If wbManuf.CanGoBack = True Then
            tsbGoBackManuf.Enabled = True
        Else
            tsbGoBackManuf.Enabled = False
        End If

    End Sub

    Private Sub goBack(ByVal browser As WebBrowser)

        ' Checks the history first, so a click with no history does nothing.
        If browser.CanGoBack = True Then
            browser.GoBack()
        End If

    End Sub

    Private Sub goForward(ByVal browser As WebBrowser)

        If browser.CanGoForward = True Then
            browser.GoForward()
        End If

    End Sub

    Private Sub ShowGuidanceHomePage()


        ' GetGuidanceURL(True) returns the guidance home page rather than a node-specific page.
        Dim strGuid As String = tvFilePreview.GetGuidanceURL(True)
        wbGuidance.Navigate(strGuid)


    End Sub

    Private Sub ShowManufHomePage()

        Dim strManuf As String

        strManuf = tvFilePreview.GetManufURL(True)

        wbManuf.Navigate(strManuf)

    End Sub

    ''' <summary>
    ''' Unlike the tpGuidance branch, this runs no licence or network check. An empty URL shows the
    ''' GuidanceNotAvailable resource and sets m_strGUID_URL to "no".
    ''' </summary>
    Private Sub SyncGuidance()

        Dim url As String = tvFilePreview.GetGuidanceURL(False)
        If url <> "" Then
            m_strGUID_URL = url
            wbGuidance.Navigate(m_strGUID_URL)
        Else
            Dim ms As New MemoryStream(System.Text.Encoding.Default.GetBytes(My.Resources.GuidanceNotAvailable))
            wbGuidance.DocumentStream = ms
            m_strGUID_URL = "no"

        End If

    End Sub

    Private Sub SyncManuf()

        ' Same steps as the tpManuf branch of SelectedTabDetails, without updating the toggles.
        Dim url As String = tvFilePreview.GetManufURL(False)
        If url <> "" Then
            m_strManuf_URL = url
            wbManuf.Navigate(m_strManuf_URL)
        Else
            wbManuf.Navigate(tvFilePreview.GetManufURL(True))
            m_strManuf_URL = "no"
        End If

    End Sub

    Private Sub tsbGoBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbGoBackGuidance.Click

        ' Each toolbar handler below passes its own browser to the shared helpers.
        goBack(wbGuidance)

    End Sub

    Private Sub tsbGoForward_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbGoForwardGuidance.Click

        goForward(wbGuidance)

    End Sub

    Private Sub tsbGoHome_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbGoHomeGuidance.Click

        ShowGuidanceHomePage()

    End Sub

    Private Sub tsbSyncGuidance_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbSyncGuidance.Click

        SyncGuidance()

    End Sub

    Private Sub tsbGoBackManuf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbGoBackManuf.Click

        goBack(wbManuf)

    End Sub

    Private Sub tsbGoForwardManuf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbGoForwardManuf.Click

        goForward(wbManuf)

    End Sub

    Private Sub tsbGoHomeManuf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbGoHomeManuf.Click

        ShowManufHomePage()

    End Sub

    Private Sub tsbSyncManuf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbSyncManuf.Click

        SyncManuf()

    End Sub

End Class
