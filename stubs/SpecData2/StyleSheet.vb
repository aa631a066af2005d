' Part of the SpecData2 stand-in (see SpecData2.vb): the specification's print style
' sheet, its character formats and its page layout, kept in the specification file.

Imports System.Globalization

''' <summary>A character format (Style element). Size is in twentieths of a point, Color an
''' OLE colour (BGR).</summary>
Public Class CharFormat
    Private m_el As XmlElement

    Friend Sub New(ByVal el As XmlElement)
        m_el = el
    End Sub

    Public Property Font As String
        Get
            Return Str(m_el, "Font", "Arial")
        End Get
        Set(ByVal value As String)
            m_el.SetAttribute("Font", value)
        End Set
    End Property

    Public Property FontSize As Integer
        Get
            Return CInt(Num(m_el, "Size", 200))
        End Get
        Set(ByVal value As Integer)
            SetNum(m_el, "Size", value)
        End Set
    End Property

    Public Property Bold As Boolean
        Get
            Return Flag(m_el, "Bold")
        End Get
        Set(ByVal value As Boolean)
            SetFlag(m_el, "Bold", value)
        End Set
    End Property

    Public Property Italic As Boolean
        Get
            Return Flag(m_el, "Italic")
        End Get
        Set(ByVal value As Boolean)
            SetFlag(m_el, "Italic", value)
        End Set
    End Property

    Public Property Underline As Boolean
        Get
            Return Flag(m_el, "Underline")
        End Get
        Set(ByVal value As Boolean)
            SetFlag(m_el, "Underline", value)
        End Set
    End Property

    Public Property Strikeout As Boolean
        Get
            Return Flag(m_el, "Strikeout")
        End Get
        Set(ByVal value As Boolean)
            SetFlag(m_el, "Strikeout", value)
        End Set
    End Property

    Public Property Color As Integer
        Get
            Return CInt(Num(m_el, "Color"))
        End Get
        Set(ByVal value As Integer)
            SetNum(m_el, "Color", value)
        End Set
    End Property
End Class

''' <summary>The print style sheet of a specification (the StyleSheet element).</summary>
Public Class StyleSheet
    Private m_el As XmlElement

    Friend Sub New(ByVal el As XmlElement)
        m_el = el
    End Sub

    Friend ReadOnly Property Element As XmlElement
        Get
            Return m_el
        End Get
    End Property

    ''' <summary>The named format; created with defaults when the file has none.</summary>
    Private Function Style(ByVal strName As String) As CharFormat
        For Each el As XmlElement In m_el.SelectNodes("Style")
            If el.GetAttribute("Name") = strName Then Return New CharFormat(el)
        Next
        Dim elNew As XmlElement = CType(m_el.AppendChild(m_el.OwnerDocument.CreateElement("Style")), XmlElement)
        elNew.SetAttribute("Name", strName)
        Return New CharFormat(elNew)
    End Function

    Private Function Child(ByVal strName As String) As String
        Dim el As XmlNode = m_el.SelectSingleNode(strName)
        If el Is Nothing Then Return ""
        Return el.InnerXml
    End Function

    Private Sub SetChild(ByVal strName As String, ByVal strXml As String)
        Dim el As XmlNode = m_el.SelectSingleNode(strName)
        If el Is Nothing Then el = m_el.AppendChild(m_el.OwnerDocument.CreateElement(strName))
        el.InnerXml = strXml
    End Sub

    Private Property Setting(ByVal strName As String) As Boolean
        Get
            Return Flag(m_el, strName)
        End Get
        Set(ByVal value As Boolean)
            SetFlag(m_el, strName, value)
        End Set
    End Property

    Private Property Text(ByVal strName As String) As String
        Get
            Return Str(m_el, strName)
        End Get
        Set(ByVal value As String)
            m_el.SetAttribute(strName, value)
        End Set
    End Property

#Region "Character formats"
    Public ReadOnly Property ClauseBody As CharFormat
        Get
            Return Style("ClauseBody")
        End Get
    End Property
    Public ReadOnly Property ClauseInsert As CharFormat
        Get
            Return Style("ClauseInsert")
        End Get
    End Property
    Public ReadOnly Property ClauseNumber As CharFormat
        Get
            Return Style("ClauseNumber")
        End Get
    End Property
    Public ReadOnly Property ClauseRevisionStyle As CharFormat
        Get
            Return Style("ClauseRevisionStyle")
        End Get
    End Property
    Public ReadOnly Property ClauseTitle As CharFormat
        Get
            Return Style("ClauseTitle")
        End Get
    End Property
    Public ReadOnly Property GroupCode As CharFormat
        Get
            Return Style("GroupCode")
        End Get
    End Property
    Public ReadOnly Property GroupTitle As CharFormat
        Get
            Return Style("GroupTitle")
        End Get
    End Property
    Public ReadOnly Property ProjectDate As CharFormat
        Get
            Return Style("ProjectDate")
        End Get
    End Property
    Public ReadOnly Property SectionRevisionStyle As CharFormat
        Get
            Return Style("SectionRevisionStyle")
        End Get
    End Property
    Public ReadOnly Property SpecificationTitle As CharFormat
        Get
            Return Style("SpecificationTitle")
        End Get
    End Property
    Public ReadOnly Property TOCgroupStyle As CharFormat
        Get
            Return Style("TOCgroupStyle")
        End Get
    End Property
    Public ReadOnly Property TOCtitleBarStyle As CharFormat
        Get
            Return Style("TOCtitleBarStyle")
        End Get
    End Property
    Public ReadOnly Property TOCtitleStyle As CharFormat
        Get
            Return Style("TOCtitleStyle")
        End Get
    End Property
    Public ReadOnly Property TOCworksectionStyle As CharFormat
        Get
            Return Style("TOCworksectionStyle")
        End Get
    End Property
    Public ReadOnly Property TenderSummaryStyle As CharFormat
        Get
            Return Style("TenderSummaryStyle")
        End Get
    End Property
    Public ReadOnly Property WorksectionHeading As CharFormat
        Get
            Return Style("WorksectionHeading")
        End Get
    End Property
    Public ReadOnly Property WorksectionTitle As CharFormat
        Get
            Return Style("WorksectionTitle")
        End Get
    End Property
    Public ReadOnly Property CashColumnStyle As CharFormat
        Get
            Return Style("CashColumnStyle")
        End Get
    End Property
#End Region

#Region "Settings"
    Public Property PrintPartial As Boolean
        Get
            Return Setting("PrintPartial")
        End Get
        Set(ByVal value As Boolean)
            Setting("PrintPartial") = value
        End Set
    End Property
    Public Property DivideIntoGroups As Boolean
        Get
            Return Setting("DivideIntoGroups")
        End Get
        Set(ByVal value As Boolean)
            Setting("DivideIntoGroups") = value
        End Set
    End Property
    Public Property StartPageWS As Integer
        Get
            Return CInt(Num(m_el, "StartPageWS", 1))
        End Get
        Set(ByVal value As Integer)
            SetNum(m_el, "StartPageWS", value)
        End Set
    End Property
    Public Property StartPageCont As Integer
        Get
            Return CInt(Num(m_el, "StartPageCont", 1))
        End Get
        Set(ByVal value As Integer)
            SetNum(m_el, "StartPageCont", value)
        End Set
    End Property
    Public Property ShowIncompleteWarning As Boolean
        Get
            Return Setting("ShowIncompleteWarning")
        End Get
        Set(ByVal value As Boolean)
            Setting("ShowIncompleteWarning") = value
        End Set
    End Property
    Public Property HasGroupSeperator As Boolean
        Get
            Return Setting("HasGroupSeperator")
        End Get
        Set(ByVal value As Boolean)
            Setting("HasGroupSeperator") = value
        End Set
    End Property
    Public Property ShowClauseAmendments As Boolean
        Get
            Return Setting("ShowClauseAmendments")
        End Get
        Set(ByVal value As Boolean)
            Setting("ShowClauseAmendments") = value
        End Set
    End Property
    Public Property ShowFooterSeparatorLine As Boolean
        Get
            Return Setting("ShowFooterSeparatorLine")
        End Get
        Set(ByVal value As Boolean)
            Setting("ShowFooterSeparatorLine") = value
        End Set
    End Property
    Public Property ShowHeaderSeparatorLine As Boolean
        Get
            Return Setting("ShowHeaderSeparatorLine")
        End Get
        Set(ByVal value As Boolean)
            Setting("ShowHeaderSeparatorLine") = value
        End Set
    End Property
    Public Property ShowHeaderFooterOnSeparatorPage As Boolean
        Get
            Return Setting("ShowHeaderFooterOnSeparatorPage")
        End Get
        Set(ByVal value As Boolean)
            Setting("ShowHeaderFooterOnSeparatorPage") = value
        End Set
    End Property
    Public Property ShowHeaderFooterOnTitlePage As Boolean
        Get
            Return Setting("ShowHeaderFooterOnTitlePage")
        End Get
        Set(ByVal value As Boolean)
            Setting("ShowHeaderFooterOnTitlePage") = value
        End Set
    End Property
    Public Property ShowRevisionHistory As Boolean
        Get
            Return Setting("ShowRevisionHistory")
        End Get
        Set(ByVal value As Boolean)
            Setting("ShowRevisionHistory") = value
        End Set
    End Property
    Public Property ShowHeaderFooterOnTOC As Boolean
        Get
            Return Setting("ShowHeaderFooterOnTOC")
        End Get
        Set(ByVal value As Boolean)
            Setting("ShowHeaderFooterOnTOC") = value
        End Set
    End Property
    Public Property ShowCover As Boolean
        Get
            Return Setting("ShowCover")
        End Get
        Set(ByVal value As Boolean)
            Setting("ShowCover") = value
        End Set
    End Property
    Public Property ShowCoverCustom As Boolean
        Get
            Return Setting("ShowCoverCustom")
        End Get
        Set(ByVal value As Boolean)
            Setting("ShowCoverCustom") = value
        End Set
    End Property
    Public Property ShowTableOfContent As Boolean
        Get
            Return Setting("ShowTableOfContent")
        End Get
        Set(ByVal value As Boolean)
            Setting("ShowTableOfContent") = value
        End Set
    End Property
    Public Property ShowSectionSeparatorPage As Boolean
        Get
            Return Setting("ShowSectionSeparatorPage")
        End Get
        Set(ByVal value As Boolean)
            Setting("ShowSectionSeparatorPage") = value
        End Set
    End Property
    Public Property ShowGroupSeparatorPage As Boolean
        Get
            Return Setting("ShowGroupSeparatorPage")
        End Get
        Set(ByVal value As Boolean)
            Setting("ShowGroupSeparatorPage") = value
        End Set
    End Property
    Public Property IsStartWSNewPage As Boolean
        Get
            Return Setting("IsStartWSNewPage")
        End Get
        Set(ByVal value As Boolean)
            Setting("IsStartWSNewPage") = value
        End Set
    End Property
    Public Property ShowDocumentSubtitle As Boolean
        Get
            Return Setting("ShowDocumentSubtitle")
        End Get
        Set(ByVal value As Boolean)
            Setting("ShowDocumentSubtitle") = value
        End Set
    End Property
    Public Property ShowRevisionDetails As Boolean
        Get
            Return Setting("ShowRevisionDetails")
        End Get
        Set(ByVal value As Boolean)
            Setting("ShowRevisionDetails") = value
        End Set
    End Property
    Public Property HighlightRevisedClauses As Boolean
        Get
            Return Setting("HighlightRevisedClauses")
        End Get
        Set(ByVal value As Boolean)
            Setting("HighlightRevisedClauses") = value
        End Set
    End Property
    Public Property DocumentSubtitle As String
        Get
            Return Text("DocumentSubtitle")
        End Get
        Set(ByVal value As String)
            Text("DocumentSubtitle") = value
        End Set
    End Property
    Public Property CoverSheetPath As String
        Get
            Return Text("CoverSheetPath")
        End Get
        Set(ByVal value As String)
            Text("CoverSheetPath") = value
        End Set
    End Property
    Public Property CashColumnTitle1 As String
        Get
            Return Text("CashColumnTitle1")
        End Get
        Set(ByVal value As String)
            Text("CashColumnTitle1") = value
        End Set
    End Property
    Public Property CashColumnTitle2 As String
        Get
            Return Text("CashColumnTitle2")
        End Get
        Set(ByVal value As String)
            Text("CashColumnTitle2") = value
        End Set
    End Property
    Public Property CashColumnTitle3 As String
        Get
            Return Text("CashColumnTitle3")
        End Get
        Set(ByVal value As String)
            Text("CashColumnTitle3") = value
        End Set
    End Property
    Public Property CashColumnTitle4 As String
        Get
            Return Text("CashColumnTitle4")
        End Get
        Set(ByVal value As String)
            Text("CashColumnTitle4") = value
        End Set
    End Property
    Public Property CashColumnCount As Integer
        Get
            Return CInt(Num(m_el, "CashColumnCount"))
        End Get
        Set(ByVal value As Integer)
            SetNum(m_el, "CashColumnCount", value)
        End Set
    End Property
    ''' <summary>In twips.</summary>
    Public Property CashColumnWidth As Single
        Get
            Return CSng(Num(m_el, "CashColumnWidth", 1440))
        End Get
        Set(ByVal value As Single)
            SetNum(m_el, "CashColumnWidth", value)
        End Set
    End Property
    ''' <summary>The tender summary element (&lt;TenderSummary&gt;&lt;TSItem&gt;...) as XML, or "".</summary>
    Public Property TenderSummaryXML As String
        Get
            Dim el As XmlNode = m_el.SelectSingleNode("TenderSummary")
            Return If(el Is Nothing, "", el.OuterXml)
        End Get
        Set(ByVal value As String)
            Dim el As XmlNode = m_el.SelectSingleNode("TenderSummary")
            If el IsNot Nothing Then m_el.RemoveChild(el)
            If String.IsNullOrEmpty(value) Then Return
            Dim xmlIn As New XmlDocument
            xmlIn.LoadXml(value)
            m_el.AppendChild(m_el.OwnerDocument.ImportNode(xmlIn.DocumentElement, True))
        End Set
    End Property
    Public Property HeaderFooterXML As String
        Get
            Return Child("HeaderFooter")
        End Get
        Set(ByVal value As String)
            SetChild("HeaderFooter", value)
        End Set
    End Property
#End Region

    ''' <summary>The style sheet as XML (settings and formats).</summary>
    Public Function GetStylesheetLight() As String
        Return m_el.OuterXml
    End Function

    ''' <summary>Writes the style sheet to a file of its own.</summary>
    Public Sub SaveAs(ByVal strFile As String)
        Dim xmlOut As New XmlDocument
        xmlOut.AppendChild(xmlOut.ImportNode(m_el, True))
        xmlOut.Save(strFile)
    End Sub

    ''' <summary>Replaces settings and formats with those of a style sheet file.</summary>
    Public Function LoadXmlFromFile(ByVal strFile As String) As Boolean
        Dim xmlIn As New XmlDocument
        xmlIn.XmlResolver = Nothing
        xmlIn.Load(strFile)
        If xmlIn.DocumentElement.Name <> "StyleSheet" Then Return False
        m_el.RemoveAll()
        For Each att As XmlAttribute In xmlIn.DocumentElement.Attributes
            m_el.SetAttribute(att.Name, att.Value)
        Next
        For Each nd As XmlNode In xmlIn.DocumentElement.ChildNodes
            m_el.AppendChild(m_el.OwnerDocument.ImportNode(nd, True))
        Next
        Return True
    End Function
End Class

''' <summary>Margins and indent in twips; header and footer texts.</summary>
Public Class PageLayout
    Private m_el As XmlElement

    Friend Sub New(ByVal el As XmlElement)
        m_el = el
    End Sub

    Private Property Twips(ByVal strName As String, ByVal sDefault As Single) As Single
        Get
            Return CSng(Num(m_el, strName, sDefault))
        End Get
        Set(ByVal value As Single)
            SetNum(m_el, strName, value)
        End Set
    End Property

    Public Property TopMargin As Single
        Get
            Return Twips("TopMargin", 1440)
        End Get
        Set(ByVal value As Single)
            Twips("TopMargin", 0) = value
        End Set
    End Property
    Public Property BottomMargin As Single
        Get
            Return Twips("BottomMargin", 1440)
        End Get
        Set(ByVal value As Single)
            Twips("BottomMargin", 0) = value
        End Set
    End Property
    Public Property LeftMargin As Single
        Get
            Return Twips("LeftMargin", 1440)
        End Get
        Set(ByVal value As Single)
            Twips("LeftMargin", 0) = value
        End Set
    End Property
    Public Property RightMargin As Single
        Get
            Return Twips("RightMargin", 1440)
        End Get
        Set(ByVal value As Single)
            Twips("RightMargin", 0) = value
        End Set
    End Property
    Public Property Indent As Single
        Get
            Return Twips("Indent", 0)
        End Get
        Set(ByVal value As Single)
            Twips("Indent", 0) = value
        End Set
    End Property
    Public Property HeaderLeft As String
        Get
            Return Str(m_el, "HeaderLeft")
        End Get
        Set(ByVal value As String)
            m_el.SetAttribute("HeaderLeft", value)
        End Set
    End Property
    Public Property HeaderCentre As String
        Get
            Return Str(m_el, "HeaderCentre")
        End Get
        Set(ByVal value As String)
            m_el.SetAttribute("HeaderCentre", value)
        End Set
    End Property
    Public Property HeaderRight As String
        Get
            Return Str(m_el, "HeaderRight")
        End Get
        Set(ByVal value As String)
            m_el.SetAttribute("HeaderRight", value)
        End Set
    End Property
    Public Property FooterLeft As String
        Get
            Return Str(m_el, "FooterLeft")
        End Get
        Set(ByVal value As String)
            m_el.SetAttribute("FooterLeft", value)
        End Set
    End Property
    Public Property FooterCentre As String
        Get
            Return Str(m_el, "FooterCentre")
        End Get
        Set(ByVal value As String)
            m_el.SetAttribute("FooterCentre", value)
        End Set
    End Property
    Public Property FooterRight As String
        Get
            Return Str(m_el, "FooterRight")
        End Get
        Set(ByVal value As String)
            m_el.SetAttribute("FooterRight", value)
        End Set
    End Property
End Class
