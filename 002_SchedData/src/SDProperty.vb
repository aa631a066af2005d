''' <summary>
''' Holds one named property with a value, a hidden flag and a list of additional values, read from
''' and written to a Property XML element. The XML constructor and GetAsXML mirror each other, with
''' the extra values carried as AddPropertyValue child elements. Through iSDschedObject the
''' property's name is exposed as its Title.
''' </summary>
Public Class SDProperty
    Implements iSDschedObject

    Private m_strID As String
    Private m_boolHidden As Boolean
    Private m_strName As String
    Private m_strValue As String
    Private m_lstPropValues As List(Of String)

    Public Sub New(ByVal strID As String)
        If strID = "" Then Throw New SchedDataException("Cannot initalise with a blank ID")
        m_strID = strID
        m_boolHidden = False
        m_strName = ""
        m_strValue = ""
        m_lstPropValues = New List(Of String)
    End Sub
    Public Sub New(ByVal xmlElem As System.Xml.XmlElement)
        If xmlElem.Name <> "Property" Then Throw New SchedDataException("Invalid XML Element")
        m_strID = xmlElem.GetAttribute("ID")
        If m_strID = "" Then Throw New SchedDataException("Cannot initalise with a blank ID")
        m_boolHidden = False
        m_strName = ""
        m_strValue = ""
        m_lstPropValues = New List(Of String)
        ' A missing or unparsable Hidden attribute leaves the flag False, because Boolean.TryParse
        ' writes False when it fails.
        Boolean.TryParse(xmlElem.GetAttribute("Hidden"), m_boolHidden)
        m_strName = xmlElem.GetAttribute("Name")
        m_strValue = xmlElem.GetAttribute("Value")
        m_lstPropValues = New List(Of String)
        ' Additional values keep document order. A child without a Value attribute adds an empty
        ' string.
        For Each xmlPV As System.Xml.XmlElement In xmlElem.SelectNodes("AddPropertyValue")
            m_lstPropValues.Add(xmlPV.GetAttribute("Value"))
        Next
    End Sub

    Public ReadOnly Property ID() As String Implements iSDschedObject.ID
        Get
            Return m_strID
        End Get
    End Property
    Public Property Hidden() As Boolean
        Get
            Return m_boolHidden
        End Get
        Set(ByVal value As Boolean)
            m_boolHidden = value
        End Set
    End Property
    ''' <summary>
    ''' Title maps to the Name attribute, so callers using iSDschedObject see the property's name as
    ''' its title.
    ''' </summary>
    Public Property Title() As String Implements iSDschedObject.Title
        Get
            Return m_strName
        End Get
        Set(ByVal value As String)
            m_strName = value
        End Set
    End Property
    Public Property Value() As String
        Get
            Return m_strValue
        End Get
        Set(ByVal value As String)
            m_strValue = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the live list, so callers add or remove extra values directly on this property.
    ''' </summary>
    Public ReadOnly Property PropValues() As List(Of String)
        Get
            Return m_lstPropValues
        End Get
    End Property

    Public Function GetAsXML(Optional ByVal xmlDoc As System.Xml.XmlDocument = Nothing) As System.Xml.XmlElement
        If xmlDoc Is Nothing Then
            xmlDoc = New System.Xml.XmlDocument
            xmlDoc.LoadXml("<TextExport/>")
        End If
        Dim xmlElem As System.Xml.XmlElement = xmlDoc.CreateElement("Property")
        xmlElem.SetAttribute("Name", m_strName)
        xmlElem.SetAttribute("Value", m_strValue)
        xmlElem.SetAttribute("ID", m_strID)
        ' Boolean.ToString gives "True" or "False", which Boolean.TryParse reads back in the XML
        ' constructor.
        xmlElem.SetAttribute("Hidden", m_boolHidden.ToString)
        For Each strPV As String In m_lstPropValues
            Dim xmlPV As System.Xml.XmlElement = xmlDoc.CreateElement("AddPropertyValue")
            xmlPV.SetAttribute("Value", strPV)
            xmlElem.AppendChild(xmlPV)
        Next
        Return (xmlElem)

    End Function


End Class
