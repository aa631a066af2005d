''' <summary>
''' A cost-tracking sheet (.sdlx): the XML file the cost-tracking program saves, whose
''' constructions are shown grouped under their top-level heading titles.
''' </summary>
Friend Class clsCTDoc
    Implements iQUAVOVEXDoc

    Private m_strFileName As String
    ''' <summary>
    ''' Nothing until OpenDoc succeeds and again after CloseDoc. GetTreeFormatXML returns Nothing in
    ''' both states.
    ''' </summary>
    Private m_xmlSheet As Xml.XmlDocument

    Friend Event progressBarUpdate(ByVal intValue As Integer, ByVal intMax As Integer) Implements iQUAVOVEXDoc.progressBarUpdate

    Friend Sub New(ByVal strFileName As String)
        m_strFileName = strFileName
    End Sub

    Public ReadOnly Property FileName() As String Implements iQUAVOVEXDoc.FileName
        Get
            Return m_strFileName
        End Get
    End Property

    ''' <summary>
    ''' Cost-tracking sheets supply no workspace object.
    ''' </summary>
    Public ReadOnly Property QuavovexPerspectiveWorkspace() As Object Implements iQUAVOVEXDoc.QuavovexPerspectiveWorkspace
        Get
            Return Nothing
        End Get
    End Property

    Friend Function OpenDoc() As Boolean Implements iQUAVOVEXDoc.OpenDoc
        Try
            Dim xmlSheet As New Xml.XmlDocument
            ' With no resolver, Load does not fetch external resources that the file refers to.
            xmlSheet.XmlResolver = Nothing
            xmlSheet.Load(m_strFileName)
            ' Assigned only after Load succeeds, so a failed open leaves m_xmlSheet as Nothing.
            m_xmlSheet = xmlSheet
            Return True
        Catch ex As Exception
            m_xmlSheet = Nothing
            Return False
        End Try
    End Function

    Friend Sub CloseDoc() Implements iQUAVOVEXDoc.CloseDoc
        m_xmlSheet = Nothing
    End Sub

    ''' <summary>
    ''' One CostTrackingParent node per top-level heading title, in order of first use, each
    ''' holding its constructions as CostTrackingChild nodes (Code = the construction's visible
    ''' key). The sheet reads &lt;CostTrackingSpreadSheet&gt;&lt;Schedule&gt;&lt;Constructions&gt;
    ''' &lt;Construction key visKey title headingtitle&gt;.
    ''' </summary>
    Friend Function GetTreeFormatXML() As Xml.XmlDocument Implements iQUAVOVEXDoc.GetTreeFormatXML
        If m_xmlSheet Is Nothing Then Return Nothing
        Dim xmlTree As New Xml.XmlDocument
        xmlTree.LoadXml("<TreeNodes DeepLoad=""True""/>")
        Dim dicParents As New Dictionary(Of String, Xml.XmlElement)
        For Each xmlCons As Xml.XmlElement In m_xmlSheet.SelectNodes("/*/Schedule/Constructions/Construction")
            Dim strHeading As String = xmlCons.GetAttribute("headingtitle")
            Dim xmlParent As Xml.XmlElement = Nothing
            ' The dictionary gives one parent per distinct heading, in order of first use.
            ' Headings A, B, A give parent A with two children, then parent B with one. All
            ' constructions with an empty heading share a single parent titled "".
            If Not dicParents.TryGetValue(strHeading, xmlParent) Then
                xmlParent = NewNode(xmlTree, "CostTrackingParent", strHeading, "")
                xmlTree.DocumentElement.AppendChild(xmlParent)
                dicParents.Add(strHeading, xmlParent)
            End If
            Dim strKey As String = xmlCons.GetAttribute("visKey")
            ' The visible key is preferred; the internal key is used only when visKey is absent or
            ' empty.
            If strKey = "" Then strKey = xmlCons.GetAttribute("key")
            xmlParent.AppendChild(NewNode(xmlTree, "CostTrackingChild", xmlCons.GetAttribute("title"), strKey))
        Next
        Return xmlTree
    End Function

    Private Shared Function NewNode(ByVal xmlTree As Xml.XmlDocument, ByVal strType As String, ByVal strTitle As String, ByVal strCode As String) As Xml.XmlElement
        ' Trimming drops the leading space when the code is empty. A parent with code "" and title
        ' "Walls" reads "Walls", and a child with code "C10" and title "Brick" reads "C10 Brick".
        Dim strText As String = (strCode & " " & strTitle).Trim()
        Dim xmlNode As Xml.XmlElement = xmlTree.CreateElement("TreeNode")
        xmlNode.SetAttribute("NodeType", strType)
        xmlNode.SetAttribute("NodeText", strText)
        xmlNode.SetAttribute("Title", strTitle)
        xmlNode.SetAttribute("CopyText", strText)
        xmlNode.SetAttribute("Code", strCode)
        xmlNode.SetAttribute("reportCode", strCode)
        Return xmlNode
    End Function

    Friend Function GetNodeImage(ByVal objNode As Xml.XmlElement) As ImageIndexes Implements iQUAVOVEXDoc.GetNodeImage
        ' Headings show the closed schedule folder; all other nodes show the small construction
        ' image.
        If objNode.GetAttribute("NodeType") = "CostTrackingParent" Then Return ImageIndexes.SchedFolderClose
        Return ImageIndexes.ConstructionSmall
    End Function

    ''' <summary>Cost-tracking sheets have no guidance or manufacturer pages.</summary>
    Friend Function GetGuidancePath(ByVal objNode As TreeNode) As String Implements iQUAVOVEXDoc.GetGuidancePath
        Return ""
    End Function

    ''' <summary>
    ''' Returns "" for the same reason as GetGuidancePath.
    ''' </summary>
    Friend Function GetManufPath(ByVal objNode As TreeNode) As String Implements iQUAVOVEXDoc.GetManufPath
        Return ""
    End Function

    ''' <summary>
    ''' Dispose only drops the loaded sheet; there is no file handle to release.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        CloseDoc()
    End Sub
End Class
