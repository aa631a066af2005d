''' <summary>
''' Holds one Construction element of schedule data: its ID, title, number, guidance ID and the work
''' items it contains. The XML constructor builds the work items from child WorkItem elements, and
''' GetAsXML writes the same attributes and children back. GetTradeLimitedCopy relies on that round
''' trip to make a deep copy before it filters work items by trade. ContainsTrade and CompareTo let
''' callers test and order constructions.
''' </summary>
Public Class SDConstruction

    Private m_strID As String
    Private m_strTitle As String
    Private m_strNumber As String
    Private m_lstWorkItems As List(Of SDWorkItem)
    Private m_strGuidID As String

    Public Sub New(ByVal xmlElemRoot As System.Xml.XmlElement)
        ' Any element not named Construction is rejected. A missing ID also throws, because
        ' GetAttribute returns an empty string when the attribute is absent.
        If xmlElemRoot.Name <> "Construction" Then Throw New SchedDataException("Invalid XML Element")
        m_strID = xmlElemRoot.GetAttribute("ID")
        If m_strID = "" Then Throw New SchedDataException("Cannot initalise with a blank ID")
        m_strTitle = xmlElemRoot.GetAttribute("Title")
        m_strNumber = xmlElemRoot.GetAttribute("Number")
        ' The guidance ID is read from GuidanceID first and falls back to GuID, which is the name
        ' GetAsXML writes, so an exported element reloads with the same value.
        m_strGuidID = xmlElemRoot.GetAttribute("GuidanceID")
        If m_strGuidID = "" Then m_strGuidID = xmlElemRoot.GetAttribute("GuID")

        m_lstWorkItems = New List(Of SDWorkItem)
        ' Only direct WorkItem children are selected, in document order. Each one goes through the
        ' SDWorkItem constructor, so a child with a blank ID aborts the whole construction.
        For Each xmlElem As System.Xml.XmlElement In xmlElemRoot.SelectNodes("WorkItem")
            m_lstWorkItems.Add(New SDWorkItem(xmlElem))
        Next
    End Sub

    Public Property ID() As String
        Get
            Return m_strID
        End Get
        Set(ByVal Value As String)
            m_strID = Value
        End Set
    End Property

    Public Property GuidanceID() As String
        Get
            Return m_strGuidID
        End Get
        Set(ByVal value As String)
            m_strGuidID = value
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

    Public Property WorkItems() As List(Of SDWorkItem)
        Get
            Return m_lstWorkItems
        End Get
        Set(ByVal value As List(Of SDWorkItem))
            m_lstWorkItems = value
        End Set
    End Property

    ''' <summary>
    ''' Orders by Number with the culture-sensitive String.CompareTo, so "10" sorts before "9". Any
    ''' object that is not an SDConstruction throws ArgumentException.
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer
        If TypeOf obj Is SDConstruction Then
            Dim other As SDConstruction = CType(obj, SDConstruction)
            Return m_strNumber.CompareTo(other.Number)
        Else
            Throw New ArgumentException("object is not a clsSectionLite construct")
        End If
    End Function

    ''' <summary>
    ''' Returns True at the first work item whose trade name equals strTrade. Work items with no
    ''' trade are skipped, and an empty list gives False.
    ''' </summary>
    Public Function ContainsTrade(ByVal strTrade As String) As Boolean
        For Each workItem As SDWorkItem In m_lstWorkItems
            If Not workItem.Trade Is Nothing Then
                If workItem.Trade.Name = strTrade Then Return (True)
            End If
        Next
        Return (False)
    End Function

    ''' <summary>
    ''' When no document is passed, a throwaway one with a TextExport root is made only so
    ''' CreateElement has an owner. The element is returned without being appended, so callers
    ''' attach it themselves.
    ''' </summary>
    Public Function GetAsXML(Optional ByVal xmlDoc As System.Xml.XmlDocument = Nothing) As System.Xml.XmlElement
        If xmlDoc Is Nothing Then
            xmlDoc = New System.Xml.XmlDocument
            xmlDoc.LoadXml("<TextExport/>")
        End If
        Dim xmlElem As System.Xml.XmlElement = xmlDoc.CreateElement("Construction")
        xmlElem.SetAttribute("Number", m_strNumber)
        xmlElem.SetAttribute("Title", m_strTitle)
        xmlElem.SetAttribute("ID", m_strID)
        xmlElem.SetAttribute("GuID", m_strGuidID)
        For Each workItem As SDWorkItem In m_lstWorkItems
            xmlElem.AppendChild(workItem.GetAsXML(xmlDoc))
        Next
        Return (xmlElem)
    End Function

    ''' <summary>
    ''' Round-trips through GetAsXML and the XML constructor to get a deep copy, so filtering never
    ''' touches this instance's work items. An empty trade name returns the full copy. Otherwise the
    ''' copy keeps items with ID "WI" plus those whose trade matches, and Nothing is returned if
    ''' none remain. Example: items WI (no trade), A (trade X) and B (trade Y), filtered by Y, keep
    ''' WI and B.
    ''' </summary>
    Public Function GetTradeLimitedCopy(ByVal strTradeName As String) As SDConstruction
        Dim retVal As New SDConstruction(GetAsXML(Nothing))
        If strTradeName = "" Then Return retVal
        Dim lstWI As New List(Of SDWorkItem)
        For Each itm As SDWorkItem In retVal.m_lstWorkItems
            If itm.ID = "WI" Then
                lstWI.Add(itm)    'Always add NRWI prop regardless of trade
            ElseIf Not itm.Trade Is Nothing Then
                If itm.Trade.Name = strTradeName Then lstWI.Add(itm)
            End If
        Next
        retVal.m_lstWorkItems = lstWI
        If lstWI.Count = 0 Then Return Nothing
        Return (retVal)
    End Function

End Class   'SDConstruction
