' SpecData2 STAND-IN. The maker's specification engine (a separate library, not in the
' repository and served by no registry) is replaced by this small reader of a plain XML
' file of its own. It carries only the types and members the parts call (007, 009, 010,
' 011, 013, 017). Password and security file stay arguments: nothing is checked or decoded.
' LicenseSummaryXml answers with no licence. Repair, compact and Excel export are plain.
'
' FILE FORMAT (any file name; UTF-8 XML):
'
' <Specification Title="Job title" CoverSheet="0|1" CoverSheetPath="c:\cover.rtf">
'   <StyleSheet PrintPartial="0" DivideIntoGroups="1" StartPageWS="1" StartPageCont="0" ...
'               CashColumnCount="2" CashColumnWidth="1440" CashColumnTitle1="Cost" ...>
'     <!-- any boolean/string setting is an attribute; character formats are children -->
'     <Style Name="ClauseTitle" Font="Arial" Size="200" Bold="1" Italic="0" Underline="0"
'            Strikeout="0" Color="0"/>      (Size in twentieths of a point, Color = OLE BGR)
'     <TenderSummary Enabled="True"><TSItem Type="User"><Code/><Title/><Cost/></TSItem>...</TenderSummary>
'     <HeaderFooter>...</HeaderFooter>
'   </StyleSheet>
'   <PageLayout TopMargin="1440" BottomMargin="1440" LeftMargin="1440" RightMargin="1440"
'               Indent="720" HeaderLeft="" HeaderCentre="" HeaderRight=""
'               FooterLeft="" FooterCentre="" FooterRight=""/>   (twips; header/footer RTF or text)
'   <Group Key="A" Title="Preliminaries" IsSchedule="0">
'     <Worksection Key="10" Title="Project particulars" SignedOff="0" FractionComplete="1"
'                  CheckedOut="0" IsExcelTable="0" Modified="0">
'                  (Key within the group; Worksection.Key is group key + this, e.g. "A10";
'                   Modified="1": changed since its last revision)
'       <Clause Number="110" Suffix="" Title="The project" HeadingOrder="1" Status="10"
'               Hidden="0" UserClause="0" Reports="CAsActions,Manufacturer">
'               (Status 10 included, 20 pending, 30 excluded; Reports: the smReportType
'                names the clause belongs to; HeadingOrder 2 = worksection heading)
'         <ClauseBody><Fragment><Text>Body text</Text></Fragment></ClauseBody>
'         <Guidance Type="1" User="QUAVOVEX" CanDelete="0">Guidance text</Guidance>
'       </Clause>
'       <Revision Code="A" Label="Tender" Title="First issue" DateTime="2020-01-31">
'         <Clause id="110" title="The project" previousStatus="0" status="1" userClause="0"/>
'       </Revision>     (status: RevisionStatus values; CreateRevision writes these)
'     </Worksection>
'   </Group>
' </Specification>
'
' XML handed out (built from the loaded content):
' - Specification.GroupsXML:  <Groups><Group Key Title IsSchedule/>...</Groups>
' - Group.SectionsXML:        <Sections><Section GroupKey SectionKey SectionTitle/>...</Sections>
' - Worksection.GetPrintXML:  <Section GroupKey SectionKey SectionTitle><StyleSheet .../>
'                             <Clauses><Clause Number Suffix Title HeadingOrder Status Pointer ...>
'                             <ClauseBody>...</ClauseBody></Clause>...</Clauses></Section>
' - GenerateDocumentPreview:  <Specification title hasCoverSheet customCoverSheetPath>
'                             <Group key title isScheduleGroup fractcomplete signedoff>
'                             <WS key title isExcelTable fractcomplete signedoff/></Group>...

Imports System.Globalization
Imports System.IO

''' <summary>The engine's entry point: opens specification files. QuavovexPerspective,
''' QuavovexPerspectiveClass and NbsPerspective are the names callers use for it.</summary>
Public Class Workspace
    Private m_colOpen As New List(Of Specification)

    Public Property ProductId As smProductID = smProductID.smpStandardSpec
    ''' <summary>Path of the security file; kept, never read.</summary>
    Public Property SecurityFile As String = ""

    ''' <summary>Opens the specification in strFile. The password is accepted as given.</summary>
    Public Function OpenSpecification(ByVal strFile As String, Optional ByVal strPassword As String = "", Optional ByVal bReadOnly As Boolean = False, Optional ByVal bExclusive As Boolean = False) As Specification
        Dim objSpec As Specification = Specification.Load(strFile)
        m_colOpen.Add(objSpec)
        Return objSpec
    End Function

    ''' <summary>The document summary of a file (see the format above).</summary>
    Public Function GenerateDocumentPreview(ByVal strFile As String, Optional ByVal strPassword As String = "") As String
        Return Specification.Load(strFile).PreviewXml()
    End Function

    ''' <summary>No licence is held by this stand-in.</summary>
    Public ReadOnly Property LicenseSummaryXml As String
        Get
            Return ""
        End Get
    End Property

    Public Sub Close()
        For Each objSpec As Specification In m_colOpen
            objSpec.Close()
        Next
        m_colOpen.Clear()
    End Sub

    ''' <summary>Clears the read-only attribute of the file.</summary>
    Public Function UnrestrictSpecification(ByVal strFile As String) As Boolean
        If Not File.Exists(strFile) Then Return False
        File.SetAttributes(strFile, File.GetAttributes(strFile) And Not FileAttributes.ReadOnly)
        Return True
    End Function

    ''' <summary>Repair: the file is re-read and written back.</summary>
    Public Function RepairDatabase(ByVal strFile As String) As Boolean
        Specification.Load(strFile).Save()
        Return True
    End Function

    ''' <summary>Compact: the specification is written afresh to strTarget.</summary>
    Public Function CompactDatabase(ByVal strSource As String, ByVal strTarget As String) As Boolean
        Specification.Load(strSource).SaveAs(strTarget)
        Return True
    End Function

    ''' <summary>A library is a specification file whose root carries IsLibrary="1".</summary>
    Public Function IsFileQUAVOVEXLibrary(ByVal strFile As String) As Boolean
        Try
            Return Specification.Load(strFile).IsLibrary
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function OpenQUAVOVEXLibrary(ByVal strFile As String, Optional ByVal strPassword As String = "") As Specification
        Return OpenSpecification(strFile, strPassword)
    End Function
End Class

Public Class QuavovexPerspective
    Inherits Workspace
End Class

Public Class QuavovexPerspectiveClass
    Inherits QuavovexPerspective
End Class

Public Class NbsPerspective
    Inherits QuavovexPerspective
End Class

''' <summary>Reading and writing of attributes shared by the model classes.</summary>
Friend Module XmlAttr
    Friend Function Str(ByVal el As XmlElement, ByVal strName As String, Optional ByVal strDefault As String = "") As String
        If el Is Nothing OrElse Not el.HasAttribute(strName) Then Return strDefault
        Return el.GetAttribute(strName)
    End Function

    Friend Function Flag(ByVal el As XmlElement, ByVal strName As String, Optional ByVal bDefault As Boolean = False) As Boolean
        Dim s As String = Str(el, strName, "")
        If s = "" Then Return bDefault
        Return s = "1" OrElse String.Equals(s, "true", StringComparison.OrdinalIgnoreCase)
    End Function

    Friend Function Num(ByVal el As XmlElement, ByVal strName As String, Optional ByVal dDefault As Double = 0) As Double
        Dim d As Double
        If Double.TryParse(Str(el, strName, ""), NumberStyles.Float, CultureInfo.InvariantCulture, d) Then Return d
        Return dDefault
    End Function

    Friend Sub SetFlag(ByVal el As XmlElement, ByVal strName As String, ByVal bValue As Boolean)
        el.SetAttribute(strName, If(bValue, "1", "0"))
    End Sub

    Friend Sub SetNum(ByVal el As XmlElement, ByVal strName As String, ByVal dValue As Double)
        el.SetAttribute(strName, dValue.ToString(CultureInfo.InvariantCulture))
    End Sub
End Module

''' <summary>A keyed list: Item takes a 1-based index or a key.</summary>
Public Class KeyedList(Of T)
    Implements IEnumerable

    Protected m_colItems As New List(Of T)
    Private m_fnKey As Func(Of T, String)

    Friend Sub New(ByVal fnKey As Func(Of T, String))
        m_fnKey = fnKey
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return m_colItems.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal vIndex As Object) As T
        Get
            If TypeOf vIndex Is String Then
                For Each objItem As T In m_colItems
                    If String.Equals(m_fnKey(objItem), CStr(vIndex), StringComparison.OrdinalIgnoreCase) Then Return objItem
                Next
                Return Nothing
            End If
            If CInt(vIndex) < 1 OrElse CInt(vIndex) > m_colItems.Count Then Return Nothing
            Return m_colItems(CInt(vIndex) - 1)
        End Get
    End Property

    Friend Sub Add(ByVal objItem As T)
        m_colItems.Add(objItem)
    End Sub

    Friend Sub Remove(ByVal objItem As T)
        m_colItems.Remove(objItem)
    End Sub

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return m_colItems.ToArray().GetEnumerator()
    End Function
End Class

Public Interface ISpecification
    ReadOnly Property Groups As KeyedList(Of Group)
End Interface

Public Interface IGroup
    ReadOnly Property Worksections As KeyedList(Of Worksection)
End Interface

Public Interface IWorksection
    ReadOnly Property FractionComplete As Double
    ReadOnly Property IsSignedOff As Boolean
End Interface

''' <summary>An open specification file.</summary>
Public Class Specification
    Implements ISpecification

    Private m_xmlDoc As XmlDocument
    Private m_strFileName As String
    Private m_colGroups As New KeyedList(Of Group)(Function(g) g.Key)
    Private m_objStyleSheet As StyleSheet
    Private m_objPageLayout As PageLayout

    Friend Shared Function Load(ByVal strFile As String) As Specification
        Dim objSpec As New Specification
        objSpec.m_strFileName = strFile
        objSpec.m_xmlDoc = New XmlDocument
        objSpec.m_xmlDoc.XmlResolver = Nothing
        objSpec.m_xmlDoc.Load(strFile)
        Dim elRoot As XmlElement = objSpec.m_xmlDoc.DocumentElement
        Dim elStyle As XmlElement = CType(elRoot.SelectSingleNode("StyleSheet"), XmlElement)
        If elStyle Is Nothing Then elStyle = CType(elRoot.AppendChild(objSpec.m_xmlDoc.CreateElement("StyleSheet")), XmlElement)
        objSpec.m_objStyleSheet = New StyleSheet(elStyle)
        Dim elLayout As XmlElement = CType(elRoot.SelectSingleNode("PageLayout"), XmlElement)
        If elLayout Is Nothing Then elLayout = CType(elRoot.AppendChild(objSpec.m_xmlDoc.CreateElement("PageLayout")), XmlElement)
        objSpec.m_objPageLayout = New PageLayout(elLayout)
        For Each elGroup As XmlElement In elRoot.SelectNodes("Group")
            objSpec.m_colGroups.Add(New Group(objSpec, elGroup))
        Next
        Return objSpec
    End Function

    Public ReadOnly Property FileName As String
        Get
            Return m_strFileName
        End Get
    End Property

    Public Property Title As String
        Get
            Return Str(m_xmlDoc.DocumentElement, "Title")
        End Get
        Set(ByVal value As String)
            m_xmlDoc.DocumentElement.SetAttribute("Title", value)
        End Set
    End Property

    Friend ReadOnly Property IsLibrary As Boolean
        Get
            Return Flag(m_xmlDoc.DocumentElement, "IsLibrary")
        End Get
    End Property

    Public ReadOnly Property Groups As KeyedList(Of Group) Implements ISpecification.Groups
        Get
            Return m_colGroups
        End Get
    End Property

    Public ReadOnly Property StyleSheet As StyleSheet
        Get
            Return m_objStyleSheet
        End Get
    End Property

    Public ReadOnly Property PageLayout As PageLayout
        Get
            Return m_objPageLayout
        End Get
    End Property

    ''' <summary>&lt;Groups&gt;&lt;Group Key Title IsSchedule/&gt;...&lt;/Groups&gt;</summary>
    Public ReadOnly Property GroupsXML As String
        Get
            Dim xmlOut As New XmlDocument
            Dim elRoot As XmlElement = CType(xmlOut.AppendChild(xmlOut.CreateElement("Groups")), XmlElement)
            For Each objGroup As Group In m_colGroups
                Dim el As XmlElement = CType(elRoot.AppendChild(xmlOut.CreateElement("Group")), XmlElement)
                el.SetAttribute("Key", objGroup.Key)
                el.SetAttribute("Title", objGroup.Title)
                el.SetAttribute("IsSchedule", If(objGroup.IsScheduleGroup, "True", "False"))
            Next
            Return xmlOut.OuterXml
        End Get
    End Property

    Friend ReadOnly Property Document As XmlDocument
        Get
            Return m_xmlDoc
        End Get
    End Property

    ''' <summary>The document summary (see the format at the top of this file).</summary>
    Friend Function PreviewXml() As String
        Dim xmlOut As New XmlDocument
        Dim elRoot As XmlElement = CType(xmlOut.AppendChild(xmlOut.CreateElement("Specification")), XmlElement)
        elRoot.SetAttribute("title", Title)
        elRoot.SetAttribute("hasCoverSheet", If(Flag(m_xmlDoc.DocumentElement, "CoverSheet"), "1", "0"))
        elRoot.SetAttribute("customCoverSheetPath", Str(m_xmlDoc.DocumentElement, "CoverSheetPath"))
        For Each objGroup As Group In m_colGroups
            Dim elGroup As XmlElement = CType(elRoot.AppendChild(xmlOut.CreateElement("Group")), XmlElement)
            Dim dTotal As Double = 0, bSigned As Boolean = objGroup.Worksections.Count > 0
            elGroup.SetAttribute("key", objGroup.Key)
            elGroup.SetAttribute("title", objGroup.Title)
            elGroup.SetAttribute("isScheduleGroup", If(objGroup.IsScheduleGroup, "1", "0"))
            For Each objWS As Worksection In objGroup.Worksections
                Dim elWS As XmlElement = CType(elGroup.AppendChild(xmlOut.CreateElement("WS")), XmlElement)
                elWS.SetAttribute("key", objWS.WorksectionKey)
                elWS.SetAttribute("title", objWS.Title)
                elWS.SetAttribute("isExcelTable", If(objWS.IsExcelTable, "1", "0"))
                elWS.SetAttribute("fractcomplete", objWS.FractionComplete.ToString(CultureInfo.InvariantCulture))
                elWS.SetAttribute("signedoff", If(objWS.IsSignedOff, "1", "0"))
                dTotal += objWS.FractionComplete
                bSigned = bSigned AndAlso objWS.IsSignedOff
            Next
            Dim dFract As Double = If(objGroup.Worksections.Count = 0, 0, dTotal / objGroup.Worksections.Count)
            elGroup.SetAttribute("fractcomplete", dFract.ToString(CultureInfo.InvariantCulture))
            elGroup.SetAttribute("signedoff", If(bSigned, "1", "0"))
        Next
        Return xmlOut.OuterXml
    End Function

    Public Function Save() As Boolean
        SaveAs(m_strFileName)
        Return True
    End Function

    Public Sub SaveAs(ByVal strFile As String)
        m_xmlDoc.Save(strFile)
    End Sub

    Public Sub Close()
    End Sub
End Class

''' <summary>A group of worksections.</summary>
Public Class Group
    Implements IGroup

    Private m_objSpec As Specification
    Private m_el As XmlElement
    Private m_colSections As New KeyedList(Of Worksection)(Function(w) w.WorksectionKey)

    Friend Sub New(ByVal objSpec As Specification, ByVal el As XmlElement)
        m_objSpec = objSpec
        m_el = el
        For Each elWS As XmlElement In el.SelectNodes("Worksection")
            m_colSections.Add(New Worksection(Me, elWS))
        Next
    End Sub

    Public ReadOnly Property Specification As Specification
        Get
            Return m_objSpec
        End Get
    End Property

    Public ReadOnly Property Key As String
        Get
            Return Str(m_el, "Key")
        End Get
    End Property

    Public ReadOnly Property Title As String
        Get
            Return Str(m_el, "Title")
        End Get
    End Property

    Public ReadOnly Property IsScheduleGroup As Boolean
        Get
            Return Flag(m_el, "IsSchedule")
        End Get
    End Property

    Public ReadOnly Property Worksections As KeyedList(Of Worksection) Implements IGroup.Worksections
        Get
            Return m_colSections
        End Get
    End Property

    ''' <summary>&lt;Sections&gt;&lt;Section GroupKey SectionKey SectionTitle/&gt;...&lt;/Sections&gt;</summary>
    Public ReadOnly Property SectionsXML As String
        Get
            Dim xmlOut As New XmlDocument
            Dim elRoot As XmlElement = CType(xmlOut.AppendChild(xmlOut.CreateElement("Sections")), XmlElement)
            For Each objWS As Worksection In m_colSections
                Dim el As XmlElement = CType(elRoot.AppendChild(xmlOut.CreateElement("Section")), XmlElement)
                el.SetAttribute("GroupKey", Key)
                el.SetAttribute("SectionKey", objWS.WorksectionKey)
                el.SetAttribute("SectionTitle", objWS.Title)
            Next
            Return xmlOut.OuterXml
        End Get
    End Property

    ''' <summary>Removes the group from the specification (saved with it).</summary>
    Public Sub Delete()
        m_el.ParentNode.RemoveChild(m_el)
        m_objSpec.Groups.Remove(Me)
    End Sub
End Class
