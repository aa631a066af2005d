Partial Friend Class QUAVOVEXTreeViewBold

    Private m_strSearchQuery As String = ""
    Private m_listResults As List(Of String)
    Friend Event progressBarUpdate(intCurrent As Integer, intTotal As Integer)


    Friend Sub New()
        ' standard init
        InitializeComponent()
        m_objQUAVOVEXDoc = Nothing
        ' Both fonts are derived from the control font at construction, so a later change to Font
        ' does not reach them.
        tagFont = New Font(Me.Font, FontStyle.Regular)
        tagFontBold = New Font(Me.Font, FontStyle.Bold)
    End Sub

    ''' <summary>
    ''' Open the specified job file detecting the job type (SD vs. S)
    ''' </summary>
    ''' <param name="strFileName">URL of the job file</param>
    Friend Function OpenDoc(strFileName As String) As Boolean
        ' determine job type and initialize the appropriate nbsdoc
        Dim bSuccess As Boolean

        ' An unrecognised type returns False before any document is created.
        Select Case GetDocType(strFileName)
            Case FileTypes.Specifier
                m_objQUAVOVEXDoc = New clsSpecDoc(strFileName)
                bSuccess = m_objQUAVOVEXDoc.OpenDoc()

                ' A failed open still leaves the new document assigned, but the tree keeps its
                ' previous nodes.
                If Not bSuccess Then Return False
                ' populate the tree controls with the now loaded data
                PopulateTreeNodes()

                Return bSuccess

            Case FileTypes.Scheduler
                m_objQUAVOVEXDoc = New clsSchedDoc(strFileName)
                bSuccess = m_objQUAVOVEXDoc.OpenDoc()
                If Not bSuccess Then Return False
                ' populate the tree controls with the now loaded data

                PopulateTreeNodes()

                Return bSuccess

            Case Else
                Return False
        End Select


    End Function

    ''' <summary>
    ''' The document is closed before it is disposed. Clearing the reference makes GetGuidanceURL
    ''' and GetManufURL return "" until the next open.
    ''' </summary>
    Friend Sub CloseDoc()
        If m_objQUAVOVEXDoc IsNot Nothing Then
            m_objQUAVOVEXDoc.CloseDoc()
            m_objQUAVOVEXDoc.Dispose()
        End If
        m_objQUAVOVEXDoc = Nothing
        GC.Collect()
        Me.Nodes.Clear()
    End Sub

    ''' <summary>
    ''' Redraw the tree with the search results in bold font
    ''' </summary>
    Friend Sub SetFind(strQuery As String, lstResults As List(Of String))
        ' Only stores the query. Nodes pick up the bold font the next time they are painted.
        m_strSearchQuery = strQuery
        m_listResults = lstResults
    End Sub

    ''' <summary>
    ''' Fills the TreeView with data from the open QUAVOVEXDoc...used for create of a treeview
    ''' </summary>
    Private Sub PopulateTreeNodes()
        ' get the trees in the QUAVOVEX apps
        Dim xmlData As Xml.XmlDocument = m_objQUAVOVEXDoc.GetTreeFormatXML()

        ' reload the tree anew
        Me.Nodes.Clear()
        ' Suppresses repainting while the whole tree is added. Clear runs first, so the old nodes
        ' are gone even if loading fails.
        Me.BeginUpdate()
        ' fill in tree
        For Each xmlNode As Xml.XmlElement In xmlData.DocumentElement.ChildNodes
            AddNodeToTree(xmlNode, Nothing)
        Next
        ' dont need redraw any more
        Me.EndUpdate()
    End Sub

    ''' <summary>
    ''' Sub to add the node passed into the tree and recurse through it's children
    ''' </summary>
    Private Sub AddNodeToTree(objElement As Xml.XmlElement, objParentNode As TreeNode)
        ' add the node
        Dim objNode As TreeNode
        ' NodeText serves as both key and text, so a lookup by key finds the first node with that
        ' text.
        Dim strNodeText As String = objElement.GetAttribute("NodeText")
        Dim objTag As New clsNodeTag(objElement)

        If objParentNode Is Nothing Then
            ' root
            objNode = Me.Nodes.Add(strNodeText, strNodeText)
            objNode.Tag = objTag
            ' The root is expanded here and again once its children have been added.
            objNode.Expand()
        Else
            ' child
            objNode = objParentNode.Nodes.Add(strNodeText, strNodeText)
            objNode.Tag = objTag
        End If


        ' set image
        objNode.ImageIndex = m_objQUAVOVEXDoc.GetNodeImage(objElement)
        ' Kept equal so the icon does not change when the node is selected.
        objNode.SelectedImageIndex = objNode.ImageIndex

        ' recurse
        For Each xmlChild As Xml.XmlElement In objElement.SelectNodes("child::*")
            ' Recursion depth follows the XML nesting depth.
            AddNodeToTree(xmlChild, objNode)
        Next

        ' if adding a root node, expand
        If objParentNode Is Nothing Then objNode.Expand()
    End Sub

    ''' <summary>
    ''' Only folder icons change. SelectedImageIndex follows so that a selected node shows the same
    ''' icon.
    ''' </summary>
    Private Sub QUAVOVEXTreeView_AfterCollapse(sender As Object, e As TreeViewEventArgs) Handles Me.AfterCollapse
        If e.Node.ImageIndex = ImageTypeTreeView.OpenFolder Then
            e.Node.ImageIndex = ImageTypeTreeView.ClosedFolder
            e.Node.SelectedImageIndex = e.Node.ImageIndex
        ElseIf e.Node.ImageIndex = ImageTypeTreeView.OpenRestrictFolder Then
            e.Node.ImageIndex = ImageTypeTreeView.ClosedRestrictFolder
            e.Node.SelectedImageIndex = e.Node.ImageIndex
        End If
    End Sub

    Private Sub QUAVOVEXTreeView_AfterExpand(sender As Object, e As TreeViewEventArgs) Handles Me.AfterExpand
        If e.Node.ImageIndex = ImageTypeTreeView.ClosedFolder Then
            e.Node.ImageIndex = ImageTypeTreeView.OpenFolder
            e.Node.SelectedImageIndex = e.Node.ImageIndex
        ElseIf e.Node.ImageIndex = ImageTypeTreeView.ClosedRestrictFolder Then
            e.Node.ImageIndex = ImageTypeTreeView.OpenRestrictFolder
            e.Node.SelectedImageIndex = e.Node.ImageIndex
        End If
    End Sub

    ''' <summary>
    ''' returns the URL of the guide specification
    ''' </summary>
    Friend Function GetGuidanceURL(Optional bForceRoot As Boolean = False) As String
        If m_objQUAVOVEXDoc Is Nothing Then Return ""
        ' Passing Nothing requests the path for the root rather than for the selection.
        If bForceRoot Then Return m_objQUAVOVEXDoc.GetGuidancePath(Nothing)
        Return m_objQUAVOVEXDoc.GetGuidancePath(Me.SelectedNode)
    End Function

    ''' <summary>
    ''' returns the URL of the manuf specification
    ''' </summary>
    Friend Function GetManufURL(Optional bForceRoot As Boolean = False) As String
        If m_objQUAVOVEXDoc Is Nothing Then Return ""
        If bForceRoot Then Return m_objQUAVOVEXDoc.GetManufPath(Nothing)
        Return m_objQUAVOVEXDoc.GetManufPath(Me.SelectedNode)
    End Function

    Private WithEvents m_objQUAVOVEXDoc As iQUAVOVEXDoc
    ''' <summary>
    ''' Relays the document's progress, so callers only need to handle this control's event.
    ''' </summary>
    Private Sub m_objQUAVOVEXDoc_progressBarUpdate(intCurrent As Integer, intTotal As Integer) Handles m_objQUAVOVEXDoc.progressBarUpdate
        RaiseEvent progressBarUpdate(intCurrent, intTotal)
    End Sub

    ''' <summary>
    ''' Needs OwnerDrawText from the designer. The match is a case-insensitive substring of the
    ''' query. m_listResults only has to be non-null; its contents are not consulted.
    ''' </summary>
    Private Sub QUAVOVEXTreeViewBold_DrawNode(sender As Object, e As DrawTreeNodeEventArgs) Handles Me.DrawNode
        ' draw text in bold on matched nodes

        If m_strSearchQuery <> "" AndAlso m_listResults IsNot Nothing _
            AndAlso e.Node.Text.ToLower.Contains(m_strSearchQuery.ToLower) Then

            'bold
            e.Graphics.DrawString(e.Node.Text, tagFontBold,
                  Brushes.Black,
                  e.Bounds.Left - 2,
                  e.Bounds.Top
            )
            ' Skips default drawing, so a matched node's text is drawn only by DrawString above.
            Return

        End If
        e.DrawDefault = True
    End Sub

    Private tagFont As Font
    Private tagFontBold As Font

    Private Sub QUAVOVEXTreeViewBold_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        tagFont.Dispose()
        tagFontBold.Dispose()
    End Sub

    Private Function NodeBounds(ByVal node As TreeNode) As Rectangle
        Dim bound As Rectangle = node.Bounds

        ' Add room for tag (if any)
        If Not (node.Tag Is Nothing) Then
            ' Let e.Graphics measure the tag.
            Dim gr As Graphics = Me.CreateGraphics()
            Dim tag_width As Integer =
                CInt(gr.MeasureString(node.Tag.ToString, tagFont).Width) + 6

            ' Make room for the tag.
            bound.Offset(tag_width \ 2, 0)
            bound = Rectangle.Inflate(bound, tag_width \ 2, 0)

            gr.Dispose()
        End If

        Return bound
    End Function
End Class
