''' <summary>
''' A document the annotator shows as a tree: a specification (clsSpecDoc), a schedule or
''' preliminaries file (clsSchedDoc), a cost-tracking sheet (clsCTDoc) or a job file
''' (clsCreateDoc).
''' </summary>
Friend Interface iQUAVOVEXDoc
    Inherits IDisposable

    ''' <summary>Progress of a long load: current step and number of steps (0, 0 when done).</summary>
    Event progressBarUpdate(ByVal intValue As Integer, ByVal intMax As Integer)

    ReadOnly Property FileName() As String
    ''' <summary>The specification engine's workspace, where the document has one.</summary>
    ReadOnly Property QuavovexPerspectiveWorkspace() As Object

    Function OpenDoc() As Boolean
    Sub CloseDoc()
    ''' <summary>The tree as &lt;TreeNodes&gt;&lt;TreeNode NodeType NodeText ...&gt;.</summary>
    Function GetTreeFormatXML() As System.Xml.XmlDocument
    Function GetNodeImage(ByVal objNode As System.Xml.XmlElement) As ImageIndexes
    Function GetGuidancePath(ByVal objNode As TreeNode) As String
    Function GetManufPath(ByVal objNode As TreeNode) As String
End Interface
