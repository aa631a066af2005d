''' <summary>
''' Represents a heading in a tree of schedule data, holding nested sub-headings and the
''' constructions directly under it. It is built either recursively from a Heading XML element or
''' from supplied parts, and GetAsXML writes the same shape back. The queries walk the tree
''' depth-first: GetConstructions and GetSubHeadingCount gather results from descendants, and
''' ContainsTrade searches constructions, sub-headings or both. GetCopyOfHeadingByTrade builds a
''' pruned copy that keeps only the branches where the trade has work.
''' </summary>
Public Class SDHeading
    Implements System.IComparable

    Private m_strID As String
    Private m_strTitle As String
    Private m_strNumber As String
    Private m_lstHeadings As List(Of SDHeading)
    Private m_lstConstructions As List(Of SDConstruction)

    Public Sub New(ByVal xmlElemRoot As System.Xml.XmlElement)
        If xmlElemRoot.Name <> "Heading" Then Throw New SchedDataException("Invalid XML Element")
        m_strID = xmlElemRoot.GetAttribute("ID")
        If m_strID = "" Then Throw New SchedDataException("Cannot initalise with a blank ID")
        m_strTitle = xmlElemRoot.GetAttribute("Title")
        ' Number is read from the Code attribute, matching the name GetAsXML writes.
        m_strNumber = xmlElemRoot.GetAttribute("Code")
        m_lstHeadings = New List(Of SDHeading)
        m_lstConstructions = New List(Of SDConstruction)
        Dim head As SDHeading
        ' Direct Heading children recurse through this constructor, so a blank ID or a bad element
        ' anywhere below throws and aborts the whole tree.
        For Each xmlElem As System.Xml.XmlElement In xmlElemRoot.SelectNodes("Heading")
            head = New SDHeading(xmlElem)
            m_lstHeadings.Add(head)
        Next
        Dim cons As SDConstruction
        For Each xmlElem As System.Xml.XmlElement In xmlElemRoot.SelectNodes("Construction")
            cons = New SDConstruction(xmlElem)
            m_lstConstructions.Add(cons)
        Next
    End Sub
    ''' <summary>
    ''' The lists are stored as given, not copied, so later changes to them show through in this
    ''' heading. Nothing for either list becomes an empty list.
    ''' </summary>
    Public Sub New(ByVal strId As String, ByVal strTitle As String, ByVal strNumber As String, ByVal cons As List(Of SDConstruction), ByVal heads As List(Of SDHeading))
        If strId = "" Then Throw New SchedDataException("Cannot initalise with a blank ID")
        m_strID = strId
        m_strTitle = strTitle
        m_strNumber = strNumber
        m_lstConstructions = cons
        If m_lstConstructions Is Nothing Then m_lstConstructions = New List(Of SDConstruction)
        m_lstHeadings = heads
        If m_lstHeadings Is Nothing Then m_lstHeadings = New List(Of SDHeading)
    End Sub

    Public Property ID() As String
        Get
            Return m_strID
        End Get
        Set(ByVal Value As String)
            m_strID = Value
        End Set
    End Property
    Public Property Number() As String
        Get
            Return m_strNumber
        End Get
        Set(ByVal Value As String)
            m_strNumber = Value
        End Set
    End Property
    Public Property Title() As String
        Get
            Return m_strTitle
        End Get
        Set(ByVal Value As String)
            m_strTitle = Value
        End Set
    End Property

    Public ReadOnly Property GetSubHeadings() As List(Of SDHeading)
        Get
            Return m_lstHeadings
        End Get
    End Property
    ''' <summary>
    ''' Returns a new list, so callers can add or remove entries without changing this heading,
    ''' though the construction objects are shared. With bDeep the order is pre-order: this
    ''' heading's own constructions first, then each sub-heading's deep result in turn.
    ''' </summary>
    Public Function GetConstructions(Optional ByVal bDeep As Boolean = False) As List(Of SDConstruction)
        Dim retVal As New List(Of SDConstruction)
        retVal.AddRange(m_lstConstructions)
        If bDeep = True Then
            For Each head As SDHeading In m_lstHeadings
                retVal.AddRange(head.GetConstructions(True))
            Next
        End If
        Return (retVal)
    End Function

    ''' <summary>
    ''' Orders by Number (the Code attribute) using the culture-sensitive String.CompareTo. Any
    ''' object that is not an SDHeading throws ArgumentException.
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
        If TypeOf obj Is SDHeading Then
            Dim other As SDHeading = CType(obj, SDHeading)
            Return m_strNumber.CompareTo(other.Number)
        Else
            Throw New ArgumentException("object is not a clsQUAVOVEXHeading construct")
        End If
    End Function
    ''' <summary>
    ''' With bDeep every descendant is counted. A heading with two children, one of which has three
    ''' children, returns 2 + 3 = 5, and returns 2 without bDeep.
    ''' </summary>
    Public Function GetSubHeadingCount(Optional ByVal bDeep As Boolean = False) As Integer
        If bDeep = False Then Return (m_lstHeadings.Count)
        Dim retVal As Integer = m_lstHeadings.Count
        For Each head As SDHeading In m_lstHeadings
            retVal += head.GetSubHeadingCount(True)
        Next
        Return (retVal)
    End Function

    ''' <summary>
    ''' With bConstructions only, just this heading's direct constructions are checked. With bBoth,
    ''' direct constructions are checked and then every sub-heading is searched with the same flags,
    ''' so the whole subtree is covered. The search returns at the first match.
    ''' </summary>
    Public Function ContainsTrade(ByVal strTradeName As String, ByVal bConstructions As Boolean, Optional ByVal bBoth As Boolean = False _
        ) As Boolean
        If bConstructions = True OrElse bBoth = True Then
            For Each cons As SDConstruction In m_lstConstructions
                If cons.ContainsTrade(strTradeName) = True Then Return True
            Next
        End If
        If bConstructions = False OrElse bBoth = True Then
            For Each head As SDHeading In m_lstHeadings
                If head.ContainsTrade(strTradeName, bConstructions, bBoth) = True Then Return True
            Next
        End If
        Return (False)
    End Function
    ''' <summary>
    ''' Sub-headings are copied first, bottom-up. A heading is dropped (Nothing) only when its own
    ''' constructions lack the trade and no sub-heading copy survived, so a heading without matching
    ''' work is still kept as a container for surviving descendants.
    ''' </summary>
    Public Function GetCopyOfHeadingByTrade( _
        ByVal strTradeName As String, Optional ByVal bSuppressNRWI As Boolean = False) As SDHeading
        Dim lstHeadings As New List(Of SDHeading)
        Dim headTemp As SDHeading
        ' Looks only at this heading's direct constructions, not at descendants.
        Dim bTradeHasWork As Boolean = ContainsTrade(strTradeName, True, False)
        For Each head As SDHeading In m_lstHeadings
            headTemp = head.GetCopyOfHeadingByTrade(strTradeName, bSuppressNRWI)
            If Not headTemp Is Nothing Then lstHeadings.Add(headTemp)
        Next
        If bTradeHasWork = False AndAlso lstHeadings.Count = 0 Then Return Nothing
        ' With bSuppressNRWI, each construction is reduced through GetTradeLimitedCopy. A heading
        ' kept only for its descendants then gets no constructions at all.
        If bSuppressNRWI = True Then
            If bTradeHasWork = True Then
                Dim lstCons As New List(Of SDConstruction)
                Dim consTemp As SDConstruction
                For Each cons As SDConstruction In m_lstConstructions
                    consTemp = cons.GetTradeLimitedCopy(strTradeName)
                    If Not consTemp Is Nothing Then lstCons.Add(consTemp)
                Next
                Return (New SDHeading(m_strID, m_strTitle, m_strNumber, lstCons, lstHeadings))
            Else
                Return (New SDHeading(m_strID, m_strTitle, m_strNumber, New List(Of SDConstruction), lstHeadings))
            End If
        Else
            ' The copy receives this heading's own construction list object, so adding to or
            ' removing from it affects both headings.
            Return (New SDHeading(m_strID, m_strTitle, m_strNumber, m_lstConstructions, lstHeadings))
        End If
    End Function

    ''' <summary>
    ''' Writes ID, Code and Title, then subheadings before constructions. As in
    ''' SDConstruction.GetAsXML, the element is created in xmlDoc and returned unattached.
    ''' </summary>
    Public Function GetAsXML(Optional ByVal xmlDoc As System.Xml.XmlDocument = Nothing) As System.Xml.XmlElement
        If xmlDoc Is Nothing Then
            xmlDoc = New System.Xml.XmlDocument
            xmlDoc.LoadXml("<TextExport/>")
        End If
        Dim xmlElem As System.Xml.XmlElement = xmlDoc.CreateElement("Heading")
        xmlElem.SetAttribute("ID", m_strID)
        xmlElem.SetAttribute("Code", m_strNumber)
        xmlElem.SetAttribute("Title", m_strTitle)
        For Each head As SDHeading In m_lstHeadings
            xmlElem.AppendChild(head.GetAsXML(xmlDoc))
        Next
        For Each cons As SDConstruction In m_lstConstructions
            xmlElem.AppendChild(cons.GetAsXML(xmlDoc))
        Next
        Return (xmlElem)
    End Function
End Class
