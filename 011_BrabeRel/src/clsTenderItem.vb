' Holds one tender schedule line and converts it to and from a <TSItem> XML element. The
' constructors build each kind: from XML, from a picked list view entry, from a typed title, or as
' a blank space. GenerateXML writes a Type attribute and, except for spaces, Code, Title, Revision
' and Cost children, which the XML constructor reads back in any order. The list view entry is
' kept only in memory and is not written out, so items rebuilt from XML have none.
Imports System.Xml
Imports System.Windows.Forms

''' <summary>
''' One line of a tender schedule: a QUAVOVEX item picked from a list, a user-typed item, or a
''' blank space. It round-trips through a &lt;TSItem&gt; element.
''' </summary>
Public Class clsTenderItem

    Public Enum enTenderItemType
        QUAVOVEX
        User
        Space
    End Enum

    Private m_tenderItemType As enTenderItemType
    Private m_strCode As String
    Private m_strTitle As String
    Private m_dblCost As Double
    Private m_strRevision As String
    Private m_lviQUAVOVEXItem As ListViewItem

    Public Sub New(ByVal xmlElem As XmlElement)
        ' Any other element name leaves every field at its default: strings Nothing, cost 0,
        ' and Type QUAVOVEX, the enum's zero value.
        If xmlElem.Name = "TSItem" Then
            m_strCode = ""
            m_strTitle = ""
            m_strRevision = ""
            m_dblCost = 0.0
            m_lviQUAVOVEXItem = Nothing

            Dim strType As String = xmlElem.GetAttribute("Type")
            ' A Space item reads no children. An unknown Type value keeps the QUAVOVEX default
            ' but still reads children.
            If strType = "Space" Then
                m_tenderItemType = enTenderItemType.Space
                Exit Sub
            ElseIf strType = "User" Then
                m_tenderItemType = enTenderItemType.User
            ElseIf strType = "QUAVOVEX" Then
                m_tenderItemType = enTenderItemType.QUAVOVEX
            End If

            ' Each child node is cast to XmlElement, so the element must hold only element
            ' children. Unknown child names are ignored, and a repeated name keeps the last value.
            For Each xmlChild As XmlElement In xmlElem.ChildNodes
                Select Case xmlChild.Name
                    Case "Code"
                        m_strCode = xmlChild.InnerText
                    Case "Title"
                        m_strTitle = xmlChild.InnerText
                    Case "Revision"
                        m_strRevision = xmlChild.InnerText
                    Case "Cost"
                        ' Parsing uses the current culture, matching the culture that GenerateXML
                        ' uses when it writes the cost.
                        If Not Double.TryParse(xmlChild.InnerText, m_dblCost) Then
                            m_dblCost = 0.0
                        End If
                End Select
            Next
        End If
    End Sub

    ''' <summary>
    ''' The list view entry's text must contain a space. The code is the text before the first
    ''' space, cut to its last three characters, and the title is everything after it. For example,
    ''' "ABC123 Wall finishes" gives code "123" and title "Wall finishes".
    ''' </summary>
    Public Sub New(ByVal lviQUAVOVEX As ListViewItem, ByVal strLastRevisionCode As String)
        m_tenderItemType = enTenderItemType.QUAVOVEX
        m_lviQUAVOVEXItem = lviQUAVOVEX
        Dim strItem As String = lviQUAVOVEX.Text
        m_strCode = strItem.Substring(0, strItem.IndexOf(" "))
        If m_strCode.Length > 3 Then
            m_strCode = m_strCode.Substring(m_strCode.Length - 3)
        End If
        m_strTitle = strItem.Substring(strItem.IndexOf(" ") + 1)
        ' VB string equality treats Nothing as "", so both an empty and a missing revision code
        ' give "-".
        If strLastRevisionCode = "" Then
            m_strRevision = "-"
        Else
            m_strRevision = strLastRevisionCode
        End If
        m_dblCost = 0.0
    End Sub

    ''' <summary>
    ''' Creates a User item holding only the typed title. Its code and revision are empty and its
    ''' cost is zero.
    ''' </summary>
    Public Sub New(ByVal strTitle As String)
        m_tenderItemType = enTenderItemType.User
        m_strCode = ""
        m_strTitle = strTitle
        m_strRevision = ""
        m_dblCost = 0.0
        m_lviQUAVOVEXItem = Nothing
    End Sub

    ''' <summary>
    ''' Creates a blank Space item with every field emptied.
    ''' </summary>
    Public Sub New()
        m_tenderItemType = enTenderItemType.Space
        m_strCode = ""
        m_strTitle = ""
        m_strRevision = ""
        m_dblCost = 0.0
        m_lviQUAVOVEXItem = Nothing
    End Sub

    Public ReadOnly Property Type() As enTenderItemType
        Get
            Return m_tenderItemType
        End Get
    End Property

    Public Property Code() As String
        Get
            Return m_strCode
        End Get
        Set(ByVal Value As String)
            m_strCode = Value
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

    Public Property Revision() As String
        Get
            Return m_strRevision
        End Get
        Set(ByVal Value As String)
            m_strRevision = Value
        End Set
    End Property

    Public Property Cost() As Double
        Get
            Return m_dblCost
        End Get
        Set(ByVal Value As Double)
            m_dblCost = Value
        End Set
    End Property

    Public Property QUAVOVEXListViewItem() As ListViewItem
        Get
            Return m_lviQUAVOVEXItem
        End Get
        Set(ByVal Value As ListViewItem)
            m_lviQUAVOVEXItem = Value
        End Set
    End Property

    Public Function GenerateXML() As XmlElement
        ' A new XmlDocument is created on each call, so the returned element belongs to that
        ' document. A caller must import it into its own document before appending it.
        Dim xmlDoc As New XmlDocument
        Dim xmlElem As XmlElement = xmlDoc.CreateElement("TSItem")
        Dim xmlChild As XmlElement

        Select Case m_tenderItemType
            Case enTenderItemType.Space
                ' A Space item writes only its Type attribute, matching the XML constructor, which
                ' reads no children for spaces.
                xmlElem.SetAttribute("Type", "Space")
                Return xmlElem
            Case enTenderItemType.User
                xmlElem.SetAttribute("Type", "User")
            Case enTenderItemType.QUAVOVEX
                xmlElem.SetAttribute("Type", "QUAVOVEX")
        End Select

        xmlChild = xmlDoc.CreateElement("Code")
        xmlChild.InnerText = m_strCode
        xmlElem.AppendChild(xmlChild)

        xmlChild = xmlDoc.CreateElement("Title")
        xmlChild.InnerText = m_strTitle
        xmlElem.AppendChild(xmlChild)

        xmlChild = xmlDoc.CreateElement("Revision")
        xmlChild.InnerText = m_strRevision
        xmlElem.AppendChild(xmlChild)

        xmlChild = xmlDoc.CreateElement("Cost")
        ' The cost is written with the current culture's format, so it reads back reliably only
        ' under the same culture.
        xmlChild.InnerText = m_dblCost.ToString
        xmlElem.AppendChild(xmlChild)

        Return xmlElem
    End Function
End Class
