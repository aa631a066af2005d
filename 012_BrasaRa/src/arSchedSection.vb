' Renders one schedule section. It builds an RTF title by running an XSLT over a small XML
' document, gives each construction its own detail row with an arSchedConstruction subreport, and
' adds a footer holding an arSchedSubSection for any subheadings. That subsection builds further
' arSchedSection reports, so the two classes recurse down the heading tree. The constructor sets
' margins first and then control widths from the print style sheet. ReInitalise must be called
' with the section before the report runs, because it supplies both the data source and the list
' that Detail_Format reads by index.
Imports SchedData
Imports System.Xml
Imports System.IO
Imports System.Xml.Xsl

Public Class arSchedSection
    Inherits DataDynamics.ActiveReports.ActiveReport

    ''' <summary>
    ''' Shared XSLT transform, passed unchanged to every child report so each level formats with the
    ''' same stylesheet.
    ''' </summary>
    Private m_xslDoc As XslCompiledTransform
    ''' <summary>
    ''' Index of the next construction to hand to a detail row; it only grows, so an instance lays
    ''' out its list once.
    ''' </summary>
    Private m_intCurrent As Integer = 0
    Private m_lstConstructions As Generic.List(Of SDConstruction)
    Private m_objSection As SDHeading
    Private m_printStyleSheet As clsPrintStyleSheet
    ''' <summary>
    ''' Backslash-separated bookmark path of this section, handed to the subheading report so nested
    ''' bookmarks extend it.
    ''' </summary>
    Private m_strParentPath As String
    ''' <summary>
    ''' Scaled style-sheet right margin, kept apart from the page's right margin, which thumb tabs
    ''' replace with a fixed value; the title width is computed from this one.
    ''' </summary>
    Private m_singPseudoRightMargin As Single
#Region " ActiveReports Designer generated code "

    Public Sub New(ByRef xslDoc As XslCompiledTransform, ByRef sSheet As clsPrintStyleSheet, ByVal parentPath As String)
        MyBase.New()

        InitializeReport()
        m_printStyleSheet = sSheet
        m_xslDoc = xslDoc
        SetMargins()
        SetControlsSize()
        m_strParentPath = parentPath
    End Sub

    'NOTE: The following procedure is required by the ActiveReports Designer
    'It can be modified using the ActiveReports Designer.
    'Do not modify it using the code editor.
    Private WithEvents GroupHeader1 As DataDynamics.ActiveReports.GroupHeader
    Private WithEvents Detail As DataDynamics.ActiveReports.Detail
    Private WithEvents gfSubHeadings As DataDynamics.ActiveReports.GroupFooter
    Private rtbTitle As DataDynamics.ActiveReports.RichTextBox
    Private srConstructions As DataDynamics.ActiveReports.SubReport
    Private srSubHeadings As DataDynamics.ActiveReports.SubReport
    Public Sub InitializeReport()
        ' Controls are fetched by section name and control index, so these casts depend on the
        ' order of controls in the embedded layout.
        LoadLayout(Me.GetType, "BrasaRa.arSchedSection.rpx")
        Me.GroupHeader1 = CType(Me.Sections("GroupHeader1"), DataDynamics.ActiveReports.GroupHeader)
        Me.Detail = CType(Me.Sections("Detail"), DataDynamics.ActiveReports.Detail)
        Me.gfSubHeadings = CType(Me.Sections("gfSubHeadings"), DataDynamics.ActiveReports.GroupFooter)
        Me.rtbTitle = CType(Me.GroupHeader1.Controls(0), DataDynamics.ActiveReports.RichTextBox)
        Me.srConstructions = CType(Me.Detail.Controls(0), DataDynamics.ActiveReports.SubReport)
        Me.srSubHeadings = CType(Me.gfSubHeadings.Controls(0), DataDynamics.ActiveReports.SubReport)
    End Sub

#End Region
    Friend Sub ReInitalise(ByVal objSection As SDHeading)
        m_objSection = objSection

        '-- Set the title
        rtbTitle.Clear()
        ' Builds <Schedule><StyleSheet/><SectionHeading/></Schedule> and transforms it with
        ' DocumentElement set to SectionTitle; the output string becomes the title's RTF.
        Dim objCloneDoc As New XmlDocument

        Dim objArguments As New XsltArgumentList
        objArguments.AddParam("DocumentElement", "", "SectionTitle")

        objCloneDoc.LoadXml("<Schedule><StyleSheet /><SectionHeading /></Schedule>")
        Dim objElement As XmlElement = CType(objCloneDoc.DocumentElement.FirstChild, XmlElement)
        ' First child is StyleSheet; the selected Section style writes its print settings into a
        ' new SectionStyle element appended there.
        objElement.AppendChild(m_printStyleSheet.GetSelectedStyle("Section").PopulateXmlElementAsRTFForPrinting(objCloneDoc.CreateElement("SectionStyle")))

        ' Last child is SectionHeading, carrying the section number and title as attributes for
        ' the XSLT.
        objElement = CType(objCloneDoc.DocumentElement.LastChild, XmlElement)
        objElement.SetAttribute("number", objSection.Number)
        objElement.SetAttribute("title", objSection.Title)
        Dim objStringBuilder As New Text.StringBuilder
        Dim objStringWriter As New StringWriter(objStringBuilder)
        m_xslDoc.Transform(objCloneDoc, objArguments, objStringWriter)
        rtbTitle.RTF = objStringBuilder.ToString

        '-- Set the constructions
        Dim blnDisplayTabs As Boolean = m_printStyleSheet.DisplayThumbTabs

        m_lstConstructions = New Generic.List(Of SDConstruction)
        m_lstConstructions = objSection.GetConstructions(False)

        ' The construction list drives one detail row per item, and Detail_Format reads the same
        ' list by index.
        Me.DataSource = New DataDynamics.ActiveReports.DataSources.ListDataSource(m_lstConstructions)

        ' The heading stays on the page with its first construction; with no constructions the
        ' whole group is kept together instead.
        Me.GroupHeader1.GroupKeepTogether = DataDynamics.ActiveReports.GroupKeepTogether.FirstDetail

        If objSection.GetConstructions(False).Count = 0 Then
            Me.GroupHeader1.GroupKeepTogether = DataDynamics.ActiveReports.GroupKeepTogether.All
        End If

        '-- Set visibility of subheadings
        If objSection.GetSubHeadings.Count > 0 Then
            ' Set only when subheadings exist; gfSubHeadings_Format builds the nested report only
            ' while the footer is visible.
            gfSubHeadings.Visible = True
        End If
    End Sub

    Private Sub SetMargins()
        Dim objMargins As DataDynamics.ActiveReports.Document.Margins
        objMargins = PageSettings.Margins

        ' Style-sheet margins are scaled by 0.39, for example 2.5 becomes 0.975.
        objMargins.Top = m_printStyleSheet.MarginTop * 0.39

        objMargins.Bottom = m_printStyleSheet.MarginBottom * 0.39

        objMargins.Left = m_printStyleSheet.MarginLeft * 0.39

        Me.m_singPseudoRightMargin = m_printStyleSheet.MarginRight * 0.39

        ' With thumb tabs shown, the page's right margin is fixed at 0.078, which widens the
        ' printable area, while the style-sheet value is kept in m_singPseudoRightMargin.
        If m_printStyleSheet.DisplayThumbTabs Then
            objMargins.Right = 0.078
        Else
            objMargins.Right = m_printStyleSheet.MarginRight * 0.39
        End If
        objMargins = Nothing
    End Sub


    Private Sub SetControlsSize()

        Dim objPageSettings As DataDynamics.ActiveReports.PageSettings = PageSettings
        ' Print width and both subreport widths fill the space between the page margins, less each
        ' control's own left offset.
        Me.PrintWidth = objPageSettings.PaperWidth - objPageSettings.Margins.Right - objPageSettings.Margins.Left

        ' Example: paper 8.5, right 0.975, left 0.975, offset 0 gives 8.5-0.975-0.975-0.3 = 6.25;
        ' two cash columns of width 2.5 (0.975 each) then reduce it to 4.3.
        rtbTitle.Width = objPageSettings.PaperWidth - m_singPseudoRightMargin - objPageSettings.Margins.Left - 0.3 - rtbTitle.Left

        srConstructions.Width = objPageSettings.PaperWidth - objPageSettings.Margins.Right - objPageSettings.Margins.Left - srConstructions.Left
        srSubHeadings.Width = objPageSettings.PaperWidth - objPageSettings.Margins.Right - objPageSettings.Margins.Left - srSubHeadings.Left


        'Shrink the rtbs in the heading to the column's width
        If m_printStyleSheet.CashColumnTotal > 0 Then
            Dim intCashColTotal As Integer = m_printStyleSheet.CashColumnTotal
            Dim sngColWidth As Single = CSng(m_printStyleSheet.CashColumnWidth * 0.39)

            Dim x As Integer
            For x = 0 To intCashColTotal - 1
                rtbTitle.Width = rtbTitle.Width - sngColWidth
            Next

        End If

        objPageSettings = Nothing

    End Sub

    Private Sub Detail_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles Detail.Format
        '-- Set the data for the subreport
        If m_intCurrent < m_lstConstructions.Count Then
            ' Each detail row gets a new construction report for the next item in the list.
            Dim objConstruction As SDConstruction = m_lstConstructions(m_intCurrent)
            m_intCurrent += 1
            srConstructions.Report = New arSchedConstruction(m_xslDoc, m_printStyleSheet, objConstruction)
        End If
    End Sub

    Private Sub gfSubHeadings_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles gfSubHeadings.Format
        If gfSubHeadings.Visible Then
            ' Passes this section's own path so the subheadings' bookmarks sit one level below it.
            srSubHeadings.Report = New arSchedSubSection(m_xslDoc, m_printStyleSheet, m_objSection.GetSubHeadings, m_strParentPath)
        End If
    End Sub

    Public m_intPageCount As Integer = 0
    ''' <summary>
    ''' Counts pages this report finishes; the counter is public and never reset here.
    ''' </summary>
    Private Sub arSchedSection_PageEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PageEnd
        m_intPageCount += 1
    End Sub


    Private Sub arSchedSection_ReportEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ReportEnd

    End Sub
End Class
