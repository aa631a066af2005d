' Holds one named text style (font family, point size, bold/italic/underline/strikeout flags,
' colour, alignment and free-form string options) and turns it into XML either for saving or for
' printing as RTF control words. The XML constructor reads the same layout that
' PopulateXmlElementForSaving writes: a StyleElement with an id, a Font block with FontFamily,
' PointSize, FontStyle flag children, Alignment and Red/Green/Blue colour, and an Extras block of
' id-keyed items. The four style flags share one FontStyle bitmask, which the Boolean properties
' toggle and both writers test. The extra-options dictionary is filled by either constructor and
' changed through SetExtraOptions.
Imports System.Drawing

Public Class clsPrintStyleElement
    Private m_strName As String
    Private m_strRTFXMLName As String
    Private m_FontFamily As FontFamily
    Private m_intSizeInPoints As Integer
    ''' <summary>
    ''' Combined bit flags for the font style; Regular is no bits set, and each Boolean property
    ''' reads or changes one bit.
    ''' </summary>
    Private m_FontStyle As FontStyle
    Private m_dictExtraOptions As Dictionary(Of String, String)
    Private m_FontAlign As FontAlign = FontAlign.Left
    Private m_FontColour As Color

#Region "Constructors"
    Public Sub New(ByVal strName As String, Optional ByVal dictExtras As Dictionary(Of String, String) = Nothing)
        MyBase.New()
        m_strName = strName
        ' Spaces are stripped and "Style" is appended, so "Page Header" gives the tag name
        ' "PageHeaderStyle".
        m_strRTFXMLName = strName.Replace(" ", "") & "Style"
        m_FontFamily = New FontFamily("Arial")
        m_intSizeInPoints = 12
        m_FontStyle = Drawing.FontStyle.Regular
        m_FontColour = Color.Black
        If dictExtras Is Nothing Then
            m_dictExtraOptions = New Dictionary(Of String, String)
        Else
            ' The caller's dictionary object itself is kept, so later changes made through either
            ' reference are seen by both.
            m_dictExtraOptions = dictExtras
        End If
    End Sub

    Public Sub New(ByVal xmlStyle As Xml.XmlElement)
        MyBase.new()
        m_strName = xmlStyle.GetAttribute("id")
        ' GetAttribute returns an empty string when the attribute is absent, so a missing id is
        ' rejected here as well as a blank one.
        If m_strName = "" Then Throw New SchedDataException("Cannot initalise with a blank ID")
        m_strRTFXMLName = m_strName.Replace(" ", "") & "Style"

        Dim xmlFont As Xml.XmlElement = xmlStyle.SelectSingleNode("Font")
        ' Without a Font element the font fields keep their type defaults (no family, size 0, no
        ' style flags, empty colour), except alignment, which starts as Left.
        If Not xmlFont Is Nothing Then '  Load up the settings
            Dim strFontFamily As String = xmlFont.SelectSingleNode("FontFamily").InnerText
            m_FontFamily = Nothing
            ' The saved family name must exactly match the name of an installed family; otherwise
            ' the loop leaves the field Nothing and Arial is used instead.
            For Each mFam As FontFamily In FontFamily.Families()
                If mFam.Name = strFontFamily Then
                    m_FontFamily = New FontFamily(strFontFamily)
                    Exit For
                End If
            Next
            If m_FontFamily Is Nothing Then m_FontFamily = New FontFamily("Arial")
            m_intSizeInPoints = xmlFont.SelectSingleNode("PointSize").InnerText
            ' The mask is reset first so the property setters below add flags to a clean value.
            m_FontStyle = FontStyle.Regular
            Dim xmlFS As Xml.XmlElement = xmlFont.SelectSingleNode("FontStyle")
            ' Only the presence of each flag element matters, not its content, matching the empty
            ' elements the save method writes.
            If Not xmlFS.SelectSingleNode("Underline") Is Nothing Then
                Underline = True
            End If
            If Not xmlFS.SelectSingleNode("Italic") Is Nothing Then
                Italic = True
            End If
            If Not xmlFS.SelectSingleNode("Bold") Is Nothing Then
                Bold = True
            End If
            If Not xmlFS.SelectSingleNode("Strikeout") Is Nothing Then
                Strikeout = True
            End If

            Dim xmlColour As Xml.XmlElement = xmlFont.SelectSingleNode("Colour")
            If Not xmlColour Is Nothing Then
                Dim intRed, intBlue, intGreen As Integer
                ' A missing or non-numeric channel falls back to 0, so Red "255", no Green element
                ' and Blue "x" give pure red (255, 0, 0).
                If xmlColour.SelectSingleNode("Red") Is Nothing OrElse _
                        Integer.TryParse(xmlColour.SelectSingleNode("Red").InnerText, intRed) = False Then intRed = 0
                If xmlColour.SelectSingleNode("Green") Is Nothing OrElse _
                        Integer.TryParse(xmlColour.SelectSingleNode("Green").InnerText, intGreen) = False Then intGreen = 0
                If xmlColour.SelectSingleNode("Blue") Is Nothing OrElse _
                        Integer.TryParse(xmlColour.SelectSingleNode("Blue").InnerText, intBlue) = False Then intBlue = 0
                m_FontColour = Color.FromArgb(intRed, intGreen, intBlue)
            Else
                m_FontColour = Color.Black
            End If

            '  Font Align
            Dim xmlFA As Xml.XmlElement = xmlFont.SelectSingleNode("Alignment")
            If Not xmlFA Is Nothing Then
                ' The match is case-sensitive and uses the enum member names that saving writes;
                ' any other text leaves the alignment at Left.
                Select Case xmlFA.InnerText
                    Case "Left"
                        m_FontAlign = FontAlign.Left
                    Case "Right"
                        m_FontAlign = FontAlign.Right
                    Case "Centre"
                        m_FontAlign = FontAlign.Centre
                    Case "Justified"
                        m_FontAlign = FontAlign.Justified
                End Select
            End If
        End If

        m_dictExtraOptions = New Dictionary(Of String, String)
        Dim xmlExtras As Xml.XmlElement = xmlStyle.SelectSingleNode("Extras")
        ' Each child of Extras becomes one option, keyed by its ID or id attribute. Children with
        ' neither attribute are skipped, and a repeated id makes Dictionary.Add throw.
        For Each xmlE As Xml.XmlElement In xmlExtras.ChildNodes
            '  Check for upper case ID attribute
            Dim strID As String = xmlE.GetAttribute("ID")
            If strID = "" Then
                '  Also try lower case version though we shouldn't really use this
                strID = xmlE.GetAttribute("id")
            End If
            If strID <> "" Then
                m_dictExtraOptions.Add(strID, xmlE.InnerText)
            End If

        Next
    End Sub

#End Region

    Public ReadOnly Property Name() As String
        Get
            Return m_strName
        End Get
    End Property

    Public ReadOnly Property XmlTagName() As String
        Get
            Return m_strRTFXMLName
        End Get
    End Property

    Public Property FontFamily() As FontFamily
        Get
            Return m_FontFamily
        End Get
        Set(ByVal value As FontFamily)
            m_FontFamily = value
        End Set
    End Property

    Public Property FontSize() As Integer
        Get
            Return m_intSizeInPoints
        End Get
        Set(ByVal value As Integer)
            m_intSizeInPoints = value
        End Set
    End Property

    Public Property FontAlignment() As clsPrintStyleElement.FontAlign
        Get
            Return m_FontAlign
        End Get
        Set(ByVal value As clsPrintStyleElement.FontAlign)
            m_FontAlign = value

        End Set
    End Property

    Public Property Underline() As Boolean
        Get
            ' A non-zero result of the bit test converts to True, so each getter reports whether
            ' its own flag is set, whatever other flags are set.
            Return m_FontStyle And FontStyle.Underline
        End Get
        Set(ByVal value As Boolean)
            If value Then
                m_FontStyle = m_FontStyle Or FontStyle.Underline
            Else
                ' And with the inverted flag clears only this bit and leaves the other style flags
                ' as they were.
                m_FontStyle = m_FontStyle And (Not FontStyle.Underline)
            End If
        End Set
    End Property

    Public Property Bold() As Boolean
        Get
            Return m_FontStyle And FontStyle.Bold
        End Get
        Set(ByVal value As Boolean)
            If value Then
                m_FontStyle = m_FontStyle Or FontStyle.Bold
            Else
                m_FontStyle = m_FontStyle And (Not FontStyle.Bold)
            End If
        End Set
    End Property

    Public Property Italic() As Boolean
        Get
            Return m_FontStyle And FontStyle.Italic
        End Get
        Set(ByVal value As Boolean)
            If value Then
                m_FontStyle = m_FontStyle Or FontStyle.Italic
            Else
                m_FontStyle = m_FontStyle And (Not FontStyle.Italic)
            End If
        End Set
    End Property

    Public Property Strikeout() As Boolean
        Get
            Return m_FontStyle And FontStyle.Strikeout
        End Get
        Set(ByVal value As Boolean)
            If value Then
                m_FontStyle = m_FontStyle Or FontStyle.Strikeout
            Else
                m_FontStyle = m_FontStyle And (Not FontStyle.Strikeout)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Adds the key if it is new and overwrites the value if it already exists, so it never throws
    ''' on a duplicate.
    ''' </summary>
    Public Sub SetExtraOptions(ByVal key As String, ByVal value As String)
        If m_dictExtraOptions.ContainsKey(key) Then
            m_dictExtraOptions.Item(key) = value
        Else
            m_dictExtraOptions.Add(key, value)
        End If
    End Sub

    ''' <summary>
    ''' An absent key gives an empty string, so callers cannot tell an unset option from one set to
    ''' "".
    ''' </summary>
    Public Function GetExtraOption(ByVal key As String) As String
        If m_dictExtraOptions.ContainsKey(key) Then
            Return m_dictExtraOptions.Item(key)
        Else
            Return ""
        End If
    End Function

    Public Property FontColor() As Color
        Get
            Return m_FontColour
        End Get
        Set(ByVal value As Color)
            m_FontColour = value
        End Set
    End Property

    ''' <summary>
    ''' Alignment is saved by member name and read back by matching those names, so renaming a
    ''' member stops older saved styles from loading their alignment.
    ''' </summary>
    Enum FontAlign
        Left = 0
        Centre = 1
        Right = 2
        Justified = 3
    End Enum

    ''' <summary>
    ''' Populates and returns the XmlElement, setting the extra options as key/value attributes and adding the open/close formatting tags
    ''' </summary>
    Public Function PopulateXmlElementAsRTFForPrinting(ByVal xmlElem As Xml.XmlElement) As Xml.XmlElement
        '  Populate with elements to talk to the printer
        Dim strOpenTags, strCloseTags As String
        Dim strColour As String

        ' Every extra option is copied onto the target element as an attribute with the same key
        ' and value.
        For Each strKey As String In m_dictExtraOptions.Keys
            xmlElem.SetAttribute(strKey, m_dictExtraOptions.Item(strKey))
        Next

        strOpenTags = ""
        strCloseTags = ""

        Dim xmlO, xmlC As Xml.XmlElement 'Open/Close Tag elements
        ' Setting InnerXml replaces any existing children with exactly two empty elements, which
        ' the next two lines pick up as the open and close tag holders.
        xmlElem.InnerXml = "<OpenTags/><CloseTags/>"
        xmlO = xmlElem.FirstChild
        xmlC = xmlElem.LastChild

        '  2005-02-04:  No longer support font size in the font tag so bump the font face back down into the open style tags
        strCloseTags = ""
        xmlO.SetAttribute("FontFamily", m_FontFamily.Name)
        'Set the Colour of the font
        strColour = "\red#R\green#G\blue#B;"
        strColour = strColour.Replace("#R", m_FontColour.R.ToString)
        strColour = strColour.Replace("#G", m_FontColour.G.ToString)
        strColour = strColour.Replace("#B", m_FontColour.B.ToString)
        xmlO.SetAttribute("FontColour", strColour)

        ' RTF font size is in half-points, so 12 points becomes "\fs24".
        strOpenTags = strOpenTags & "\fs" & (m_intSizeInPoints * 2)

        ' Maps the alignment to the RTF paragraph alignment word; any unexpected value falls back
        ' to left alignment.
        Select Case m_FontAlign
            Case FontAlign.Centre
                strOpenTags = strOpenTags & "\qc"
            Case FontAlign.Justified
                strOpenTags = strOpenTags & "\qj"
            Case FontAlign.Right
                strOpenTags = strOpenTags & "\qr"
            Case FontAlign.Left
                strOpenTags = strOpenTags & "\ql"
            Case Else
                strOpenTags = strOpenTags & "\ql"
        End Select

        If m_FontStyle And FontStyle.Bold Then
            strOpenTags = strOpenTags & "\b"
            strCloseTags = strCloseTags & "\b0"
        End If
        If m_FontStyle And FontStyle.Italic Then
            strOpenTags = strOpenTags & "\i"
            strCloseTags = strCloseTags & "\i0"
        End If
        If m_FontStyle And FontStyle.Underline Then
            strOpenTags = strOpenTags & "\ul"
            strCloseTags = strCloseTags & "\ul0"
        End If
        If m_FontStyle And FontStyle.Strikeout Then
            strOpenTags = strOpenTags & "\strike"
            strCloseTags = strCloseTags & "\strike0"
        End If
        ' The trailing space ends the last control word, so the text that follows is not read as
        ' part of it.
        xmlO.InnerText = strOpenTags & " "
        xmlC.InnerText = strCloseTags
        Return xmlElem
    End Function

    ''' <summary>
    ''' Builds the element in a new, separate XmlDocument, so a caller must import it with
    ''' ImportNode before adding it to another document.
    ''' </summary>
    Public Function PopulateXmlElementForSaving() As System.Xml.XmlElement
        '  Convert to XmlElement as we can only serialise out simple variables
        Dim xmlMandatory As Xml.XmlDocument = New Xml.XmlDocument
        Dim xmlStyle As Xml.XmlElement = xmlMandatory.CreateElement("StyleElement")

        xmlStyle.SetAttribute("id", m_strName)

        Dim xmlFont As Xml.XmlElement = xmlMandatory.CreateElement("Font")
        Dim xmlE, xmlSub As Xml.XmlElement
        xmlE = xmlMandatory.CreateElement("FontFamily")
        xmlE.InnerText = m_FontFamily.Name
        xmlFont.AppendChild(xmlE)
        xmlE = Nothing

        xmlE = xmlMandatory.CreateElement("PointSize")
        xmlE.InnerText = m_intSizeInPoints.ToString
        xmlFont.AppendChild(xmlE)
        xmlE = Nothing

        xmlE = xmlMandatory.CreateElement("FontStyle")
        ' Each set flag is written as an empty child element, since the constructor only checks
        ' whether it is present.
        If Me.Bold Then xmlE.AppendChild(xmlMandatory.CreateElement("Bold"))
        If Me.Underline Then xmlE.AppendChild(xmlMandatory.CreateElement("Underline"))
        If Me.Italic Then xmlE.AppendChild(xmlMandatory.CreateElement("Italic"))
        If Me.Strikeout Then xmlE.AppendChild(xmlMandatory.CreateElement("Strikeout"))
        xmlFont.AppendChild(xmlE)
        xmlE = Nothing

        xmlE = xmlMandatory.CreateElement("Alignment")
        ' Writes the enum member name, such as "Centre", which is the exact text the constructor's
        ' Select Case expects.
        xmlE.InnerText = m_FontAlign.ToString
        xmlFont.AppendChild(xmlE)
        xmlE = Nothing

        xmlE = xmlMandatory.CreateElement("Colour")
        ' Channels are written as 0–255 byte values, matching what the constructor parses back
        ' into Color.FromArgb.
        xmlSub = xmlMandatory.CreateElement("Red")
        xmlSub.InnerText = m_FontColour.R.ToString
        xmlE.AppendChild(xmlSub)
        xmlSub = Nothing
        xmlSub = xmlMandatory.CreateElement("Green")
        xmlSub.InnerText = m_FontColour.G.ToString
        xmlE.AppendChild(xmlSub)
        xmlSub = Nothing
        xmlSub = xmlMandatory.CreateElement("Blue")
        xmlSub.InnerText = m_FontColour.B.ToString
        xmlE.AppendChild(xmlSub)
        xmlSub = Nothing
        xmlFont.AppendChild(xmlE)
        xmlE = Nothing

        xmlStyle.AppendChild(xmlFont)
        xmlFont = Nothing

        Dim strKey As String

        Dim xmlExtras As Xml.XmlElement = xmlMandatory.CreateElement("Extras")
        For Each strKey In m_dictExtraOptions.Keys
            xmlE = Nothing
            ' Items are written with a lowercase id attribute, which the constructor reads through
            ' its fallback after finding no ID.
            xmlE = xmlMandatory.CreateElement("ExtraItem")
            xmlE.SetAttribute("id", strKey)
            xmlE.InnerText = m_dictExtraOptions.Item(strKey)
            xmlExtras.AppendChild(xmlE)
        Next
        xmlStyle.AppendChild(xmlExtras)
        xmlExtras = Nothing

        Return xmlStyle
    End Function
End Class
