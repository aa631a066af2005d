' Part of the ActiveReports stand-in (see ActiveReport.vb): sections, report controls, fields,
' page settings and the enums the reports use.
Imports System.Collections.ObjectModel
Imports System.Drawing.Printing

Public Enum SectionType
    ReportHeader
    PageHeader
    GroupHeader
    Detail
    GroupFooter
    PageFooter
    ReportFooter
End Enum

Public Enum NewPage
    None
    Before
    After
    BeforeAfter
End Enum

Public Enum GroupKeepTogether
    None
    FirstDetail
    All
End Enum

Public Enum TextAlignment
    Left
    Center
    Right
    Justify
End Enum

Public Enum VerticalTextAlignment
    Top
    Middle
    Bottom
End Enum

Public Enum BorderLineStyle
    None
    Solid
    Dash
    Dot
    DashDot
    DashDotDot
    [Double]
    ThickSolid
    ThickDash
    ThickDot
    ThickDashDot
    ThickDashDotDot
    ThickDouble
End Enum

Public Enum SummaryType
    None
    SubTotal
    GrandTotal
    PageTotal
    PageCount
End Enum

Public Enum SummaryRunning
    None
    Group
    All
End Enum

''' <summary>
''' Base of the sections. It declares nothing, so that files which import the type Section keep
''' the NewPage enum and VB's Format function unambiguous.
''' </summary>
Public MustInherit Class Section
End Class

''' <summary>A band of the report: its controls, height, flags and the Format/BeforePrint/AfterPrint events.</summary>
Public MustInherit Class ReportSection
    Inherits Section
    Public Event Format As EventHandler
    Public Event BeforePrint As EventHandler
    Public Event AfterPrint As EventHandler

    Private ReadOnly m_type As SectionType
    Private ReadOnly m_controls As New ControlCollection()
    Private ReadOnly m_bookmarks As New List(Of String)

    Protected Sub New(ByVal type As SectionType)
        m_type = type
    End Sub

    Friend Shared Function Create(ByVal type As SectionType) As ReportSection
        Select Case type
            Case SectionType.ReportHeader : Return New ReportHeader()
            Case SectionType.PageHeader : Return New PageHeader()
            Case SectionType.GroupHeader : Return New GroupHeader()
            Case SectionType.GroupFooter : Return New GroupFooter()
            Case SectionType.PageFooter : Return New PageFooter()
            Case SectionType.ReportFooter : Return New ReportFooter()
            Case Else : Return New Detail()
        End Select
    End Function

    Public ReadOnly Property Type As SectionType
        Get
            Return m_type
        End Get
    End Property

    Public Property Name As String = ""
    Public Property Height As Single = 0.25F
    Public Property Visible As Boolean = True
    Public Property CanGrow As Boolean = True
    Public Property KeepTogether As Boolean
    Friend PageBreak As Global.DataDynamics.ActiveReports.NewPage = Global.DataDynamics.ActiveReports.NewPage.None

    Public Property NewPage As Global.DataDynamics.ActiveReports.NewPage
        Get
            Return PageBreak
        End Get
        Set(ByVal value As Global.DataDynamics.ActiveReports.NewPage)
            PageBreak = value
        End Set
    End Property
    Public ReadOnly Property Controls As ControlCollection
        Get
            Return m_controls
        End Get
    End Property

    ''' <summary>Adds an entry to the document's bookmarks, on the page where this section prints next.</summary>
    Public Sub AddBookmark(ByVal label As String)
        m_bookmarks.Add(label)
    End Sub

    Friend Function TakeBookmarks() As List(Of String)
        Dim result As New List(Of String)(m_bookmarks)
        m_bookmarks.Clear()
        Return result
    End Function

    ''' <summary>The printed height: the section's own, or more where visible controls reach further.</summary>
    Friend Function MeasureHeight() As Single
        Dim h As Single = Height
        If CanGrow Then
            For Each c As ARControl In m_controls
                If c.Visible Then h = Math.Max(h, c.Top + c.MeasureHeight())
            Next
        End If
        Return h
    End Function

    Friend Sub OnFormat()
        RaiseEvent Format(Me, EventArgs.Empty)
    End Sub

    Friend Sub OnBeforePrint()
        RaiseEvent BeforePrint(Me, EventArgs.Empty)
    End Sub

    Friend Sub OnAfterPrint()
        RaiseEvent AfterPrint(Me, EventArgs.Empty)
    End Sub
End Class

Public Class ReportHeader
    Inherits ReportSection
    Public Sub New()
        MyBase.New(SectionType.ReportHeader)
    End Sub
End Class

Public Class ReportFooter
    Inherits ReportSection
    Public Sub New()
        MyBase.New(SectionType.ReportFooter)
    End Sub
End Class

Public Class PageHeader
    Inherits ReportSection
    Public Sub New()
        MyBase.New(SectionType.PageHeader)
    End Sub
End Class

Public Class PageFooter
    Inherits ReportSection
    Public Sub New()
        MyBase.New(SectionType.PageFooter)
    End Sub
End Class

Public Class Detail
    Inherits ReportSection
    Public Sub New()
        MyBase.New(SectionType.Detail)
    End Sub
End Class

Public Class GroupHeader
    Inherits ReportSection
    ''' <summary>The field whose change of value starts a new group ("" = one group round all records).</summary>
    Public Property DataField As String = ""
    Public Property GroupKeepTogether As Global.DataDynamics.ActiveReports.GroupKeepTogether = Global.DataDynamics.ActiveReports.GroupKeepTogether.None
    Public Sub New()
        MyBase.New(SectionType.GroupHeader)
    End Sub
End Class

Public Class GroupFooter
    Inherits ReportSection
    Public Sub New()
        MyBase.New(SectionType.GroupFooter)
    End Sub
End Class

Public Class SectionCollection
    Inherits Collection(Of ReportSection)

    Default Public Overloads ReadOnly Property Item(ByVal name As String) As ReportSection
        Get
            For Each s As ReportSection In Me
                If String.Equals(s.Name, name, StringComparison.OrdinalIgnoreCase) Then Return s
            Next
            Return Nothing
        End Get
    End Property
End Class

Public Class ControlCollection
    Inherits Collection(Of ARControl)

    Default Public Overloads ReadOnly Property Item(ByVal name As String) As ARControl
        Get
            For Each c As ARControl In Me
                If String.Equals(c.Name, name, StringComparison.OrdinalIgnoreCase) Then Return c
            Next
            Return Nothing
        End Get
    End Property

    Public Overloads Sub AddRange(ByVal controls As ARControl())
        For Each c As ARControl In controls
            Add(c)
        Next
    End Sub
End Class

''' <summary>Base of every report control: name, position and size in inches.</summary>
Public MustInherit Class ARControl
    Public Property Name As String = ""
    Public Property Left As Single
    Public Property Top As Single
    Public Property Width As Single = 1
    Public Property Height As Single = 0.2F
    Public Property Visible As Boolean = True
    Public Property Tag As Object
    Public Property DataField As String = ""

    Public Property Location As PointF
        Get
            Return New PointF(Left, Top)
        End Get
        Set(ByVal value As PointF)
            Left = value.X
            Top = value.Y
        End Set
    End Property

    Public Property Size As SizeF
        Get
            Return New SizeF(Width, Height)
        End Get
        Set(ByVal value As SizeF)
            Width = value.Width
            Height = value.Height
        End Set
    End Property

    ''' <summary>The text this control prints (recorded on the page).</summary>
    Friend Overridable Function PrintedText() As String
        Return ""
    End Function

    Friend Overridable Function MeasureHeight() As Single
        Return Height
    End Function

    ''' <summary>Height a text takes when wrapped at this control's width (about 12 characters an inch, 6 lines an inch).</summary>
    Protected Function TextHeight(ByVal text As String) As Single
        If String.IsNullOrEmpty(text) Then Return Height
        ' This estimate ignores the control's Font. A large font grows the control no more than a
        ' small one, whereas the real engine measures the text with its font.
        Dim perLine As Integer = Math.Max(1, CInt(Width * 12))
        Dim lines As Integer = 0
        For Each l As String In text.Replace(vbCr, "").Split(CChar(vbLf))
            lines += Math.Max(1, CInt(Math.Ceiling(l.Length / perLine)))
        Next
        Return Math.Max(Height, lines / 6.0F)
    End Function
End Class

Public Class Border
    Public Property LeftStyle As BorderLineStyle
    Public Property RightStyle As BorderLineStyle
    Public Property TopStyle As BorderLineStyle
    Public Property BottomStyle As BorderLineStyle
    Public Property Color As Color = Color.Black
    Public Property Style As BorderLineStyle
    Public Property Margins As PointF

    Public Sub MarginsInPoints(ByVal x As Single, ByVal y As Single)
        Margins = New PointF(x, y)
    End Sub
End Class

''' <summary>Shared text members of TextBox and Label.</summary>
Public MustInherit Class TextControl
    Inherits ARControl
    Public Overridable Property Text As String = ""
    Public Property Font As Font = New Font("Arial", 10)
    Public Property ForeColor As Color = Color.Black
    Public Property BackColor As Color = Color.Transparent
    Public Property Alignment As TextAlignment = TextAlignment.Left
    Public Property CanGrow As Boolean = True
    Public ReadOnly Property Border As New Border()

    Friend Overrides Function PrintedText() As String
        Return Text
    End Function

    Friend Overrides Function MeasureHeight() As Single
        Return If(CanGrow, TextHeight(Text), Height)
    End Function
End Class

Public Class Label
    Inherits TextControl
End Class

Public Class TextBox
    Inherits TextControl
    Private m_value As Object

    Public Property SummaryType As Global.DataDynamics.ActiveReports.SummaryType = Global.DataDynamics.ActiveReports.SummaryType.None
    Public Property SummaryRunning As Global.DataDynamics.ActiveReports.SummaryRunning = Global.DataDynamics.ActiveReports.SummaryRunning.None
    Public Property SummaryGroup As String = ""

    Public Property Value As Object
        Get
            Return m_value
        End Get
        Set(ByVal v As Object)
            m_value = v
            MyBase.Text = If(v Is Nothing, "", v.ToString())
        End Set
    End Property

    Public Overrides Property Text As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal v As String)
            MyBase.Text = v
            m_value = v
        End Set
    End Property
End Class

''' <summary>Rich text held as RTF; Text is its plain text.</summary>
Public Class RichTextBox
    Inherits ARControl
    Private m_rtf As String = ""

    Public Property Font As Font = New Font("Arial", 10)
    Public Property ForeColor As Color = Color.Black
    Public Property BackColor As Color = Color.Transparent
    Public Property CanGrow As Boolean = True
    Public Property SelectionStart As Integer
    Public Property SelectionLength As Integer
    Public Property SelectionFont As Font
    Public Property SelectionAlignment As TextAlignment = TextAlignment.Left
    Public ReadOnly Property Border As New Border()

    Private ReadOnly m_fieldValues As New Dictionary(Of String, String)

    ''' <summary>The RTF with each merge field showing the value ReplaceField last gave it.</summary>
    Public Property RTF As String
        Get
            Dim merged As String = m_rtf
            For Each kv As KeyValuePair(Of String, String) In m_fieldValues
                merged = merged.Replace("[!" & kv.Key & "]", kv.Value)
            Next
            Return merged
        End Get
        Set(ByVal value As String)
            m_rtf = If(value, "")
            m_fieldValues.Clear()
        End Set
    End Property

    Public Property Text As String
        Get
            Dim merged As String = RTF
            Return If(merged.TrimStart().StartsWith("{\rtf"), RtfText.ToPlain(merged), merged)
        End Get
        Set(ByVal value As String)
            RTF = RtfText.FromPlain(If(value, ""))
        End Set
    End Property

    Public Sub Clear()
        RTF = ""
        SelectionStart = 0
        SelectionLength = 0
    End Sub

    ''' <summary>Shows the value in every merge field [!fieldName]. The fields stay, so the next
    ''' page's Format gives them that page's values.</summary>
    Public Sub ReplaceField(ByVal fieldName As String, ByVal value As String)
        m_fieldValues(fieldName) = RtfText.Escape(If(value, ""))
    End Sub

    ''' <summary>Position of the text in the plain text, -1 when absent; selects it.</summary>
    Public Function Find(ByVal text As String) As Integer
        Dim i As Integer = Me.Text.IndexOf(text, StringComparison.Ordinal)
        If i >= 0 Then
            SelectionStart = i
            SelectionLength = text.Length
        End If
        Return i
    End Function

    Friend Overrides Function PrintedText() As String
        Return Text
    End Function

    Friend Overrides Function MeasureHeight() As Single
        ' Height is estimated from the plain text alone, so font sizes set inside the RTF do not
        ' change it.
        Return If(CanGrow, TextHeight(Text), Height)
    End Function
End Class

Public Class Line
    Inherits ARControl
    Public Property X1 As Single
    Public Property Y1 As Single
    Public Property X2 As Single
    Public Property Y2 As Single
    Public Property LineColor As Color = Color.Black
End Class

''' <summary>Holds a report that runs inside the section that prints this control.</summary>
Public Class SubReport
    Inherits ARControl
    Public Property Report As ActiveReport
End Class

Public Class Field
    Public Sub New(ByVal name As String)
        Me.Name = name
    End Sub
    Public ReadOnly Property Name As String
    Public Property Value As Object
End Class

Public Class FieldCollection
    Inherits KeyedCollection(Of String, Field)

    Public Sub New()
        MyBase.New(StringComparer.OrdinalIgnoreCase)
    End Sub

    Protected Overrides Function GetKeyForItem(ByVal item As Field) As String
        Return item.Name
    End Function

    Public Overloads Function Add(ByVal name As String) As Field
        If Contains(name) Then Return Me(name)
        Dim f As New Field(name)
        MyBase.Add(f)
        Return f
    End Function
End Class

''' <summary>Named text styles of a report (name, font, colour).</summary>
Public Class StyleSheet
    Inherits Collection(Of Style)

    Default Public Overloads ReadOnly Property Item(ByVal name As String) As Style
        Get
            For Each s As Style In Me
                If String.Equals(s.Name, name, StringComparison.OrdinalIgnoreCase) Then Return s
            Next
            Dim added As New Style() With {.Name = name}
            Add(added)
            Return added
        End Get
    End Property
End Class

Public Class Style
    Public Property Name As String = ""
    Public Property FontName As String = "Arial"
    Public Property FontSize As Single = 10
    Public Property FontBold As Boolean
    Public Property FontItalic As Boolean
    Public Property FontUnderline As Boolean
    Public Property FontStrikeThrough As Boolean
    Public Property ForeColor As Object = Color.Black
    Public Property BackColor As Object = Color.Transparent
    Public Property TextAlign As TextAlignment = TextAlignment.Left
End Class

''' <summary>Paper size (inches), margins and orientation of a report.</summary>
Public Class PageSettings
    Public Property PaperWidth As Single = 8.5F
    Public Property PaperHeight As Single = 11
    Public Property Margins As New Document.Margins(1, 1, 1, 1)
    Public Property Orientation As Document.PageOrientation = Document.PageOrientation.Default
    Public Property DefaultPaperSize As Boolean = True
    Public Property PaperKind As PaperKind = PaperKind.Letter
End Class

Friend Module Layout
    Friend Function Num(ByVal el As XmlElement, ByVal name As String, ByVal fallback As Single) As Single
        Dim v As String = el.GetAttribute(name)
        If v = "" Then Return fallback
        Return Single.Parse(v, Globalization.CultureInfo.InvariantCulture)
    End Function

    Private Function Flag(ByVal el As XmlElement, ByVal name As String, ByVal fallback As Boolean) As Boolean
        Dim v As String = el.GetAttribute(name)
        Return If(v = "", fallback, Boolean.Parse(v))
    End Function

    Private Function EnumOf(Of T)(ByVal el As XmlElement, ByVal name As String, ByVal fallback As T) As T
        Dim v As String = el.GetAttribute(name)
        Return If(v = "", fallback, CType([Enum].Parse(GetType(T), v, True), T))
    End Function

    Friend Sub ReadSection(ByVal sec As ReportSection, ByVal el As XmlElement)
        sec.Name = el.GetAttribute("Name")
        sec.Height = Num(el, "Height", sec.Height)
        sec.Visible = Flag(el, "Visible", True)
        sec.CanGrow = Flag(el, "CanGrow", True)
        sec.KeepTogether = Flag(el, "KeepTogether", False)
        sec.PageBreak = EnumOf(el, "NewPage", Global.DataDynamics.ActiveReports.NewPage.None)
        Dim gh As GroupHeader = TryCast(sec, GroupHeader)
        If gh IsNot Nothing Then gh.DataField = el.GetAttribute("DataField")
    End Sub

    Friend Function ReadControl(ByVal el As XmlElement) As ARControl
        Dim c As ARControl
        Select Case el.GetAttribute("Type").ToLowerInvariant()
            Case "richtextbox" : c = New RichTextBox()
            Case "label" : c = New Label()
            Case "line" : c = New Line()
            Case "subreport" : c = New SubReport()
            Case Else : c = New TextBox()
        End Select
        c.Name = el.GetAttribute("Name")
        c.Left = Num(el, "Left", 0)
        c.Top = Num(el, "Top", 0)
        c.Width = Num(el, "Width", c.Width)
        c.Height = Num(el, "Height", c.Height)
        c.Visible = Flag(el, "Visible", True)
        c.DataField = el.GetAttribute("DataField")
        If TypeOf c Is TextControl Then CType(c, TextControl).Text = el.GetAttribute("Text")
        If TypeOf c Is RichTextBox AndAlso el.HasAttribute("Text") Then CType(c, RichTextBox).Text = el.GetAttribute("Text")
        If TypeOf c Is TextBox Then
            CType(c, TextBox).SummaryType = EnumOf(el, "SummaryType", SummaryType.None)
            CType(c, TextBox).SummaryRunning = EnumOf(el, "SummaryRunning", SummaryRunning.None)
        End If
        If TypeOf c Is Line Then
            Dim l As Line = CType(c, Line)
            l.X1 = Num(el, "X1", c.Left) : l.Y1 = Num(el, "Y1", c.Top)
            l.X2 = Num(el, "X2", c.Left + c.Width) : l.Y2 = Num(el, "Y2", c.Top)
        End If
        Return c
    End Function
End Module
