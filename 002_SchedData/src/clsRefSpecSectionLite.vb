Imports System.Xml

''' <summary>
''' A lightweight version of the section - this does not retain the entire document invariably, instead
''' it holds just the section as an xml structure.
''' </summary>
''' <remarks></remarks>
Public Class clsRefSpecSectionLite
    Implements IComparable

    ' An ID for uniquely identifying this
    Private m_strSectionKey As String
    ' the text (description)
    Private m_strSectionTitle As String

    ' the document version of the section
    Private m_xmlDoc As XmlDocument

    ''' <summary>
    ''' Constructor - passed the section element and style sheet (if applicable)
    ''' </summary>
    ''' <param name="xmlDom"></param>
    ''' <param name="xmlPrintStyleSheet"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal xmlDom As XmlElement, Optional ByVal xmlPrintStyleSheet As XmlElement = Nothing)
        ' Number becomes the key for lookups and sorting. A missing attribute gives an empty key,
        ' not Nothing.
        m_strSectionKey = xmlDom.GetAttribute("Number")
        m_strSectionTitle = xmlDom.GetAttribute("Title")
        m_xmlDoc = New XmlDocument
        ' The StyleSheet placeholder is created before the section is appended, so it is always
        ' the first child. The ReplaceChild below depends on that.
        m_xmlDoc.LoadXml("<RefSpecSection><StyleSheet/></RefSpecSection>")
        ' Import the section to the doc
        Dim xmlSection As XmlElement = m_xmlDoc.ImportNode(xmlDom, True)
        ' Docroot is the document root so initially there are no
        ' children of that root...so just append the child
        m_xmlDoc.SelectSingleNode("RefSpecSection").AppendChild(xmlSection)

        ' set up style sheet
        If xmlPrintStyleSheet IsNot Nothing Then
            xmlSection = m_xmlDoc.ImportNode(xmlPrintStyleSheet, True)
            ' SetStyleSheetElement later finds the sheet by the path /RefSpecSection/StyleSheet,
            ' so a sheet passed here needs that element name to be replaceable later.
            m_xmlDoc.DocumentElement.ReplaceChild(xmlSection, m_xmlDoc.DocumentElement.FirstChild)
        End If

        xmlSection = Nothing
    End Sub

    Public ReadOnly Property SectionKey() As String
        Get
            Return Me.m_strSectionKey
        End Get
    End Property

    Public ReadOnly Property SectionTitle() As String
        Get
            Return Me.m_strSectionTitle
        End Get
    End Property

    Public ReadOnly Property SectionXML() As XmlDocument
        Get
            Return Me.m_xmlDoc
        End Get
    End Property

    ''' <summary>
    ''' Titles are returned in document order, and subsections without a Title give empty strings.
    ''' </summary>
    Public ReadOnly Property ListOfSubSectionTitles() As List(Of String)
        Get
            Dim lstReturn As New List(Of String)
            Dim xmlNodes As XmlNodeList = m_xmlDoc.SelectNodes("//SubSection")
            Dim xmlNode As XmlElement
            For Each xmlNode In xmlNodes
                lstReturn.Add(xmlNode.GetAttribute("Title"))
            Next
            Return lstReturn
        End Get
    End Property

    ''' <summary>
    ''' A StyleSheet element must be directly under RefSpecSection, because it is the node being
    ''' replaced.
    ''' </summary>
    Public Sub SetStyleSheetElement(ByVal xmlStyles As XmlElement)
        Dim xmlNodeRoot As XmlElement = m_xmlDoc.SelectSingleNode("/RefSpecSection")
        ' Note the style sheet should always be the first element under the RefSpecSection node
        Dim xmlNodeOldStyles As XmlElement = m_xmlDoc.SelectSingleNode("/RefSpecSection/StyleSheet")
        Dim xmlNodeNewStyles As XmlElement = m_xmlDoc.ImportNode(xmlStyles, True)
        If xmlNodeRoot IsNot Nothing Then
            xmlNodeRoot.ReplaceChild(xmlNodeNewStyles, xmlNodeOldStyles)
        End If
    End Sub

    Public Function GetNamedSubSection(ByVal strSubSectionTitle As String) As XmlDocument
        Dim xmlReturn As New XmlDocument

        ' The title is written into the XPath as a quoted literal suited to the quotes it
        ' contains.
        Dim xpQuery As String = "//SubSection[@Title=%1]"
        xpQuery = xpQuery.Replace("%1", clsPrelimSection.XPathLiteral(strSubSectionTitle))
        Dim StyleSheet As String = m_xmlDoc.SelectSingleNode("//StyleSheet").OuterXml
        ' Only the first subsection with that title is used. The title must exist, or OuterXml is
        ' read from Nothing.
        xmlReturn.LoadXml("<Fragment>" & StyleSheet & _
                          m_xmlDoc.SelectSingleNode(xpQuery).OuterXml & "</Fragment>")

        Return xmlReturn
    End Function

    ''' <summary>
    ''' Each clause gets its own fragment with its own copy of the style sheet. An unknown title
    ''' gives an empty list.
    ''' </summary>
    Public Function GetListClauseXML(ByVal strSubSectionTitle As String) As List(Of XmlDocument)
        Dim lstReturn As New List(Of XmlDocument)
        Dim xmlReturn As New XmlDocument

        Dim xpQuery As String = "//SubSection[@Title=%1]/Clause"
        xpQuery = xpQuery.Replace("%1", clsPrelimSection.XPathLiteral(strSubSectionTitle))
        Dim StyleSheet As String = m_xmlDoc.SelectSingleNode("//StyleSheet").OuterXml
        Dim xmlNodes As XmlNodeList = m_xmlDoc.SelectNodes(xpQuery)
        Dim xmlNode As XmlElement
        For Each xmlNode In xmlNodes
            xmlReturn = New XmlDocument
            xmlReturn.LoadXml("<Fragment>" & StyleSheet & xmlNode.OuterXml & "</Fragment>")
            lstReturn.Add(xmlReturn)
        Next
        Return lstReturn
    End Function

    ''' <summary>
    ''' Keys are compared as strings, so "10" sorts before "2".
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
        If TypeOf obj Is clsRefSpecSectionLite Then
            Dim objOther As clsRefSpecSectionLite = obj
            Return m_strSectionKey.CompareTo(objOther.SectionKey)
        Else
            Throw New ArgumentException("object is not a clsSectionLite construct")
        End If
    End Function
End Class
