' Builds a browsable outline of a loaded document in two caller-owned Windows Forms controls: a
' tree view and a list view that mirrors selected tree nodes. DisplayDocumentSummary clears both
' controls and picks a builder by file type. Each builder reads the document's summary XML, sets
' the title and tags every node with a clsNodeTag. Specifier worksections start with a placeholder
' child, and BeforeExpand swaps it for clauses loaded from the specification the first time the
' node opens. Tree and list selections follow each other through AfterSelect and
' SelectedIndexChanged, and tree events are raised again to the owner with the node's tag.
' DisplayDocumentSummary must run before the expand and collapse handlers, since they read
' m_objDocument.
Option Strict On
Option Explicit On
<System.Runtime.InteropServices.ComVisible(False)> Public Class clsDocumentSummaryView
    Implements IDisposable

    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below attach to whatever control is assigned
    ''' here; this class never creates or disposes the controls.
    ''' </summary>
    Private WithEvents m_objTreeView As System.Windows.Forms.TreeView
    Private WithEvents m_objListView As System.Windows.Forms.ListView

    ''' <summary>
    ''' Only stores the two controls; nothing is shown until DisplayDocumentSummary is called.
    ''' </summary>
    Public Sub New(ByRef objTreeview As System.Windows.Forms.TreeView, ByVal objListView As System.Windows.Forms.ListView)
        m_objTreeView = objTreeview
        m_objListView = objListView
    End Sub


#Region " Events "

    ''' <summary>
    ''' Each tree event is raised with the selected node's clsNodeTag, so listeners need not cast
    ''' TreeNode.Tag themselves.
    ''' </summary>
    Friend Shadows Event TreeViewDoubleClick(ByVal sender As Object, ByVal e As System.EventArgs, ByVal objNodeTag As clsNodeTag)
    Friend Shadows Event TreeViewBeforeSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs, ByVal objNodeTag As clsNodeTag)
    Friend Shadows Event TreeViewAfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs, ByVal objNodeTag As clsNodeTag)
    Friend Shadows Event TreeViewPopulating(ByVal sender As Object)
    Friend Shadows Event TreeViewFinishedPopulating(ByVal sender As Object)

#End Region

#Region " Variables "

    ''' <summary>
    ''' Set on every DisplayDocumentSummary call and read later by the builders, the expand and
    ''' collapse handlers and DisplayClauseList.
    ''' </summary>
    Private m_objDocument As clsQUAVOVEXDocument
    ''' <summary>
    ''' Stays empty when no builder sets it, as for Unknown, RecognisedOther and AssistantNBS
    ''' documents.
    ''' </summary>
    Private m_strDocumentTitle As String

#End Region

    ''' <summary>
    ''' Empties both controls but keeps m_objDocument and the title from the last
    ''' DisplayDocumentSummary call.
    ''' </summary>
    Public Sub ResetSummaryView()
        m_objTreeView.Nodes.Clear()
        m_objListView.Items.Clear()
    End Sub

    Public Sub DisplayDocumentSummary(ByVal objDocument As clsQUAVOVEXDocument)
        'Reset the document and treeview
        m_objDocument = objDocument
        ' Cleared first, so a file type with no builder reports an empty title instead of the
        ' previous document's title.
        m_strDocumentTitle = ""
        ' Redraw is suspended while many nodes are added, and the Finally block ends the update
        ' even if a builder throws.
        m_objTreeView.BeginUpdate()
        Try
        m_objTreeView.Nodes.Clear()
        m_objListView.BeginUpdate()
        m_objListView.Items.Clear()

        'Now populate the treeview depending on the type of document
        Select Case objDocument.FileType
            Case clsQUAVOVEXDocument.FileTypes.SchedulerPrelims
                DisplaySchedulerPrelimsDocumentSummary()
            Case clsQUAVOVEXDocument.FileTypes.SchedulerSchedule
                DisplaySchedulerDocumentSummary()
            Case clsQUAVOVEXDocument.FileTypes.SpecifierPrelims, clsQUAVOVEXDocument.FileTypes.SpecifierSpec, clsQUAVOVEXDocument.FileTypes.SpecifierStdPrelims, clsQUAVOVEXDocument.FileTypes.SpecifierStdSpec
                DisplaySpecifierDocumentSummary()
            Case clsQUAVOVEXDocument.FileTypes.AssistantNBS
                DisplayAssistantDocumentSummary()
            Case clsQUAVOVEXDocument.FileTypes.JobData
                DisplayJobDataSummary()
            Case clsQUAVOVEXDocument.FileTypes.Unknown
            Case clsQUAVOVEXDocument.FileTypes.RecognisedOther
        End Select
        Finally
            m_objTreeView.EndUpdate()
            m_objListView.EndUpdate()
        End Try
    End Sub

    ''' <summary>
    ''' Only meaningful after DisplayDocumentSummary has run for the current document.
    ''' </summary>
    Public ReadOnly Property DocumentTitle() As String
        Get
            Return m_strDocumentTitle
        End Get
    End Property

    ''' <summary>
    ''' The two controls take turns filling the same area: one is hidden while the other is docked
    ''' to fill.
    ''' </summary>
    Public Sub DisplayTreeView()
        m_objListView.Visible = False
        m_objTreeView.Visible = True
        m_objTreeView.Dock = System.Windows.Forms.DockStyle.Fill
        ' Focus is moved only when a node is selected, so the keyboard lands on a visible
        ' selection.
        If Not m_objTreeView.SelectedNode Is Nothing Then
            m_objTreeView.Focus()
        End If
    End Sub

    Public Sub DisplayListView()
        m_objTreeView.Visible = False
        m_objListView.Visible = True
        m_objListView.Dock = System.Windows.Forms.DockStyle.Fill
        ' Scrolls to and focuses the selection only when exactly one item is selected.
        If m_objListView.SelectedItems.Count = 1 Then
            m_objListView.SelectedItems(0).EnsureVisible()
            m_objListView.Focus()

        End If
    End Sub

    ''' <summary>
    ''' Uses the root's title, hasCoverSheet and customCoverSheetPath attributes, plus every Group
    ''' element at any depth and each Group's WS children.
    ''' </summary>
    Private Sub DisplaySpecifierDocumentSummary()
        'Create the document summary xml
        Dim xmlSummary As System.Xml.XmlDocument
        xmlSummary = m_objDocument.GetSummaryXml()
        ' A missing summary shows a warning and leaves the tree, the list and the title empty.
        If xmlSummary Is Nothing Then
            System.Windows.Forms.MessageBox.Show("Error retrieving document summary XML.", System.Windows.Forms.Application.ProductName, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning)
            Exit Sub
        End If

        'Now get the title from the XML
        m_strDocumentTitle = xmlSummary.DocumentElement.GetAttribute("title")

        Dim tnTitle As System.Windows.Forms.TreeNode = Nothing
        ' The cover sheet node is added only when the attribute is exactly "1".
        If xmlSummary.DocumentElement.GetAttribute("hasCoverSheet") = "1" Then
            tnTitle = m_objTreeView.Nodes.Add("Title Page")
            tnTitle.ImageIndex = ImageIndexes.TitlePage
            tnTitle.SelectedImageIndex = tnTitle.ImageIndex
            If xmlSummary.DocumentElement.HasAttribute("customCoverSheetPath") = False Then
                tnTitle.Tag = New clsNodeTag(clsNodeTag.NodeTypes.SpecTitlePage)
            Else
                ' When a custom cover sheet exists, its path goes into the tag's fourth
                ' constructor argument.
                tnTitle.Tag = New clsNodeTag(clsNodeTag.NodeTypes.SpecTitlePage, , , xmlSummary.DocumentElement.GetAttribute("customCoverSheetPath"))
            End If
            ' The title page is the first item mirrored into the list view.
            AddNodeToListView(tnTitle)
        End If

        Dim xmlNode As System.Xml.XmlElement, strGroupText As String
        Dim tnGroup As System.Windows.Forms.TreeNode
        'Now add the Groups to the treeview
        For Each xmlNode In xmlSummary.SelectNodes("//Group")
            'The Schedule groups are no longer shown in specifier Prelims
            Dim strGroupKey As String = xmlNode.GetAttribute("key")
            ' For specifier prelims the group key is cut to its last character (key "P3" becomes
            ' "3"), and the group shows its title alone. The cut key is also used as the prefix of
            ' its worksections below, so the key must not be empty or Substring throws.
            If m_objDocument.FileType = clsQUAVOVEXDocument.FileTypes.SpecifierPrelims Then
                strGroupKey = strGroupKey.Substring(strGroupKey.Length - 1)
                strGroupText = String.Format("{0}", xmlNode.GetAttribute("title"))
            Else
                If xmlNode.GetAttribute("isScheduleGroup") = "1" Then
                    ' Schedule groups show only the key's first character, so key "B2" with title
                    ' "Doors" reads "B Doors"; other groups show the whole key.
                    strGroupText = String.Format("{0} {1}", strGroupKey.Substring(0, 1), xmlNode.GetAttribute("title"))
                Else
                    strGroupText = String.Format("{0} {1}", strGroupKey, xmlNode.GetAttribute("title"))
                End If
            End If
            tnGroup = m_objTreeView.Nodes.Add(strGroupText)
            ' Schedule groups get a fixed folder image; other groups get a pie image reflecting
            ' fractcomplete and signedoff.
            If xmlNode.GetAttribute("isScheduleGroup") = "1" Then
                tnGroup.ImageIndex = ImageIndexes.EsQuavovexSchedOpenFolder
                tnGroup.SelectedImageIndex = tnGroup.ImageIndex
                tnGroup.Tag = New clsNodeTag(clsNodeTag.NodeTypes.SpecSchedGroup, , xmlNode)
            Else
                ' signedoff is converted here, outside GetSpecifierPieImage's Try, so it must hold
                ' an integer; only fractcomplete parsing falls back inside the helper.
                tnGroup.ImageIndex = GetSpecifierPieImage(xmlNode.GetAttribute("fractcomplete"), CInt(xmlNode.GetAttribute("signedoff")))
                tnGroup.SelectedImageIndex = tnGroup.ImageIndex
                tnGroup.Tag = New clsNodeTag(clsNodeTag.NodeTypes.SpecGroup, , xmlNode)
            End If

            'Worksections
            Dim xmlWorksection As System.Xml.XmlElement, strWorksection As String, tnWorksection As System.Windows.Forms.TreeNode
            ' The relative XPath selects only the direct WS children of this group.
            For Each xmlWorksection In xmlNode.SelectNodes("WS")
                ' Excel tables are given no placeholder child, so they never show an expand button
                ' or load clauses.
                If xmlWorksection.GetAttribute("isExcelTable") = "1" Then
                    'Excel Table
                    strWorksection = String.Format("{0}", xmlWorksection.GetAttribute("title"))
                    tnWorksection = tnGroup.Nodes.Add(strWorksection)
                    tnWorksection.ImageIndex = ImageIndexes.EsQuavovexSchedFolder
                    tnWorksection.SelectedImageIndex = tnWorksection.ImageIndex
                    tnWorksection.Tag = New clsNodeTag(clsNodeTag.NodeTypes.SpecSched, DirectCast(tnGroup.Tag, clsNodeTag), xmlWorksection)
                Else
                    'Worksection
                    strWorksection = String.Format("{0}{1} {2}", strGroupKey, xmlWorksection.GetAttribute("key"), xmlWorksection.GetAttribute("title"))
                    ' Worksection text is group key, worksection key and title, so group "F", key
                    ' "10" and title "Walls" give "F10 Walls"; the same text is passed into the
                    ' tag.
                    tnWorksection = tnGroup.Nodes.Add(strWorksection)
                    ' The small pie variant is used for worksections, and the expand variant for
                    ' groups.
                    tnWorksection.ImageIndex = GetSpecifierPieImage(xmlWorksection.GetAttribute("fractcomplete"), CInt(xmlWorksection.GetAttribute("signedoff")), True)
                    tnWorksection.SelectedImageIndex = tnWorksection.ImageIndex
                    tnWorksection.Tag = New clsNodeTag(clsNodeTag.NodeTypes.SpecWorksection, DirectCast(tnGroup.Tag, clsNodeTag), xmlWorksection, strWorksection)
                    'Add a dummy clause
                    Dim tnClause As System.Windows.Forms.TreeNode = tnWorksection.Nodes.Add("dummy")
                    ' The placeholder gives the node an expand button. BeforeExpand finds it by
                    ' its SpecClauseDummy tag and its "dummy" text, then replaces it with real
                    ' clauses.
                    tnClause.ImageIndex = ImageIndexes.Blank
                    tnClause.SelectedImageIndex = tnClause.ImageIndex
                    tnClause.Tag = New clsNodeTag(clsNodeTag.NodeTypes.SpecClauseDummy, DirectCast(tnWorksection.Tag, clsNodeTag))
                End If
                ' Both worksections and Excel tables go into the list view; group nodes do not.
                AddNodeToListView(tnWorksection)
            Next
            ' Groups are opened so their worksections are visible; worksections stay closed until
            ' clauses are loaded.
            tnGroup.Expand()
        Next

    End Sub

    ''' <summary>
    ''' When signed off, always gives the full pink image. Otherwise the fraction is scaled to
    ''' eighths and rounded by CInt: 0.3 gives 2.4, which rounds to 2, so the result is pink0 plus
    ''' 2. Text that cannot be parsed as a number falls through to the Catch and gives the empty
    ''' pie.
    ''' </summary>
    Private Shared Function GetSpecifierPieImage(ByVal strFractComplete As String, ByVal intSignedOff As Integer, Optional ByVal bSmallImage As Boolean = False) As Integer
        Try
            Dim dbFractComplete As Double = System.Convert.ToDouble(strFractComplete)
            If intSignedOff = 1 Then
                If bSmallImage Then
                    Return System.Convert.ToInt32(clsNodeTag.NodeImageIndices.pink100)
                Else
                    Return System.Convert.ToInt32(clsNodeTag.NodeImageIndices.expand_pink100)
                End If
            Else
                Dim intPieIndex As Integer = CInt((dbFractComplete * 8))
                ' A fraction such as 0.95 gives 7.6, which rounds to 8; it is capped at pink875 so
                ' only a fraction of 1 or more shows a full pie.
                If intPieIndex = 8 And dbFractComplete < 1 Then
                    If bSmallImage Then
                        Return System.Convert.ToInt32(clsNodeTag.NodeImageIndices.pink875)
                    Else
                        Return System.Convert.ToInt32(clsNodeTag.NodeImageIndices.expand_pink875)
                    End If
                ElseIf (bSmallImage) Then
                    Return System.Convert.ToInt32(clsNodeTag.NodeImageIndices.pink0) + intPieIndex
                Else
                    Return System.Convert.ToInt32(clsNodeTag.NodeImageIndices.expand_pink0) + intPieIndex
                End If
            End If
        Catch excError As System.Exception
            If bSmallImage Then
                Return System.Convert.ToInt32(clsNodeTag.NodeImageIndices.pink0)
            Else
                Return System.Convert.ToInt32(clsNodeTag.NodeImageIndices.expand_pink0)
            End If
        End Try
    End Function

    ''' <summary>
    ''' Maps "10", "20" and "30" to their own icons; any other status, including an empty one, gets
    ''' the same icon as "20".
    ''' </summary>
    Private Shared Function GetSpecifierClauseStatusImage(ByVal strStatus As String) As Integer
        Select Case strStatus
            Case "10"
                Return System.Convert.ToInt32(clsNodeTag.NodeImageIndices.spectype_clauseNC)
            Case "20"
                Return System.Convert.ToInt32(clsNodeTag.NodeImageIndices.spectype_clauseNCP)
            Case "30"
                Return System.Convert.ToInt32(clsNodeTag.NodeImageIndices.spectype_clauseNCP_NC)
            Case Else
                Return System.Convert.ToInt32(clsNodeTag.NodeImageIndices.spectype_clauseNCP)
        End Select
    End Function

    ''' <summary>
    ''' Finds the worksection in the document's specification by its group key and its own key,
    ''' taken from the tags' XML attributes. It then loads the worksection's print XML and adds one
    ''' SpecClause node per Clause.
    ''' </summary>
    Private Sub DisplayClauseList(ByVal objWorksectionNode As System.Windows.Forms.TreeNode, ByVal objNodeTag As clsNodeTag)

        'Clear the node collection
        Try
            Dim xmlSection As New System.Xml.XmlDocument
            ' Uses the parent group tag's own "key" attribute, not the shortened key shown for
            ' prelims.
            Dim strGroupKey As String = CStr(objNodeTag.ParentNodeTag.XmlAttributes.Item("key"))
            Dim strWSKey As String = CStr(objNodeTag.XmlAttributes.Item("key"))
            Dim wsWS As SpecData2.Worksection = DirectCast(DirectCast(DirectCast(m_objDocument.Specification, SpecData2.ISpecification).Groups.Item(strGroupKey), SpecData2.IGroup).Worksections.Item(strWSKey), SpecData2.Worksection)
            xmlSection.LoadXml(wsWS.GetPrintXML(True, True, True))
            ' The placeholder is removed only after the lookup and XML load succeed. If either
            ' fails, the Catch leaves "dummy" in place and BeforeExpand then cancels the
            ' expansion.
            objWorksectionNode.Nodes.Clear()

            Dim xmlClause As System.Xml.XmlElement
            For Each xmlClause In xmlSection.SelectNodes("//Section/Clauses/Clause")
                ' Number "110", suffix "A" and title "Bricks" give the node text "110A Bricks".
                Dim strClause As String = String.Format("{0}{1} {2}", xmlClause.GetAttribute("Number"), xmlClause.GetAttribute("Suffix"), xmlClause.GetAttribute("Title"))
                ' The identifier is the worksection key, a backslash, then the clause text; it is
                ' passed as the tag's fourth argument, with no XML element.
                Dim strClauseIdentifier As String = String.Format("{0}\{1}", wsWS.Key, strClause)
                Dim tnClause As System.Windows.Forms.TreeNode = objWorksectionNode.Nodes.Add(strClause)
                tnClause.ImageIndex = GetSpecifierClauseStatusImage(xmlClause.GetAttribute("Status"))
                tnClause.SelectedImageIndex = tnClause.ImageIndex
                tnClause.Tag = New clsNodeTag(clsNodeTag.NodeTypes.SpecClause, DirectCast(objWorksectionNode.Tag, clsNodeTag), , strClauseIdentifier)
            Next

        Catch excError As System.Exception
        End Try
    End Sub

    ''' <summary>
    ''' The title comes from the file name without folder or extension, so "Block A.xml" gives
    ''' "Block A". Only top-level Heading elements under Root/Outline are read here; nested ones are
    ''' added recursively.
    ''' </summary>
    Private Sub DisplaySchedulerDocumentSummary()
        Dim xmlSummary As System.Xml.XmlDocument
        xmlSummary = m_objDocument.GetSummaryXml()
        If xmlSummary Is Nothing = False Then
            'Set the document title
            m_strDocumentTitle = System.IO.Path.GetFileNameWithoutExtension(m_objDocument.FileName)
            Dim xmlSectionHeadings As System.Xml.XmlNodeList = xmlSummary.SelectNodes("/Root/Outline/Heading")
            Dim xmlHeadingElement As System.Xml.XmlElement
            For Each xmlHeadingElement In xmlSectionHeadings
                AddHeadingToTree(xmlHeadingElement, Nothing)
            Next
            m_objTreeView.ExpandAll()
            ' Selection is not changed; the first root node is only scrolled into view.
            If m_objTreeView.Nodes.Count > 0 Then
                'Make sure the first section heading node is visible
                m_objTreeView.Nodes(0).EnsureVisible()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Root headings are tagged SchedHeading and nested ones SchedSubHeading; neither tag gets a
    ''' parent tag.
    ''' </summary>
    Private Sub AddHeadingToTree(ByVal objHeadingElement As System.Xml.XmlElement, ByVal objParentNode As System.Windows.Forms.TreeNode)
        Dim strText As String = String.Format("{0} {1}", objHeadingElement.GetAttribute("Code"), objHeadingElement.GetAttribute("Title"))
        Dim tnHeading As System.Windows.Forms.TreeNode
        If objParentNode Is Nothing Then
            tnHeading = m_objTreeView.Nodes.Add(strText)
            tnHeading.Tag = New clsNodeTag(clsNodeTag.NodeTypes.SchedHeading, Nothing, objHeadingElement)
        Else
            tnHeading = objParentNode.Nodes.Add(strText)
            tnHeading.Tag = New clsNodeTag(clsNodeTag.NodeTypes.SchedSubHeading, Nothing, objHeadingElement)
        End If
        ' HasChildNodes counts any XML child, including text, so the folder image reflects the XML
        ' content rather than the tree nodes added below.
        If objHeadingElement.HasChildNodes Then
            tnHeading.ImageIndex = ImageIndexes.SchedFolderOpen
            tnHeading.SelectedImageIndex = tnHeading.ImageIndex
        Else
            tnHeading.ImageIndex = ImageIndexes.SchedFolderNoChildren
            tnHeading.SelectedImageIndex = tnHeading.ImageIndex
        End If
        'Now add any sub-headings and/or constructions, sections of work, 
        Dim objChildNode As System.Xml.XmlElement
        ' Only element children are visited, in document order; elements other than Heading and
        ' Construction add nothing.
        For Each objChildNode In objHeadingElement.SelectNodes("child::*")
            Select Case objChildNode.Name
                Case "Heading"
                    AddHeadingToTree(objChildNode, tnHeading)
                Case "Construction"
                    'Add the Sections of Work for the construction
                    Dim strConstnNode As String = String.Format("{0} {1}", objChildNode.GetAttribute("Number").Trim, objChildNode.GetAttribute("Title").Trim)
                    ' Construction text is the trimmed Number and Title; constructions get no
                    ' children, so they cannot be expanded.
                    Dim tnConstn As System.Windows.Forms.TreeNode = tnHeading.Nodes.Add(strConstnNode)
                    tnConstn.ImageIndex = ImageIndexes.ConstructionSmall
                    tnConstn.SelectedImageIndex = tnConstn.ImageIndex
                    tnConstn.Tag = New clsNodeTag(clsNodeTag.NodeTypes.SchedConstruction, Nothing, objChildNode)
            End Select
        Next

    End Sub

    ''' <summary>
    ''' Builds one root node labelled with the root's contract attribute. Every SectionHeading at
    ''' any depth becomes a direct child of that root, giving a flat list.
    ''' </summary>
    Private Sub DisplaySchedulerPrelimsDocumentSummary()
        Dim xmlSummary As System.Xml.XmlDocument
        xmlSummary = m_objDocument.GetSummaryXml()
        If xmlSummary Is Nothing = False Then
            'Set the document title
            m_strDocumentTitle = System.IO.Path.GetFileNameWithoutExtension(m_objDocument.FileName)

            Dim tnContract As System.Windows.Forms.TreeNode = m_objTreeView.Nodes.Add(xmlSummary.DocumentElement.GetAttribute("contract"))
            tnContract.ImageIndex = ImageIndexes.SchedPrelimFolderOpen
            tnContract.SelectedImageIndex = tnContract.ImageIndex
            tnContract.Tag = New clsNodeTag(clsNodeTag.NodeTypes.SchedPrelimContract, , xmlSummary.DocumentElement)

            'Now loop around all the prelims section headings and add child notes
            Dim xmlSectionHeadings As System.Xml.XmlNodeList = xmlSummary.SelectNodes("//SectionHeading")
            Dim xmlElement As System.Xml.XmlElement
            For Each xmlElement In xmlSectionHeadings
                Dim strSelcode As String = String.Format("{0} {1}", xmlElement.GetAttribute("key").Trim, xmlElement.GetAttribute("title").Trim)
                Dim tnSection As System.Windows.Forms.TreeNode = tnContract.Nodes.Add(strSelcode)
                tnSection.ImageIndex = ImageIndexes.SchedPrelimFolderClose
                tnSection.SelectedImageIndex = tnSection.ImageIndex
                ' Section headings reuse the SchedHeading node type used by schedule documents.
                tnSection.Tag = New clsNodeTag(clsNodeTag.NodeTypes.SchedHeading, , xmlElement)
            Next
            m_objTreeView.ExpandAll()
            If m_objTreeView.Nodes.Count > 0 Then
                'Make sure the first contract node is visible
                m_objTreeView.Nodes(0).EnsureVisible()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Six fixed link nodes need no XML; each tag's fourth argument holds the string that names the
    ''' link target. None are added to the list view.
    ''' </summary>
    Private Sub DisplayJobDataSummary()
        m_strDocumentTitle = "Job Overview"
        Dim tnLink As System.Windows.Forms.TreeNode
        tnLink = m_objTreeView.Nodes.Add("Job Overview")
        tnLink.ImageIndex = ImageIndexes.CA_JobData
        tnLink.SelectedImageIndex = tnLink.ImageIndex
        tnLink.Tag = New clsNodeTag(clsNodeTag.NodeTypes.QUAVOVEXLink, Nothing, Nothing, "JobData")

        tnLink = m_objTreeView.Nodes.Add("Job Details")
        tnLink.ImageIndex = ImageIndexes.CA_JobData
        tnLink.SelectedImageIndex = tnLink.ImageIndex
        tnLink.Tag = New clsNodeTag(clsNodeTag.NodeTypes.QUAVOVEXLink, Nothing, Nothing, "JobDetails")

        tnLink = m_objTreeView.Nodes.Add("Team List")
        tnLink.ImageIndex = ImageIndexes.CA_JobData
        tnLink.SelectedImageIndex = tnLink.ImageIndex
        tnLink.Tag = New clsNodeTag(clsNodeTag.NodeTypes.QUAVOVEXLink, Nothing, Nothing, "TeamList")

        tnLink = m_objTreeView.Nodes.Add("Nominated Sub Contracts")
        tnLink.ImageIndex = ImageIndexes.CA_JobData
        tnLink.SelectedImageIndex = tnLink.ImageIndex
        tnLink.Tag = New clsNodeTag(clsNodeTag.NodeTypes.QUAVOVEXLink, Nothing, Nothing, "SubContracts")

        tnLink = m_objTreeView.Nodes.Add("Sectional Completion")
        tnLink.ImageIndex = ImageIndexes.CA_JobData
        tnLink.SelectedImageIndex = tnLink.ImageIndex
        tnLink.Tag = New clsNodeTag(clsNodeTag.NodeTypes.QUAVOVEXLink, Nothing, Nothing, "SecComp")


        tnLink = m_objTreeView.Nodes.Add("Forms")
        tnLink.ImageIndex = ImageIndexes.CA_JobData
        tnLink.SelectedImageIndex = tnLink.ImageIndex
        tnLink.Tag = New clsNodeTag(clsNodeTag.NodeTypes.QUAVOVEXLink, Nothing, Nothing, "Forms")

        m_objTreeView.ExpandAll()
    End Sub

    Private Sub DisplayAssistantDocumentSummary()
    End Sub

#Region " Treeview "

    ''' <summary>
    ''' Only scheduler documents swap folder images on collapse, and every collapsing node gets the
    ''' closed image whatever its node type; other document types keep their images.
    ''' </summary>
    Private Sub m_objTreeView_AfterCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles m_objTreeView.AfterCollapse
        Select Case m_objDocument.FileType
            Case clsQUAVOVEXDocument.FileTypes.SchedulerSchedule
                'Change the image index to the 'heading' image
                e.Node.ImageIndex = ImageIndexes.SchedFolderClose
                e.Node.SelectedImageIndex = e.Node.ImageIndex
                Exit Sub
            Case clsQUAVOVEXDocument.FileTypes.SchedulerPrelims
                e.Node.ImageIndex = ImageIndexes.SchedPrelimFolderClose
                e.Node.SelectedImageIndex = e.Node.ImageIndex
                Exit Sub
        End Select
    End Sub

    ''' <summary>
    ''' Mirror of AfterCollapse: scheduler nodes get the open folder image when expanded.
    ''' </summary>
    Private Sub m_objTreeView_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles m_objTreeView.AfterExpand
        Select Case m_objDocument.FileType
            Case clsQUAVOVEXDocument.FileTypes.SchedulerSchedule
                'Change the image index to the 'heading' image
                e.Node.ImageIndex = ImageIndexes.SchedFolderOpen
                e.Node.SelectedImageIndex = e.Node.ImageIndex
                Exit Sub
            Case clsQUAVOVEXDocument.FileTypes.SchedulerPrelims
                e.Node.ImageIndex = ImageIndexes.SchedPrelimFolderOpen
                e.Node.SelectedImageIndex = e.Node.ImageIndex
                Exit Sub
        End Select
    End Sub

    ''' <summary>
    ''' Raises the event first, then mirrors the selection into the list view. Exceptions from
    ''' listeners, or from a Tag that is not a clsNodeTag, are swallowed by the Catch.
    ''' </summary>
    Private Sub m_objTreeView_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles m_objTreeView.AfterSelect
        Try
            With m_objTreeView
                'Raise the click event
                If Not .SelectedNode Is Nothing AndAlso Not .SelectedNode.Tag Is Nothing Then
                    Dim objNodeTag As clsNodeTag = CType(.SelectedNode.Tag, clsNodeTag)
                    RaiseEvent TreeViewAfterSelect(sender, e, objNodeTag)
                    ' Selecting the list item fires SelectedIndexChanged, which sees the tree
                    ' already on that node and does not reselect it, so the two controls do not
                    ' loop.
                    SelectListItemWithTag(.SelectedNode)
                End If
            End With


        Catch excError As System.Exception
        End Try

    End Sub

    ''' <summary>
    ''' Clauses are loaded only on the first expansion, while the placeholder is still the first
    ''' child.
    ''' </summary>
    Private Sub m_objTreeView_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles m_objTreeView.BeforeExpand
        If Not e.Node Is Nothing AndAlso Not e.Node.Tag Is Nothing Then
            Dim objNodeTag As clsNodeTag = CType(e.Node.Tag, clsNodeTag)
            'Populate Clause list if appropriate
            If objNodeTag.NodeType = clsNodeTag.NodeTypes.SpecWorksection _
                    AndAlso e.Node.Nodes.Count > 0 _
                    AndAlso Not e.Node.Nodes(0).Tag Is Nothing _
                    AndAlso DirectCast(e.Node.Nodes(0).Tag, clsNodeTag).NodeType = clsNodeTag.NodeTypes.SpecClauseDummy Then
                m_objTreeView.BeginUpdate()
                DisplayClauseList(e.Node, objNodeTag)
                m_objTreeView.EndUpdate()
            End If
            ' Any node whose first child is still "dummy" is refused, which covers a clause load
            ' that failed and left the placeholder.
            If e.Node.Nodes.Count > 0 AndAlso e.Node.Nodes(0).Text = "dummy" Then
                e.Cancel = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' The tag passed is the node being left (the current SelectedNode), not e.Node. Because e is
    ''' passed through, a listener can set e.Cancel to keep the current selection.
    ''' </summary>
    Private Sub m_objTreeView_BeforeSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles m_objTreeView.BeforeSelect
        Dim objNodeTag As clsNodeTag
        With m_objTreeView
            'Raise the click event
            If Not .SelectedNode Is Nothing AndAlso Not .SelectedNode.Tag Is Nothing Then
                objNodeTag = CType(.SelectedNode.Tag, clsNodeTag)
                RaiseEvent TreeViewBeforeSelect(sender, e, objNodeTag)
            End If
        End With
    End Sub

    Private Sub m_objTreeView_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_objTreeView.DoubleClick
        Dim objNodeTag As clsNodeTag
        With m_objTreeView
            'Raise the click event
            If Not .SelectedNode Is Nothing AndAlso Not .SelectedNode.Tag Is Nothing Then
                objNodeTag = CType(.SelectedNode.Tag, clsNodeTag)
                ' Double-clicks on nodes whose type is 0 and on the prelims contract node are not
                ' passed on.
                If objNodeTag.NodeType <> 0 AndAlso objNodeTag.NodeType <> clsNodeTag.NodeTypes.SchedPrelimContract Then
                    RaiseEvent TreeViewDoubleClick(sender, e, objNodeTag)
                End If
            End If
        End With
    End Sub

#End Region


#Region " ListView "

    Private Sub AddNodeToListView(ByVal objTreeNode As System.Windows.Forms.TreeNode)
        ' Text and image are copied once, so later image changes on the tree node do not reach the
        ' list item. The Tag keeps the tree node for mapping back.
        Me.m_objListView.Items.Add(objTreeNode.Text, objTreeNode.ImageIndex).Tag = objTreeNode
    End Sub

    ''' <summary>
    ''' Matches by reference to the tree node. A node that was never mirrored, such as a group or
    ''' clause, leaves the list with no selection.
    ''' </summary>
    Private Sub SelectListItemWithTag(ByVal objTag As System.Windows.Forms.TreeNode)
        m_objListView.SelectedItems.Clear()
        Dim objListViewItem As System.Windows.Forms.ListViewItem
        For Each objListViewItem In m_objListView.Items
            If objListViewItem.Tag Is objTag AndAlso objListViewItem.Selected = False Then
                objListViewItem.Selected = True
                Exit For
            End If
        Next
    End Sub

    Private Sub m_objListView_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_objListView.SelectedIndexChanged
        ' Acts only on a single selection. The Clear in SelectListItemWithTag raises this with a
        ' count of 0, which does nothing.
        If m_objListView.SelectedItems.Count = 1 Then
            Dim tnSelected As System.Windows.Forms.TreeNode = CType(m_objListView.SelectedItems.Item(0).Tag, System.Windows.Forms.TreeNode)
            ' The reference check stops this from reselecting a node the tree already has
            ' selected.
            If Not tnSelected Is Nothing AndAlso m_objTreeView.SelectedNode Is tnSelected = False Then
                m_objTreeView.SelectedNode = tnSelected
            End If
        End If
    End Sub

#End Region

#Region "IDisposable Support"
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Only drops the references, which detaches the WithEvents handlers; the controls
        ' themselves stay alive and belong to the caller.
        If Not Me.disposedValue Then
            If disposing Then
                m_objTreeView = Nothing
                m_objListView = Nothing
            End If
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region


End Class
