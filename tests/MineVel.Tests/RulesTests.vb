Imports System.IO
Imports MineVel
Imports Xunit

''' <summary>
''' The rules the Annotator's jobs rest on: document kinds by extension, annotation text formats,
''' the schema check, the recent-files list and annotations read from tree nodes.
''' </summary>
<Collection("WinForms")>
Public Class RulesTests

    ''' <summary>
    ''' Each row passes a file name to GetDocType and compares the enum member's name. ".SPEC" maps
    ''' like ".spec", so the extension match ignores case. An unlisted extension and an empty name
    ''' both come back as Unknown rather than throwing.
    ''' </summary>
    <Theory>
    <InlineData("a.SPEC", "Specifier")>
    <InlineData("a.esstdprlm", "Specifier")>
    <InlineData("a.plm", "Scheduler")>
    <InlineData("a.sdlx", "CostTracking")>
    <InlineData("a.spex", "QUAVOVEXCreate")>
    <InlineData("a.doc", "Unknown")>
    <InlineData("", "Unknown")>
    Public Sub DocumentKindFollowsTheExtension(ByVal strFile As String, ByVal strKind As String)
        Assert.Equal(strKind, modAnnot.GetDocType(strFile).ToString())
    End Sub

    <Fact>
    Public Sub AnnotationTextTakesTheChosenCase()
        ' g_enOptionAnnotationFormat is shared module state that FormatDisplayString reads. The
        ' Finally puts back AsSourceDocument even when an assert fails, so later tests in the
        ' collection do not format text differently.
        Try
            modAnnot.g_enOptionAnnotationFormat = modAnnot.enOptionAnnotationFormat.CamelCase
            ' In the expected value the comma and the full stop each became a space, which is why
            ' two spaces sit between "Wall" and "Type", and each word keeps only its first letter
            ' upper case.
            Assert.Equal("Wall  Type 2", modAnnot.FormatDisplayString("WALL, TYPE.2"))
            modAnnot.g_enOptionAnnotationFormat = modAnnot.enOptionAnnotationFormat.LowerCase
            ' LowerCase only lowers the letters; the punctuation stays as it was.
            Assert.Equal("wall, type.2", modAnnot.FormatDisplayString("WALL, TYPE.2"))
        Finally
            modAnnot.g_enOptionAnnotationFormat = modAnnot.enOptionAnnotationFormat.AsSourceDocument
        End Try
    End Sub

    <Fact>
    Public Sub TheSchemaCheckRefusesOtherNamespacesAndBrokenFiles()
        Dim strOther As String = Write("other.xml", "<nbsCommand xmlns='urn:other'/>")
        Dim strBroken As String = Write("broken.xml", "<nbsCommand>")
        ' An empty string means the file passed. The two failures give different texts: a root in
        ' an unexpected namespace, and a file that does not parse because its root is never
        ' closed.
        Assert.Equal("Invalid namespace found", modAnnot.ValidateXML(strOther, AnnotationManager.XSD_NBSCommands()))
        Assert.Equal("XML was not well formed", modAnnot.ValidateXML(strBroken, AnnotationManager.XSD_NBSCommands()))
    End Sub

    <Fact>
    Public Sub TheSchemaCheckReadsTheNamespaceOfTheRootElement()
        Dim strSchema As String = "<xs:schema xmlns:xs='http://www.w3.org/2001/XMLSchema' targetNamespace='urn:cmd'><xs:element name='nbsCommand'/></xs:schema>"
        ' ResourceFile adds an XML declaration. The root's namespace matches the inline schema's
        ' targetNamespace, so the file validates.
        Assert.Equal("", modAnnot.ValidateXML(ResourceFile("declared.xml", "<nbsCommand xmlns='urn:cmd'/>"), strSchema))
        ' A root with no namespace declared also passes against the command schema.
        Assert.Equal("", modAnnot.ValidateXML(Write("plain.xml", "<nbsCommand><selectSpecification commandID='1'/></nbsCommand>"), AnnotationManager.XSD_NBSCommands()))
    End Sub

    <Fact>
    Public Sub ARecentFileMovesToTheTopWithoutRepeating()
        Dim strFolder As String = NewFolder()
        ' The five files are created so that each path in the list names a real file.
        Dim lstFiles As List(Of String) = {"a", "b", "c", "d", "e"}.Select(Function(n) Path.Combine(strFolder, n & ".spec")).ToList()
        lstFiles.ForEach(Sub(f) File.WriteAllText(f, ""))
        Const KEY As String = "MRUTest"
        modAnnot.SaveMRUToRegistry(New ArrayList(lstFiles), 5, KEY)
        ' Worked case: the saved list is a,b,c,d,e with room for 5. Adding c moves it to the
        ' front, giving c,a,b,d,e: it is not repeated and nothing is dropped.
        modAnnot.AddItemToMRU(lstFiles(2), 5, KEY)
        Assert.Equal({"c", "a", "b", "d", "e"}, modAnnot.ReturnMRUCollection(5, KEY).Cast(Of String)().Select(Function(f) Path.GetFileNameWithoutExtension(f)))
    End Sub

    <Fact>
    Public Sub AJobFileProductIsAnnotatedByItsWorkSectionAndClause()
        Dim xmlNode As New Xml.XmlDocument
        xmlNode.LoadXml("<TreeNode NodeType='CreateProduct' GroupCode='24' WorkSectionCode='B_0421' ClauseNumber='310A' Title='Facing brickwork' CopyText='24-67-09/310A Facing brickwork'/>")
        Dim ann As Annotation = New clsNodeTag(xmlNode.DocumentElement).Annotation
        ' Group comes from GroupCode, SectionKey is the part of WorkSectionCode after the
        ' underscore ("B_0421" gives "0421"), Number is ClauseNumber and the title is Title.
        Assert.Equal({"24", "0421", "310A", "Facing brickwork"}, {ann.Group, ann.SectionKey, ann.Number, ann.QUAVOVEXTitle})
    End Sub

End Class
