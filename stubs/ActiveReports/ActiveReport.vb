' Stand-in for the DataDynamics ActiveReports report engine, which no package registry serves.
' It is not a renderer: it holds only the members that the parts 010, 011, 012 and 017 call, runs
' their reports (events, data, groups, sub-reports), records on Document.Pages the values of every
' printed section's controls and the drawing calls made on pages, and exports those records
' (PDF, RTF, text, a plain sheet). Viewer.Viewer shows the recorded pages as text.
'
' Layout (.rpx) files read by ActiveReport.LoadLayout(type, name)
' ----------------------------------------------------------------
' LoadLayout reads the manifest resource `name` of type's assembly (when that exact name is not
' there, the resource whose name ends with "." & name). Embed each .rpx with a LogicalName equal to
' the name the code passes, e.g.
'   <EmbeddedResource Include="Layouts\arX.rpx" LogicalName="BrasaRa.arX.rpx" />
' The file is plain XML. Lengths are inches; every attribute except Type and Name is optional.
'   <ActiveReportsLayout PrintWidth="6.5">
'     <Section Type="ReportHeader|PageHeader|GroupHeader|Detail|GroupFooter|PageFooter|ReportFooter"
'              Name="GroupHeader1" Height="0.25" Visible="True" CanGrow="True"
'              NewPage="None|Before|After|BeforeAfter" KeepTogether="False" DataField="">
'       <Control Type="RichTextBox|TextBox|Label|Line|SubReport"
'                Name="rtbTitle" Left="0" Top="0" Width="6.5" Height="0.2" Visible="True" Text="" DataField=""
'                SummaryType="None|PageCount" SummaryRunning="None|Group|All" />
'     </Section>
'   </ActiveReportsLayout>
' Sections are listed in print order: ReportHeader, PageHeader, GroupHeaders (outer first), Detail,
' GroupFooters (inner first), PageFooter, ReportFooter. The n-th GroupFooter closes the n-th
' GroupHeader counted from the inside. Report.Sections("Name") finds a section by Name and
' Section.Controls(i) returns the controls in the order they are listed. A Line uses X1, Y1, X2, Y2.
' A TextBox with SummaryType="PageCount" shows the page number (SummaryRunning Group or All) or the
' report's page total (None). The total is known only when the run ends: until then the box holds
' the mark 9000000, and every recorded number from 8990000 to 9099999 (the mark plus an offset the
' report code added) is then rewritten to the total plus that offset.
Imports System.ComponentModel
Imports System.IO
Imports System.Reflection

''' <summary>A report: sections loaded from an .rpx layout, run into a Document.</summary>
Public Class ActiveReport
    Inherits Component

    Public Class FetchEventArgs
        Inherits EventArgs
        Public EOF As Boolean = True
    End Class

    Public Delegate Sub FetchEventHandler(ByVal sender As Object, ByVal eArgs As FetchEventArgs)

    Public Event ReportStart As EventHandler
    Public Event ReportEnd As EventHandler
    Public Event DataInitialize As EventHandler
    Public Event FetchData As FetchEventHandler
    Public Event PageEnd As EventHandler

    Private ReadOnly m_sections As New SectionCollection()
    Private ReadOnly m_fields As New FieldCollection()
    Private ReadOnly m_pageSettings As New PageSettings()
    Private ReadOnly m_styles As New StyleSheet()
    Private m_document As New Document.Document()
    Private m_writer As PageWriter
    Private m_cancelled As Boolean
    Private m_currentRow As Object
    Private m_fetchEnded As Boolean

    Public Property DataSource As Object
    Public Property PrintWidth As Single = 6.5F

    Public ReadOnly Property Sections As SectionCollection
        Get
            Return m_sections
        End Get
    End Property

    Public ReadOnly Property Fields As FieldCollection
        Get
            Return m_fields
        End Get
    End Property

    Public ReadOnly Property PageSettings As PageSettings
        Get
            Return m_pageSettings
        End Get
    End Property

    Public ReadOnly Property StyleSheet As StyleSheet
        Get
            Return m_styles
        End Get
    End Property

    Public Property Document As Document.Document
        Get
            Return m_document
        End Get
        Set(ByVal value As Document.Document)
            m_document = value
        End Set
    End Property

    ''' <summary>The page being written (while running), else the last page.</summary>
    Public ReadOnly Property CurrentPage As Document.Page
        Get
            If m_writer IsNot Nothing AndAlso m_writer.Page IsNot Nothing Then Return m_writer.Page
            If m_document.Pages.Count = 0 Then Return Nothing
            Return m_document.Pages(m_document.Pages.Count - 1)
        End Get
    End Property

    ''' <summary>One-based number of the page being written.</summary>
    Public ReadOnly Property PageNumber As Integer
        Get
            If m_writer Is Nothing Then Return m_document.Pages.Count
            Return m_writer.PageNumber
        End Get
    End Property

    Public Sub SetLicense(ByVal key As String)
        ' The stand-in takes the key and checks nothing.
    End Sub

    Public Sub Cancel()
        m_cancelled = True
        If m_writer IsNot Nothing Then m_writer.Cancelled = True
    End Sub

#Region "Sections by role"
    Default Public ReadOnly Property Item(ByVal sectionName As String) As ReportSection
        Get
            Return m_sections(sectionName)
        End Get
    End Property

    Private Function FirstOf(ByVal type As SectionType) As ReportSection
        For Each s As ReportSection In m_sections
            If s.Type = type Then Return s
        Next
        Return Nothing
    End Function

    Private Function AllOf(ByVal type As SectionType) As List(Of ReportSection)
        Dim result As New List(Of ReportSection)
        For Each s As ReportSection In m_sections
            If s.Type = type Then result.Add(s)
        Next
        Return result
    End Function

    Friend ReadOnly Property PageHeader As PageHeader
        Get
            Return CType(FirstOf(SectionType.PageHeader), PageHeader)
        End Get
    End Property

    Friend ReadOnly Property PageFooter As PageFooter
        Get
            Return CType(FirstOf(SectionType.PageFooter), PageFooter)
        End Get
    End Property

    Friend ReadOnly Property Detail As Detail
        Get
            Return CType(FirstOf(SectionType.Detail), Detail)
        End Get
    End Property

    Friend ReadOnly Property ReportHeader As ReportHeader
        Get
            Return CType(FirstOf(SectionType.ReportHeader), ReportHeader)
        End Get
    End Property

    Friend ReadOnly Property ReportFooter As ReportFooter
        Get
            Return CType(FirstOf(SectionType.ReportFooter), ReportFooter)
        End Get
    End Property
#End Region

#Region "Layout"
    Public Sub LoadLayout(ByVal type As Type, ByVal resourceName As String)
        Dim asm As Assembly = type.Assembly
        Dim found As String = Nothing
        For Each n As String In asm.GetManifestResourceNames()
            If n = resourceName Then found = n : Exit For
            If found Is Nothing AndAlso n.EndsWith("." & resourceName, StringComparison.OrdinalIgnoreCase) Then found = n
        Next
        If found Is Nothing Then
            Throw New ReportException("Layout resource '" & resourceName & "' is not embedded in " & asm.GetName().Name & ".")
        End If
        Using s As Stream = asm.GetManifestResourceStream(found)
            LoadLayout(s)
        End Using
    End Sub

    Public Sub LoadLayout(ByVal fileName As String)
        Using s As New FileStream(fileName, FileMode.Open, FileAccess.Read)
            LoadLayout(s)
        End Using
    End Sub

    Public Sub LoadLayout(ByVal stream As Stream)
        Dim doc As New XmlDocument()
        doc.Load(stream)
        m_sections.Clear()
        Dim root As XmlElement = doc.DocumentElement
        If root.HasAttribute("PrintWidth") Then PrintWidth = Layout.Num(root, "PrintWidth", PrintWidth)
        For Each el As XmlElement In root.SelectNodes("//Section")
            Dim sec As ReportSection = ReportSection.Create(CType([Enum].Parse(GetType(SectionType), el.GetAttribute("Type"), True), SectionType))
            Layout.ReadSection(sec, el)
            For Each cel As XmlElement In el.SelectNodes("Control")
                sec.Controls.Add(Layout.ReadControl(cel))
            Next
            m_sections.Add(sec)
        Next
    End Sub
#End Region

#Region "Run"
    Public Sub Run()
        Run(False)
    End Sub

    ''' <summary>Runs the report into a new Document: events, data, sections, pages.</summary>
    Public Sub Run(ByVal syncDocument As Boolean)
        m_document = New Document.Document()
        m_cancelled = False
        RaiseEvent ReportStart(Me, EventArgs.Empty)
        m_writer = New PageWriter(Me, m_document)
        Try
            RunBody(m_writer)
            m_writer.Finish()
            m_writer.ResolvePageTotal()
            RaiseEvent ReportEnd(Me, EventArgs.Empty)
        Finally
            m_writer = Nothing
        End Try
    End Sub

    ''' <summary>Runs this report as a sub-report inside the parent's page writer.</summary>
    Friend Sub RunInside(ByVal writer As PageWriter)
        m_cancelled = False
        Dim previous As PageWriter = m_writer
        m_writer = writer
        Try
            RaiseEvent ReportStart(Me, EventArgs.Empty)
            RunBody(writer)
            RaiseEvent ReportEnd(Me, EventArgs.Empty)
        Finally
            m_writer = previous
        End Try
    End Sub

    Friend Sub OnPageEnd()
        RaiseEvent PageEnd(Me, EventArgs.Empty)
    End Sub

    Private Sub RunBody(ByVal w As PageWriter)
        RaiseEvent DataInitialize(Me, EventArgs.Empty)
        m_fetchEnded = False
        Dim rows As IEnumerator = Nothing
        Dim src As IEnumerable = TryCast(DataSource, IEnumerable)
        If src IsNot Nothing Then rows = src.GetEnumerator()

        Dim headers As List(Of ReportSection) = AllOf(SectionType.GroupHeader)
        Dim footers As List(Of ReportSection) = AllOf(SectionType.GroupFooter)
        Dim groupValues(headers.Count - 1) As Object
        Dim opened As Integer = 0
        Dim count As Integer = 0

        ' The first record is fetched before the report header, so the first page header sees it too.
        Dim more As Boolean = NextRecord(rows, count)
        PrintSection(ReportHeader, w)
        Do While more AndAlso Not (m_cancelled OrElse w.Cancelled)
            ' The outermost group whose field value changed closes, with every group inside it.
            Dim breakAt As Integer = headers.Count
            For g As Integer = 0 To headers.Count - 1
                Dim field As String = CType(headers(g), GroupHeader).DataField
                If count = 1 OrElse (field <> "" AndAlso Not Equals(FieldValue(field), groupValues(g))) Then
                    breakAt = g : Exit For
                End If
            Next
            If count > 1 Then CloseGroups(breakAt, opened, footers, w)
            For g As Integer = breakAt To headers.Count - 1
                groupValues(g) = FieldValue(CType(headers(g), GroupHeader).DataField)
                PrintSection(headers(g), w)
                opened = g + 1
            Next
            PrintSection(Detail, w)
            more = NextRecord(rows, count)
        Loop
        If count > 0 Then CloseGroups(0, opened, footers, w)
        PrintSection(ReportFooter, w)
    End Sub

    Private Sub CloseGroups(ByVal downTo As Integer, ByRef opened As Integer, ByVal footers As List(Of ReportSection), ByVal w As PageWriter)
        ' Footers are listed inner first: footer k closes header (headerCount - 1 - k).
        Dim headerCount As Integer = AllOf(SectionType.GroupHeader).Count
        For g As Integer = opened - 1 To downTo Step -1
            Dim f As Integer = headerCount - 1 - g
            If f >= 0 AndAlso f < footers.Count Then PrintSection(footers(f), w)
        Next
        opened = downTo
    End Sub

    ''' <summary>Moves to the next record: the data source's next row, else the FetchData event.</summary>
    Private Function NextRecord(ByVal rows As IEnumerator, ByRef count As Integer) As Boolean
        Dim e As New FetchEventArgs()
        If rows IsNot Nothing Then
            If Not rows.MoveNext() Then Return False
            m_currentRow = rows.Current
            For Each f As Field In m_fields
                Dim p As PropertyInfo = If(m_currentRow Is Nothing, Nothing, m_currentRow.GetType().GetProperty(f.Name))
                If p IsNot Nothing Then f.Value = p.GetValue(m_currentRow, Nothing)
            Next
            e.EOF = False
            RaiseEvent FetchData(Me, e)
            count += 1
            Return True
        End If
        If FetchDataEvent Is Nothing Then
            ' An unbound report with no FetchData handler prints its detail once.
            count += 1
            Return count = 1
        End If
        If m_fetchEnded Then Return False
        RaiseEvent FetchData(Me, e)
        ' A first fetch that already ends the data still gives one record, the fields as it set them
        ' (011's title page fills its title so); nothing is fetched after the end.
        m_fetchEnded = e.EOF
        If e.EOF AndAlso count > 0 Then Return False
        count += 1
        Return True
    End Function

    Friend Function FieldValue(ByVal name As String) As Object
        If String.IsNullOrEmpty(name) Then Return Nothing
        If m_fields.Contains(name) Then Return m_fields(name).Value
        If m_currentRow IsNot Nothing Then
            Dim p As PropertyInfo = m_currentRow.GetType().GetProperty(name)
            If p IsNot Nothing Then Return p.GetValue(m_currentRow, Nothing)
        End If
        Return Nothing
    End Function

    ''' <summary>Formats a section and, when it stays visible, places it and runs its sub-reports.</summary>
    Friend Sub PrintSection(ByVal sec As ReportSection, ByVal w As PageWriter)
        If sec Is Nothing OrElse m_cancelled OrElse w.Cancelled Then Return
        For Each c As ARControl In sec.Controls
            Dim rtb As RichTextBox = TryCast(c, RichTextBox)
            If rtb IsNot Nothing AndAlso rtb.DataField <> "" Then rtb.RTF = CStr(If(FieldValue(rtb.DataField), ""))
            Dim tb As TextBox = TryCast(c, TextBox)
            If tb Is Nothing Then Continue For
            If tb.DataField <> "" Then tb.Value = FieldValue(tb.DataField)
            If tb.SummaryType = SummaryType.PageCount Then
                tb.Value = If(tb.SummaryRunning = SummaryRunning.None, PageWriter.PageTotalMark, Math.Max(1, w.PageNumber))
            End If
        Next
        sec.OnFormat()
        If Not sec.Visible OrElse m_cancelled Then Return
        w.Place(Me, sec)
    End Sub
#End Region

End Class

''' <summary>Raised for a layout or run fault in the stand-in.</summary>
Public Class ReportException
    Inherits Exception
    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
End Class

''' <summary>Lays sections out top-down on pages of the root report and records them.</summary>
Friend Class PageWriter
    Private ReadOnly m_root As ActiveReport
    Private ReadOnly m_doc As Document.Document
    Private m_y As Single
    Private m_bodyPlaced As Boolean
    Private m_breakPending As Boolean
    Private m_inPageBand As Boolean
    Private m_pages As Integer
    Public Page As Document.Page
    Public Cancelled As Boolean

    Public Sub New(ByVal root As ActiveReport, ByVal doc As Document.Document)
        m_root = root
        m_doc = doc
    End Sub

    ''' <summary>Pages this run has written; pages the report code put in the document before (011's
    ''' title page and contents in ReportStart) are not counted.</summary>
    Public ReadOnly Property PageNumber As Integer
        Get
            Return m_pages
        End Get
    End Property

    Private ReadOnly Property Bottom As Single
        Get
            Dim ps As PageSettings = m_root.PageSettings
            Dim footer As ReportSection = m_root.PageFooter
            Return ps.PaperHeight - ps.Margins.Bottom - If(footer Is Nothing, 0, footer.Height)
        End Get
    End Property

    Private Sub StartPage()
        Dim ps As PageSettings = m_root.PageSettings
        Page = New Document.Page(ps.PaperWidth, ps.PaperHeight, ps.Margins)
        m_doc.Pages.Add(Page)
        m_pages += 1
        m_y = ps.Margins.Top
        m_bodyPlaced = False
        m_breakPending = False
        m_inPageBand = True
        m_root.PrintSection(m_root.PageHeader, Me)
        m_inPageBand = False
    End Sub

    Private Sub EndPage()
        If Page Is Nothing Then Return
        m_inPageBand = True
        Dim footer As ReportSection = m_root.PageFooter
        If footer IsNot Nothing Then m_y = Math.Max(m_y, Bottom)
        m_root.PrintSection(footer, Me)
        m_inPageBand = False
        m_root.OnPageEnd()
    End Sub

    Public Sub NewPage()
        EndPage()
        StartPage()
    End Sub

    ''' <summary>Records one section on the current page, breaking pages as its flags and height ask.</summary>
    Public Sub Place(ByVal report As ActiveReport, ByVal sec As ReportSection)
        If m_inPageBand Then
            Record(report, sec)
            Return
        End If
        If Page Is Nothing Then StartPage()
        Dim before As Boolean = sec.PageBreak = Global.DataDynamics.ActiveReports.NewPage.Before OrElse sec.PageBreak = Global.DataDynamics.ActiveReports.NewPage.BeforeAfter
        If (m_breakPending OrElse before) AndAlso m_bodyPlaced Then NewPage()
        m_breakPending = False
        If m_bodyPlaced AndAlso m_y + sec.MeasureHeight() > Bottom Then NewPage()
        m_bodyPlaced = True
        Record(report, sec)
        If sec.PageBreak = Global.DataDynamics.ActiveReports.NewPage.After OrElse sec.PageBreak = Global.DataDynamics.ActiveReports.NewPage.BeforeAfter Then m_breakPending = True
    End Sub

    Private Sub Record(ByVal report As ActiveReport, ByVal sec As ReportSection)
        sec.OnBeforePrint()
        Dim height As Single = sec.MeasureHeight()
        Dim pageNo As Integer = m_doc.Pages.Count
        Page.AddSection(sec, m_y, pageNo)
        For Each b As String In sec.TakeBookmarks()
            m_doc.Bookmarks.Add(b, pageNo)
        Next
        m_y += height
        For Each c As ARControl In sec.Controls
            Dim sr As SubReport = TryCast(c, SubReport)
            If sr IsNot Nothing AndAlso sr.Visible AndAlso sr.Report IsNot Nothing AndAlso Not m_inPageBand Then
                sr.Report.RunInside(Me)
            End If
        Next
        sec.OnAfterPrint()
    End Sub

    Friend Const PageTotalMark As Integer = 9000000

    ''' <summary>Rewrites the page-total mark (plus any offset) in the recorded texts to the real total.</summary>
    Public Sub ResolvePageTotal()
        Dim total As Integer = m_pages
        Dim rx As New Text.RegularExpressions.Regex("\b(899\d{4}|90\d{5})\b")
        For Each p As Document.Page In m_doc.Pages
            For Each it As Document.PageItem In p.Items
                If it.Text <> "" Then it.Text = rx.Replace(it.Text, Function(m) CStr(CInt(m.Value) - PageTotalMark + total))
            Next
        Next
    End Sub

    Public Sub Finish()
        If Page Is Nothing Then StartPage()
        EndPage()
        Page = Nothing
    End Sub
End Class
