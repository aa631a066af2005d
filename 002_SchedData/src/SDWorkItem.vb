''' <summary>
''' Represents a work item with an ID, title, optional trade, reference spec ID and a list of
''' properties. It is loaded from a WorkItem XML element or created in code with an empty property
''' list. GetAsXML writes the same attributes and nested Property elements that the XML constructor
''' reads, so a work item survives the round trip SDConstruction uses for copying. Code that filters
''' by trade skips work items whose Trade is Nothing.
''' </summary>
Public Class SDWorkItem
    Private m_strID As String
    Private m_strTitle As String
    Private m_Trade As Trade
    Private m_strRefSpecID As String
    Private m_lstProperties As List(Of SDProperty)

    Public Sub New(ByVal strID As String, ByVal trade As Trade)
        If strID = "" Then Throw New SchedDataException("Cannot initalise with a blank ID")
        m_strID = strID
        m_Trade = trade
        m_strTitle = ""
        m_strRefSpecID = ""
        m_lstProperties = New List(Of SDProperty)
    End Sub
    Public Sub New(ByVal xmlElem As System.Xml.XmlElement)
        If xmlElem.Name <> "WorkItem" Then Throw New SchedDataException("Invalid XML Element")
        m_strID = xmlElem.GetAttribute("ID")
        If m_strID = "" Then Throw New SchedDataException("Cannot initalise with a blank ID")
        ' An empty or missing Trade attribute leaves the trade as Nothing rather than creating a
        ' Trade with an empty name.
        Dim strTrade As String = xmlElem.GetAttribute("Trade")
        If strTrade <> "" Then
            m_Trade = New Trade(strTrade)
        Else
            m_Trade = Nothing
        End If
        m_strTitle = xmlElem.GetAttribute("Title")
        m_strRefSpecID = xmlElem.GetAttribute("RefSpecID")
        m_lstProperties = New List(Of SDProperty)
        ' Each direct Property child becomes an SDProperty, in document order. One with a blank ID
        ' throws and aborts this work item.
        For Each xmlProp As System.Xml.XmlElement In xmlElem.SelectNodes("Property")
            m_lstProperties.Add(New SDProperty(xmlProp))
        Next
    End Sub

    Public ReadOnly Property ID() As String
        Get
            Return m_strID
        End Get
    End Property
    Public Property Title() As String
        Get
            Return m_strTitle
        End Get
        Set(ByVal value As String)
            m_strTitle = value
        End Set
    End Property
    Public Property Trade() As Trade
        Get
            Return m_Trade
        End Get
        Set(ByVal value As Trade)
            m_Trade = value
        End Set
    End Property
    Public Property RefSpecID() As String
        Get
            Return m_strRefSpecID
        End Get
        Set(ByVal value As String)
            m_strRefSpecID = value
        End Set
    End Property

    ''' <summary>
    ''' The live list is returned and can be replaced, and GetAsXML writes whatever it holds at that
    ''' moment.
    ''' </summary>
    Public Property Props() As List(Of SDProperty)
        Get
            Return m_lstProperties
        End Get
        Set(ByVal value As List(Of SDProperty))
            m_lstProperties = value
        End Set
    End Property
    Public Function GetAsXML(Optional ByVal xmlDoc As System.Xml.XmlDocument = Nothing) As System.Xml.XmlElement
        If xmlDoc Is Nothing Then
            xmlDoc = New System.Xml.XmlDocument
            xmlDoc.LoadXml("<TextExport/>")
        End If
        Dim xmlElem As System.Xml.XmlElement = xmlDoc.CreateElement("WorkItem")
        xmlElem.SetAttribute("Title", m_strTitle)
        xmlElem.SetAttribute("ID", m_strID)
        xmlElem.SetAttribute("RefSpecID", m_strRefSpecID)
        ' A missing trade is written as an empty Trade attribute, which the XML constructor turns
        ' back into Nothing.
        If Not m_Trade Is Nothing Then
            xmlElem.SetAttribute("Trade", m_Trade.Name)
        Else
            xmlElem.SetAttribute("Trade", "")
        End If
        For Each prop As SDProperty In m_lstProperties
            xmlElem.AppendChild(prop.GetAsXML(xmlDoc))
        Next
        Return (xmlElem)
    End Function
End Class
