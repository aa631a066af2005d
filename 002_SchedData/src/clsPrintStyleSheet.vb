''' <summary>
''' Holds one named print style sheet: two dictionaries of style elements keyed by name, one for
''' body styles and one for header/footer styles, plus page layout, title page, contents, cash
''' column and general document options. The constructor fills everything from an XML document that
''' has a DocumentSettings section and Styles and HFStyles lists. GetStyleSheetForSaving writes the
''' same layout back, so the two must change together to keep the round trip working.
''' RetrieveStyleSheet produces a different XML that holds only the styles, in their printing form.
''' Clone chains saving and loading: it saves to XML and builds a new instance from that XML, so the
''' copy shares no dictionaries or style objects with the original.
''' </summary>
Public Class clsPrintStyleSheet
    Implements ICloneable

    Private m_strSheetName As String
    Private m_Styles As Dictionary(Of String, clsPrintStyleElement) 'List of styles the saved document can use
    Private m_HFStyles As Dictionary(Of String, clsPrintStyleElement) 'List of H/F styles the saved document can use

    ''' <summary>
    ''' These starting margins apply when the settings have no Margins element. When a Margins value
    ''' is present but is not a number, the constructor's fallbacks set the same 2, 3, 2, 2.
    ''' </summary>
    Private m_singTopMargin As Single = 2
    Private m_singLeftMargin As Single = 3
    Private m_singRightMargin As Single = 2
    Private m_singBottomMargin As Single = 2
    ''' <summary>
    ''' No XML is read into or written from this field, so it stays 0 until PaperWidth is set, and
    ''' Clone does not carry it across.
    ''' </summary>
    Private m_singPaperWidth As Single
    Private m_strHeaderLeft As String
    Private m_strHeaderCentre As String
    Private m_strHeaderRight As String
    Private m_strFooterLeft As String
    Private m_strFooterCentre As String
    Private m_strFooterRight As String
    Private m_intTitlePageDisplay As Integer 'Option = 0 = None, 1= System pages, 2= Custom page
    Private m_strTitlePageLoc As String
    Private m_boolTitlePageIncludeInPageNumbers As Boolean
    Private m_boolTitlePageDisplayHeadersFooters As Boolean
    Private m_boolTOCDisplay As Boolean
    Private m_boolTOCIncludeInPageNumbers As Boolean
    Private m_boolTOCDisplayHeadersFooters As Boolean
    Private m_boolSpecifyIssueDate As Boolean
    Private m_IssueDate As Date
    Private m_strDateFormat As String
    Private m_intPageOffset As Integer
    Private m_boolStartSectionOnNewPage As Boolean
    ''' <summary>
    ''' This field is not loaded or saved either. Only the DocTitle property sets it, so a clone has
    ''' Nothing here.
    ''' </summary>
    Private m_strDocTitle As String
    Private m_boolShowRefSpecCrossRef As Boolean
    Private m_boolThumbTabs As Boolean
    ''' <summary>
    ''' These starting values apply only when the settings lack a CashColumns element. A CashColumns
    ''' element with a width that does not parse gives 2.5 instead of 1.4.
    ''' </summary>
    Private m_intCashColumnsTotal As Integer = 0
    Private m_singleCashColumnWidth As Single = 1.4
    ''' <summary>
    ''' Holds four titles at indexes 0 to 3, stored in the XML as CT1 to CT4.
    ''' </summary>
    Private m_strCashColumnTitles(3) As String
    Private m_boolIncludeCollectionAtEndOfSection As Boolean
    Private m_strCurrencySymbol As String
    ''' <summary>
    ''' The saved XML has no element for this flag. The constructor sets it to True whenever a
    ''' CashColumns element is present and leaves it False otherwise.
    ''' </summary>
    Private m_boolDisplaySignaturesOnFinalSummary As Boolean
    Private m_boolHideNRTrades As Boolean
    Private m_boolHFLine As Boolean
    Private m_boolIncompleteWarn As Boolean
    ''' <summary>
    ''' Builds the sheet from the root element of xmlDoc and takes the sheet name from strSheetName.
    ''' It does not read the id attribute that GetStyleSheetForSaving writes. The root must have a
    ''' DocumentSettings child. Within each recognised section, every child that is queried without
    ''' a Nothing check must exist, because InnerText is read directly from the result of
    ''' SelectSingleNode.
    ''' </summary>
    Public Sub New(ByVal xmlDoc As System.Xml.XmlDocument, ByVal strSheetName As String)
        Dim prstyle As clsPrintStyleElement
        Dim element As Xml.XmlElement
        Dim elementHF As Xml.XmlElement
        Dim elementDocSettings As Xml.XmlElement
        Dim subElement As Xml.XmlElement

        m_strSheetName = strSheetName


        m_Styles = New Dictionary(Of String, clsPrintStyleElement)
        m_HFStyles = New Dictionary(Of String, clsPrintStyleElement)
        With Me
            ' Replaces the four Nothing entries of the declared array with empty strings. As a
            ' result, GetCashColumnTitle returns "" rather than Nothing when no CashColumns
            ' section is read.
            .m_strCashColumnTitles = New String() {"", "", "", ""}
        End With
        element = xmlDoc.DocumentElement
        ' Each StyleElement becomes a clsPrintStyleElement keyed by its Name. Dictionary.Add
        ' throws ArgumentException if two elements share a Name, so names must be unique within
        ' Styles. HFStyles is a separate dictionary and may reuse the same names.
        For Each subElement In element.SelectNodes("Styles/StyleElement")
            prstyle = New clsPrintStyleElement(subElement)
            m_Styles.Add(prstyle.Name, prstyle)
        Next
        For Each elementHF In element.SelectNodes("HFStyles/StyleElement")
            prstyle = New clsPrintStyleElement(elementHF)
            m_HFStyles.Add(prstyle.Name, prstyle)
        Next
        ' Sections are handled in document order, and unknown names are skipped. If a section
        ' appears twice, the second overwrites the values from the first. Every child node is
        ' taken as an XmlElement, so DocumentSettings should contain only elements.
        For Each elementDocSettings In element.SelectSingleNode("DocumentSettings").ChildNodes
            Select Case elementDocSettings.Name
                Case "Margins"
                    elementDocSettings.SelectSingleNode("Top")
                    ' TryParse writes 0 to the field when it fails, so the fallback assignment is
                    ' needed. For example, Top text "abc" gives 2, not 0.
                    If Single.TryParse(elementDocSettings.SelectSingleNode("Top").InnerText, m_singTopMargin) = False Then m_singTopMargin = 2
                    If Single.TryParse(elementDocSettings.SelectSingleNode("Left").InnerText, m_singLeftMargin) = False Then m_singLeftMargin = 3
                    If Single.TryParse(elementDocSettings.SelectSingleNode("Right").InnerText, m_singRightMargin) = False Then m_singRightMargin = 2
                    If Single.TryParse(elementDocSettings.SelectSingleNode("Bottom").InnerText, m_singBottomMargin) = False Then m_singBottomMargin = 2
                Case "Headers"
                    m_strHeaderLeft = elementDocSettings.SelectSingleNode("Left").InnerText
                    m_strHeaderCentre = elementDocSettings.SelectSingleNode("Center").InnerText
                    m_strHeaderRight = elementDocSettings.SelectSingleNode("Right").InnerText
                Case "Footers"
                    m_strFooterLeft = elementDocSettings.SelectSingleNode("Left").InnerText
                    m_strFooterCentre = elementDocSettings.SelectSingleNode("Center").InnerText
                    m_strFooterRight = elementDocSettings.SelectSingleNode("Right").InnerText
                Case "TitlePage"
                    ' These assignments rely on implicit conversion of the text. Display must be
                    ' integer text, and the flags must be text such as "True" or "False", which is
                    ' what saving writes. Text that does not convert throws InvalidCastException.
                    m_intTitlePageDisplay = elementDocSettings.SelectSingleNode("Display").InnerText
                    m_strTitlePageLoc = elementDocSettings.SelectSingleNode("CustomPath").InnerText
                    m_boolTitlePageIncludeInPageNumbers = elementDocSettings.SelectSingleNode("IncludeInPageNumbering").InnerText
                    m_boolTitlePageDisplayHeadersFooters = elementDocSettings.SelectSingleNode("DisplayHF").InnerText
                Case "TOC"
                    m_boolTOCDisplay = elementDocSettings.SelectSingleNode("Display").InnerText
                    m_boolTOCIncludeInPageNumbers = elementDocSettings.SelectSingleNode("IncludeInPageNumbering").InnerText
                    m_boolTOCDisplayHeadersFooters = elementDocSettings.SelectSingleNode("DisplayHF").InnerText
                Case "CashColumns"
                    ' NumberToDisplay is converted implicitly and must be numeric text.
                    ' CashColWidth falls back instead of throwing, so an empty CashColWidth gives
                    ' 2.5.
                    m_intCashColumnsTotal = elementDocSettings.SelectSingleNode("NumberToDisplay").InnerText
                    If Single.TryParse(elementDocSettings.SelectSingleNode("CashColWidth").InnerText, m_singleCashColumnWidth) = False Then m_singleCashColumnWidth = 2.5
                    m_strCashColumnTitles(0) = elementDocSettings.SelectSingleNode("ColTitles/CT1").InnerText
                    m_strCashColumnTitles(1) = elementDocSettings.SelectSingleNode("ColTitles/CT2").InnerText
                    m_strCashColumnTitles(2) = elementDocSettings.SelectSingleNode("ColTitles/CT3").InnerText
                    m_strCashColumnTitles(3) = elementDocSettings.SelectSingleNode("ColTitles/CT4").InnerText
                    m_boolIncludeCollectionAtEndOfSection = elementDocSettings.SelectSingleNode("DisplaySectionCollections").InnerText
                    m_strCurrencySymbol = elementDocSettings.SelectSingleNode("CurrencySymbol").InnerText
                    ' Set without any condition because the saved XML has no element for this
                    ' flag. A clone therefore always gets True, since the saved layout always
                    ' includes CashColumns.
                    m_boolDisplaySignaturesOnFinalSummary = True
                Case "General"
                    ' IssueDate is read only when SpecifyIssueDate is true. Otherwise, or when the
                    ' text does not parse, the date is the moment of construction, so loading the
                    ' same XML twice can give different dates.
                    m_boolSpecifyIssueDate = elementDocSettings.SelectSingleNode("SpecifyIssueDate").InnerText
                    If m_boolSpecifyIssueDate = True Then
                        If Date.TryParse(elementDocSettings.SelectSingleNode("IssueDate").InnerText, m_IssueDate) = False Then m_IssueDate = Date.Now
                    Else
                        m_IssueDate = Date.Now
                    End If
                    ' ShowRefSpecCrossRef, ShowThumbTabs, ShowHFLine, WarnIncomp and HideNRTrade
                    ' are optional. A missing element gives the default. Text that
                    ' Boolean.TryParse rejects gives False; it accepts only True or False, in any
                    ' letter case.
                    If Not elementDocSettings.SelectSingleNode("ShowRefSpecCrossRef") Is Nothing Then
                        If Boolean.TryParse(elementDocSettings.SelectSingleNode("ShowRefSpecCrossRef").InnerText, m_boolShowRefSpecCrossRef) = False Then m_boolShowRefSpecCrossRef = False
                    Else
                        m_boolShowRefSpecCrossRef = False
                    End If
                    If Not elementDocSettings.SelectSingleNode("ShowThumbTabs") Is Nothing Then
                        If Boolean.TryParse(elementDocSettings.SelectSingleNode("ShowThumbTabs").InnerText, m_boolThumbTabs) = False Then m_boolThumbTabs = False
                    Else
                        m_boolThumbTabs = False
                    End If
                    If Not elementDocSettings.SelectSingleNode("ShowHFLine") Is Nothing Then
                        If Boolean.TryParse(elementDocSettings.SelectSingleNode("ShowHFLine").InnerText, m_boolHFLine) = False Then m_boolHFLine = False
                    Else
                        m_boolHFLine = False
                    End If
                    ' WarnIncomp is the only optional flag whose missing-element default is True,
                    ' while text that does not parse still gives False. No element means True, but
                    ' "yes" means False.
                    If Not elementDocSettings.SelectSingleNode("WarnIncomp") Is Nothing Then
                        If Boolean.TryParse(elementDocSettings.SelectSingleNode("WarnIncomp").InnerText, m_boolIncompleteWarn) = False Then m_boolIncompleteWarn = False
                    Else
                        m_boolIncompleteWarn = True
                    End If
                    ' The DateFormat element must exist, but if it is empty the format falls back
                    ' to "dd MMM yyyy".
                    m_strDateFormat = elementDocSettings.SelectSingleNode("DateFormat").InnerText
                    If m_strDateFormat = "" Then m_strDateFormat = "dd MMM yyyy"
                    ' PageOffset falls back to 0 for text that is not an integer, such as "2.5" or
                    ' "".
                    If Integer.TryParse(elementDocSettings.SelectSingleNode("PageOffset").InnerText, m_intPageOffset) = False Then m_intPageOffset = 0
                    ' StartSectionOnNewPage has no fallback and is converted implicitly, so the
                    ' element must be present and its text must convert to a Boolean.
                    m_boolStartSectionOnNewPage = elementDocSettings.SelectSingleNode("StartSectionOnNewPage").InnerText
                    If Not elementDocSettings.SelectSingleNode("HideNRTrade") Is Nothing Then
                        If Boolean.TryParse(elementDocSettings.SelectSingleNode("HideNRTrade").InnerText, m_boolHideNRTrades) = False Then m_boolHideNRTrades = False
                    Else
                        m_boolHideNRTrades = False
                    End If
            End Select
        Next
    End Sub
    Public ReadOnly Property SheetName() As String
        Get
            Return m_strSheetName
        End Get
    End Property
    Public Property RefSpecCrossRefs() As Boolean
        Get
            Return m_boolShowRefSpecCrossRef
        End Get
        Set(ByVal value As Boolean)
            m_boolShowRefSpecCrossRef = value
        End Set
    End Property
    Public Property DocTitle() As String
        Get
            Return m_strDocTitle
        End Get
        Set(ByVal value As String)
            m_strDocTitle = value
        End Set
    End Property
    Public Property HeaderLeft() As String
        Get
            Return m_strHeaderLeft
        End Get
        Set(ByVal value As String)
            m_strHeaderLeft = value
        End Set
    End Property
    Public Property HeaderCentre() As String
        Get
            Return m_strHeaderCentre
        End Get
        Set(ByVal value As String)
            m_strHeaderCentre = value
        End Set
    End Property
    Public Property HeaderRight() As String
        Get
            Return m_strHeaderRight
        End Get
        Set(ByVal value As String)
            m_strHeaderRight = value
        End Set
    End Property
    Public Property FooterRight() As String
        Get
            Return m_strFooterRight
        End Get
        Set(ByVal value As String)
            m_strFooterRight = value
        End Set
    End Property
    Public Property FooterCentre() As String
        Get
            Return m_strFooterCentre
        End Get
        Set(ByVal value As String)
            m_strFooterCentre = value
        End Set
    End Property
    Public Property FooterLeft() As String
        Get
            Return m_strFooterLeft
        End Get
        Set(ByVal value As String)
            m_strFooterLeft = value
        End Set
    End Property
    Public Property MarginTop() As Single
        Get
            Return m_singTopMargin
        End Get
        Set(ByVal value As Single)
            m_singTopMargin = value
        End Set
    End Property
    Public Property MarginLeft() As Single
        Get
            Return m_singLeftMargin
        End Get
        Set(ByVal value As Single)
            m_singLeftMargin = value
        End Set
    End Property
    Public Property MarginRight() As Single
        Get
            Return m_singRightMargin
        End Get
        Set(ByVal value As Single)
            m_singRightMargin = value
        End Set
    End Property
    Public Property MarginBottom() As Single
        Get
            Return m_singBottomMargin
        End Get
        Set(ByVal value As Single)
            m_singBottomMargin = value
        End Set
    End Property
    ''' <summary>
    ''' The field is a Single, but only this setter writes it. It therefore always holds a whole
    ''' Short value or 0, and the getter's narrowing loses nothing.
    ''' </summary>
    Public Property PaperWidth() As Short
        Get
            Return m_singPaperWidth
        End Get
        Set(ByVal value As Short)
            m_singPaperWidth = value
        End Set
    End Property
    Public Property DisplayTitlePage() As Integer
        Get
            Return m_intTitlePageDisplay
        End Get
        Set(ByVal value As Integer)
            m_intTitlePageDisplay = value
        End Set
    End Property
    Public Property DisplayTOC() As Boolean
        Get
            Return m_boolTOCDisplay
        End Get
        Set(ByVal value As Boolean)
            m_boolTOCDisplay = value
        End Set
    End Property
    Public Property IncludeTOCInPageNumbers() As Boolean
        Get
            Return m_boolTOCIncludeInPageNumbers
        End Get
        Set(ByVal value As Boolean)
            m_boolTOCIncludeInPageNumbers = value
        End Set
    End Property
    Public Property IncludeTitlePageInPageNumbers() As Boolean
        Get
            Return m_boolTitlePageIncludeInPageNumbers
        End Get
        Set(ByVal value As Boolean)
            m_boolTitlePageIncludeInPageNumbers = value
        End Set
    End Property
    Public Property DisplayTitlePageHeadersFooters() As Boolean
        Get
            Return m_boolTitlePageDisplayHeadersFooters
        End Get
        Set(ByVal value As Boolean)
            m_boolTitlePageDisplayHeadersFooters = value
        End Set
    End Property
    Public Property DisplayTOCHeadersFooters() As Boolean
        Get
            Return m_boolTOCDisplayHeadersFooters
        End Get
        Set(ByVal value As Boolean)
            m_boolTOCDisplayHeadersFooters = value
        End Set
    End Property
    Public Property DisplayHFLine() As Boolean
        Get
            Return m_boolHFLine
        End Get
        Set(ByVal value As Boolean)
            m_boolHFLine = value
        End Set
    End Property
    Public Property WarnOnIncompeteItems() As Boolean
        Get
            Return m_boolIncompleteWarn
        End Get
        Set(ByVal value As Boolean)
            m_boolIncompleteWarn = value
        End Set
    End Property
    ''' <summary>
    ''' Read from General/PageOffset and set to 0 when that text is not an integer. This class only
    ''' stores the value and does not apply it.
    ''' </summary>
    Public Property PageNumberOffset() As Integer
        Get
            Return m_intPageOffset
        End Get
        Set(ByVal value As Integer)
            m_intPageOffset = value
        End Set
    End Property
    Public Property TitlePageLocation() As String
        Get
            Return m_strTitlePageLoc
        End Get
        Set(ByVal value As String)
            m_strTitlePageLoc = value
        End Set
    End Property
    Public Property SpecifyIssueDate() As Boolean
        Get
            Return m_boolSpecifyIssueDate
        End Get
        Set(ByVal value As Boolean)
            m_boolSpecifyIssueDate = value
        End Set
    End Property
    Public Property IssueDate() As Date
        Get
            Return m_IssueDate
        End Get
        Set(ByVal value As Date)
            m_IssueDate = value
        End Set
    End Property
    Public Property DateFormat() As String
        Get
            Return m_strDateFormat
        End Get
        Set(ByVal value As String)
            m_strDateFormat = value
        End Set
    End Property
    Public Property HideNRTrades() As Boolean
        Get
            Return m_boolHideNRTrades
        End Get
        Set(ByVal value As Boolean)
            m_boolHideNRTrades = value
        End Set
    End Property
    Public Property StartSectionOnNewPage() As Boolean
        Get
            Return m_boolStartSectionOnNewPage
        End Get
        Set(ByVal value As Boolean)
            m_boolStartSectionOnNewPage = value
        End Set
    End Property
    Public Property CashColumnTotal() As Integer
        Get
            Return m_intCashColumnsTotal
        End Get
        Set(ByVal value As Integer)
            m_intCashColumnsTotal = value
        End Set
    End Property
    Public Property CashColumnWidth() As Single
        Get
            Return m_singleCashColumnWidth
        End Get
        Set(ByVal value As Single)
            m_singleCashColumnWidth = value
        End Set
    End Property
    ''' <summary>
    ''' id is a zero-based index from 0 to 3, and any other value throws IndexOutOfRangeException.
    ''' Index 0 is saved as CT1 and index 3 as CT4.
    ''' </summary>
    Public Sub SetCashColumnTitle(ByVal id As Integer, ByVal value As String)
        m_strCashColumnTitles(id) = value
    End Sub
    ''' <summary>
    ''' Uses the same 0 to 3 range. A sheet loaded without a CashColumns section returns "" for each
    ''' index.
    ''' </summary>
    Public Function GetCashColumnTitle(ByVal id As Integer) As String
        Return m_strCashColumnTitles(id)
    End Function
    Public Property CurrencySymbol() As String
        Get
            Return m_strCurrencySymbol
        End Get
        Set(ByVal value As String)
            m_strCurrencySymbol = value
        End Set
    End Property
    Public Property DisplaySectionCollection() As Boolean
        Get
            Return m_boolIncludeCollectionAtEndOfSection
        End Get
        Set(ByVal value As Boolean)
            m_boolIncludeCollectionAtEndOfSection = value
        End Set
    End Property
    Public Property DisplaySignaturesOnFinalSummary() As Boolean
        Get
            Return m_boolDisplaySignaturesOnFinalSummary
        End Get
        Set(ByVal value As Boolean)
            m_boolDisplaySignaturesOnFinalSummary = value
        End Set
    End Property
    Public Property DisplayThumbTabs() As Boolean
        Get
            Return m_boolThumbTabs
        End Get
        Set(ByVal value As Boolean)
            m_boolThumbTabs = value
        End Set
    End Property
    ''' <summary>
    ''' Returns a new list of the keys, so callers may change it without touching the dictionary.
    ''' The list follows the dictionary's enumeration order.
    ''' </summary>
    Public Function GetListOfStyles() As List(Of String)
        Dim lstResult As List(Of String)

        lstResult = New List(Of String)
        lstResult.AddRange(m_Styles.Keys)

        Return lstResult
    End Function
    Public Function GetListOfHFStyles() As List(Of String)
        Dim lstResult As List(Of String)

        lstResult = New List(Of String)
        lstResult.AddRange(m_HFStyles.Keys)

        Return lstResult
    End Function
    ''' <summary>
    ''' Uses the indexer, so an unknown name throws KeyNotFoundException. GetSelectedStyle instead
    ''' returns Nothing for an unknown name.
    ''' </summary>
    Public Function GetSelectedHFStyle(ByVal strStyleName As String) As clsPrintStyleElement
        Dim style As clsPrintStyleElement

        style = m_HFStyles(strStyleName)
        Return style
    End Function
    ''' <summary>
    ''' Adds the style under strStyleName or replaces the one already there. The key itself is never
    ''' written when saving, and the constructor keys reloaded styles by their Name. A key that
    ''' differs from style.Name is therefore lost after a save and reload or after Clone.
    ''' </summary>
    Public Sub SaveSelectedHFStyle(ByVal strStyleName As String, ByVal style As clsPrintStyleElement)
        m_HFStyles(strStyleName) = style
    End Sub
    ''' <summary>
    ''' Returns Nothing for an unknown name, so callers must check the result before using it.
    ''' </summary>
    Public Function GetSelectedStyle(ByVal strStyleName As String) As clsPrintStyleElement
        Dim style As clsPrintStyleElement

        If m_Styles.ContainsKey(strStyleName) Then
            style = m_Styles(strStyleName)
        Else
            style = Nothing
        End If
        Return style
    End Function
    ''' <summary>
    ''' Add throws ArgumentException if the name is already present. SaveSelectedStyle, by contrast,
    ''' overwrites an existing entry.
    ''' </summary>
    Friend Sub InsertStyle(ByVal strStyleName As String, ByVal style As clsPrintStyleElement)
        m_Styles.Add(strStyleName, style)
    End Sub
    ''' <summary>
    ''' Adds or replaces in the same way as SaveSelectedHFStyle, and the same point about the key
    ''' not being saved applies.
    ''' </summary>
    Public Sub SaveSelectedStyle(ByVal strStyleName As String, ByVal style As clsPrintStyleElement)
        m_Styles(strStyleName) = style
    End Sub
    ''' <summary>
    ''' Appends printing-form elements, for every body style and then every HF style, under the
    ''' first StyleSheet element of the caller's document. It does nothing if the document or that
    ''' element is missing. The True argument of the Obsolete attribute makes any call to this
    ''' method a compile error.
    ''' </summary>
    <Obsolete("Not used any more", True)> Public Sub PopulateStyleSheet(ByRef xmlDoc As System.Xml.XmlDocument)
        Dim element As Xml.XmlElement
        Dim elementStyleSheet As Xml.XmlElement
        Dim current As clsPrintStyleElement
        Dim currentHF As clsPrintStyleElement

        If xmlDoc Is Nothing Then Exit Sub
        elementStyleSheet = xmlDoc.SelectSingleNode("//StyleSheet")
        If elementStyleSheet Is Nothing Then Exit Sub
        For Each current In m_Styles.Values
            element = xmlDoc.CreateElement(current.XmlTagName)
            current.PopulateXmlElementAsRTFForPrinting(element)
            elementStyleSheet.AppendChild(element)
        Next
        For Each currentHF In m_HFStyles.Values
            element = xmlDoc.CreateElement(currentHF.XmlTagName)
            currentHF.PopulateXmlElementAsRTFForPrinting(element)
            elementStyleSheet.AppendChild(element)
        Next
    End Sub
    ''' <summary>
    ''' Builds a new document whose StyleSheet root gets one child per style. Body styles come first
    ''' and header/footer styles after, each in dictionary order. Each child is named by XmlTagName
    ''' and filled by PopulateXmlElementAsRTFForPrinting. Document settings are not included.
    ''' </summary>
    Public Function RetrieveStyleSheet() As System.Xml.XmlDocument
        Dim xmlDoc As Xml.XmlDocument
        Dim element As Xml.XmlElement
        Dim elementStyleSheet As Xml.XmlElement
        Dim current As clsPrintStyleElement
        Dim currentHF As clsPrintStyleElement
        Dim blnIsTransparent As Boolean

        xmlDoc = New Xml.XmlDocument
        xmlDoc.LoadXml("<StyleSheet/>")
        blnIsTransparent = False
        If xmlDoc Is Nothing Then Return xmlDoc
        elementStyleSheet = xmlDoc.SelectSingleNode("//StyleSheet")
        If elementStyleSheet Is Nothing Then Return xmlDoc
        For Each current In m_Styles.Values
            element = xmlDoc.CreateElement(current.XmlTagName)
            current.PopulateXmlElementAsRTFForPrinting(element)
            blnIsTransparent = False
            elementStyleSheet.AppendChild(element)
        Next
        For Each currentHF In m_HFStyles.Values
            element = xmlDoc.CreateElement(currentHF.XmlTagName)
            currentHF.PopulateXmlElementAsRTFForPrinting(element)
            blnIsTransparent = False
            elementStyleSheet.AppendChild(element)
        Next
        Return xmlDoc
    End Function
    ''' <summary>
    ''' Writes the layout the constructor reads. The root carries the sheet name as an id attribute.
    ''' DocumentSettings holds Margins, Headers, Footers, CashColumns, TitlePage, TOC and General,
    ''' followed by Styles and HFStyles. Numbers and flags become text through implicit conversion,
    ''' so True is written as "True" and numbers appear as the current culture formats them.
    ''' </summary>
    Public Function GetStyleSheetForSaving() As System.Xml.XmlDocument
        Dim xmlDoc As Xml.XmlDocument
        Dim elementRoot As Xml.XmlElement
        Dim elementSubA As Xml.XmlElement
        Dim elementSubB As Xml.XmlElement
        Dim elementSubC As Xml.XmlElement
        Dim elementSubD As Xml.XmlElement

        xmlDoc = New Xml.XmlDocument
        xmlDoc.LoadXml("<StyleSheet/>")
        elementRoot = xmlDoc.DocumentElement
        elementRoot.SetAttribute("id", m_strSheetName)
        elementSubA = xmlDoc.CreateElement("DocumentSettings")
        'Margins
        elementSubB = xmlDoc.CreateElement("Margins")
        elementSubC = xmlDoc.CreateElement("Top")
        ' Writing all four margins means the constructor's TryParse calls do not fall back to
        ' defaults on reload, as long as the culture is unchanged.
        elementSubC.InnerText = m_singTopMargin
        elementSubB.AppendChild(elementSubC)
        elementSubC = xmlDoc.CreateElement("Left")
        elementSubC.InnerText = m_singLeftMargin
        elementSubB.AppendChild(elementSubC)
        elementSubC = xmlDoc.CreateElement("Right")
        elementSubC.InnerText = m_singRightMargin
        elementSubB.AppendChild(elementSubC)
        elementSubC = xmlDoc.CreateElement("Bottom")
        elementSubC.InnerText = m_singBottomMargin
        elementSubB.AppendChild(elementSubC)
        elementSubA.AppendChild(elementSubB)
        'Headers
        elementSubB = xmlDoc.CreateElement("Headers")
        elementSubC = xmlDoc.CreateElement("Left")
        elementSubC.InnerText = m_strHeaderLeft
        elementSubB.AppendChild(elementSubC)
        elementSubC = xmlDoc.CreateElement("Center")
        elementSubC.InnerText = m_strHeaderCentre
        elementSubB.AppendChild(elementSubC)
        elementSubC = xmlDoc.CreateElement("Right")
        elementSubC.InnerText = m_strHeaderRight
        elementSubB.AppendChild(elementSubC)
        elementSubA.AppendChild(elementSubB)
        'Footers
        elementSubB = xmlDoc.CreateElement("Footers")
        elementSubC = xmlDoc.CreateElement("Left")
        elementSubC.InnerText = m_strFooterLeft
        elementSubB.AppendChild(elementSubC)
        elementSubC = xmlDoc.CreateElement("Center")
        elementSubC.InnerText = m_strFooterCentre
        elementSubB.AppendChild(elementSubC)
        elementSubC = xmlDoc.CreateElement("Right")
        elementSubC.InnerText = m_strFooterRight
        elementSubB.AppendChild(elementSubC)
        elementSubA.AppendChild(elementSubB)
        'Cash Columns
        elementSubB = xmlDoc.CreateElement("CashColumns")
        elementSubC = xmlDoc.CreateElement("NumberToDisplay")
        elementSubC.InnerText = m_intCashColumnsTotal
        elementSubB.AppendChild(elementSubC)
        elementSubC = xmlDoc.CreateElement("CashColWidth")
        elementSubC.InnerText = m_singleCashColumnWidth
        elementSubB.AppendChild(elementSubC)
        elementSubC = xmlDoc.CreateElement("DisplaySectionCollections")
        elementSubC.InnerText = m_boolIncludeCollectionAtEndOfSection
        elementSubB.AppendChild(elementSubC)
        elementSubC = xmlDoc.CreateElement("CurrencySymbol")
        elementSubC.InnerText = m_strCurrencySymbol
        elementSubB.AppendChild(elementSubC)
        ' The four titles are nested under ColTitles so that the constructor's ColTitles/CT1 to
        ' CT4 paths find them.
        elementSubC = xmlDoc.CreateElement("ColTitles")
        elementSubD = xmlDoc.CreateElement("CT1")
        elementSubD.InnerText = m_strCashColumnTitles(0)
        elementSubC.AppendChild(elementSubD)
        elementSubD = xmlDoc.CreateElement("CT2")
        elementSubD.InnerText = m_strCashColumnTitles(1)
        elementSubC.AppendChild(elementSubD)
        elementSubD = xmlDoc.CreateElement("CT3")
        elementSubD.InnerText = m_strCashColumnTitles(2)
        elementSubC.AppendChild(elementSubD)
        elementSubD = xmlDoc.CreateElement("CT4")
        elementSubD.InnerText = m_strCashColumnTitles(3)
        elementSubC.AppendChild(elementSubD)
        elementSubB.AppendChild(elementSubC)
        elementSubA.AppendChild(elementSubB)
        'Title Page
        elementSubB = xmlDoc.CreateElement("TitlePage")
        elementSubC = xmlDoc.CreateElement("Display")
        elementSubC.InnerText = m_intTitlePageDisplay
        elementSubB.AppendChild(elementSubC)
        elementSubC = xmlDoc.CreateElement("CustomPath")
        elementSubC.InnerText = m_strTitlePageLoc
        elementSubB.AppendChild(elementSubC)
        elementSubC = xmlDoc.CreateElement("IncludeInPageNumbering")
        elementSubC.InnerText = m_boolTitlePageIncludeInPageNumbers
        elementSubB.AppendChild(elementSubC)
        elementSubC = xmlDoc.CreateElement("DisplayHF")
        elementSubC.InnerText = m_boolTitlePageDisplayHeadersFooters
        elementSubB.AppendChild(elementSubC)
        elementSubA.AppendChild(elementSubB)
        elementSubB = xmlDoc.CreateElement("TOC")
        elementSubC = xmlDoc.CreateElement("Display")
        elementSubC.InnerText = m_boolTOCDisplay
        elementSubB.AppendChild(elementSubC)
        elementSubC = xmlDoc.CreateElement("IncludeInPageNumbering")
        elementSubC.InnerText = m_boolTOCIncludeInPageNumbers
        elementSubB.AppendChild(elementSubC)
        elementSubC = xmlDoc.CreateElement("DisplayHF")
        elementSubC.InnerText = m_boolTOCDisplayHeadersFooters
        elementSubB.AppendChild(elementSubC)
        elementSubA.AppendChild(elementSubB)

        elementSubB = xmlDoc.CreateElement("General")
        elementSubC = xmlDoc.CreateElement("SpecifyIssueDate")
        elementSubC.InnerText = m_boolSpecifyIssueDate
        elementSubB.AppendChild(elementSubC)
        elementSubC = xmlDoc.CreateElement("IssueDate")
        ' Written even when SpecifyIssueDate is False, although the constructor then ignores it.
        ' ToString uses the current culture, as does Date.TryParse on reload. A sheet moved
        ' between cultures may therefore fail to parse and fall back to the load time.
        elementSubC.InnerText = m_IssueDate.ToString
        elementSubB.AppendChild(elementSubC)
        elementSubC = xmlDoc.CreateElement("DateFormat")
        elementSubC.InnerText = m_strDateFormat
        elementSubB.AppendChild(elementSubC)
        elementSubC = xmlDoc.CreateElement("PageOffset")
        elementSubC.InnerText = m_intPageOffset
        elementSubB.AppendChild(elementSubC)
        elementSubC = xmlDoc.CreateElement("StartSectionOnNewPage")
        elementSubC.InnerText = m_boolStartSectionOnNewPage
        elementSubB.AppendChild(elementSubC)
        elementSubC = xmlDoc.CreateElement("ShowRefSpecCrossRef")
        elementSubC.InnerText = m_boolShowRefSpecCrossRef
        elementSubB.AppendChild(elementSubC)
        elementSubC = xmlDoc.CreateElement("ShowThumbTabs")
        elementSubC.InnerText = m_boolThumbTabs
        elementSubB.AppendChild(elementSubC)
        elementSubC = xmlDoc.CreateElement("ShowHFLine")
        elementSubC.InnerText = m_boolHFLine
        elementSubB.AppendChild(elementSubC)
        elementSubC = xmlDoc.CreateElement("WarnIncomp")
        elementSubC.InnerText = m_boolIncompleteWarn
        elementSubB.AppendChild(elementSubC)
        ' All five optional General flags are always written, so a reloaded sheet never uses the
        ' missing-element defaults, such as True for WarnIncomp.
        elementSubC = xmlDoc.CreateElement("HideNRTrade")
        elementSubC.InnerText = m_boolHideNRTrades
        elementSubB.AppendChild(elementSubC)
        elementSubA.AppendChild(elementSubB)

        ' DocumentSettings joins the root before Styles and HFStyles. The constructor looks
        ' sections up by path, so this order does not matter for loading.
        elementRoot.AppendChild(elementSubA)

        elementSubA = xmlDoc.CreateElement("Styles")
        Dim clsSE As clsPrintStyleElement
        For Each clsSE In m_Styles.Values
            ' The result of PopulateXmlElementForSaving is imported, together with its children,
            ' into xmlDoc, because AppendChild accepts only nodes owned by the same document. The
            ' constructor reads these back only if they are named StyleElement.
            elementSubA.AppendChild(xmlDoc.ImportNode(clsSE.PopulateXmlElementForSaving, True))
        Next
        elementRoot.AppendChild(elementSubA)

        elementSubA = xmlDoc.CreateElement("HFStyles")
        For Each clsSE In m_HFStyles.Values
            elementSubA.AppendChild(xmlDoc.ImportNode(clsSE.PopulateXmlElementForSaving, True))
        Next
        elementRoot.AppendChild(elementSubA)

        Return xmlDoc
    End Function

    ''' <summary>
    ''' Copies by saving to XML and constructing from that XML, so the copy has its own dictionaries
    ''' and newly built style elements. Only what GetStyleSheetForSaving writes carries across:
    ''' DocTitle becomes Nothing, PaperWidth becomes 0 and DisplaySignaturesOnFinalSummary becomes
    ''' True. If SpecifyIssueDate is False, IssueDate becomes the time of the clone.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim xmlDoc As System.Xml.XmlDocument
        Dim ssCopy As clsPrintStyleSheet

        xmlDoc = Me.GetStyleSheetForSaving
        ' The current name is passed explicitly, because the constructor ignores the id attribute
        ' written into xmlDoc.
        ssCopy = New clsPrintStyleSheet(xmlDoc, m_strSheetName)

        Return ssCopy

    End Function
End Class
