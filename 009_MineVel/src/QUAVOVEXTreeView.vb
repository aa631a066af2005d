#Region " Imports Statements "
Option Explicit On
Imports System.Xml
#End Region

Friend Class QUAVOVEXTreeView
    Inherits TreeView

#Region " Properties "

    Friend Event progressBarUpdate(ByVal intCurrent As Integer, ByVal intTotal As Integer)
    Friend Event Lockdown()
    Private WithEvents m_objQUAVOVEXDoc As iQUAVOVEXDoc
    Private m_objAnnOnStartUp As Annotation

    Public ReadOnly Property QUAVOVEXDoc() As iQUAVOVEXDoc
        Get
            Return m_objQUAVOVEXDoc
        End Get
    End Property

#End Region

#Region " Constructor \ Destructor "

    Friend Sub New()
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        m_objQUAVOVEXDoc = Nothing

    End Sub


#End Region

#Region " Repository File Functions "

    ''' <summary>
    ''' An unrecognised file type returns False before the current document is replaced. If the
    ''' open fails, the new document object stays assigned but the tree is not repopulated.
    ''' </summary>
    Friend Function OpenDoc(ByVal strFileName As String, Optional ByVal objAnnToSelect As Annotation = Nothing) As Boolean

        ' Save the annotation to select (to select and display it on start-up).
        m_objAnnOnStartUp = objAnnToSelect

        ' Create a CSI 3-partite repository document object based on the type of document.
        Select Case modAnnot.GetDocType(strFileName)
            Case modAnnot.FileTypes.Specifier
                m_objQUAVOVEXDoc = New clsSpecDoc(strFileName)
            Case modAnnot.FileTypes.Scheduler
                m_objQUAVOVEXDoc = New clsSchedDoc(strFileName)
            Case modAnnot.FileTypes.CostTracking
                m_objQUAVOVEXDoc = New clsCTDoc(strFileName)
            Case modAnnot.FileTypes.QUAVOVEXCreate
                m_objQUAVOVEXDoc = New clsCreateDoc(strFileName)
            Case Else
                Return False
        End Select

        ' Open the repository
        If m_objQUAVOVEXDoc.OpenDoc Then
            Call PopulateTreeNodes()
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Lockdown is raised after the document is closed and disposed but before the field is
    ''' cleared. Handlers can therefore still reach the closed document through QUAVOVEXDoc.
    ''' </summary>
    Friend Sub CloseDoc()

        If Not m_objQUAVOVEXDoc Is Nothing Then
            m_objQUAVOVEXDoc.CloseDoc()
            m_objQUAVOVEXDoc.Dispose()
        End If

        ' RaiseEvent
        RaiseEvent Lockdown()

        ' Dispose
        m_objQUAVOVEXDoc = Nothing
        GC.Collect()
        ' Pending messages are processed while the tree still holds its old nodes.
        Application.DoEvents()

        ' Reset the nodes
        Nodes.Clear()

    End Sub

#End Region

#Region " Tree Population Functions "
    ' This routine populates the tree nodes from the XML formatted for
    ' TreeView Control.

    Friend Sub PopulateTreeNodes()
        Dim objTreeViewXML As XmlDocument
        Dim objChildElement As XmlElement


        ' Get documents in Treeview XML format
        objTreeViewXML = m_objQUAVOVEXDoc.GetTreeFormatXML()

        ' reset TreeView Control
        Me.Nodes.Clear()

        ' turn off updating
        Me.BeginUpdate()

        ' recursively load the nodes
        For Each objChildElement In objTreeViewXML.DocumentElement.ChildNodes
            ' Passing Nothing makes each top-level element a root node.
            Call AddNodeToTree(objChildElement, Nothing)
        Next

        ' turn updating back on
        Me.EndUpdate()

        ' m_objAnnOnStartUp is kept after opening, so calling this routine again later
        ' reselects the same annotation.
        If m_objAnnOnStartUp IsNot Nothing Then
            Call SelectAndDisplayTreeNode()
        End If

    End Sub

    ' This function displays the annotation on start up
    ' precondition - m_objAnnOnStartUp has already been set
    Friend Function SelectAndDisplayTreeNode() As Boolean
        Dim objNode As TreeNode

        For Each objNode In Nodes
            If SelectAndDisplayTreeNodeRecursive(objNode) Then
                Return True
            End If
        Next

    End Function

    ''' <summary>
    ''' Depth-first search in pre-order, so the first node whose annotation carries the start-up
    ''' hidden number wins. An empty hidden number never matches anything.
    ''' </summary>
    Private Function SelectAndDisplayTreeNodeRecursive(ByVal objNode As TreeNode) As Boolean
        Dim objNodeTag As clsNodeTag
        Dim objChildNode As TreeNode
        ' An exception on this node is swallowed and returns False, which skips its children.
        ' The caller then goes on with the next sibling.
        Try
            objNodeTag = objNode.Tag
            ' annotation selected, check if this node matches annotation hidden #
            If m_objAnnOnStartUp.HiddenNumber <> "" AndAlso objNodeTag.Annotation.HiddenNumber = m_objAnnOnStartUp.HiddenNumber Then
                ' this is the annotation - select its node
                Me.SelectedNode = objNode
                Return True
            End If

            ' search children
            For Each objChildNode In objNode.Nodes
                If SelectAndDisplayTreeNodeRecursive(objChildNode) Then
                    Return True
                End If
            Next
        Catch ex As Exception
            ' Phantom extra sections are no longer being created in Creditmanager
            ' therefore this code throws errors on start-up, we will do nothing
            ' this error check may no longer be necessary
        End Try

    End Function

    Private Sub AddNodeToTree(ByVal objElement As XmlElement,
            ByVal objParentNode As TreeNode)

        Dim NodeText As String
        Dim objNodeTag As clsNodeTag
        Dim objNode As TreeNode
        Dim objChildElement As XmlElement

        ' get the NodeText attribute
        NodeText = objElement.GetAttribute("NodeText")
        ' The text is also the node key, and siblings may share a key.
        If NodeText = "" Then NodeText = "<UNTITLED>"

        ' add the filename attribute (used in translation)
        objElement.SetAttribute("FileName", m_objQUAVOVEXDoc.FileName)

        ' create the tag object
        objNodeTag = New clsNodeTag(objElement)

        ' An excluded spec clause is dropped before its children are visited, so its whole
        ' subtree is hidden. This applies only while the hide-excluded setting is on, and no
        ' other node type is ever hidden.
        If (objNodeTag.NodeType = clsNodeTag.NodeTypes.SpecClause) AndAlso (My.Settings.boolHideExcludedClauses And m_objQUAVOVEXDoc.GetNodeImage(objElement) = ImageIndexes.Exclude) Then
            Exit Sub
        End If

        ' check if this is a root node
        If objParentNode Is Nothing Then
            ' root node
            objNode = Me.Nodes.Add(NodeText, NodeText)
            objNode.Tag = objNodeTag
            ' expand root node
            objNode.Expand()
        Else
            ' add node
            objNode = objParentNode.Nodes.Add(NodeText, NodeText)
            ' store ID attribute and FileName in tag
            objNode.Tag = objNodeTag
        End If

        ' add the icon
        objNode.ImageIndex = m_objQUAVOVEXDoc.GetNodeImage(objElement)
        ' This keeps the icon the same when the node is selected.
        objNode.SelectedImageIndex = objNode.ImageIndex

        ' add children
        For Each objChildElement In objElement.SelectNodes("child::*")
            Call AddNodeToTree(objChildElement, objNode)
        Next

        ' expand root nodes, and the first level of nodes of an QUAVOVEXCreate document
        If objParentNode Is Nothing Then
            ' The node is expanded only after its children have been added. Expanding raises
            ' AfterExpand, which swaps the icon.
            objNode.Expand()
        Else
            ' This compares the runtime class name as text, so renaming clsCreateDoc would
            ' stop its first-level nodes from expanding. A parent with no Parent is a root,
            ' which makes this node first level.
            If m_objQUAVOVEXDoc.GetType().Name = "clsCreateDoc" And objParentNode.Parent Is Nothing Then
                objNode.Expand()
            End If
        End If

    End Sub

    Private Sub QUAVOVEXTreeView_AfterCollapse(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles Me.AfterCollapse
        ' QUAVOVEXTreeView_AfterExpand image not changing for Scheduler and Costtracking
        '           analogous code for case statements solves the problem
        If e.Node.ImageIndex = ImageIndexes.SchedFolderOpen Then
            e.Node.ImageIndex = ImageIndexes.SchedFolderClose
            e.Node.SelectedImageIndex = e.Node.ImageIndex
        ElseIf e.Node.ImageIndex = ImageIndexes.SchedPrelimFolderOpen Then
            e.Node.ImageIndex = ImageIndexes.SchedPrelimFolderClose
            e.Node.SelectedImageIndex = e.Node.ImageIndex
        End If
    End Sub

    Private Sub QUAVOVEXTreeView_AfterExpand(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles Me.AfterExpand

        ' change the icon (including the QUAVOVEXCreate images)
        If e.Node.ImageIndex = ImageIndexes.SchedFolderClose Then
            e.Node.ImageIndex = ImageIndexes.SchedFolderOpen
            e.Node.SelectedImageIndex = e.Node.ImageIndex
        ElseIf e.Node.ImageIndex = ImageIndexes.SchedPrelimFolderClose Then
            e.Node.ImageIndex = ImageIndexes.SchedPrelimFolderOpen
            e.Node.SelectedImageIndex = e.Node.ImageIndex
        End If
    End Sub

#End Region

#Region " Guidance Functions "

    ' returns the current selection guidance URL or the root guidance URL based on
    ' the optional flag

    Friend Function GetGuidanceURL(Optional ByVal bForceRoot As Boolean = False, Optional ByRef enGError As GuidanceError = GuidanceError.NoError) As String

        ' With no document open, both URL functions return an empty string.
        If m_objQUAVOVEXDoc Is Nothing Then Return ""

        ' Check if this is forcing the root node
        If bForceRoot Then
            ' Nothing asks the document for the root guidance path.
            Return m_objQUAVOVEXDoc.GetGuidancePath(Nothing)
        Else
            Return m_objQUAVOVEXDoc.GetGuidancePath(Me.SelectedNode)
        End If

    End Function

    ' returns the manufacturer URL
    Friend Function GetManufURL(Optional ByVal bForceRoot As Boolean = False) As String

        If m_objQUAVOVEXDoc Is Nothing Then Return ""

        If bForceRoot Then
            Return m_objQUAVOVEXDoc.GetManufPath(Nothing)
        Else
            Return m_objQUAVOVEXDoc.GetManufPath(Me.SelectedNode)
        End If

    End Function

#End Region

#Region " QUAVOVEXDoc Event Handlers "

    Private Sub m_objQUAVOVEXDoc_progressBarUpdate(ByVal intCurrent As Integer, ByVal intTotal As Integer) Handles m_objQUAVOVEXDoc.progressBarUpdate

        ' Progress from the document is passed on unchanged to this control's listeners.
        RaiseEvent progressBarUpdate(intCurrent, intTotal)

    End Sub

    ''' <summary>
    ''' This does nothing unless a specifier document is open.
    ''' </summary>
    Friend Sub ForceCacheReset()

        ' Forces the specifier document to reset the cache.
        If Not m_objQUAVOVEXDoc Is Nothing AndAlso TypeOf (m_objQUAVOVEXDoc) Is clsSpecDoc Then CType(m_objQUAVOVEXDoc, clsSpecDoc).ForceCacheReset()

    End Sub

#End Region

End Class
