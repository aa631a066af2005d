' Builds a paginated trades report from a list of section headings, printing one section per
' detail pass through a subreport, optionally after a title page and a table of contents, with
' three-part RTF headers and footers. The format events keep a one-based page counter,
' m_intPageNumber, which the other handlers read to record where each section or body page starts,
' which page each TOC entry gets, and where the general summary begins and ends. With cash
' columns, StartSectionOnNewPage picks the mode: in one mode each section is tracked as one entry
' keyed by its number; in the other, each body page is its own entry keyed by its page number.
' When the report ends, ReportEnd runs the title page and TOC again with final data and swaps the
' real TOC pages in. Only after that does it draw cash-column rulings, section collection pages
' and tender summary pages straight onto the finished document pages, using the page positions
' recorded during the run.
Imports System.ComponentModel

#Region "Namespaces"
Imports DataDynamics.ActiveReports
Imports DataDynamics.ActiveReports.Document
Imports System.Drawing
Imports Microsoft.VisualBasic
Imports System.Math
Imports System.Drawing.Color
Imports System.Xml
Imports System.Xml.Xsl
Imports SchedData
Imports DataDynamics.ActiveReports.DataSources
#End Region

Partial Public Class arTradesReport
    Inherits ActiveReport

#Region "Class level variablesD"
    ''' <summary>
    ''' Passed unchanged to every title, TOC and section subreport this report creates.
    ''' </summary>
    Private m_xslDoc As XslCompiledTransform
    ''' <summary>
    ''' Detail_Format reads it in order, using m_intCurrent as the cursor; its count is where
    ''' section output stops.
    ''' </summary>
    Private m_listSections As List(Of SDHeading) 'Store reference to passed in data set. 
    ''' <summary>
    ''' Index of the next section Detail_Format will output; it rises by one per detail pass and
    ''' stops once it reaches the list count.
    ''' </summary>
    Private m_intCurrent As Integer = 0
    ''' <summary>
    ''' Print settings shared with the subreports; SetControlsSize writes the paper width back into
    ''' it, so later readers of the same object see the page setting.
    ''' </summary>
    Private m_printStyleSheet As clsPrintStyleSheet
    Private repSectionHeading As arTradesSection
    ''' <summary>
    ''' Created empty here and handed to the title page and TOC runs in ReportEnd.
    ''' </summary>
    Private m_xmlHeadersFootersRTFOutDoc As XmlDocument = New XmlDocument
    ''' <summary>
    ''' Header and footer RTF after DATE and TITLE have been replaced; PAGENO and PAGETOTAL are
    ''' still tokens at this stage and get filled per page.
    ''' </summary>
    Private m_strRTFHeaderLeft As String
    Private m_strRTFHeaderCentre As String
    Private m_strRTFHeaderRight As String
    Private m_strRTFFooterLeft As String
    Private m_strRTFFooterCentre As String
    Private m_strRTFFooterRight As String
    ''' <summary>
    ''' Zero-based document index where the TOC pages begin: the title page's page count, or 0 when
    ''' no title is shown (ReportEnd resets it then).
    ''' </summary>
    Private m_intTocStart As Integer = 0
    Private m_intTocEnd As Integer = 0
    ''' <summary>
    ''' TOC entries as "Number||Title||Page" strings; the constructor first fills it with page 0
    ''' placeholders for the preview TOC, then swaps in an empty list that Detail_BeforePrint fills
    ''' with real page numbers.
    ''' </summary>
    Private m_listSectionPages As List(Of String)
    ''' <summary>
    ''' Entries waiting for a page number: Detail_Format enqueues "Number||Title||" and
    ''' Detail_BeforePrint dequeues it and appends the page.
    ''' </summary>
    Private m_quePendingSectionPages As Queue(Of String)
    ''' <summary>
    ''' One-based page counter, raised in PageHeader_Format on every page, including pages whose
    ''' headers are hidden; every page position this class records comes from it.
    ''' </summary>
    Private m_intPageNumber As Integer = 0
    ''' <summary>
    ''' Added to m_intPageNumber wherever a page number is shown; it is PageNumberOffset minus one,
    ''' so an offset of 1 numbers the first page 1 and an offset of 3 numbers it 3.
    ''' </summary>
    Private m_intPageOffset As Integer
    ''' <summary>
    ''' Number of title and TOC pages, set in ReportEnd; cash columns and collection rows are drawn
    ''' only on pages after these.
    ''' </summary>
    Private m_intStartCashColumnsPage As Integer
    Private m_intEndCashColumnsPage As Integer
    ''' <summary>
    ''' Cash-column entries: in section mode keyed by section number, one per section; in page mode
    ''' keyed by page number as text, one per body page.
    ''' </summary>
    Private m_listCashColumnSections As Dictionary(Of String, CashColumnSectionInfo)
    Private m_objCurrentCashColumnSectionInfo As CashColumnSectionInfo
    ''' <summary>
    ''' General summary page: its first page after BeforePrint, then its last page after AfterPrint.
    ''' </summary>
    Private m_intPageOfGeneralSummary As Integer
    ''' <summary>
    ''' Section rows per tender summary page, set in GeneralSummary: 18 when signatures are drawn,
    ''' 20 otherwise.
    ''' </summary>
    Private m_intCCDevisor As Integer
    ''' <summary>
    ''' Last summary page minus first summary page, so 0 for a one-page summary.
    ''' </summary>
    Private m_intLengthOfGenSummary As Integer
    ''' <summary>
    ''' True while body pages should be registered one by one in page mode; Detail_Format sets it
    ''' and the general summary's BeforePrint clears it.
    ''' </summary>
    Private m_boolStartCountingPages As Boolean = False
    ''' <summary>
    ''' The "Cash Column" style, fetched in DrawCashColumns; while it is Nothing, CashColumnFont
    ''' uses the system default font family.
    ''' </summary>
    Private m_cashColmStyle As clsPrintStyleElement
    ''' <summary>
    ''' Passed to each arTradesSection subreport along with the section title.
    ''' </summary>
    Dim m_strTradeName As String

    ''' <summary>
    ''' When True, the header and footer parts are hidden on the page being built; it starts from
    ''' the title or TOC settings and is cleared by the detail and TOC events.
    ''' </summary>
    Private m_boolHideHFonThisPage As Boolean = False '' Hide Header/Footer - 26 Jan 12
    ''' <summary>
    ''' The stylesheet right margin multiplied by 0.39, kept even when thumb tabs shrink the real
    ''' right margin; header thirds, summary drawing and cash columns all measure from it.
    ''' </summary>
    Private m_singPseudoRightMargin As Single '' Cash column changes - 30 Jan 12
#End Region

#Region "Contructor"
    ''' <summary>
    ''' Constructor.
    ''' </summary>
    ''' <param name="lstSect">List of section type objects sorted in order to print</param>
    ''' <remarks></remarks>
    Public Sub New(ByRef lstSect As List(Of SDHeading), ByRef xslDoc As XslCompiledTransform, ByRef sStyleSheet As clsPrintStyleSheet, strTradeName As String)
        MyBase.New()

        ' This call is required by the Active Reports Designer.
        Me.InitializeReport()

        m_listCashColumnSections = New Dictionary(Of String, CashColumnSectionInfo)

        '' Offset the page numbers thus allowing front material at the start to start the page count from 1.
        m_intPageOffset = sStyleSheet.PageNumberOffset - 1

        m_xslDoc = xslDoc '' Store reference.
        m_strTradeName = strTradeName
        m_listSections = lstSect '' Store reference.
        m_printStyleSheet = sStyleSheet
        ' The section list is the data source, so there is one detail pass per section;
        ' Detail_Format takes each section from m_listSections by its own cursor rather than from
        ' bound fields.
        Me.DataSource = New DataDynamics.ActiveReports.DataSources.ListDataSource(lstSect) '' Now set the binding for the main report.

        ''Call functions to dynamically set up report. 
        SetMargins()
        ' SetControlsSize needs the page margins and m_singPseudoRightMargin that SetMargins has
        ' just set, so these two calls must stay in this order.
        SetControlsSize()

        '' Set new page status..
        If sStyleSheet.StartSectionOnNewPage Then
            ' The same StartSectionOnNewPage flag also picks section mode or page mode for cash
            ' columns elsewhere in the class.
            Me.Detail.NewPage = NewPage.Before
        Else
            Me.Detail.NewPage = NewPage.None
        End If

        '' Set page visibility.
        ghTitle.Visible = False
        ' Prepended and Separate both show the title group header; None leaves it hidden, as set
        ' by the line above.
        Select Case sStyleSheet.DisplayTitlePage
            Case TitlePageStatus.None
                ghTitle.Visible = False
            Case TitlePageStatus.Prepended '' Prepended so when previewing we need to see title page..
                ghTitle.Visible = True
            Case TitlePageStatus.Separate
                ghTitle.Visible = True
        End Select

        '' Hidden field used to save/give both section number and page number to Table of Contents.
        m_listSectionPages = New List(Of String)
        m_quePendingSectionPages = New Queue(Of String)

        For Each sect As SDHeading In lstSect
            ' Placeholder rows with page 0 give the preview TOC below one row per section, the
            ' same rows the final TOC will have.
            m_listSectionPages.Add(sect.Number & "||" & sect.Title & "||0")
        Next

        '' Set TOC visibility.
        If m_printStyleSheet.DisplayTOC Then
            ' Preview TOC built from the placeholder list; ReportEnd builds the TOC again with
            ' real page numbers and replaces these pages.
            Me.srTOC.Report = New arTOC(m_listSectionPages, xslDoc, sStyleSheet, Nothing, 0, 0)
            m_intTocEnd = Me.Document.Pages.Count
        Else
            Me.ghTOC.Visible = False
        End If

        '' Make sure our section collection footer is invisible 
        Me.gfSectionCollections.Visible = False
        ' Hidden with no page break by default; it is shown below only when there are cash columns
        ' and each section starts on a new page.
        Me.gfSectionCollections.NewPage = NewPage.None

        Me.gfSectionBasedGeneralSummary.Visible = False
        Me.gfSectionBasedGeneralSummary.NewPage = NewPage.None

        ' The general summary footer is shown, and starts on a new page, only when the stylesheet
        ' has cash columns; its Format handler attaches the summary subreport.
        If m_printStyleSheet.CashColumnTotal > 0 Then
            Me.gfSectionBasedGeneralSummary.Visible = True
            Me.gfSectionBasedGeneralSummary.NewPage = NewPage.Before

            If m_printStyleSheet.StartSectionOnNewPage Then
                Me.gfSectionCollections.Visible = True
                If m_printStyleSheet.DisplaySectionCollection Then
                    ' Breaking before and after gives the section-collection footer a page of its
                    ' own; DrawSectionCollections later draws the collection on the page after
                    ' each section's last page.
                    Me.gfSectionCollections.NewPage = NewPage.BeforeAfter
                ElseIf m_printStyleSheet.StartSectionOnNewPage Then
                    Me.gfSectionCollections.NewPage = NewPage.After
                End If
            End If
        End If

        If m_printStyleSheet.DisplayHFLine Then
            Me.lnHeadLine.Visible = True
            Me.lnFooterLine.Visible = True
        Else
            Me.lnHeadLine.Visible = False
            Me.lnFooterLine.Visible = False
        End If

        ' Must come after m_printStyleSheet is stored, because CheckHeaderFooter reads the issue
        ' date, date format and document title from it.
        SetHeadersFooters()

        ' From here on, Detail_BeforePrint fills this new list with real entries; the preview TOC
        ' keeps the placeholder list built above.
        m_listSectionPages = New List(Of String)

        '' Hide Header/Footer - 26 Jan 12
        m_boolHideHFonThisPage = False
        ' The first page printed is the title page if one is shown, otherwise the TOC, so that
        ' part's headers-and-footers setting decides the starting flag; with neither shown, the
        ' flag stays False.
        If Me.ghTitle.Visible Then
            If m_printStyleSheet.DisplayTitlePageHeadersFooters = False Then
                m_boolHideHFonThisPage = True
            Else
                m_boolHideHFonThisPage = False
            End If
        ElseIf Me.ghTOC.Visible Then
            If m_printStyleSheet.DisplayTOCHeadersFooters = False Then
                m_boolHideHFonThisPage = True
            Else
                m_boolHideHFonThisPage = False
            End If
        End If

    End Sub
#End Region

#Region "Procedures - Set up visible controls"
    ''' <summary>
    ''' Multiplies each stylesheet margin by 0.39 and applies it to the page; for example, a
    ''' MarginTop of 2.5 gives 0.975.
    ''' </summary>
    Private Sub SetMargins()

        Dim docMargins As DataDynamics.ActiveReports.Document.Margins = Me.PageSettings.Margins
        With docMargins
            .Top = CSng(m_printStyleSheet.MarginTop * 0.39)
            .Bottom = CSng(m_printStyleSheet.MarginBottom * 0.39)
            .Left = CSng(m_printStyleSheet.MarginLeft * 0.39)
            m_singPseudoRightMargin = CSng(m_printStyleSheet.MarginRight * 0.39)
            ' With thumb tabs, the real right margin becomes 0.078 (0.2 times 0.39), so the
            ' printable area reaches nearly to the edge. m_singPseudoRightMargin still holds the
            ' stylesheet value, for example 0.78 for a MarginRight of 2.
            If m_printStyleSheet.DisplayThumbTabs = True Then '' Thumb tabbing
                .Right = CSng(0.2 * 0.39) '2mm
            Else
                .Right = CSng(m_printStyleSheet.MarginRight * 0.39)
            End If
        End With
    End Sub


    ''' <summary>
    ''' Sets the size and position of all the controls.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetControlsSize()

        ' Lays out the body width, the subreport widths and the three-part header and footer from
        ' the margins SetMargins has set.
        Dim settings As DataDynamics.ActiveReports.PageSettings = Me.PageSettings

        '' Set paper width to page settings (in case using SLDs)
        m_printStyleSheet.PaperWidth = settings.PaperWidth

        '' (Re)Calculate the width of the body.
        Dim bodyWidth As Single = settings.PaperWidth - (settings.Margins.Right + settings.Margins.Left) '' Margins.

        '' Make sure it doesn't get too narrow!
        If bodyWidth > 0 Then
            ' Skipped when the margins are as wide as the paper or wider, so the designer widths
            ' are kept in that case.
            Me.PrintWidth = bodyWidth '' Set the print width.

            '' Set the width of all controls on the report.
            Me.srSections.Width = Me.PrintWidth
            Me.srTitlePage.Width = bodyWidth
            Me.srTOC.Width = bodyWidth

            ' The thirds use m_singPseudoRightMargin, not the real right margin; for example,
            ' paper 8.27 wide with left and pseudo-right margins of 0.78 gives (8.27 - 1.56) / 3,
            ' about 2.24 each.
            Dim singWidth As Single = (settings.PaperWidth - (m_singPseudoRightMargin + settings.Margins.Left)) / 3 '' Divide Remainder of width into threes.

            '' Header.
            Me.rtfHeaderLeft.Width = singWidth
            ' Each part starts where the one before it ends, so the three sit edge to edge from
            ' the left margin.
            Me.rtfHeaderCentre.Left = Me.rtfHeaderLeft.Left + Me.rtfHeaderLeft.Width
            Me.rtfHeaderCentre.Width = singWidth
            Me.rtfHeaderRight.Left = Me.rtfHeaderCentre.Left + Me.rtfHeaderCentre.Width
            Me.rtfHeaderRight.Width = singWidth

            '' Footer.
            Me.rtfFooterLeft.Width = singWidth
            Me.rtfFooterCentre.Left = Me.rtfFooterLeft.Left + Me.rtfFooterLeft.Width
            Me.rtfFooterCentre.Width = singWidth
            Me.rtfFooterRight.Left = Me.rtfFooterCentre.Left + Me.rtfFooterCentre.Width
            Me.rtfFooterRight.Width = singWidth

            '' Header/Footer show Line - 31 Jan 12
            Me.lnHeadLine.Left = Me.rtfHeaderLeft.Left
            ' The header and footer rules always span the full print width, whichever parts end up
            ' visible.
            Me.lnHeadLine.Width = Me.PrintWidth
            Me.lnFooterLine.Left = Me.rtfFooterLeft.Left
            Me.lnFooterLine.Width = Me.PrintWidth

        End If

        '' Set collection column widths in new detail sections and general summary.
        If m_printStyleSheet.CashColumnTotal > 0 Then
            Dim intColumnCount As Integer = m_printStyleSheet.CashColumnTotal
            Dim singColumnWidth As Single = m_printStyleSheet.CashColumnWidth * 0.39 '' mm to inches.

            For intCount As Integer = 0 To intColumnCount - 1
            Next
        End If

        '' Header.
        Dim rtfLength As DataDynamics.ActiveReports.RichTextBox = New DataDynamics.ActiveReports.RichTextBox
        ' Picks which header parts carry text: each part's RTF is loaded into a scratch
        ' RichTextBox, and a part whose plain text is only a carriage return counts as empty.
        ' Only-left, only-centre or only-right text takes the full print width; left and right
        ' text with an empty centre splits it in halves; any other mix, including all three empty,
        ' keeps the three thirds.
        rtfLength.RTF = m_printStyleSheet.HeaderLeft
        If rtfLength.Text = vbCr Then
            rtfLength.RTF = m_printStyleSheet.HeaderCentre
            If rtfLength.Text = vbCr Then
                rtfLength.RTF = m_printStyleSheet.HeaderRight
                If rtfLength.Text <> vbCr Then
                    ' The lone right part moves to the left edge so that it spans the whole body.
                    Me.rtfHeaderRight.Left = Me.rtfHeaderLeft.Left
                    Me.rtfHeaderRight.Width = Me.PrintWidth
                    Me.rtfHeaderLeft.Visible = False
                    Me.rtfHeaderCentre.Visible = False
                End If
            Else
                rtfLength.RTF = m_printStyleSheet.HeaderRight
                If rtfLength.Text = vbCr Then
                    ' With only the centre part holding text, it moves to the left edge and takes
                    ' the full print width.
                    Me.rtfHeaderCentre.Left = Me.rtfHeaderLeft.Left
                    Me.rtfHeaderCentre.Width = Me.PrintWidth
                    Me.rtfHeaderLeft.Visible = False
                    Me.rtfHeaderRight.Visible = False
                End If
            End If
        Else
            rtfLength.RTF = m_printStyleSheet.HeaderCentre
            If rtfLength.Text = vbCr Then
                rtfLength.RTF = m_printStyleSheet.HeaderRight
                If rtfLength.Text = vbCr Then
                    Me.rtfHeaderLeft.Width = Me.PrintWidth
                    Me.rtfHeaderCentre.Visible = False
                    Me.rtfHeaderRight.Visible = False
                Else
                    ' Halves: for example, a print width of 6.7 gives each side 3.35, with the
                    ' right part starting 3.35 after the left part's start.
                    Me.rtfHeaderLeft.Width = Me.PrintWidth / 2
                    Me.rtfHeaderRight.Left = Me.rtfHeaderLeft.Left + Me.rtfHeaderLeft.Width
                    Me.rtfHeaderRight.Width = Me.PrintWidth / 2
                    Me.rtfHeaderCentre.Visible = False
                End If
            End If
        End If

        '' Footer.
        rtfLength.RTF = m_printStyleSheet.FooterLeft
        ' Footer parts follow the same empty-part rules as the header parts above.
        If rtfLength.Text = vbCr Then
            rtfLength.RTF = m_printStyleSheet.FooterCentre
            If rtfLength.Text = vbCr Then
                rtfLength.RTF = m_printStyleSheet.FooterRight
                If rtfLength.Text <> vbCr Then
                    Me.rtfFooterRight.Left = Me.rtfFooterLeft.Left
                    Me.rtfFooterRight.Width = Me.PrintWidth
                    Me.rtfFooterLeft.Visible = False
                    Me.rtfFooterCentre.Visible = False
                End If
            Else
                rtfLength.RTF = m_printStyleSheet.FooterRight
                If rtfLength.Text = vbCr Then
                    Me.rtfFooterCentre.Left = Me.rtfFooterLeft.Left
                    Me.rtfFooterCentre.Width = Me.PrintWidth
                    Me.rtfFooterLeft.Visible = False
                    Me.rtfFooterRight.Visible = False
                End If
            End If
        Else
            rtfLength.RTF = m_printStyleSheet.FooterCentre
            If rtfLength.Text = vbCr Then
                rtfLength.RTF = m_printStyleSheet.FooterRight
                If rtfLength.Text = vbCr Then
                    Me.rtfFooterLeft.Width = Me.PrintWidth
                    Me.rtfFooterCentre.Visible = False
                    Me.rtfFooterRight.Visible = False
                Else
                    Me.rtfFooterLeft.Width = Me.PrintWidth / 2
                    Me.rtfFooterRight.Left = Me.rtfFooterLeft.Left + Me.rtfFooterLeft.Width
                    Me.rtfFooterRight.Width = Me.PrintWidth / 2
                    Me.rtfFooterCentre.Visible = False
                End If
            End If
        End If

        settings = Nothing

    End Sub

    ''' <summary>
    ''' Runs when the title group header formats. The temporary title report is run only to count
    ''' its pages, which gives the TOC start index; the other, still unrun, instance is the one
    ''' attached to the subreport. For example, a two-page title sets m_intTocStart to 2.
    ''' </summary>
    Private Sub GroupHeader1_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles ghTitle.Format
        Dim repTitlePage As arTitlePage = New arTitlePage(m_xslDoc, m_printStyleSheet, Nothing, 0, 0)
        Dim repTitlePageTemp As arTitlePage = New arTitlePage(m_xslDoc, m_printStyleSheet, Nothing, 0, 0)
        repTitlePageTemp.Run()

        ''Get TOC start page
        m_intTocStart = repTitlePageTemp.Document.Pages.Count
        Me.srTitlePage.Report = repTitlePage

    End Sub
    Private Sub PageFooter_AfterPrint(ByVal sender As Object, ByVal e As System.EventArgs) Handles PageFooter.AfterPrint
        ' Runs once the last title page's footer has printed, so that footer keeps the title setting.
        If Not (Me.ghTitle.Visible AndAlso m_intPageNumber = Me.m_intTocStart) Then Exit Sub
        '' Hide Header/Footer - 26 Jan 12
        If Me.ghTOC.Visible Then
            If m_printStyleSheet.DisplayTOCHeadersFooters = False Then
                m_boolHideHFonThisPage = True
            Else
                m_boolHideHFonThisPage = False
            End If
        Else
            m_boolHideHFonThisPage = False
        End If

    End Sub
#End Region

#Region "Procedures - SetHeader"

    ''' <summary>
    ''' Runs once, from the constructor; the per-page tokens PAGENO and PAGETOTAL are left in the
    ''' stored strings.
    ''' </summary>
    Private Sub SetHeadersFooters()

        m_strRTFHeaderLeft = CheckHeaderFooter(m_printStyleSheet.HeaderLeft)

        m_strRTFHeaderCentre = CheckHeaderFooter(m_printStyleSheet.HeaderCentre)

        m_strRTFHeaderRight = CheckHeaderFooter(m_printStyleSheet.HeaderRight)

        m_strRTFFooterLeft = CheckHeaderFooter(m_printStyleSheet.FooterLeft)

        m_strRTFFooterCentre = CheckHeaderFooter(m_printStyleSheet.FooterCentre)

        m_strRTFFooterRight = CheckHeaderFooter(m_printStyleSheet.FooterRight)

    End Sub

    ''' <summary>
    ''' The date is IssueDate when SpecifyIssueDate is set, otherwise the current time, formatted
    ''' with DateFormat. The replacements are plain, case-sensitive text replacements over the raw
    ''' RTF string.
    ''' </summary>
    Private Function CheckHeaderFooter(ByVal strRTF As String) As String
        Dim strDefaultDate As String = ""
        Dim dateIssue As Date

        If m_printStyleSheet.SpecifyIssueDate Then
            dateIssue = m_printStyleSheet.IssueDate
            strDefaultDate = dateIssue.ToString(m_printStyleSheet.DateFormat)
        Else
            strDefaultDate = Date.Now.ToString(m_printStyleSheet.DateFormat)
        End If

        ' DATE is replaced before TITLE, so a document title that contains the word DATE keeps it
        ' as text.
        strRTF = strRTF.Replace("DATE", strDefaultDate)
        strRTF = strRTF.Replace("TITLE", m_printStyleSheet.DocTitle)
        Return strRTF
    End Function

    ''' <summary>
    ''' Fills PAGETOTAL at print time, working on the RTF that PageHeader_Format has already set for
    ''' this page.
    ''' </summary>
    Private Sub PageHeader_BeforePrint(ByVal sender As Object, ByVal e As System.EventArgs) Handles PageHeader.BeforePrint

        '' Cash column changes - 08 Mar 12
        '' Total Pages
        Me.rtfHeaderLeft.RTF = ApplyHFilltersAtPrint(Me.rtfHeaderLeft.RTF)
        ' Each part is handled separately; a part without the token comes back unchanged.
        Me.rtfHeaderCentre.RTF = ApplyHFilltersAtPrint(Me.rtfHeaderCentre.RTF)
        Me.rtfHeaderRight.RTF = ApplyHFilltersAtPrint(Me.rtfHeaderRight.RTF)

    End Sub

    ''' <summary>
    ''' Runs first for each page: it raises the shared page counter and rebuilds the header text
    ''' from the stored templates.
    ''' </summary>
    Private Sub PageHeader_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles PageHeader.Format

        ' Stays ahead of the hide check, so hidden-header pages are still counted and page numbers
        ' stay in step with the document.
        m_intPageNumber = m_intPageNumber + 1

        '' Hide Header/Footer - 06 Feb 12
        If m_boolHideHFonThisPage = True Then
            rtfHeaderLeft.Visible = False
            rtfHeaderCentre.Visible = False
            rtfHeaderRight.Visible = False
            Exit Sub
        Else
            rtfHeaderLeft.Visible = True
            rtfHeaderCentre.Visible = True
            rtfHeaderRight.Visible = True
        End If

        ' The parts are cleared and reloaded from the stored templates so that no number from the
        ' previous page carries over; only PAGENO is filled here.
        Me.rtfHeaderLeft.Clear()
        Me.rtfHeaderCentre.Clear()
        Me.rtfHeaderRight.Clear()

        Me.rtfHeaderLeft.RTF = ApplyHFFilltersAtFormat(m_strRTFHeaderLeft)
        Me.rtfHeaderCentre.RTF = ApplyHFFilltersAtFormat(m_strRTFHeaderCentre)
        Me.rtfHeaderRight.RTF = ApplyHFFilltersAtFormat(m_strRTFHeaderRight)

    End Sub

    ''' <summary>
    ''' Footers are hidden at print time, while headers are hidden at format time; both read the
    ''' same m_boolHideHFonThisPage flag.
    ''' </summary>
    Private Sub PageFooter_BeforePrint(ByVal sender As Object, ByVal e As System.EventArgs) Handles PageFooter.BeforePrint

        '' Hide Header/Footer - 06 Feb 12
        If m_boolHideHFonThisPage = True Then
            rtfFooterLeft.Visible = False
            rtfFooterCentre.Visible = False
            rtfFooterRight.Visible = False
            Exit Sub
        Else
            rtfFooterLeft.Visible = True
            rtfFooterCentre.Visible = True
            rtfFooterRight.Visible = True
        End If

        ' The footer's PAGETOTAL comes from tbTotalPages2, not from the header's text box.
        Me.rtfFooterLeft.RTF = ApplyFFilltersAtPrint(Me.rtfFooterLeft.RTF)
        Me.rtfFooterCentre.RTF = ApplyFFilltersAtPrint(Me.rtfFooterCentre.RTF)
        Me.rtfFooterRight.RTF = ApplyFFilltersAtPrint(Me.rtfFooterRight.RTF)

    End Sub

    ''' <summary>
    ''' Rebuilds the footer text from the templates, then, in page mode, records the current page as
    ''' a cash-column entry.
    ''' </summary>
    Private Sub PageFooter_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles PageFooter.Format

        Me.rtfFooterLeft.Clear()
        Me.rtfFooterCentre.Clear()
        Me.rtfFooterRight.Clear()

        Me.rtfFooterLeft.RTF = ApplyHFFilltersAtFormat(m_strRTFFooterLeft)
        Me.rtfFooterCentre.RTF = ApplyHFFilltersAtFormat(m_strRTFFooterCentre)
        Me.rtfFooterRight.RTF = ApplyHFFilltersAtFormat(m_strRTFFooterRight)

        ' Each body page after counting starts gets its own entry, with first page and last page
        ' equal. Dictionary.Add throws on a repeated key, but the counter rises every page, so the
        ' keys differ. gfSectionBasedGeneralSummary_BeforePrint removes the entry for the page the
        ' summary starts on.
        If m_boolStartCountingPages And m_printStyleSheet.CashColumnTotal > 0 And m_printStyleSheet.StartSectionOnNewPage = False Then

            m_objCurrentCashColumnSectionInfo = New CashColumnSectionInfo

            m_objCurrentCashColumnSectionInfo.FirstPage = m_intPageNumber
            m_objCurrentCashColumnSectionInfo.LastPage = m_intPageNumber
            m_objCurrentCashColumnSectionInfo.SectionNumber = CStr(m_intPageNumber)
            ' Page-mode entries have no title; the summary rows for them print "Page N" instead.
            m_objCurrentCashColumnSectionInfo.SectionTitle = ""
            m_listCashColumnSections.Add(CStr(m_intPageNumber), m_objCurrentCashColumnSectionInfo)

        End If

    End Sub

    ''' <summary>
    ''' Example: page 4 with an offset of 2 turns PAGENO into " 6 "; the padding spaces are part of
    ''' the replacement.
    ''' </summary>
    Private Function ApplyHFFilltersAtFormat(ByVal strToFormat As String) As String
        If strToFormat.Contains("PAGENO") Then
            Dim intPage As Integer = m_intPageNumber + m_intPageOffset
            strToFormat = strToFormat.Replace("PAGENO", " " & CStr(intPage) & " ") '' Hack to preserve end and start spaces
        End If

        Return strToFormat
    End Function

    '' Cash column changes - 08 Mar 12

    ''' <summary>
    ''' Apply header or footer filters "PAGETOTAL" "DATE" "TITLE"
    ''' Date and title are now already done so this takes care of page total
    ''' </summary>
    ''' <param name="strToFormat"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ApplyHFilltersAtPrint(ByVal strToFormat As String) As String


        ' Int32.Parse throws a FormatException if the text box does not hold a whole number; "40"
        ' with an offset of 2 gives " 42 ".
        If strToFormat.Contains("PAGETOTAL") Then

            '' Cash column changes - 26 Jan 12
            Dim intPage As Integer = Int32.Parse(tbTotalPages.Text) + m_intPageOffset
            strToFormat = strToFormat.Replace("PAGETOTAL", " " & CStr(intPage) & " ") '' Hack to preserve end and start spaces
        End If

        Return strToFormat
    End Function

    ''' <summary>
    ''' Same as ApplyHFilltersAtPrint but reads tbTotalPages2, so footer totals follow that box.
    ''' </summary>
    Private Function ApplyFFilltersAtPrint(ByVal strToFormat As String) As String

        If strToFormat.Contains("PAGETOTAL") Then

            '' Cash column changes - 08 Mar 12
            '' Use textbox to override weird page counting bug
            Dim intPage As Integer = Int32.Parse(tbTotalPages2.Text) + m_intPageOffset
            strToFormat = strToFormat.Replace("PAGETOTAL", " " & CStr(intPage) & " ") '' Hack to preserve end and start spaces
        End If

        Return strToFormat
    End Function

#End Region

#Region "Procedures - Sections and Title Page"
    ''' <summary>
    ''' In section mode, stretches the current section's entry to the page the detail finished on
    ''' and points its collection at the page after.
    ''' </summary>
    Private Sub Detail_AfterPrint(ByVal sender As Object, ByVal e As EventArgs) Handles Detail.AfterPrint
        If m_printStyleSheet.CashColumnTotal > 0 And m_printStyleSheet.StartSectionOnNewPage = True Then
            ' The key is the section number that Detail_Format put in the Section field and used
            ' as the dictionary key; Item throws KeyNotFoundException if no such entry exists.
            m_objCurrentCashColumnSectionInfo = m_listCashColumnSections.Item(CStr(Fields.Item("Section").Value))
            m_objCurrentCashColumnSectionInfo.LastPage = m_intPageNumber
            ' Example: a section ending on page 12 with offset 0 gets collection page 13.
            m_objCurrentCashColumnSectionInfo.PageOfSectionCollection = m_intPageNumber + 1 + m_intPageOffset
            ' Writing the entry back under the same key keeps the change even if
            ' CashColumnSectionInfo is a structure, since reading from the dictionary would then
            ' give a copy.
            m_listCashColumnSections.Item(CStr(Fields.Item("Section").Value)) = m_objCurrentCashColumnSectionInfo
        End If
    End Sub

    ''' <summary>
    ''' Called from ReportEnd once all pages exist: draws the column rulings, headings, bottom rule
    ''' and carry-forward text on each body page, then section collections in section mode, then the
    ''' tender summary.
    ''' </summary>
    Private Sub DrawCashColumns()

        '' If still some cash columns to print.
        m_cashColmStyle = m_printStyleSheet.GetSelectedStyle("Cash Column")

        Dim fntStyle As System.Drawing.FontStyle
        Dim dblIndent As Double
        Dim dblIndentWidth As Double
        Dim dblBottomLine As Double
        Dim singStartHeadingX As Single
        Dim StartHeadingY As Single
        Dim singHeadingDrawWidth As Single
        Dim singHeadingWidth As Single

        Dim strFontName As String
        Dim strSummarySectionContents As String
        Dim singFontSize As Single

        ' Section mode walks each section's recorded page span; page mode walks a range of page
        ' indexes.
        If m_printStyleSheet.StartSectionOnNewPage Then

            For Each objSectTmp As CashColumnSectionInfo In m_listCashColumnSections.Values()
                ' FirstPage and LastPage are one-based page numbers, so the document index is one
                ' less.
                For intCurrentPage As Integer = objSectTmp.FirstPage To objSectTmp.LastPage

                    ' Skips title and TOC pages and any page number past the end of the document.
                    If intCurrentPage > m_intStartCashColumnsPage AndAlso (intCurrentPage - 1) < Me.Document.Pages.Count Then

                        Dim pageToDrawOn As DataDynamics.ActiveReports.Document.Page = Me.Document.Pages(intCurrentPage - 1)

                        pageToDrawOn.ForeColor = Color.Black

                        ' Font flags are summed; each FontStyle value is a separate bit and is
                        ' added at most once, so the sum equals combining them with Or.
                        If m_cashColmStyle IsNot Nothing Then
                            With m_cashColmStyle
                                strFontName = .FontFamily.ToString
                                fntStyle = FontStyle.Regular
                                singFontSize = .FontSize
                                If .Bold Then
                                    fntStyle = fntStyle + System.Drawing.FontStyle.Bold
                                End If
                                If .Italic Then
                                    fntStyle = fntStyle + System.Drawing.FontStyle.Italic
                                End If
                                If .Underline Then
                                    fntStyle = fntStyle + System.Drawing.FontStyle.Underline
                                End If
                                If .Strikeout Then
                                    fntStyle = fntStyle + System.Drawing.FontStyle.Strikeout
                                End If
                            End With
                            pageToDrawOn.Font = New System.Drawing.Font(m_cashColmStyle.FontFamily, singFontSize, fntStyle)
                        End If

                        ' The bottom rule sits at the top of the page footer band.
                        dblBottomLine = pageToDrawOn.Height - (pageToDrawOn.Margins.Bottom + Me.PageFooter.Height)

                        '' Draw right boundary.
                        pageToDrawOn.DrawLine(pageToDrawOn.Width - m_singPseudoRightMargin, pageToDrawOn.Margins.Top + Me.PageHeader.Height, pageToDrawOn.Width - m_singPseudoRightMargin, pageToDrawOn.Height - (pageToDrawOn.Margins.Bottom + (Me.PageFooter.Height / 2)))

                        '' Draw 1st internal boundary.
                        pageToDrawOn.DrawLine(CSng(pageToDrawOn.Width - (m_singPseudoRightMargin + (m_printStyleSheet.CashColumnWidth * 0.39))), pageToDrawOn.Margins.Top + Me.PageHeader.Height, CSng(pageToDrawOn.Width - (m_singPseudoRightMargin + (m_printStyleSheet.CashColumnWidth * 0.39))), pageToDrawOn.Height - (pageToDrawOn.Margins.Bottom + (Me.PageFooter.Height / 2)))

                        pageToDrawOn.TextAlignment = DataDynamics.ActiveReports.TextAlignment.Center

                        ' Column headings start 0.05 inside the column's left boundary, are 0.05
                        ' narrower than the column, and are given the full body height.
                        singStartHeadingX = CSng(pageToDrawOn.Width - (m_singPseudoRightMargin + (m_printStyleSheet.CashColumnWidth * 0.39)) + 0.05)
                        StartHeadingY = pageToDrawOn.Margins.Top + Me.PageHeader.Height
                        singHeadingDrawWidth = CSng((m_printStyleSheet.CashColumnWidth * 0.39) - 0.05)
                        singHeadingWidth = CSng(pageToDrawOn.Height - (pageToDrawOn.Margins.Bottom + Me.PageFooter.Height)) - CSng(pageToDrawOn.Margins.Top + Me.PageHeader.Height)
                        ' The rightmost column gets the last title (index CashColumnTotal - 1).
                        pageToDrawOn.DrawText(m_printStyleSheet.GetCashColumnTitle(m_printStyleSheet.CashColumnTotal - 1), singStartHeadingX, StartHeadingY, singHeadingDrawWidth, singHeadingWidth)

                        ' Columns are counted from the right. With CashColumnTotal 3, counter 2
                        ' draws the line two column widths in from the right edge and title index
                        ' 1, and counter 3 draws three widths in and title 0, so title 0 ends up
                        ' leftmost.
                        For intColumnCounter As Integer = 2 To m_printStyleSheet.CashColumnTotal
                            '' Work out indent for width.
                            '' Cash column changes - 31 Jan 12
                            dblIndentWidth = intColumnCounter * (m_printStyleSheet.CashColumnWidth * 0.39)
                            ' Distance from the page's right edge to this column's left boundary:
                            ' the pseudo right margin plus the counter's number of column widths.
                            dblIndent = m_singPseudoRightMargin + dblIndentWidth

                            '' Draw internal boundary.
                            pageToDrawOn.DrawLine(CSng(pageToDrawOn.Width - dblIndent), pageToDrawOn.Margins.Top + Me.PageHeader.Height, CSng(pageToDrawOn.Width - dblIndent), pageToDrawOn.Height - (pageToDrawOn.Margins.Bottom + Me.PageFooter.Height))

                            '' Cash column changes - 31 Jan 12
                            singStartHeadingX = CSng(pageToDrawOn.Width - dblIndent + 0.05)

                            pageToDrawOn.DrawText(m_printStyleSheet.GetCashColumnTitle(m_printStyleSheet.CashColumnTotal - intColumnCounter), singStartHeadingX, StartHeadingY, singHeadingDrawWidth, singHeadingWidth)
                        Next

                        '' Draw bottom line.
                        pageToDrawOn.DrawLine(pageToDrawOn.Margins.Left, CSng(dblBottomLine), pageToDrawOn.Width - m_singPseudoRightMargin, CSng(dblBottomLine))

                        '' Draw footer - total collected...
                        strSummarySectionContents = "To collection for Section <Number> (page <Summary Page #>) <Currency Symbol>"
                        strSummarySectionContents = strSummarySectionContents.Replace("<Number>", objSectTmp.SectionNumber)
                        strSummarySectionContents = strSummarySectionContents.Replace("<Summary Page #>", CStr(objSectTmp.PageOfSectionCollection))
                        strSummarySectionContents = strSummarySectionContents.Replace("<Currency Symbol>", m_printStyleSheet.CurrencySymbol)

                        '' Draw text left then right.
                        pageToDrawOn.TextAlignment = DataDynamics.ActiveReports.TextAlignment.Right
                        ' The section's last page counts as its collection page. On the last page
                        ' with DisplaySectionCollection, the text carries the total to the Section
                        ' collection; on the last page without it, the text reads as the section
                        ' total for the Tender Summary; every other page carries to the
                        ' collection.
                        DrawCashColumnTotalText(Me.Document.Pages.Item(intCurrentPage - 1), objSectTmp, (intCurrentPage = objSectTmp.LastPage), m_printStyleSheet.DisplaySectionCollection)

                        pageToDrawOn = Nothing
                    End If
                Next intCurrentPage

                If m_printStyleSheet.DisplaySectionCollection Then
                    ' A collection is drawn only if the document has a page after the section's
                    ' last page.
                    If objSectTmp.LastPage < Me.Document.Pages.Count Then
                        DrawSectionCollections(objSectTmp)
                    End If
                End If
            Next
        Else
            ''Draw Cash Column lines and text for all pages upto 2 before the general summary
            For intCurrentPage As Integer = m_intStartCashColumnsPage To (m_intPageOfGeneralSummary - (2 + m_intLengthOfGenSummary))

                ' Here the loop value is already a zero-based index: starting at
                ' m_intStartCashColumnsPage skips title and TOC, and the upper bound is the page
                ' just before the summary starts. For example, a summary on pages 20 to 22 gives a
                ' bound of 22 - (2 + 2) = 18, which is page 19.
                Dim pageToDrawOn As DataDynamics.ActiveReports.Document.Page = Me.Document.Pages(intCurrentPage)

                pageToDrawOn.ForeColor = Color.Black

                If m_cashColmStyle IsNot Nothing Then
                    With m_cashColmStyle
                        strFontName = .FontFamily.ToString
                        fntStyle = FontStyle.Regular
                        singFontSize = .FontSize
                        If .Bold Then
                            fntStyle = fntStyle + System.Drawing.FontStyle.Bold
                        End If
                        If .Italic Then
                            fntStyle = fntStyle + System.Drawing.FontStyle.Italic
                        End If
                        If .Underline Then
                            fntStyle = fntStyle + System.Drawing.FontStyle.Underline
                        End If
                        If .Strikeout Then
                            fntStyle = fntStyle + System.Drawing.FontStyle.Strikeout
                        End If
                    End With
                    pageToDrawOn.Font = New System.Drawing.Font(m_cashColmStyle.FontFamily, singFontSize, fntStyle)
                End If

                dblBottomLine = pageToDrawOn.Height - (pageToDrawOn.Margins.Bottom + Me.PageFooter.Height)

                '' Draw right boundary.
                pageToDrawOn.DrawLine(pageToDrawOn.Width - m_singPseudoRightMargin, pageToDrawOn.Margins.Top + Me.PageHeader.Height, pageToDrawOn.Width - m_singPseudoRightMargin, pageToDrawOn.Height - (pageToDrawOn.Margins.Bottom + (Me.PageFooter.Height / 2)))

                '' Draw 1st internal boundary.
                pageToDrawOn.DrawLine(CSng(pageToDrawOn.Width - (m_singPseudoRightMargin + (m_printStyleSheet.CashColumnWidth * 0.39))), pageToDrawOn.Margins.Top + Me.PageHeader.Height, CSng(pageToDrawOn.Width - (m_singPseudoRightMargin + (m_printStyleSheet.CashColumnWidth * 0.39))), pageToDrawOn.Height - (pageToDrawOn.Margins.Bottom + (Me.PageFooter.Height / 2)))

                pageToDrawOn.TextAlignment = DataDynamics.ActiveReports.TextAlignment.Center

                singStartHeadingX = CSng(pageToDrawOn.Width - (m_singPseudoRightMargin + (m_printStyleSheet.CashColumnWidth * 0.39)) + 0.05)
                StartHeadingY = pageToDrawOn.Margins.Top + Me.PageHeader.Height
                singHeadingDrawWidth = CSng((m_printStyleSheet.CashColumnWidth * 0.39) - 0.05)
                singHeadingWidth = CSng(pageToDrawOn.Height - (pageToDrawOn.Margins.Bottom + Me.PageFooter.Height)) - CSng(pageToDrawOn.Margins.Top + Me.PageHeader.Height)

                pageToDrawOn.DrawText(m_printStyleSheet.GetCashColumnTitle(m_printStyleSheet.CashColumnTotal - 1), singStartHeadingX, StartHeadingY, singHeadingDrawWidth, singHeadingWidth)

                For intColumnCounter As Integer = 2 To m_printStyleSheet.CashColumnTotal

                    '' Work out indent for width.
                    '' Cash column changes - 31 Jan 12
                    dblIndentWidth = intColumnCounter * (m_printStyleSheet.CashColumnWidth * 0.39)
                    dblIndent = m_singPseudoRightMargin + dblIndentWidth

                    '' Cash column changes - 31 Jan 12
                    pageToDrawOn.DrawLine(CSng(pageToDrawOn.Width - dblIndent), pageToDrawOn.Margins.Top + Me.PageHeader.Height, CSng(pageToDrawOn.Width - dblIndent), pageToDrawOn.Height - (pageToDrawOn.Margins.Bottom + Me.PageFooter.Height))

                    singStartHeadingX = CSng(pageToDrawOn.Width - dblIndent + 0.05)

                    pageToDrawOn.DrawText(m_printStyleSheet.GetCashColumnTitle(m_printStyleSheet.CashColumnTotal - intColumnCounter), singStartHeadingX, StartHeadingY, singHeadingDrawWidth, singHeadingWidth)
                Next

                '' Draw bottom line.
                pageToDrawOn.DrawLine(pageToDrawOn.Margins.Left, CSng(dblBottomLine), pageToDrawOn.Width - m_singPseudoRightMargin, CSng(dblBottomLine))

                '' Draw text left then right.
                pageToDrawOn.TextAlignment = DataDynamics.ActiveReports.TextAlignment.Right
                '' Cash column changes - 08 Mar 12
                DrawCashColumnTotalText(Me.Document.Pages.Item(intCurrentPage), Nothing, False, False)

                pageToDrawOn = Nothing

            Next intCurrentPage
        End If

        ' Runs in both modes, after the rulings, on the pages the summary footer occupied.
        GeneralSummary()

    End Sub

    ''' <summary>
    ''' Works out how many tender summary pages the entries need and splits the sorted entries
    ''' across them.
    ''' </summary>
    Private Sub GeneralSummary()

        Dim intNoOfSummaryPages As Integer

        If m_printStyleSheet.DisplaySignaturesOnFinalSummary = True Then
            ' One page is used for up to 22 entries (25 without signatures); beyond that, pages
            ' hold m_intCCDevisor each. Example: 40 entries with signatures give 40 \ 18 = 2 with
            ' remainder 4, so 3 pages of 18, 18 and 4.
            m_intCCDevisor = 18
            If m_listCashColumnSections.Count > 22 Then
                intNoOfSummaryPages = m_listCashColumnSections.Count \ m_intCCDevisor
                If Not m_listCashColumnSections.Count Mod m_intCCDevisor = 0 Then
                    intNoOfSummaryPages += 1
                End If
            Else
                intNoOfSummaryPages = 1
            End If
        Else
            m_intCCDevisor = 20
            If m_listCashColumnSections.Count > 25 Then
                intNoOfSummaryPages = m_listCashColumnSections.Count \ m_intCCDevisor
                If Not m_listCashColumnSections.Count Mod m_intCCDevisor = 0 Then
                    intNoOfSummaryPages += 1
                End If
            Else
                intNoOfSummaryPages = 1
            End If
        End If

        Dim listCashColumnSectionList As List(Of CashColumnSectionInfo) = New List(Of CashColumnSectionInfo)

        listCashColumnSectionList.AddRange(m_listCashColumnSections.Values)
        ' Sorting uses CashColumnSectionInfo's own comparison.
        listCashColumnSectionList.Sort()

        If intNoOfSummaryPages = 1 Then
            ' A single page is drawn on the summary's last page, at index
            ' m_intPageOfGeneralSummary - 1.
            DrawGeneralSummaryPage(Me.Document.Pages.Item(m_intPageOfGeneralSummary - 1))
        Else
            ' Index of the first summary page: with the summary ending on page 22 across 3 pages,
            ' indexes 19 and 20 get full pages and index 21 gets the rest.
            Dim intCurrentPage As Integer = m_intPageOfGeneralSummary - intNoOfSummaryPages

            For intMainCount As Integer = 1 To intNoOfSummaryPages - 1
                ' Every page but the last is full, because the page count was rounded up from the
                ' entry count, so GetRange always finds m_intCCDevisor entries.
                DrawContinuingSummaryPage(Me.Document.Pages.Item(intCurrentPage), listCashColumnSectionList.GetRange(0, m_intCCDevisor), intMainCount, intNoOfSummaryPages, (intMainCount = 1))
                intCurrentPage = intCurrentPage + 1
                listCashColumnSectionList.RemoveRange(0, m_intCCDevisor)
            Next

            ' The entries left over go on the last page, which gets the signature block and the
            ' final Total label.
            DrawContinuingSummaryPage(Me.Document.Pages.Item(m_intPageOfGeneralSummary - 1), listCashColumnSectionList, intNoOfSummaryPages, intNoOfSummaryPages, False, True)
        End If

    End Sub

    ''' <summary>
    ''' Draws one page of a multi-page tender summary from the bottom up: signature block or gap,
    ''' total row, three blank rows, one row per entry, padding rows, an opening row, then the
    ''' heading, the column title and the document title.
    ''' </summary>
    Private Sub DrawContinuingSummaryPage(ByVal pageToDrawOn As DataDynamics.ActiveReports.Document.Page, ByVal listSections As List(Of CashColumnSectionInfo), ByVal intCurrentPage As Integer, ByVal intTotalPages As Integer, Optional ByVal boolIsFirstPage As Boolean = False, Optional ByVal boolIsLastPage As Boolean = False)

        With pageToDrawOn

            .ForeColor = Color.Black

            Dim startSigLine As Single
            Dim startColumn As Single
            Dim colHeight As Single
            .TextAlignment = DataDynamics.ActiveReports.TextAlignment.Right
            ' sigLineTotal = 2.34 from page start

            startColumn = CSng(.Width - (m_singPseudoRightMargin + 2.34))

            ' CashColumnFont builds each font from the cash-column style's family, or the system
            ' default family when there is no style.
            .Font = CashColumnFont(8, FontStyle.Regular)

            ' Start at the bottom working up
            startSigLine = .Height - (.Margins.Bottom + Me.PageFooter.Height)

            ' The signature block and the two skipped steps both leave startSigLine 0.7 above the
            ' footer band, so the total row sits at the same height on every summary page.
            If boolIsLastPage Then
                ' Draw the first line
                .DrawLine(startColumn, startSigLine, .Width - m_singPseudoRightMargin, startSigLine)
                ' text
                .DrawText("Date", .Margins.Left, startSigLine - 0.15, .Width - (.Margins.Left + m_singPseudoRightMargin + 2.45), 0.25)
                ' next line
                startSigLine = CSng(startSigLine - 0.35)
                '	Draw the first line
                .DrawLine(startColumn, startSigLine, .Width - m_singPseudoRightMargin, startSigLine)
                ' text
                .DrawText("For and on behalf of", .Margins.Left, startSigLine - 0.15, .Width - (.Margins.Left + m_singPseudoRightMargin + 2.45), 0.25)
                ' next line
                startSigLine = CSng(startSigLine - 0.35)
                ' Draw the first line
                .DrawLine(startColumn, startSigLine, .Width - m_singPseudoRightMargin, startSigLine)
                .DrawText("Signed", .Margins.Left, startSigLine - 0.15, .Width - (.Margins.Left + m_singPseudoRightMargin + 2.45), 0.25)
            Else
                ' Skip lines
                startSigLine = CSng(startSigLine - 0.35)
                startSigLine = CSng(startSigLine - 0.35)
            End If

            'Move Across to the other totals
            colHeight = CSng(startSigLine - 0.75)
            ' The total row's rule spans from the left margin to the pseudo right margin, under a
            ' label that ends 0.1 left of the cash column.
            .DrawLine(.Margins.Left, colHeight, .Width - m_singPseudoRightMargin, colHeight)
            .Font = CashColumnFont(8, FontStyle.Bold)
            If boolIsLastPage Then
                .DrawText("Total " & m_printStyleSheet.CurrencySymbol, 0, colHeight - 0.18, .Width - (m_singPseudoRightMargin + CSng(m_printStyleSheet.CashColumnWidth * 0.39) + 0.1), 0.25)
            Else
                .DrawText("Total carried to next page  " & m_printStyleSheet.CurrencySymbol, 0, colHeight - 0.18, .Width - (m_singPseudoRightMargin + CSng(m_printStyleSheet.CashColumnWidth * 0.39) + 0.1), 0.25)
            End If

            '' Cash column changes - 01 Mar 12
            .Font = CashColumnFont(8, FontStyle.Regular)

            ' Three blank ruled rows 0.25 apart sit between the total row and the entry rows.
            startSigLine = colHeight - 0.25
            ' Draw the second line
            .DrawLine(.Margins.Left, startSigLine, .Width - m_singPseudoRightMargin, startSigLine)

            startSigLine = startSigLine - 0.25
            ' Draw the third line
            .DrawLine(.Margins.Left, startSigLine, .Width - m_singPseudoRightMargin, startSigLine)

            startSigLine = startSigLine - 0.25
            ' Draw the fourth line
            .DrawLine(.Margins.Left, startSigLine, .Width - m_singPseudoRightMargin, startSigLine)

            ' Rows are drawn moving upward, so reversing the sorted list puts the largest entry
            ' lowest and the list reads in ascending order from the top.
            listSections.Sort()
            listSections.Reverse()

            If m_printStyleSheet.StartSectionOnNewPage Then

                For Each objSectTmp As CashColumnSectionInfo In listSections
                    ' The page shown is the section's first page plus the offset, so it matches
                    ' the printed page numbers.
                    .DrawText(objSectTmp.SectionTitle & " (page " & CStr(objSectTmp.FirstPage + m_intPageOffset) & ") ", 0, startSigLine - 0.18, .Width - (m_singPseudoRightMargin + CSng(m_printStyleSheet.CashColumnWidth * 0.39) + 0.1), 0.25)
                    startSigLine = startSigLine - 0.25
                    '' Cash column changes - 01 Mar 12
                    ' Draw the second line
                    .DrawLine(.Margins.Left, startSigLine, .Width - m_singPseudoRightMargin, startSigLine)
                Next
            Else
                For Each objSectTmp As CashColumnSectionInfo In listSections
                    .DrawText("Page " & CStr(objSectTmp.FirstPage + m_intPageOffset), 0, startSigLine - 0.18, .Width - (m_singPseudoRightMargin + CSng(m_printStyleSheet.CashColumnWidth * 0.39) + 0.1), 0.25)
                    startSigLine = startSigLine - 0.25
                    '' Cash column changes - 01 Mar 12
                    ' Draw the second line
                    .DrawLine(.Margins.Left, startSigLine, .Width - m_singPseudoRightMargin, startSigLine)
                Next
            End If

            ' Padding rows keep the block at m_intCCDevisor rows whatever the entry count; for
            ' example, 4 entries with 18 per page add 14 blank rows.
            If listSections.Count < m_intCCDevisor Then
                For intC As Integer = listSections.Count To m_intCCDevisor - 1
                    startSigLine = CSng(startSigLine - 0.25)
                    '' Cash column changes - 01 Mar 12
                    ' Draw the second line
                    .DrawLine(.Margins.Left, startSigLine, .Width - m_singPseudoRightMargin, startSigLine)
                Next
            End If

            startSigLine = CSng(startSigLine - 0.25)
            .DrawLine(.Margins.Left, startSigLine, .Width - m_singPseudoRightMargin, startSigLine)


            ' The first page opens with Preliminaries; later pages open with the carried-forward
            ' row.
            If boolIsFirstPage Then
                .DrawText("Preliminaries  ", 0, startSigLine - 0.18, .Width - (m_singPseudoRightMargin + CSng(m_printStyleSheet.CashColumnWidth * 0.39) + 0.1), 0.25)
            Else
                .DrawText("Total carried forward from previous page  ", 0, startSigLine - 0.18, .Width - (m_singPseudoRightMargin + CSng(m_printStyleSheet.CashColumnWidth * 0.39) + 0.1), 0.25)
            End If
            startSigLine = CSng(startSigLine - 0.25)
            .DrawLine(.Margins.Left, startSigLine, .Width - m_singPseudoRightMargin, startSigLine)

            .Font = CashColumnFont(8, FontStyle.Bold)

            ' The page-of count comes from GeneralSummary's loop position and the total page count
            ' it worked out.
            .DrawText("Tender Summary (page " & intCurrentPage & " of " & intTotalPages & ") ", 0, startSigLine - 0.18, .Width - (m_singPseudoRightMargin + CSng(m_printStyleSheet.CashColumnWidth * 0.39) + 0.1), 0.25)

            Dim singStartHeadingX As Single
            Dim singHeadingDrawWidth As Single
            Dim singHeadingWidth As Single

            '' Cash column changes - 03-Feb-12
            singStartHeadingX = CSng(.Width - (m_singPseudoRightMargin + (m_printStyleSheet.CashColumnWidth * 0.39)) + 0.05)
            singHeadingDrawWidth = CSng((m_printStyleSheet.CashColumnWidth * 0.39) - 0.05)
            singHeadingWidth = 1
            .TextAlignment = DataDynamics.ActiveReports.TextAlignment.Center
            ' Only the last cash column's title is drawn on summary pages, over the single column
            ' whose two boundaries are drawn next.
            .DrawText(m_printStyleSheet.GetCashColumnTitle(m_printStyleSheet.CashColumnTotal - 1), singStartHeadingX, startSigLine - 0.18, singHeadingDrawWidth, singHeadingWidth)

            startSigLine = CSng(startSigLine - 0.25)
            ' The column's vertical lines run from just below the heading down to the total row.
            .DrawLine(.Width - m_singPseudoRightMargin, startSigLine, .Width - m_singPseudoRightMargin, colHeight)
            .DrawLine(.Width - (m_singPseudoRightMargin + CSng(m_printStyleSheet.CashColumnWidth * 0.39)), startSigLine, .Width - (m_singPseudoRightMargin + CSng(m_printStyleSheet.CashColumnWidth * 0.39)), colHeight)

            .TextAlignment = DataDynamics.ActiveReports.TextAlignment.Right

            Dim strTextToDraw As String = ""


            ' The title font is two points larger than the 8-point font set before it, so 10 bold.
            .Font = CashColumnFont(.Font.Size + 2, FontStyle.Bold)

            ' The document title text comes from the Title style's TitleText option and sits just
            ' below the page header.
            strTextToDraw = m_printStyleSheet.GetSelectedStyle("Title").GetExtraOption("TitleText")
            .DrawText(strTextToDraw, .Margins.Left, .Margins.Top + Me.PageHeader.Height + 0.15, .Width - (.Margins.Left + m_singPseudoRightMargin), 1)

        End With

    End Sub

    ''' <summary>
    ''' Single-page tender summary with every entry. Unlike the multi-page layout, it always draws
    ''' the signature block, adds no padding rows and shows no page-of count.
    ''' </summary>
    Private Sub DrawGeneralSummaryPage(ByVal pageToDrawOn As DataDynamics.ActiveReports.Document.Page)

        With pageToDrawOn

            .ForeColor = Color.Black

            Dim startSigLine As Single
            Dim startColumn As Single
            Dim colHeight As Single
            .TextAlignment = DataDynamics.ActiveReports.TextAlignment.Right
            ' sigLineTotal = 2.34 from page start

            startColumn = CSng(.Width - (m_singPseudoRightMargin + 2.34))

            .Font = CashColumnFont(8, FontStyle.Regular)

            ' Start at the bottom working up
            startSigLine = .Height - (.Margins.Bottom + Me.PageFooter.Height)
            ' Draw the first line
            .DrawLine(startColumn, startSigLine, .Width - m_singPseudoRightMargin, startSigLine)
            ' text
            .DrawText("Date", .Margins.Left, startSigLine - 0.15, .Width - (.Margins.Left + m_singPseudoRightMargin + 2.45), 0.25)
            ' next line
            startSigLine = CSng(startSigLine - 0.35)
            '	Draw the first line
            .DrawLine(startColumn, startSigLine, .Width - m_singPseudoRightMargin, startSigLine)
            ' text
            .DrawText("For and on behalf of", .Margins.Left, startSigLine - 0.15, .Width - (.Margins.Left + m_singPseudoRightMargin + 2.45), 0.25)
            ' next line
            startSigLine = CSng(startSigLine - 0.35)
            ' Draw the first line
            .DrawLine(startColumn, startSigLine, .Width - m_singPseudoRightMargin, startSigLine)
            .DrawText("Signed", .Margins.Left, startSigLine - 0.15, .Width - (.Margins.Left + m_singPseudoRightMargin + 2.45), 0.25)

            'Move Across to the other totals
            colHeight = CSng(startSigLine - 0.75)

            .DrawLine(.Margins.Left, colHeight, .Width - m_singPseudoRightMargin, colHeight)
            .Font = CashColumnFont(8, FontStyle.Bold)
            .DrawText("Total  " & m_printStyleSheet.CurrencySymbol, 0, colHeight - 0.18, .Width - (m_singPseudoRightMargin + CSng(m_printStyleSheet.CashColumnWidth * 0.39) + 0.1), 0.25)

            '' Cash column changes - 01 Mar 12
            .Font = CashColumnFont(8, FontStyle.Regular)

            startSigLine = colHeight - 0.25
            ' Draw the second line
            .DrawLine(.Margins.Left, startSigLine, .Width - m_singPseudoRightMargin, startSigLine)

            startSigLine = startSigLine - 0.25
            ' Draw the third line
            .DrawLine(.Margins.Left, startSigLine, .Width - m_singPseudoRightMargin, startSigLine)

            startSigLine = startSigLine - 0.25
            ' Draw the fourth line
            .DrawLine(.Margins.Left, startSigLine, .Width - m_singPseudoRightMargin, startSigLine)

            Dim listSectionList As List(Of CashColumnSectionInfo) = New List(Of CashColumnSectionInfo)
            ' Copies all entries, so sorting and reversing here leaves the dictionary's order
            ' untouched.
            listSectionList.AddRange(m_listCashColumnSections.Values)
            listSectionList.Sort()
            listSectionList.Reverse()

            If m_printStyleSheet.StartSectionOnNewPage Then

                For Each objSectTmp As CashColumnSectionInfo In listSectionList
                    .DrawText(objSectTmp.SectionTitle & " (page " & CStr(objSectTmp.FirstPage + m_intPageOffset) & ") ", 0, startSigLine - 0.18, .Width - (m_singPseudoRightMargin + CSng(m_printStyleSheet.CashColumnWidth * 0.39) + 0.1), 0.25)
                    startSigLine = startSigLine - 0.25
                    '' Cash column changes - 01 Mar 12
                    ' Draw the second line
                    .DrawLine(.Margins.Left, startSigLine, .Width - m_singPseudoRightMargin, startSigLine)
                Next
            Else
                For Each objSectTmp As CashColumnSectionInfo In listSectionList
                    .DrawText("Page " & CStr(objSectTmp.FirstPage + m_intPageOffset), 0, startSigLine - 0.18, .Width - (m_singPseudoRightMargin + CSng(m_printStyleSheet.CashColumnWidth * 0.39) + 0.1), 0.25)
                    startSigLine = startSigLine - 0.25
                    '' Cash column changes - 01 Mar 12
                    ' Draw the second line
                    .DrawLine(.Margins.Left, startSigLine, .Width - m_singPseudoRightMargin, startSigLine)
                Next
            End If

            startSigLine = CSng(startSigLine - 0.25)
            .DrawLine(.Margins.Left, startSigLine, .Width - m_singPseudoRightMargin, startSigLine)

            .Font = CashColumnFont(8, FontStyle.Bold)
            ' With a single summary page, the opening row is always Preliminaries.
            .DrawText("Preliminaries", 0, startSigLine - 0.18, .Width - (m_singPseudoRightMargin + CSng(m_printStyleSheet.CashColumnWidth * 0.39) + 0.1), 0.25)
            startSigLine = CSng(startSigLine - 0.25)
            .DrawLine(.Margins.Left, startSigLine, .Width - m_singPseudoRightMargin, startSigLine)

            ''
            '' Col Heading
            ''

            .Font = CashColumnFont(8, FontStyle.Bold)
            ''
            '' Cash column changes - 03 Feb 12
            .DrawText("Tender Summary", 0, startSigLine - 0.18, .Width - (m_singPseudoRightMargin + CSng(m_printStyleSheet.CashColumnWidth * 0.39) + 0.1), 0.25)
            Dim singStartHeadingX As Single
            Dim singHeadingDrawWidth As Single
            Dim singHeadingWidth As Single
            singStartHeadingX = CSng(.Width - (m_singPseudoRightMargin + (m_printStyleSheet.CashColumnWidth * 0.39)) + 0.05)
            singHeadingDrawWidth = CSng((m_printStyleSheet.CashColumnWidth * 0.39) - 0.05)
            singHeadingWidth = 1
            .TextAlignment = DataDynamics.ActiveReports.TextAlignment.Center
            ' Only the last cash column's title heads the single summary column.
            .DrawText(m_printStyleSheet.GetCashColumnTitle(m_printStyleSheet.CashColumnTotal - 1), singStartHeadingX, startSigLine - 0.18, singHeadingDrawWidth, singHeadingWidth)
            startSigLine = CSng(startSigLine - 0.25)
            .DrawLine(.Width - m_singPseudoRightMargin, startSigLine, .Width - m_singPseudoRightMargin, colHeight)
            .DrawLine(.Width - (m_singPseudoRightMargin + CSng(m_printStyleSheet.CashColumnWidth * 0.39)), startSigLine, .Width - (m_singPseudoRightMargin + CSng(m_printStyleSheet.CashColumnWidth * 0.39)), colHeight)

            .TextAlignment = DataDynamics.ActiveReports.TextAlignment.Right

            Dim strTextToDraw As String = ""

            .Font = CashColumnFont(.Font.Size + 2, FontStyle.Bold)

            strTextToDraw = m_printStyleSheet.GetSelectedStyle("Title").GetExtraOption("TitleText")
            .DrawText(strTextToDraw, .Margins.Left, .Margins.Top + Me.PageHeader.Height + 0.15, .Width - (.Margins.Left + m_singPseudoRightMargin), 1)


        End With

    End Sub

    ''' <summary>
    ''' The length must be worked out before m_intPageOfGeneralSummary is overwritten with the end
    ''' page.
    ''' </summary>
    Private Sub gfSectionBasedGeneralSummary_AfterPrint(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gfSectionBasedGeneralSummary.AfterPrint
        ' Example: a summary starting on page 20 and ending on page 22 gives a length of 2.
        m_intLengthOfGenSummary = m_intPageNumber - m_intPageOfGeneralSummary
        m_intPageOfGeneralSummary = m_intPageNumber
    End Sub

    ''' <summary>
    ''' Stops per-page registration and records the page the summary starts on.
    ''' </summary>
    Private Sub gfSectionBasedGeneralSummary_BeforePrint(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gfSectionBasedGeneralSummary.BeforePrint
        m_boolStartCountingPages = False
        If m_printStyleSheet.CashColumnTotal > 0 And m_printStyleSheet.StartSectionOnNewPage = False Then
            ' In page mode, the summary's own starting page is dropped from the entries;
            ' Dictionary.Remove just returns False if the key is absent.
            m_listCashColumnSections.Remove(CStr(m_intPageNumber))
        End If
        m_intPageOfGeneralSummary = m_intPageNumber
    End Sub

    ''' <summary>
    ''' Attaches the summary subreport, passing it the same dictionary of entries recorded so far.
    ''' </summary>
    Private Sub gfSectionBasedGeneralSummary_Format(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gfSectionBasedGeneralSummary.Format
        If m_printStyleSheet.CashColumnTotal > 0 Then
            Me.srGeneralSummary.Report = New arSummaryCollections(m_printStyleSheet, m_listCashColumnSections)
            Me.gfSectionBasedGeneralSummary.Visible = True
        Else
            Me.srGeneralSummary.Visible = False
            Me.gfSectionBasedGeneralSummary.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Draws two lines of carry-forward text under a page's bottom rule: a bold page or section
    ''' total on the left line and the destination on the right line. The override flag takes
    ''' precedence over the mode-based choice.
    ''' </summary>
    Private Sub DrawCashColumnTotalText(ByVal pageToDrawOn As DataDynamics.ActiveReports.Document.Page, ByVal objSectTmp As CashColumnSectionInfo, ByVal bIsCollectionPage As Boolean, Optional ByVal bIsSectSummary As Boolean = False, Optional ByVal bMultiPageSectionCollectionOveride As Boolean = False)
        Dim startSigLine As Single
        Dim strTextLeft, strTextRight As String

        '' Cash columns - 31 Jan 12
        '' Choose text depending on display options
        '' Change text if last page of cash columns but not General Summary
        '' bMultiPageSectionCollectionOveride = Specific override for updating Left and Right text of Page Totals for 
        '' general summary and last page of multiple page Section Collections.

        If bMultiPageSectionCollectionOveride = False Then

            If m_printStyleSheet.StartSectionOnNewPage = False Then

                '' Cash columns not split into sections

                strTextLeft = "Total for page <Currency Symbol>"
                strTextRight = "To be carried forward to Tender Summary (page <General Summary Page #>)  "

            Else

                '' Cash columns split into sections

                If bIsCollectionPage = False Then
                    '' Page of Section
                    strTextLeft = "Total for page <Currency Symbol>"
                    strTextRight = "To be carried forward to Section <Number> collection (page <Summary Page #>)  "

                Else
                    '' Section collection - collection page
                    If bIsSectSummary = True Then
                        '' Section collection - Sum of all preceding section column totals
                        strTextLeft = "Total for page <Currency Symbol>"
                        strTextRight = "To be carried forward to Section <Number> collection (page <Summary Page #>)  "
                    Else
                        '' Section collection - Sum of all pages of this section
                        strTextLeft = "Total for Section <Number> <Currency Symbol>"
                        strTextRight = "To be carried forward to Tender Summary (page <General Summary Page #>)  "
                    End If
                End If
            End If
        Else

            '' Used for multiple pages in a Section Collection
            strTextLeft = "Total for page <Currency Symbol>"
            strTextRight = "To be carried to next page  "

        End If

        ' The currency symbol is filled in every case.
        strTextLeft = strTextLeft.Replace("<Currency Symbol>", m_printStyleSheet.CurrencySymbol)
        ' Nothing is passed only from page mode, and those texts contain neither <Number> nor
        ' <Summary Page #>.
        If Not objSectTmp Is Nothing Then
            strTextLeft = strTextLeft.Replace("<Number>", objSectTmp.SectionNumber)
            strTextRight = strTextRight.Replace("<Number>", objSectTmp.SectionNumber)
            If m_printStyleSheet.DisplaySectionCollection = True Then
                ' Example: a section ending on page 12 has collection page 13; with collections
                ' displayed the text says 13, without them it says 12.
                strTextRight = strTextRight.Replace("<Summary Page #>", CStr(objSectTmp.PageOfSectionCollection))
            Else
                strTextRight = strTextRight.Replace("<Summary Page #>", CStr(objSectTmp.PageOfSectionCollection - 1))
            End If
        End If

        ' The general summary page is its last page plus the offset, as recorded by the summary
        ' footer's AfterPrint.
        strTextRight = strTextRight.Replace("<General Summary Page #>", CStr(m_intPageOfGeneralSummary + m_intPageOffset))

        With pageToDrawOn

            '' Draw total text.
            .ForeColor = Color.Black
            .Font = CashColumnFont(8, FontStyle.Bold)
            .TextAlignment = DataDynamics.ActiveReports.TextAlignment.Right

            ' Start at the bottom working up
            startSigLine = .Height - (.Margins.Bottom + Me.PageFooter.Height)

            ' The left line is bold, 0.05 below the rule, and the right line is regular, 0.25
            ' below it; both are right-aligned to end 0.1 left of the first cash column.
            .DrawText(strTextLeft, 0, startSigLine + 0.05, .Width - (m_singPseudoRightMargin + CSng(m_printStyleSheet.CashColumnWidth * 0.39) + 0.1), 1)

            .Font = CashColumnFont(8, FontStyle.Regular)

            .DrawText(strTextRight, 0, startSigLine + 0.25, .Width - (m_singPseudoRightMargin + CSng(m_printStyleSheet.CashColumnWidth * 0.39) + 0.1), 1)

        End With

    End Sub

    ''' <summary>
    ''' Draws the section's collection on the page or pages after its last page: one row per section
    ''' page, listed bottom-up, with the totals text under it and a heading over it.
    ''' </summary>
    Private Sub DrawSectionCollections(ByVal objSectTmp As CashColumnSectionInfo)
        Dim intPages As Integer
        Dim intPageCounter As Integer
        Dim intFirstPage As Integer = objSectTmp.FirstPage
        Dim intLastPage As Integer = objSectTmp.LastPage

        Dim intSectionsRemainder As Integer

        '' Create new page for section collection if it is longer than 
        '' 33 pages.

        intPages = 1
        If Not intLastPage = intFirstPage Then
            ' Each collection page lists up to 33 section pages. Example: FirstPage 5 and
            ' LastPage 80 give 76 \ 33 = 2, remainder 10, so 3 collection pages. A one-page
            ' section gets 1.
            intPages = (intLastPage - intFirstPage + 1) \ MOD_SECTION_COLLECTIONS
            intSectionsRemainder = (intLastPage - intFirstPage + 1) Mod MOD_SECTION_COLLECTIONS
            If intSectionsRemainder > 0 Then intPages = intPages + 1
        End If


        ' Cnage as pages can be 0 so that section summaries start in this case on 2nd page.
        For intPageCounter = 0 To intPages - 1

            ' For a section spanning pages 5 to 80, the chunks are 5-37, 38-70 and 71-80, one per
            ' collection page; a single collection page keeps the section's full span.
            If intPages > 1 Then

                If intPageCounter > 0 Then

                    intFirstPage = intLastPage + 1
                    '' Cash column changes - 31 Jan 12
                    If objSectTmp.LastPage - intFirstPage >= MOD_SECTION_COLLECTIONS Then
                        intLastPage = intFirstPage + 32
                    Else
                        intLastPage = objSectTmp.LastPage
                    End If
                Else

                    '' Cash column changes - 31 Jan 12
                    If objSectTmp.LastPage - intFirstPage >= MOD_SECTION_COLLECTIONS Then
                        intLastPage = intFirstPage + 32
                    Else
                        intLastPage = objSectTmp.LastPage
                    End If
                End If

            End If

            ' Index LastPage is the page right after the section's last page, and each further
            ' collection page follows it.
            Dim pageToDrawOn As DataDynamics.ActiveReports.Document.Page = Me.Document.Pages.Item(objSectTmp.LastPage + intPageCounter)

            '' Draw boundary line for base/start of summary.
            With pageToDrawOn

                .ForeColor = Color.Black
                .TextAlignment = DataDynamics.ActiveReports.TextAlignment.Right

                '' Start at the bottom working up
                Dim singStartSigLine As Single = .Height - (.Margins.Bottom + Me.PageFooter.Height)

                .DrawLine(.Margins.Left, singStartSigLine, .Width - m_singPseudoRightMargin, singStartSigLine)

                ' Every collection page except the last uses the "carried to next page" text; the
                ' last one gets the normal collection text.
                If intPages <> 1 Then
                    If intPageCounter < intPages - 1 Then
                        DrawCashColumnTotalText(pageToDrawOn, objSectTmp, True, False, True)
                    Else
                        DrawCashColumnTotalText(pageToDrawOn, objSectTmp, True)
                    End If
                Else
                    DrawCashColumnTotalText(pageToDrawOn, objSectTmp, True)
                End If

                .Font = CashColumnFont(8, FontStyle.Regular)

                ' Rows go bottom-up from the chunk's last page to its first, skipping title and
                ' TOC pages, so the list reads in ascending order from the top.
                For intPageCount As Integer = intLastPage To intFirstPage Step -1
                    If intPageCount > m_intStartCashColumnsPage Then

                        '' Cash column changes - 31 Jan 12
                        ' Draw the second line
                        .DrawLine(.Margins.Left, singStartSigLine, .Width - m_singPseudoRightMargin, singStartSigLine)

                        ' space line
                        '' Cash column changes - 01 Mar 12
                        singStartSigLine = CSng(singStartSigLine - 0.25)

                        .DrawText("Page " & CStr(intPageCount + m_intPageOffset), 0, singStartSigLine + 0.05, .Width - (m_singPseudoRightMargin + CSng(m_printStyleSheet.CashColumnWidth * 0.39) + 0.1), 1)

                    End If

                Next

                ' Continuation pages get a row for the total carried from the previous collection
                ' page.
                If intPageCounter > 0 Then
                    ' Draw the second line
                    .DrawLine(.Margins.Left, singStartSigLine, .Width - m_singPseudoRightMargin, singStartSigLine)

                    '' Cash column changes - 01 Mar 12
                    singStartSigLine = CSng(singStartSigLine - 0.25)

                    .DrawText("Total carried forward from previous page ", 0, singStartSigLine + 0.05, .Width - (m_singPseudoRightMargin + CSng(m_printStyleSheet.CashColumnWidth * 0.39) + 0.1), 1) '' - Cash column changes - 08 Mar 12 Text wider so easier to view page numbers

                End If

                '' Cash column changes - 31 Jan 12
                '' Cash column changes - 01 Mar 12
                ' space line
                singStartSigLine = CSng(singStartSigLine - 0.25)

                Dim singStartHeadingX As Single
                Dim StartHeadingY As Single
                Dim singHeadingDrawWidth As Single
                Dim singHeadingWidth As Single
                singStartHeadingX = CSng(.Width - (m_singPseudoRightMargin + (m_printStyleSheet.CashColumnWidth * 0.39)) + 0.05)
                StartHeadingY = singStartSigLine + 0.05
                singHeadingDrawWidth = CSng((m_printStyleSheet.CashColumnWidth * 0.39) - 0.05)
                singHeadingWidth = 0.25

                ' Uses SectionTitle, which in section mode is the number and title joined by a
                ' space.
                Dim strTextTmp As String = "Collection for Section " & objSectTmp.SectionTitle

                ' Draw lines/boxes.
                '' Cash column changes - 02 Feb 12
                .DrawLine(.Width - m_singPseudoRightMargin, singStartSigLine, .Width - m_singPseudoRightMargin, CSng(.Height - (.Margins.Bottom + (Me.PageFooter.Height / 2))))
                ' The column's boundaries run from the heading row down to halfway into the footer
                ' band, matching the body-page rulings.
                .DrawLine(CSng(.Width - (m_singPseudoRightMargin + (m_printStyleSheet.CashColumnWidth * 0.39))), singStartSigLine, CSng(.Width - (m_singPseudoRightMargin + (m_printStyleSheet.CashColumnWidth * 0.39))), CSng(.Height - (.Margins.Bottom + (Me.PageFooter.Height / 2))))
                .TextAlignment = DataDynamics.ActiveReports.TextAlignment.Center
                .DrawText(m_printStyleSheet.GetCashColumnTitle(m_printStyleSheet.CashColumnTotal - 1), singStartHeadingX, StartHeadingY, singHeadingDrawWidth, singHeadingWidth)

                ' Draw caption and page text in body.
                .TextAlignment = DataDynamics.ActiveReports.TextAlignment.Right
                .Font = CashColumnFont(8, FontStyle.Bold)
                '' Cash column changes - 09 Mar 12 Textbox size extended to look better
                .DrawText(strTextTmp, 0, singStartSigLine + 0.05, .Width - (m_singPseudoRightMargin + CSng(m_printStyleSheet.CashColumnWidth * 0.39) + 0.1), 1)

            End With


        Next intPageCounter


    End Sub

#End Region

#Region "Procedures - ActiveReport Events"
    ''' <summary>
    ''' Adds the Section field that Detail_Format fills with each section number and makes it the
    ''' group key, so each new section number starts a new section-collection group.
    ''' </summary>
    Private Sub arTradesReport_DataInitialize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.DataInitialize
        '' Can only use extra fields within the data section.
        Me.Fields.Add("Section") '' Add extra field for group by.
        Me.ghSectionCollections.DataField = "Section" '' Set group field to this.
    End Sub

    ''' <summary>
    ''' Runs after Detail_Format for the same detail, so the entry it dequeues is the one just
    ''' enqueued and gets the page the section prints on.
    ''' </summary>
    Private Sub Detail_BeforePrint(ByVal sender As Object, ByVal e As System.EventArgs) Handles Detail.BeforePrint
        '' Hide Header/Footer - 26 Jan 12
        m_boolHideHFonThisPage = False

        '' Build index first as it will be called before the contents.
        If m_quePendingSectionPages.Count > 0 Then
            ' Example: "3||Roofing||" on page 7 with offset 0 becomes "3||Roofing||7".
            m_listSectionPages.Add(m_quePendingSectionPages.Dequeue() & (m_intPageNumber + m_intPageOffset).ToString)
        End If

    End Sub

    Private Sub Detail_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles Detail.Format
        '' Hide Header/Footer - 26 Jan 12
        m_boolHideHFonThisPage = False

        ' Passes after the last section do nothing.
        If m_intCurrent < m_listSections.Count Then ''' Are there any more sections to output.
            Dim objSect As SDHeading = m_listSections.Item(m_intCurrent)
            m_intCurrent = m_intCurrent + 1
            '' Populate the fields with the elements from the XML document - using the 'Fields' collection.
            Me.Fields.Item("Section").Value = objSect.Number
            ' Cancel stops the report run once the progress display reports a cancel.
            If ProgressCanceled() = True Then
                Me.Cancel()
                Exit Sub
            End If

            ' In page mode, per-page registration in PageFooter_Format begins with the first
            ' section.
            If m_printStyleSheet.CashColumnTotal > 0 And m_printStyleSheet.StartSectionOnNewPage = False Then
                m_boolStartCountingPages = True
            End If

            '' Cash column changes - 05 Mar 12
            If m_printStyleSheet.CashColumnTotal > 0 And m_printStyleSheet.StartSectionOnNewPage = True Then
                m_objCurrentCashColumnSectionInfo = New CashColumnSectionInfo
                ' FirstPage is the page counter at format time; Detail_AfterPrint later sets
                ' LastPage and the collection page.
                m_objCurrentCashColumnSectionInfo.FirstPage = m_intPageNumber
                m_objCurrentCashColumnSectionInfo.SectionNumber = objSect.Number()
                m_objCurrentCashColumnSectionInfo.SectionTitle = objSect.Number() & " " & objSect.Title()
                ' Section numbers are dictionary keys, so a repeated number makes Dictionary.Add
                ' throw ArgumentException.
                m_listCashColumnSections.Add(objSect.Number(), m_objCurrentCashColumnSectionInfo)
            End If

            ' The bookmark text is the section number and title joined by a space.
            Me.Detail.AddBookmark(objSect.Number & " " & objSect.Title)
            m_quePendingSectionPages.Enqueue(objSect.Number & "||" & objSect.Title & "||")

            Dim strTitle As String = objSect.Title
            ' Titles over 25 characters keep their first 24 characters without trailing spaces,
            ' plus "..."; a 30-character title becomes at most 27.
            If strTitle.Length > 25 Then
                strTitle = strTitle.Remove(24)
                strTitle = strTitle.TrimEnd(" "c)
                strTitle = strTitle & "..."
            End If

            UpdateProgress("Processing section: " & objSect.Number & " " & strTitle)
            '' Create an instance of the EstimateHeading report and set it to the subreport on the estimate report.
            repSectionHeading = New arTradesSection(m_xslDoc, m_printStyleSheet, objSect.Number & " " & objSect.Title, m_strTradeName)
            ' A new section subreport is built and loaded for every section, then attached to the
            ' detail's subreport control.
            repSectionHeading.ReInitalise(objSect)
            Me.srSections.Report = repSectionHeading
        End If
    End Sub

#End Region

#Region "Procedures - Run all subreports and set report end"
    ''' <summary>
    ''' Make sure all subreports have run and set the start and end pages of each section.
    ''' Put the title pages and TOC into the main print queue.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub arTradesReport_ReportEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ReportEnd
        '' Find out the actual page number of the Cash Columns Page
        m_intStartCashColumnsPage = 0
        '' Check the page numbering used for the headers/footers.
        '' Find out how many actual pages the Title is.
        If m_printStyleSheet.DisplayTitlePage > TitlePageStatus.None Then
            ' Runs the title page again with the final document page count; its page count becomes
            ' the first count of front-matter pages.
            Dim repTitlePage As arTitlePage = New arTitlePage(m_xslDoc, m_printStyleSheet, m_xmlHeadersFootersRTFOutDoc, 1, Me.Document.Pages.Count)
            repTitlePage.Run()

            Me.m_intStartCashColumnsPage = repTitlePage.Document.Pages.Count

        End If

        '' Find out how many actual pages the TOC is.
        If m_printStyleSheet.DisplayTOC Then
            Dim intTocPages As Integer = 0 '' Fix Cash columns - 01 Mar 12

            ' With no title page, the TOC starts at index 0.
            If Me.ghTitle.Visible = False Then
                m_intTocStart = 0

            End If

            ' The final TOC uses the real entries that Detail_BeforePrint collected and the final
            ' document page count.
            Dim repToc As arTOC = New arTOC(m_listSectionPages, m_xslDoc, m_printStyleSheet, m_xmlHeadersFootersRTFOutDoc, m_intTocStart, Me.Document.Pages.Count)

            repToc.Run() '' This pushes the index into the headers and footers.

            '' Cash column changes - 01 Mar 12
            Me.m_intStartCashColumnsPage = Me.m_intStartCashColumnsPage + repToc.Document.Pages.Count
            ''
            If Me.ghTOC.Visible = True Then
                ' As many preview pages as the final TOC has are removed at m_intTocStart, then
                ' the final pages are inserted there; the document keeps its page count only when
                ' the two TOCs are the same length.
                intTocPages = repToc.Document.Pages.Count
                For intCount As Integer = 0 To intTocPages - 1
                    Me.Document.Pages.RemoveAt(m_intTocStart)
                Next

                Me.Document.Pages.InsertRange(m_intTocStart, repToc.Document.Pages)
            End If

        End If

        If m_printStyleSheet.CashColumnTotal > 0 Then
            ' Runs last, so every index it uses refers to the document after the TOC swap.
            DrawCashColumns()
        End If

    End Sub

    ''' <summary>
    ''' Pages after the TOC show headers and footers again.
    ''' </summary>
    Private Sub ghTOC_AfterPrint(ByVal sender As Object, ByVal e As System.EventArgs) Handles ghTOC.AfterPrint

        '' Hide Header/Footer - 26 Jan 12
        m_boolHideHFonThisPage = False

    End Sub

#End Region


    ''' <summary>
    ''' Every cash-column drawing font goes through here, so the size and style passed in always
    ''' apply, with the family taken from the cash-column style when there is one.
    ''' </summary>
    Private Function CashColumnFont(ByVal sngSize As Single, ByVal fsStyle As FontStyle) As System.Drawing.Font
        If m_cashColmStyle Is Nothing Then Return New System.Drawing.Font(SystemFonts.DefaultFont.FontFamily, sngSize, fsStyle)
        Return New System.Drawing.Font(m_cashColmStyle.FontFamily, sngSize, fsStyle)
    End Function

End Class
