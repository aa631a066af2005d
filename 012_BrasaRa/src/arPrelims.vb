' Builds a preliminaries report for a list of sections: an optional title page and table of
' contents, one detail record per section drawn through a heading sub-report, and, when the style
' sheet sets cash columns, a general summary plus ruled cash columns and carry-forward text. The
' constructor sizes margins, bands and the three header and footer slots from the style sheet.
' While the report runs, page header, detail and group footer events share a page counter and
' record where each section starts, along with per-section or per-page cash-column entries. At
' ReportEnd the title page and TOC are run again with real page numbers and the TOC pages are
' swapped into the document. DrawCashColumns then paints rulings, totals text and the general
' summary onto the finished pages, so it depends on the values those events recorded.
Imports System.Xml.Xsl
Imports DataDynamics.ActiveReports
Imports DataDynamics.ActiveReports.Document

Public Class arPrelims : Inherits ActiveReport

    ''' <summary>
    ''' XSL transform handed unchanged to every sub-report built here: the title page, the TOC and
    ''' each section heading.
    ''' </summary>
    Dim m_xslDoc As Xml.Xsl.XslCompiledTransform
    ''' <summary>
    ''' Sections in data-source order. Detail_Format takes them one at a time through m_intCurrent,
    ''' one per detail record.
    ''' </summary>
    Dim m_listSections As List(Of SchedData.clsPrelimSection)
    ''' <summary>
    ''' Index of the next section Detail_Format will use. It only ever increases, by one per
    ''' formatted detail record.
    ''' </summary>
    Dim m_intCurrent As Integer = 0
    ''' <summary>
    ''' Supplies margins, cash-column settings, header and footer RTF, the page number offset and
    ''' the display flags read throughout the class.
    ''' </summary>
    Dim m_printStyleSheet As SchedData.clsPrintStyleSheet

    Dim repSectionHeading As arPrelimsSectionHeading
    ''' <summary>
    ''' Created empty and passed as-is to the final title page and TOC runs in ReportEnd.
    ''' </summary>
    Dim m_xmlHeadersFootersRTFOutDoc As New Xml.XmlDocument

    ''' <summary>
    ''' Header and footer RTF templates with DATE and TITLE already substituted. PAGENO is replaced
    ''' on every page in the Format handlers.
    ''' </summary>
    Dim m_strRTFHeaderLeft As String
    Dim m_strRTFHeaderCentre As String
    Dim m_strRTFHeaderRight As String

    Dim m_strRTFFooterLeft As String
    Dim m_strRTFFooterCentre As String
    Dim m_strRTFFooterRight As String

    Dim m_intTocStart As Integer = 0 'The page number of the start of the TOC
    Dim m_intTocEnd As Integer = 0  'The page number of the end of the TOC

    ''' <summary>
    ''' Each entry has the form key||title||page. The constructor fills it with zero pages for the
    ''' preview TOC and then swaps in a fresh list, which Detail_BeforePrint fills with real page
    ''' numbers.
    ''' </summary>
    Dim m_listSectionPages As List(Of String) 'Used to store the page number of the array
    ''' <summary>
    ''' Entries end in a bare "||" and wait here until Detail_BeforePrint appends the page where the
    ''' section printed.
    ''' </summary>
    Dim m_quePendingSectionPages As Queue(Of String) 'Used to store section information while the start page number of the section is calculated

    ''' <summary>
    ''' One-based and raised only in PageHeader_Format. All FirstPage, LastPage and summary page
    ''' values are stored in this numbering, without the offset.
    ''' </summary>
    Dim m_intPageNumber As Integer = 0 'Holds the current page number
    ''' <summary>
    ''' Added only where a page number is shown to the reader. A PageNumberOffset of 1 gives 0, so
    ''' the first page reads 1.
    ''' </summary>
    Dim m_intPageOffset As Integer 'Holds the curent page offset. Ie pages before page one.

    ''' <summary>
    ''' Number of title plus TOC pages, worked out in ReportEnd. Cash columns are drawn only on
    ''' pages after these.
    ''' </summary>
    Dim m_intStartCashColumnsPage As Integer 'the page cash columns continue on from. This allows the other sub reports to do their thing without effecting the page count
    Dim m_intEndCashColumnsPage As Integer

    ''' <summary>
    ''' Keyed by section key when each section starts on a new page, and by the page number as a
    ''' string when sections flow together.
    ''' </summary>
    Dim m_listCashColumnSections As Dictionary(Of String, CashColumnSectionInfo)
    Dim m_objCurrentCashColumnSectionInfo As CashColumnSectionInfo

    ''' <summary>
    ''' BeforePrint of the summary footer sets this to the summary's first page, and AfterPrint
    ''' moves it to the page the summary ended on.
    ''' </summary>
    Dim m_intPageOfGeneralSummary As Integer 'On what page does the General Summary Start

    ''' <summary>
    ''' Set in GeneralSummary to 18 when signatures are shown and 20 otherwise. It is both the row
    ''' count per continued summary page and the padding target.
    ''' </summary>
    Dim m_intCCDevisor As Integer 'how many cash columns should be displayed on a general summary page
    Dim m_intLengthOfGenSummary As Integer 'the length in pages of the general summary

    ''' <summary>
    ''' While true in flowing mode, PageFooter_Format records every page as its own cash-column
    ''' entry. The summary footer's BeforePrint clears it.
    ''' </summary>
    Dim m_boolStartCountingPages As Boolean = False 'in the event that cash columns should be on the first page of a section
    ''' <summary>
    ''' Read by PageHeader_Format and PageFooter_BeforePrint. Set in the constructor, switched after
    ''' the title pages, and cleared by the detail events and at the end of the TOC.
    ''' </summary>
    Dim m_boolHideHFonThisPage As Boolean = False 'Do not show the header and footer on this page
    ''' <summary>
    ''' The style sheet's right margin in report units, kept separately because thumb tabs shrink
    ''' the real right margin. Header thirds, cash columns and summary rulings all measure from this
    ''' value.
    ''' </summary>
    Dim m_singPseudoRightMargin As Single

    ''' <summary>
    ''' Loaded at the start of DrawCashColumns. When it is Nothing, the page font is left alone and
    ''' CashColumnFont falls back to the system font.
    ''' </summary>
    Dim m_cashColmStyle As SchedData.clsPrintStyleElement

    ''' <summary>
    ''' The arguments are passed ByRef but only read. The section list becomes the data source, so
    ''' the report gets one detail record per section.
    ''' </summary>
    Public Sub New(ByRef lstSect As List(Of SchedData.clsPrelimSection), ByRef xslDoc As Xml.Xsl.XslCompiledTransform, ByRef sStyleSheet As SchedData.clsPrintStyleSheet)
        MyBase.New()
        ' Must run first, because it binds every section and control field that the code below
        ' touches.
        Me.InitializeReport()

        Me.m_listCashColumnSections = New Dictionary(Of String, CashColumnSectionInfo)
        ' Converts the style sheet's first page number into an additive offset. For example,
        ' PageNumberOffset 5 gives 4, so internal page 1 prints as 5.
        Me.m_intPageOffset = sStyleSheet.PageNumberOffset - 1
        Me.m_xslDoc = xslDoc
        Me.m_listSections = lstSect
        Me.m_printStyleSheet = sStyleSheet
        Me.DataSource = New DataSources.ListDataSource(lstSect)

        ' SetMargins must come before SetControlsSize, which reads the margins and
        ' m_singPseudoRightMargin.
        Call SetMargins()
        Call SetControlsSize()

        ' A page break before each detail record puts every section on its own pages. The
        ' per-section cash-column page ranges rely on this.
        If sStyleSheet.StartSectionOnNewPage Then
            Me.Detail.NewPage = DataDynamics.ActiveReports.NewPage.Before
        Else
            Me.Detail.NewPage = DataDynamics.ActiveReports.NewPage.None
        End If

        ' Prepended and Separate both show the title band here. None leaves it hidden.
        Me.ghTitle.Visible = False
        Select Case sStyleSheet.DisplayTitlePage
            Case TitlePageStatus.None
                'nothing to do here
                Me.ghTitle.Visible = False
            Case TitlePageStatus.Prepended
                'Title and TOC
                Me.ghTitle.Visible = True

            Case TitlePageStatus.Separate
                Me.ghTitle.Visible = True
        End Select

        ' Placeholder entries with page 0, so the preview TOC has one line per section before real
        ' pages are known.
        Me.m_listSectionPages = New List(Of String)
        Me.m_quePendingSectionPages = New Queue(Of String)
        For Each sect As SchedData.clsPrelimSection In lstSect
            Me.m_listSectionPages.Add(sect.SectionKey & "||" & sect.SectionTitle & "||0")
        Next

        ' The preview TOC fills its band with the right number of pages. ReportEnd later removes
        ' that many pages and inserts the real TOC.
        If Me.m_printStyleSheet.DisplayTOC Then
            'lets try to create this report link it to TOC sub-report, so that when we preview it has the correct pages
            Me.srTOC.Report = New arTOC(Me.m_listSectionPages, xslDoc, sStyleSheet, Nothing, 0, 0)
            Me.m_intTocEnd = Me.Document.Pages.Count
        Else
            Me.ghTOC.Visible = False
        End If

        'Set up the footer
        Me.gfSectionCollections.Visible = False
        Me.gfSectionCollections.NewPage = DataDynamics.ActiveReports.NewPage.None

        Me.gfSectionBasedGeneralSummary.Visible = False
        Me.gfSectionBasedGeneralSummary.NewPage = DataDynamics.ActiveReports.NewPage.None
        ' Whenever cash columns are configured, the general summary footer is made visible and
        ' starts on a new page.
        If Me.m_printStyleSheet.CashColumnTotal > 0 Then
            Me.gfSectionBasedGeneralSummary.Visible = True
            Me.gfSectionBasedGeneralSummary.NewPage = DataDynamics.ActiveReports.NewPage.Before

            If Me.m_printStyleSheet.StartSectionOnNewPage Then
                Me.gfSectionCollections.Visible = True
                If Me.m_printStyleSheet.DisplaySectionCollection Then
                    Me.gfSectionCollections.NewPage = DataDynamics.ActiveReports.NewPage.BeforeAfter
                ElseIf Me.m_printStyleSheet.StartSectionOnNewPage Then
                    Me.gfSectionCollections.NewPage = DataDynamics.ActiveReports.NewPage.After
                End If
            End If

        End If

        ' Templates are built once here. Page-specific tokens are filled in later by the header
        ' and footer events.
        Call SetHeadersFooters()

        If Me.m_printStyleSheet.DisplayHFLine Then
            Me.lnHeadLine.Visible = True
            Me.lnFooterLine.Visible = True
        Else
            Me.lnHeadLine.Visible = False
            Me.lnFooterLine.Visible = False
        End If

        ' The list given to the preview TOC above stays a separate instance. This new, empty list
        ' is the one Detail_BeforePrint fills and ReportEnd passes to the final TOC.
        Me.m_listSectionPages = New List(Of String)
        'Should we suppress h&F on the first page?
        Me.m_boolHideHFonThisPage = False
        ' The first page is the title page when one is shown, otherwise the TOC, so the matching
        ' style flag decides whether headers and footers are hidden there.
        If Me.ghTitle.Visible Then
            If Not Me.m_printStyleSheet.DisplayTitlePageHeadersFooters Then
                Me.m_boolHideHFonThisPage = True
            Else
                Me.m_boolHideHFonThisPage = False
            End If
        ElseIf Me.ghTOC.Visible Then
            If Not Me.m_printStyleSheet.DisplayTOCHeadersFooters Then
                Me.m_boolHideHFonThisPage = True
            Else
                Me.m_boolHideHFonThisPage = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Multiplies style-sheet margins by 0.39 into report units; the same factor turns 0.2 into the
    ''' 0.078 used for thumb tabs.
    ''' </summary>
    Private Sub SetMargins()
        With Me.PageSettings.Margins
            .Top = Me.m_printStyleSheet.MarginTop * 0.39
            .Bottom = Me.m_printStyleSheet.MarginBottom * 0.39
            .Left = Me.m_printStyleSheet.MarginLeft * 0.39
            Me.m_singPseudoRightMargin = Me.m_printStyleSheet.MarginRight * 0.39
            ' With thumb tabs, the real right margin drops to 0.078 while m_singPseudoRightMargin
            ' keeps the user's value. The printable width therefore reaches into the tab area, and
            ' the drawing code still uses the user's margin.
            If Me.m_printStyleSheet.DisplayThumbTabs Then
                'Need to increase right margin to compensate for the thumbtabs but only 0.2cms
                .Right = 0.078
            Else
                .Right = Me.m_printStyleSheet.MarginRight * 0.39
            End If
        End With
    End Sub

    Private Sub SetControlsSize()
        Dim pgSettings As DataDynamics.ActiveReports.PageSettings = Me.PageSettings

        Dim printableWidth As Single = (pgSettings.PaperWidth - (pgSettings.Margins.Right + pgSettings.Margins.Left))
        ' If the margins are as wide as the paper or wider, the width is zero or negative and
        ' every control keeps its layout width.
        If printableWidth > 0 Then
            Me.PrintWidth = printableWidth
            Me.srSections.Width = Me.PrintWidth
            Me.srTitlePage.Width = printableWidth
            Me.srTOC.Width = printableWidth

            ' Splits the width inside the pseudo margin into three equal slots. For example, paper
            ' 8.27 with left and pseudo right margins of 0.78 gives (8.27 - 1.56) / 3 ≈ 2.24 per
            ' slot.
            Dim headerFooterWidth As Single = (pgSettings.PaperWidth - (Me.m_singPseudoRightMargin + pgSettings.Margins.Left)) / 3
            'Header
            Me.rtfHeaderLeft.Width = headerFooterWidth
            Me.rtfHeaderCentre.Left = Me.rtfHeaderLeft.Left + Me.rtfHeaderLeft.Width
            Me.rtfHeaderCentre.Width = headerFooterWidth
            Me.rtfHeaderRight.Left = Me.rtfHeaderCentre.Left + Me.rtfHeaderCentre.Width
            Me.rtfHeaderRight.Width = headerFooterWidth

            'Footer
            Me.rtfFooterLeft.Width = headerFooterWidth
            Me.rtfFooterCentre.Left = Me.rtfFooterLeft.Left + Me.rtfFooterLeft.Width
            Me.rtfFooterCentre.Width = headerFooterWidth
            Me.rtfFooterRight.Left = Me.rtfFooterCentre.Left + Me.rtfFooterCentre.Width
            Me.rtfFooterRight.Width = headerFooterWidth

            ' The rules span the full PrintWidth, which with thumb tabs is wider than the three
            ' header slots together.
            Me.lnHeadLine.Left = Me.rtfHeaderLeft.Left
            Me.lnHeadLine.Width = Me.PrintWidth
            Me.lnFooterLine.Left = Me.rtfFooterLeft.Left
            Me.lnFooterLine.Width = Me.PrintWidth
        End If

        ' Narrows the section sub-report so the cash columns fit to its right, with a 0.1 gap. For
        ' example, 6.5 wide with two columns of width 2 (0.78 each) gives 6.5 - 1.56 - 0.1 = 4.84.
        If Me.m_printStyleSheet.CashColumnTotal > 0 Then
            Dim totalCashColumns As Integer = Me.m_printStyleSheet.CashColumnTotal
            Dim convertedCashColumnWidth As Single = Me.m_printStyleSheet.CashColumnWidth * 0.39
            For x As Integer = 0 To totalCashColumns - 1
                Me.srSections.Width -= convertedCashColumnWidth
            Next
            Me.srSections.Width -= 0.1
        End If

        ' Truncates to two decimals, for example 4.8399 becomes 4.83, so the width never rounds up
        ' into the cash-column area.
        Me.srSections.Width = Math.Truncate((Me.srSections.Width * 100)) / 100

        'reposition these fields 
        Dim rtfTemp As DataDynamics.ActiveReports.RichTextBox = New DataDynamics.ActiveReports.RichTextBox
        rtfTemp.RTF = Me.m_printStyleSheet.HeaderLeft
        ' A slot whose text is a lone carriage return counts as blank. A single filled slot
        ' stretches across the full width, left plus right without centre split the width in
        ' halves, and any layout that includes the centre with another slot keeps the thirds.
        If rtfTemp.Text = vbCr Then
            rtfTemp.RTF = Me.m_printStyleSheet.HeaderCentre
            If rtfTemp.Text = vbCr Then
                rtfTemp.RTF = Me.m_printStyleSheet.HeaderRight
                If rtfTemp.Text = vbCr Then
                    'Nothing in here all must be blank
                Else
                    Me.rtfHeaderRight.Left = Me.rtfHeaderLeft.Left
                    Me.rtfHeaderRight.Width = Me.PrintWidth
                    Me.rtfHeaderLeft.Visible = False
                    Me.rtfHeaderCentre.Visible = False
                End If
            Else
                rtfTemp.RTF = Me.m_printStyleSheet.HeaderRight
                If rtfTemp.Text = vbCr Then
                    Me.rtfHeaderCentre.Left = Me.rtfHeaderLeft.Left
                    Me.rtfHeaderCentre.Width = Me.PrintWidth
                    Me.rtfHeaderLeft.Visible = False
                    Me.rtfHeaderRight.Visible = False
                Else
                    'Leave the centre alone
                End If
            End If
        Else
            'do nothing left is somthing in it
            rtfTemp.RTF = Me.m_printStyleSheet.HeaderCentre
            If rtfTemp.Text = vbCr Then
                rtfTemp.RTF = Me.m_printStyleSheet.HeaderRight
                If rtfTemp.Text = vbCr Then
                    Me.rtfHeaderLeft.Width = Me.PrintWidth
                    Me.rtfHeaderCentre.Visible = False
                    Me.rtfHeaderRight.Visible = False
                Else
                    Me.rtfHeaderLeft.Width = Me.PrintWidth / 2
                    Me.rtfHeaderRight.Left = Me.rtfHeaderLeft.Left + Me.rtfHeaderLeft.Width
                    Me.rtfHeaderRight.Width = Me.PrintWidth / 2
                    Me.rtfHeaderCentre.Visible = False
                End If
            End If
        End If

        'footer
        rtfTemp.RTF = Me.m_printStyleSheet.FooterLeft
        ' Footer slots follow the same blank test and collapse rules as the header slots above.
        If rtfTemp.Text = vbCr Then
            rtfTemp.RTF = Me.m_printStyleSheet.FooterCentre
            If rtfTemp.Text = vbCr Then
                rtfTemp.RTF = Me.m_printStyleSheet.FooterRight
                If rtfTemp.Text = vbCr Then
                    'Nothing in here,all must be blank
                Else
                    Me.rtfFooterRight.Left = Me.rtfFooterLeft.Left
                    Me.rtfFooterRight.Width = Me.PrintWidth
                    Me.rtfFooterLeft.Visible = False
                    Me.rtfFooterCentre.Visible = False
                End If
            Else
                rtfTemp.RTF = Me.m_printStyleSheet.FooterRight
                If rtfTemp.Text = vbCr Then
                    Me.rtfFooterCentre.Left = Me.rtfFooterLeft.Left
                    Me.rtfFooterCentre.Width = Me.PrintWidth
                    Me.rtfFooterLeft.Visible = False
                    Me.rtfFooterRight.Visible = False
                Else
                    'Leave the centre alone
                End If
            End If
        Else
            'do nothing left is somthing in it
            rtfTemp.RTF = Me.m_printStyleSheet.FooterCentre
            If rtfTemp.Text = vbCr Then
                rtfTemp.RTF = Me.m_printStyleSheet.FooterRight
                If rtfTemp.Text = vbCr Then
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

    End Sub

    ''' <summary>
    ''' Runs once per report, so without a set issue date the DATE token holds the time the report
    ''' was constructed.
    ''' </summary>
    Private Sub SetHeadersFooters()
        Me.m_strRTFHeaderLeft = Me.CheckHeaderFooter(m_printStyleSheet.HeaderLeft)
        Me.m_strRTFHeaderCentre = Me.CheckHeaderFooter(m_printStyleSheet.HeaderCentre)
        Me.m_strRTFHeaderRight = Me.CheckHeaderFooter(m_printStyleSheet.HeaderRight)

        Me.m_strRTFFooterLeft = Me.CheckHeaderFooter(m_printStyleSheet.FooterLeft)
        Me.m_strRTFFooterCentre = Me.CheckHeaderFooter(m_printStyleSheet.FooterCentre)
        Me.m_strRTFFooterRight = Me.CheckHeaderFooter(m_printStyleSheet.FooterRight)
    End Sub

    ''' <summary>
    ''' Does plain, case-sensitive substring replacement on the RTF source, so a token is replaced
    ''' only where it appears literally in the markup. DATE is replaced before TITLE, so a document
    ''' title containing DATE is kept as typed.
    ''' </summary>
    Private Function CheckHeaderFooter(ByVal strRTF As String) As String
        Dim strdate As String = ""
        If Me.m_printStyleSheet.SpecifyIssueDate Then
            strdate = Me.m_printStyleSheet.IssueDate.ToString(Me.m_printStyleSheet.DateFormat)
        Else
            strdate = Date.Now.ToString(Me.m_printStyleSheet.DateFormat)
        End If
        strRTF = strRTF.Replace("DATE", strdate)
        strRTF = strRTF.Replace("TITLE", Me.m_printStyleSheet.DocTitle)
        Return strRTF
    End Function

#Region "Report Sections Event Code"

    ''' <summary>
    ''' The hidden copy is run only to count title pages; that count is the zero-based index where
    ''' the TOC starts. The visible copy is handed to the sub-report without running it.
    ''' </summary>
    Private Sub GroupHeader1_Format(ByVal sender As System.Object, ByVal e As EventArgs) Handles ghTitle.Format
        'lets try to create this report sub-report object
        Dim titleReport As New arTitlePage(Me.m_xslDoc, Me.m_printStyleSheet, Nothing, 0, 0)

        Dim titleReportHidden As New arTitlePage(Me.m_xslDoc, Me.m_printStyleSheet, Nothing, 0, 0)
        titleReportHidden.Run()

        Me.m_intTocStart = titleReportHidden.Document.Pages.Count
        Me.srTitlePage.Report = titleReport

    End Sub
    Private Sub PageFooter_AfterPrint(ByVal sender As Object, ByVal e As System.EventArgs) Handles PageFooter.AfterPrint
        ' Runs once the last title page's footer has printed, so that footer keeps the title setting.
        If Not (Me.ghTitle.Visible AndAlso Me.m_intPageNumber = Me.m_intTocStart) Then Exit Sub
        ' Once the last title page has printed, the flag follows the TOC setting. For example,
        ' with two title pages m_intTocStart is 2 and the switch happens after page 2. Without a
        ' TOC the following pages show headers and footers.
        If Me.ghTOC.Visible Then
            If Not Me.m_printStyleSheet.DisplayTOCHeadersFooters Then
                Me.m_boolHideHFonThisPage = True
            Else
                Me.m_boolHideHFonThisPage = False
            End If
        Else
            Me.m_boolHideHFonThisPage = False
        End If

    End Sub

    ''' <summary>
    ''' This is a second pass over the RTF already filled by PageHeader_Format, and it adds the page
    ''' total. Integer.Parse raises an exception if tbTotalPages does not hold a whole number.
    ''' </summary>
    Private Sub PageHeader_BeforePrint(ByVal sender As Object, ByVal e As System.EventArgs) Handles PageHeader.BeforePrint
        'Replace the PageTotal filed
        Me.rtfHeaderLeft.RTF = Me.ApplyHFilltersAtPrint(Me.rtfHeaderLeft.RTF)
        Me.rtfHeaderCentre.RTF = Me.ApplyHFilltersAtPrint(Me.rtfHeaderCentre.RTF)
        Me.rtfHeaderRight.RTF = Me.ApplyHFilltersAtPrint(Me.rtfHeaderRight.RTF)
    End Sub

    ''' <summary>
    ''' The only place the page counter advances, once per formatted page. Every page number
    ''' recorded elsewhere comes from here.
    ''' </summary>
    Private Sub PageHeader_Format(ByVal sender As System.Object, ByVal e As EventArgs) Handles PageHeader.Format
        'Do we hide the h&F
        Me.m_intPageNumber += 1 'we are formating a new pge of report

        If Me.m_boolHideHFonThisPage Then
            Me.rtfHeaderLeft.Visible = False
            Me.rtfHeaderCentre.Visible = False
            Me.rtfHeaderRight.Visible = False
        Else
            Me.rtfHeaderLeft.Visible = True
            Me.rtfHeaderCentre.Visible = True
            Me.rtfHeaderRight.Visible = True
            ' Clearing first and rebuilding from the stored template stops the previous page's
            ' number from carrying over.
            Me.rtfHeaderLeft.Clear()
            Me.rtfHeaderCentre.Clear()
            Me.rtfHeaderRight.Clear()

            'Replace the PageNumber field
            Me.rtfHeaderLeft.RTF = Me.ApplyHFFilltersAtFormat(Me.m_strRTFHeaderLeft)
            Me.rtfHeaderCentre.RTF = Me.ApplyHFFilltersAtFormat(Me.m_strRTFHeaderCentre)
            Me.rtfHeaderRight.RTF = Me.ApplyHFFilltersAtFormat(Me.m_strRTFHeaderRight)

        End If
    End Sub

    ''' <summary>
    ''' Footer text is always built in PageFooter_Format; this handler only decides visibility and,
    ''' when shown, fills in the page total.
    ''' </summary>
    Private Sub PageFooter_BeforePrint(ByVal sender As Object, ByVal e As System.EventArgs) Handles PageFooter.BeforePrint
        If Me.m_boolHideHFonThisPage Then
            Me.rtfFooterLeft.Visible = False
            Me.rtfFooterCentre.Visible = False
            Me.rtfFooterRight.Visible = False
        Else
            Me.rtfFooterLeft.Visible = True
            Me.rtfFooterCentre.Visible = True
            Me.rtfFooterRight.Visible = True

            'Replace the PageTotal filed
            Me.rtfFooterLeft.RTF = Me.ApplyFFilltersAtPrint(Me.rtfFooterLeft.RTF)
            Me.rtfFooterCentre.RTF = Me.ApplyFFilltersAtPrint(Me.rtfFooterCentre.RTF)
            Me.rtfFooterRight.RTF = Me.ApplyFFilltersAtPrint(Me.rtfFooterRight.RTF)
        End If
    End Sub

    ''' <summary>
    ''' Footer slots are filled on every page, even pages whose footer is hidden later in
    ''' BeforePrint.
    ''' </summary>
    Private Sub PageFooter_Format(ByVal sender As System.Object, ByVal e As EventArgs) Handles PageFooter.Format
        'Replace the PageNumber field

        Me.rtfFooterLeft.Clear()
        Me.rtfFooterCentre.Clear()
        Me.rtfFooterRight.Clear()

        Me.rtfFooterLeft.RTF = Me.ApplyHFFilltersAtFormat(Me.m_strRTFFooterLeft)
        Me.rtfFooterCentre.RTF = Me.ApplyHFFilltersAtFormat(Me.m_strRTFFooterCentre)
        Me.rtfFooterRight.RTF = Me.ApplyHFFilltersAtFormat(Me.m_strRTFFooterRight)

        ' In flowing mode each page gets its own entry keyed by its page number, with FirstPage
        ' equal to LastPage. Dictionary.Add raises an exception if the same page is recorded
        ' twice.
        If Me.m_boolStartCountingPages And Me.m_printStyleSheet.CashColumnTotal > 0 And Not Me.m_printStyleSheet.StartSectionOnNewPage Then
            'Add the final collection to the list of sections
            Me.m_objCurrentCashColumnSectionInfo = New CashColumnSectionInfo
            Me.m_objCurrentCashColumnSectionInfo.FirstPage = Me.m_intPageNumber
            Me.m_objCurrentCashColumnSectionInfo.LastPage = Me.m_intPageNumber
            Me.m_objCurrentCashColumnSectionInfo.SectionNumber = CStr(Me.m_intPageNumber)
            Me.m_objCurrentCashColumnSectionInfo.SectionTitle = ""
            Me.m_listCashColumnSections.Add(CStr(Me.m_intPageNumber), Me.m_objCurrentCashColumnSectionInfo)
        End If
    End Sub

    ''' <summary>
    ''' For example, page 3 with offset 0 gives " 3 ". The padding spaces keep the number apart from
    ''' the text around it.
    ''' </summary>
    Private Function ApplyHFFilltersAtFormat(ByVal strToFormat As String) As String
        If strToFormat.Contains("PAGENO") Then
            Return strToFormat.Replace("PAGENO", " " & CStr(Me.m_intPageNumber + Me.m_intPageOffset) & " ")
        End If
        Return strToFormat
    End Function

    ''' <summary>
    ''' Reads the header's tbTotalPages box. The footer version below reads a separate box.
    ''' </summary>
    Private Function ApplyHFilltersAtPrint(ByVal strToFormat As String) As String
        If strToFormat.Contains("PAGETOTAL") Then
            Return strToFormat.Replace("PAGETOTAL", " " & CStr(Integer.Parse(Me.tbTotalPages.Text) + Me.m_intPageOffset) & " ")
        End If
        Return strToFormat
    End Function

    ''' <summary>
    ''' Same as the header version, except the total comes from tbTotalPages2 in the page footer.
    ''' </summary>
    Private Function ApplyFFilltersAtPrint(ByVal strToFormat As String) As String
        If strToFormat.Contains("PAGETOTAL") Then
            'Note: This uses the PageFooter total field not the Page Header total field
            Return strToFormat.Replace("PAGETOTAL", " " & CStr(Integer.Parse(Me.tbTotalPages2.Text) + Me.m_intPageOffset) & " ")
        End If
        Return strToFormat
    End Function

    ''' <summary>
    ''' Adds the two unbound fields that Detail_Format sets per section. The section collections
    ''' group header breaks on the Section value.
    ''' </summary>
    Private Sub arPrelims_DataInitialize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.DataInitialize
        Me.Fields.Add("Section")
        Me.Fields.Add("Section Title")
        Me.ghSectionCollections.DataField = "Section"
    End Sub

    Private Sub Detail_AfterPrint(ByVal sender As Object, ByVal e As EventArgs) Handles Detail.AfterPrint
        'Update the pages of all the sections that close before the end of the page
        If (Me.m_printStyleSheet.CashColumnTotal > 0 And Me.m_printStyleSheet.StartSectionOnNewPage) Then
            ' The key must already have been added by Detail_Format for this section. For example,
            ' LastPage 7 with offset 0 sets the collection page to 8, the page that follows the
            ' section.
            Me.m_objCurrentCashColumnSectionInfo = Me.m_listCashColumnSections(CStr(Me.Fields("Section").Value))
            Me.m_objCurrentCashColumnSectionInfo.LastPage = Me.m_intPageNumber
            Me.m_objCurrentCashColumnSectionInfo.PageOfSectionCollection = Me.m_intPageNumber + 1 + Me.m_intPageOffset
            Me.m_listCashColumnSections(CStr(Me.Fields("Section").Value)) = Me.m_objCurrentCashColumnSectionInfo
        End If
    End Sub

    Private Sub Detail_BeforePrint(ByVal sender As Object, ByVal e As EventArgs) Handles Detail.BeforePrint
        ' Body pages always show headers and footers, whatever was hidden for the title or TOC.
        Me.m_boolHideHFonThisPage = False

        'Up the page count in the store
        If Me.m_quePendingSectionPages.Count > 0 Then
            ' Pairs one pending entry with the page it printed on. For example, "3.2||Scope||" on
            ' page 5 with offset 0 becomes "3.2||Scope||5". Format enqueues one entry per record
            ' and this dequeues one.
            Me.m_listSectionPages.Add(Me.m_quePendingSectionPages.Dequeue & (Me.m_intPageNumber + Me.m_intPageOffset).ToString)
        End If
    End Sub

    Private Sub Detail_Format(ByVal sender As Object, ByVal e As EventArgs) Handles Detail.Format
        Me.m_boolHideHFonThisPage = False

        ' The guard stops indexing past the list if the event fires more times than there are
        ' sections.
        If Me.m_intCurrent < Me.m_listSections.Count Then
            Dim objSection As SchedData.clsPrelimSection = Me.m_listSections.Item(m_intCurrent)
            m_intCurrent += 1
            Me.Fields("Section").Value = objSection.SectionKey
            Me.Fields("Section Title").Value = objSection.SectionTitle
            Me.m_quePendingSectionPages.Enqueue(objSection.SectionKey & "||" & objSection.SectionTitle & "||")
            ' When the progress check reports a cancel, the report is cancelled and this section
            ' gets no bookmark or heading sub-report.
            If ProgressCanceled() Then
                Me.Cancel()
                Exit Sub
            End If
            Me.Detail.AddBookmark(objSection.SectionKey & " " & objSection.SectionTitle)

            ' In flowing mode, this turns on per-page recording in PageFooter_Format from the
            ' first section onward.
            If (Me.m_printStyleSheet.CashColumnTotal > 0 And Not Me.m_printStyleSheet.StartSectionOnNewPage) Then
                Me.m_boolStartCountingPages = True
            End If


            'am i starting a new collection
            If (Me.m_printStyleSheet.CashColumnTotal > 0 And Me.m_printStyleSheet.StartSectionOnNewPage) Then
                'lets do some processing on pervious collection and setup this objects 

                Me.m_objCurrentCashColumnSectionInfo = New CashColumnSectionInfo
                ' FirstPage is the current page counter, and Detail_AfterPrint later sets
                ' LastPage. Section keys must be unique, because Dictionary.Add raises an
                ' exception on a repeated key.
                Me.m_objCurrentCashColumnSectionInfo.FirstPage = Me.m_intPageNumber
                Me.m_objCurrentCashColumnSectionInfo.SectionNumber = objSection.SectionKey
                Me.m_objCurrentCashColumnSectionInfo.SectionTitle = objSection.SectionKey & " " & objSection.SectionTitle

                Me.m_listCashColumnSections.Add(objSection.SectionKey, Me.m_objCurrentCashColumnSectionInfo)
            End If

            ' The section receives the style sheet's root element before a fresh heading
            ' sub-report is built for it and assigned to srSections.
            objSection.SetStyleSheetElement(Me.m_printStyleSheet.RetrieveStyleSheet.DocumentElement)
            UpdateProgress("Processing section: " & objSection.SectionKey)
            Me.repSectionHeading = New arPrelimsSectionHeading(Me.m_xslDoc, Me.m_printStyleSheet)
            Me.repSectionHeading.ReInitalise(objSection)
            Me.srSections.Report = Me.repSectionHeading
        End If
    End Sub

    ''' <summary>
    ''' The title page and TOC are built again here, when the body's page count is known. After that
    ''' the cash columns are drawn onto the pages that already exist.
    ''' </summary>
    Private Sub arPrelims_ReportEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.ReportEnd
        Me.m_intStartCashColumnsPage = 0

        'Calculate the Title Page
        If Me.m_printStyleSheet.DisplayTitlePage > TitlePageStatus.None Then
            Dim titleReport As New arTitlePage(Me.m_xslDoc, Me.m_printStyleSheet, Me.m_xmlHeadersFootersRTFOutDoc, 1, Me.Document.Pages.Count)
            titleReport.Run()

            Me.m_intStartCashColumnsPage = titleReport.Document.Pages.Count
        End If

        If Me.m_printStyleSheet.DisplayTOC Then
            Dim oldTOCsize As Integer = 0

            ' Without a title page the TOC starts at the first page.
            If Not Me.ghTitle.Visible Then
                Me.m_intTocStart = 0
            End If

            'Actualy create the TOC report page with page numbers
            Dim TOCreportActual As New arTOC(Me.m_listSectionPages, Me.m_xslDoc, Me.m_printStyleSheet, Me.m_xmlHeadersFootersRTFOutDoc, Me.m_intTocStart, Me.Document.Pages.Count)
            TOCreportActual.Run()

            Me.m_intStartCashColumnsPage += TOCreportActual.Document.Pages.Count
            'If the ToC was shown update the page count to compensate for no sub reports
            If Me.ghTOC.Visible Then
                ' Removes as many pages at the TOC start as the real TOC has, then inserts the
                ' real pages. This relies on the preview TOC having taken the same number of
                ' pages.
                oldTOCsize = TOCreportActual.Document.Pages.Count
                For x As Integer = 0 To (oldTOCsize - 1)
                    Me.Document.Pages.RemoveAt(Me.m_intTocStart)
                Next
                Me.Document.Pages.InsertRange(Me.m_intTocStart, TOCreportActual.Document.Pages)
            End If
        End If

        'Draw cash columns here
        If Me.m_printStyleSheet.CashColumnTotal > 0 Then
            Me.DrawCashColumns()
        End If

    End Sub

    ''' <summary>
    ''' Draws straight onto finished pages. In section mode it covers each section's page range; in
    ''' flowing mode it covers every page between the TOC and the summary. In both modes it ends by
    ''' drawing the general summary.
    ''' </summary>
    Private Sub DrawCashColumns()
        Me.m_cashColmStyle = Me.m_printStyleSheet.GetSelectedStyle("Cash Column")
        Dim ccb As Double
        Dim ccm As Double
        Dim ccOffset As Double
        Dim ccx As Single
        Dim ccy As Single
        Dim ccw As Single
        Dim cch As Single
        Dim strccFamily As String
        Dim FontStyl As FontStyle
        Dim FontSize As Single
        Dim objSectTmp As CashColumnSectionInfo
        Dim strCCText As String

        If Me.m_printStyleSheet.StartSectionOnNewPage Then
            'Loop through each collection
            For Each objSectTmp In Me.m_listCashColumnSections.Values
                'Draw column lines foe each page of the collection
                Dim startPage As Integer = objSectTmp.FirstPage
                Dim endPage As Integer = objSectTmp.LastPage
                For p As Integer = startPage To endPage
                    ' p is the one-based page counter, so the page index is p - 1. Title and TOC
                    ' pages, and anything past the document's end, are skipped.
                    If p > Me.m_intStartCashColumnsPage AndAlso p - 1 < Me.Document.Pages.Count Then
                        Dim objPageTmp As DataDynamics.ActiveReports.Document.Page = Me.Document.Pages(p - 1)
                        If Me.m_cashColmStyle IsNot Nothing Then
                            'Format styling
                            With Me.m_cashColmStyle
                                strccFamily = .FontFamily.ToString
                                FontStyl = FontStyle.Regular
                                FontSize = .FontSize
                                ' Each flag is added at most once, so the sum equals combining
                                ' them.
                                If .Bold Then FontStyl += FontStyle.Bold
                                If .Italic Then FontStyl += FontStyle.Italic
                                If .Underline Then FontStyl += FontStyle.Underline
                                If .Strikeout Then FontStyl += FontStyle.Strikeout
                            End With

                            objPageTmp.Font = New Font(Me.m_cashColmStyle.FontFamily, FontSize, FontStyl)
                        End If

                        ' ccb is the baseline just above the footer, where the totals rule and its
                        ' text sit.
                        ccb = objPageTmp.Height - (objPageTmp.Margins.Bottom + Me.PageFooter.Height)
                        ' The right border and the first column's left edge run from below the
                        ' header to halfway into the footer.
                        objPageTmp.DrawLine((objPageTmp.Width - Me.m_singPseudoRightMargin), objPageTmp.Margins.Top + Me.PageHeader.Height, (objPageTmp.Width - (Me.m_singPseudoRightMargin)), (objPageTmp.Height - (objPageTmp.Margins.Bottom + (Me.PageFooter.Height / 2))))

                        objPageTmp.DrawLine(objPageTmp.Width - (Me.m_singPseudoRightMargin + (Me.m_printStyleSheet.CashColumnWidth * 0.39)), objPageTmp.Margins.Top + Me.PageHeader.Height, objPageTmp.Width - (Me.m_singPseudoRightMargin + (Me.m_printStyleSheet.CashColumnWidth * 0.39)), objPageTmp.Height - (objPageTmp.Margins.Bottom + (Me.PageFooter.Height / 2)))

                        objPageTmp.TextAlignment = TextAlignment.Center
                        ccx = objPageTmp.Width - (Me.m_singPseudoRightMargin + Me.m_printStyleSheet.CashColumnWidth * 0.39) + 0.05
                        ccy = objPageTmp.Margins.Top + Me.PageHeader.Height
                        ccw = Me.m_printStyleSheet.CashColumnWidth * 0.39 - 0.05
                        cch = (objPageTmp.Height - (objPageTmp.Margins.Bottom + Me.PageFooter.Height)) - (objPageTmp.Margins.Top + Me.PageHeader.Height)
                        ' The rightmost column shows the last title, at index CashColumnTotal - 1.
                        objPageTmp.DrawText(Me.m_printStyleSheet.GetCashColumnTitle(Me.m_printStyleSheet.CashColumnTotal - 1), ccx, ccy, ccw, cch)

                        ' Each further column moves left by one width and takes the next lower
                        ' title. For example, with 3 columns the titles read index 0, 1, 2 from
                        ' left to right.
                        For ccma As Integer = 2 To Me.m_printStyleSheet.CashColumnTotal
                            ccm = (ccma * (Me.m_printStyleSheet.CashColumnWidth * 0.39))
                            ccOffset = ((Me.m_singPseudoRightMargin + ccm))
                            objPageTmp.DrawLine(objPageTmp.Width - ccOffset, objPageTmp.Margins.Top + Me.PageHeader.Height, objPageTmp.Width - ccOffset, objPageTmp.Height - (objPageTmp.Margins.Bottom + Me.PageFooter.Height))

                            ccx = objPageTmp.Width - ccOffset + 0.05
                            objPageTmp.DrawText(Me.m_printStyleSheet.GetCashColumnTitle(Me.m_printStyleSheet.CashColumnTotal - ccma), ccx, ccy, ccw, cch)
                        Next

                        objPageTmp.DrawLine(objPageTmp.Margins.Left, ccb, objPageTmp.Width - Me.m_singPseudoRightMargin, ccb)

                        strCCText = "To collection for Section <Number> (page <Summary Page #>) <Currency Symbol>"
                        strCCText = strCCText.Replace("<Number>", objSectTmp.SectionNumber)
                        strCCText = strCCText.Replace("<Summary Page #>", CStr(objSectTmp.PageOfSectionCollection))
                        strCCText = strCCText.Replace("<Currency Symbol>", Me.m_printStyleSheet.CurrencySymbol)

                        objPageTmp.TextAlignment = TextAlignment.Right
                        ' On the section's last page, the DisplaySectionCollection flag decides
                        ' whether the text carries to the collection page or states the section
                        ' total.
                        Me.DrawCashColumnTotalText(Me.Document.Pages(p - 1), objSectTmp, (p = objSectTmp.LastPage), Me.m_printStyleSheet.DisplaySectionCollection)
                    End If
                Next

                'Is the line part of the collection
                If Me.m_printStyleSheet.DisplaySectionCollection AndAlso objSectTmp.LastPage < Me.Document.Pages.Count Then
                    Dim objPageTmp As DataDynamics.ActiveReports.Document.Page = Me.Document.Pages(objSectTmp.LastPage)
                    objPageTmp.Font = Me.CashColumnFont(8, FontStyle.Regular)
                    objPageTmp.TextAlignment = TextAlignment.Right
                    ccb = objPageTmp.Height - (objPageTmp.Margins.Bottom + Me.PageFooter.Height)
                    objPageTmp.DrawLine(objPageTmp.Margins.Left, ccb, objPageTmp.Width - Me.m_singPseudoRightMargin, ccb)

                    Me.DrawCashColumnTotalText(Me.Document.Pages(objSectTmp.LastPage), objSectTmp, True, False)
                    ' Lists one "Page n" row for each page of the section, stacking upward from
                    ' the bottom rule so the first page ends up on top. Title and TOC pages are
                    ' skipped.
                    For p As Integer = objSectTmp.LastPage To objSectTmp.FirstPage Step -1
                        If p > Me.m_intStartCashColumnsPage Then
                            objPageTmp.DrawLine(objPageTmp.Margins.Left, ccb, objPageTmp.Width - Me.m_singPseudoRightMargin, ccb)
                            ccb -= 0.25
                            objPageTmp.DrawText("Page " & CStr(p + Me.m_intPageOffset), 0, ccb + 0.05, objPageTmp.Width - (Me.m_singPseudoRightMargin + (Me.m_printStyleSheet.CashColumnWidth * 0.39) + 0.1), 1)
                        End If
                    Next
                    ' The row above the page list carries the section title and a one-column
                    ' ruling down to the footer.
                    ccb -= 0.25
                    ccx = (objPageTmp.Width - (Me.m_singPseudoRightMargin + ((Me.m_printStyleSheet.CashColumnWidth * 0.39))) + 0.05)
                    ccy = ccb + 0.05
                    ccw = (((Me.m_printStyleSheet.CashColumnWidth * 0.39 - 0.05)))
                    cch = 0.25
                    strCCText = "Collection for Section " & objSectTmp.SectionTitle
                    objPageTmp.DrawLine(objPageTmp.Width - (Me.m_singPseudoRightMargin), ccb, objPageTmp.Width - (Me.m_singPseudoRightMargin), objPageTmp.Height - (objPageTmp.Margins.Bottom + (Me.PageFooter.Height / 2)))
                    objPageTmp.DrawLine(objPageTmp.Width - ((Me.m_singPseudoRightMargin) + (Me.m_printStyleSheet.CashColumnWidth * 0.39)), ccb, objPageTmp.Width - ((Me.m_singPseudoRightMargin) + (Me.m_printStyleSheet.CashColumnWidth * 0.39)), objPageTmp.Height - (objPageTmp.Margins.Bottom + (Me.PageFooter.Height / 2)))

                    objPageTmp.TextAlignment = TextAlignment.Center
                    objPageTmp.DrawText(Me.m_printStyleSheet.GetCashColumnTitle(Me.m_printStyleSheet.CashColumnTotal - 1), ccx, ccy, ccw, cch)
                    objPageTmp.TextAlignment = TextAlignment.Right
                    objPageTmp.Font = Me.CashColumnFont(8, FontStyle.Bold)
                    objPageTmp.DrawText(strCCText, 0, ccb + 0.05, objPageTmp.Width - (Me.m_singPseudoRightMargin + (Me.m_printStyleSheet.CashColumnWidth * 0.39) + 0.1), 1)
                End If

            Next
        Else
            ' Page indices here are zero-based. For example, if the summary starts at page 11 and
            ' ends at 12, the length is 1 and the last index is 12 - 3 = 9, which is page 10, the
            ' last page before the summary.
            For p As Integer = Me.m_intStartCashColumnsPage To Me.m_intPageOfGeneralSummary - (2 + Me.m_intLengthOfGenSummary)
                Dim objPageTmp As DataDynamics.ActiveReports.Document.Page = Me.Document.Pages(p)
                If Me.m_cashColmStyle IsNot Nothing Then
                    'Format styling
                    With Me.m_cashColmStyle
                        strccFamily = .FontFamily.ToString
                        FontStyl = FontStyle.Regular
                        FontSize = .FontSize
                        If .Bold Then FontStyl += FontStyle.Bold
                        If .Italic Then FontStyl += FontStyle.Italic
                        If .Underline Then FontStyl += FontStyle.Underline
                        If .Strikeout Then FontStyl += FontStyle.Strikeout
                    End With
                    objPageTmp.Font = New Font(Me.m_cashColmStyle.FontFamily, FontSize, FontStyl)
                End If

                ccb = objPageTmp.Height - (objPageTmp.Margins.Bottom + Me.PageFooter.Height)
                objPageTmp.DrawLine((objPageTmp.Width - Me.m_singPseudoRightMargin), objPageTmp.Margins.Top + Me.PageHeader.Height, (objPageTmp.Width - (Me.m_singPseudoRightMargin)), (objPageTmp.Height - (objPageTmp.Margins.Bottom + (Me.PageFooter.Height / 2))))

                objPageTmp.DrawLine(objPageTmp.Width - (Me.m_singPseudoRightMargin + (Me.m_printStyleSheet.CashColumnWidth * 0.39)), objPageTmp.Margins.Top + Me.PageHeader.Height, objPageTmp.Width - (Me.m_singPseudoRightMargin + (Me.m_printStyleSheet.CashColumnWidth * 0.39)), objPageTmp.Height - (objPageTmp.Margins.Bottom + (Me.PageFooter.Height / 2)))

                objPageTmp.TextAlignment = TextAlignment.Center
                ccx = objPageTmp.Width - (Me.m_singPseudoRightMargin + Me.m_printStyleSheet.CashColumnWidth * 0.39) + 0.05
                ccy = objPageTmp.Margins.Top + Me.PageHeader.Height
                ccw = Me.m_printStyleSheet.CashColumnWidth * 0.39 - 0.05
                cch = (objPageTmp.Height - (objPageTmp.Margins.Bottom + Me.PageFooter.Height)) - (objPageTmp.Margins.Top + Me.PageHeader.Height)
                objPageTmp.DrawText(Me.m_printStyleSheet.GetCashColumnTitle(Me.m_printStyleSheet.CashColumnTotal - 1), ccx, ccy, ccw, cch)

                For ccma As Integer = 2 To Me.m_printStyleSheet.CashColumnTotal
                    ccm = (ccma * (Me.m_printStyleSheet.CashColumnWidth * 0.39))
                    ccOffset = ((Me.m_singPseudoRightMargin + ccm))
                    objPageTmp.DrawLine(objPageTmp.Width - ccOffset, objPageTmp.Margins.Top + Me.PageHeader.Height, objPageTmp.Width - ccOffset, objPageTmp.Height - (objPageTmp.Margins.Bottom + Me.PageFooter.Height))

                    ccx = objPageTmp.Width - ccOffset + 0.05
                    objPageTmp.DrawText(Me.m_printStyleSheet.GetCashColumnTitle(Me.m_printStyleSheet.CashColumnTotal - ccma), ccx, ccy, ccw, cch)
                Next

                objPageTmp.DrawLine(objPageTmp.Margins.Left, ccb, objPageTmp.Width - Me.m_singPseudoRightMargin, ccb)
                objPageTmp.TextAlignment = TextAlignment.Right
                ' Without a section, the text only gives the page total carried to the general
                ' summary.
                Me.DrawCashColumnTotalText(Me.Document.Pages(p), Nothing, False)
            Next

        End If

        Call Me.GeneralSummary()

    End Sub

    ''' <summary>
    ''' Writes two right-aligned lines above the footer, ending 0.1 before the first cash column: a
    ''' bold total line and a regular carry-forward line.
    ''' </summary>
    Private Sub DrawCashColumnTotalText(ByVal pageToDrawOn As DataDynamics.ActiveReports.Document.Page, ByVal objSectTmp As CashColumnSectionInfo, ByVal bIsCollectionPage As Boolean, Optional ByVal bIsSectSummary As Boolean = False)
        Dim ccb As Single
        Dim strTitleStart As String
        Dim strTitleEnd As String

        'Draw the top text
        If Not Me.m_printStyleSheet.StartSectionOnNewPage Then
            strTitleStart = "Total for page <Currency Symbol>"
            strTitleEnd = "To be carried forward to General Summary (page <General Summary Page #>)  "
        Else
            If Not bIsCollectionPage Then
                strTitleStart = "Total for page <Currency Symbol>"
                strTitleEnd = "To be carried forward to Section <Number> collection (page <Summary Page #>)  "
            ElseIf bIsSectSummary Then
                strTitleStart = "Total for page <Currency Symbol>"
                strTitleEnd = "To be carried forward to Section <Number> collection (page <Summary Page #>)  "
            Else
                strTitleStart = "Total for Section <Number> <Currency Symbol>"
                strTitleEnd = "To be carried forward to General Summary (page <General Summary Page #>)  "
            End If
        End If

        strTitleStart = strTitleStart.Replace("<Currency Symbol>", Me.m_printStyleSheet.CurrencySymbol)

        If objSectTmp IsNot Nothing Then
            strTitleStart = strTitleStart.Replace("<Number>", objSectTmp.SectionNumber)
            strTitleEnd = strTitleEnd.Replace("<Number>", objSectTmp.SectionNumber)
            ' When no collection page is shown, the target is one page earlier, the section's own
            ' last page. For example, collection page 8 becomes 7.
            If Me.m_printStyleSheet.DisplaySectionCollection Then
                strTitleEnd = strTitleEnd.Replace("<Summary Page #>", CStr(objSectTmp.PageOfSectionCollection))
            Else
                strTitleEnd = strTitleEnd.Replace("<Summary Page #>", CStr(objSectTmp.PageOfSectionCollection - 1))
            End If

        End If
        ' Uses the page recorded by the summary footer's AfterPrint, which is the page the summary
        ' ended on.
        strTitleEnd = strTitleEnd.Replace("<General Summary Page #>", CStr(Me.m_intPageOfGeneralSummary + Me.m_intPageOffset))

        With pageToDrawOn
            .Font = Me.CashColumnFont(8, FontStyle.Bold)
            .TextAlignment = TextAlignment.Right
            ccb = .Height - (.Margins.Bottom + Me.PageFooter.Height)
            .DrawText(strTitleStart, 0, ccb + 0.05, .Width - (Me.m_singPseudoRightMargin + (Me.m_printStyleSheet.CashColumnWidth * 0.39) + 0.1), 1)
            .Font = Me.CashColumnFont(8, FontStyle.Regular)
            .DrawText(strTitleEnd, 0, ccb + 0.25, .Width - (Me.m_singPseudoRightMargin + (Me.m_printStyleSheet.CashColumnWidth * 0.39) + 0.1), 1)
        End With
    End Sub

    ''' <summary>
    ''' Decides how many summary pages the entries need, then draws them onto the pages that end at
    ''' m_intPageOfGeneralSummary.
    ''' </summary>
    Private Sub GeneralSummary()
        'Calcuate how many pages the CCList will take up
        Dim intHowManyPages As Integer
        ' With signatures, up to 22 entries fit on one page; above that the count is divided by 18
        ' and rounded up. For example, 40 entries give 2 remainder 4, so 3 pages. Without
        ' signatures the limits are 25 and 20.
        If Me.m_printStyleSheet.DisplaySignaturesOnFinalSummary Then
            Me.m_intCCDevisor = 18 'An absolute maximum of 19 but must be a scandalous sized document
            If Me.m_listCashColumnSections.Count > 22 Then
                intHowManyPages = Me.m_listCashColumnSections.Count \ Me.m_intCCDevisor
                If Me.m_listCashColumnSections.Count Mod Me.m_intCCDevisor <> 0 Then intHowManyPages += 1
            Else
                intHowManyPages = 1
            End If
        Else
            Me.m_intCCDevisor = 20
            If Me.m_listCashColumnSections.Count > 25 Then
                intHowManyPages = Me.m_listCashColumnSections.Count \ Me.m_intCCDevisor
                If Me.m_listCashColumnSections.Count Mod Me.m_intCCDevisor <> 0 Then intHowManyPages += 1
            Else
                intHowManyPages = 1
            End If
        End If

        Dim listSections As New List(Of CashColumnSectionInfo)
        listSections.AddRange(Me.m_listCashColumnSections.Values)
        ' Sorts by the ordering CashColumnSectionInfo defines, so the pages are filled in that
        ' order.
        listSections.Sort() 'the right order now
        ' A single page uses the last summary page, which is index m_intPageOfGeneralSummary - 1.
        If intHowManyPages = 1 Then
            'Draw the single summary page
            Me.DrawGeneralSummaryPage(Me.Document.Pages(Me.m_intPageOfGeneralSummary - 1))
        Else
            'Draw continued pages
            Dim intCurrentPage As Integer = Me.m_intPageOfGeneralSummary - intHowManyPages

            ' Earlier pages start at index m_intPageOfGeneralSummary - pages and take
            ' m_intCCDevisor entries each, removed from the front. The call after the loop puts
            ' the remainder on the last page, which also gets the signature block.
            For x As Integer = 1 To (intHowManyPages - 1)
                Me.DrawContinuingSummaryPage(Me.Document.Pages(intCurrentPage), listSections.GetRange(0, Me.m_intCCDevisor), x, intHowManyPages, (x = 1))
                intCurrentPage += 1
                listSections.RemoveRange(0, Me.m_intCCDevisor)
            Next

            'draw last page
            Me.DrawContinuingSummaryPage(Me.Document.Pages(Me.m_intPageOfGeneralSummary - 1), listSections, intHowManyPages, intHowManyPages, False, True)
        End If
    End Sub

    ''' <summary>
    ''' Lays rows out from the footer upward: signatures or blank space, the total line, the section
    ''' rows, padding rows, the carried-forward row, and then the heading with page x of y.
    ''' </summary>
    Private Sub DrawContinuingSummaryPage(ByVal pageToDrawOn As DataDynamics.ActiveReports.Document.Page, ByVal listSections As List(Of CashColumnSectionInfo), ByVal intCurrentPage As Integer, ByVal intTotalPages As Integer, Optional ByVal boolIsFirstPage As Boolean = False, Optional ByVal boolIsLastPage As Boolean = False)
        Dim ccb As Single
        Dim ccx As Single
        Dim ccy As Single
        Dim ccw As Single
        Dim cch As Single
        Dim strcc As String
        Dim sectText As String
        Dim objSectTmp As CashColumnSectionInfo
        Dim objSectTmp2 As CashColumnSectionInfo
        Dim x As Integer

        With pageToDrawOn
            .TextAlignment = TextAlignment.Right

            'First Line (Occurs before each summary page in set order)

            ccx = (.Width - (Me.m_singPseudoRightMargin + 2.34))
            .Font = Me.CashColumnFont(8, FontStyle.Regular)

            'Draw the signature area on the last page
            ccb = .Height - (.Margins.Bottom + Me.PageFooter.Height)
            ' Only the last page draws the Date, For and on behalf of, and Signed lines.
            If boolIsLastPage Then
                .DrawLine(ccx, ccb, .Width - (Me.m_singPseudoRightMargin), ccb) 'Ban at page bottom
                .DrawText("Date", .Margins.Left, ccb - 0.15, .Width - (.Margins.Left + (Me.m_singPseudoRightMargin) + 2.45), 0.25)
                ccb -= 0.35
                .DrawLine(ccx, ccb, .Width - (Me.m_singPseudoRightMargin), ccb)
                .DrawText("For and on behalf of", .Margins.Left, ccb - 0.15, .Width - (.Margins.Left + (Me.m_singPseudoRightMargin) + 2.45), 0.25)
                ccb -= 0.35
                .DrawLine(ccx, ccb, .Width - (Me.m_singPseudoRightMargin), ccb)
                .DrawText("Signed", .Margins.Left, ccb - 0.15, .Width - (.Margins.Left + (Me.m_singPseudoRightMargin) + 2.45), 0.25)
            Else
                ' Other pages skip the same 0.70 of space, so every page's table lines up at the
                ' same height.
                ccb -= 0.35
                ccb -= 0.35
            End If

            'Second Line
            ccy = ccb - 0.75
            ' The total line sits 0.75 above the top signature line.
            .DrawLine(.Margins.Left, ccy, .Width - (Me.m_singPseudoRightMargin), ccy)
            .Font = Me.CashColumnFont(8, FontStyle.Bold)

            If boolIsLastPage Then
                .DrawText("Total carried to Tender Summary  " & Me.m_printStyleSheet.CurrencySymbol, 0, ccy - 0.18, .Width - (Me.m_singPseudoRightMargin + (Me.m_printStyleSheet.CashColumnWidth * 0.39) + 0.1), 0.25)
            Else
                .DrawText("Total carried to next page  " & Me.m_printStyleSheet.CurrencySymbol, 0, ccy - 0.18, .Width - (Me.m_singPseudoRightMargin + (Me.m_printStyleSheet.CashColumnWidth * 0.39) + 0.1), 0.25)
            End If

            'Third Line
            .Font = Me.CashColumnFont(8, FontStyle.Regular)
            ccb = ccy - 0.25
            .DrawLine(.Margins.Left, ccb, .Width - (Me.m_singPseudoRightMargin), ccb)

            'lines for Section <Number> (page <Second Summary Page #>) <Currency Symbol> or General Summary (page <General Summary Page #>) <Currency Symbol>
            'Other Lines for sections
            ccb -= 0.25
            .DrawLine(.Margins.Left, ccb, .Width - (Me.m_singPseudoRightMargin), ccb)
            ccb -= 0.25
            .DrawLine(.Margins.Left, ccb, .Width - (Me.m_singPseudoRightMargin), ccb)


            ' Reversing the sort means the last entry is drawn lowest, so reading down the page
            ' follows the sorted order.
            listSections.Sort()
            listSections.Reverse()
            If Me.m_printStyleSheet.StartSectionOnNewPage Then
                For Each objSectTmp In listSections
                    sectText = objSectTmp.SectionTitle
                    ' Titles longer than 65 characters are cut to 65 and followed by "...".
                    If sectText.Length > 65 Then
                        sectText = sectText.Substring(0, 65) & "..."
                    End If
                    .DrawText(sectText & " (page " & CStr(objSectTmp.FirstPage + Me.m_intPageOffset) & ") ", 0, ccb - 0.18, .Width - (Me.m_singPseudoRightMargin + (Me.m_printStyleSheet.CashColumnWidth * 0.39) + 0.1), 0.25)
                    ccb -= 0.25
                    .DrawLine(.Margins.Left, ccb, .Width - (Me.m_singPseudoRightMargin), ccb)
                Next
            Else
                For Each objSectTmp2 In listSections
                    .DrawText("Page " & CStr(objSectTmp2.FirstPage + Me.m_intPageOffset), 0, ccb - 0.18, .Width - (Me.m_singPseudoRightMargin + (Me.m_printStyleSheet.CashColumnWidth * 0.39) + 0.1), 0.25)
                    ccb -= 0.25
                    .DrawLine(.Margins.Left, ccb, .Width - (Me.m_singPseudoRightMargin), ccb)
                Next
            End If

            ' Pads with empty rows up to m_intCCDevisor, so a short final page keeps the same
            ' table height.
            If listSections.Count < Me.m_intCCDevisor Then
                For x = listSections.Count To Me.m_intCCDevisor - 1
                    ccb -= 0.25
                    .DrawLine(.Margins.Left, ccb, .Width - (Me.m_singPseudoRightMargin), ccb)
                Next
            End If

            'total carried from previous page  //If collection then na
            ccb -= 0.25
            .DrawLine(.Margins.Left, ccb, .Width - (Me.m_singPseudoRightMargin), ccb)
            ' Only continuation pages show the carried-forward text; the row is ruled on the first
            ' page too.
            If Not boolIsFirstPage Then .DrawText("Total carried forward from previous page  ", 0, ccb - 0.18, .Width - (Me.m_singPseudoRightMargin + (Me.m_printStyleSheet.CashColumnWidth * 0.39) + 0.1), 0.25)

            'General Summary (page <number of current summary page>, of <total number of summary pages>)
            ccb -= 0.25
            .DrawLine(.Margins.Left, ccb, .Width - (Me.m_singPseudoRightMargin), ccb)
            .Font = Me.CashColumnFont(8, FontStyle.Bold)
            .DrawText("General Summary (page " & CStr(intCurrentPage) & " of " & CStr(intTotalPages) & ") ", 0, ccb - 0.18, .Width - (Me.m_singPseudoRightMargin + (Me.m_printStyleSheet.CashColumnWidth * 0.39) + 0.1), 0.25)

            ccx = .Width - (Me.m_singPseudoRightMargin + (Me.m_printStyleSheet.CashColumnWidth * 0.39)) + 0.05
            cch = ((Me.m_printStyleSheet.CashColumnWidth * 0.39) - 0.05)
            ccw = 1
            .TextAlignment = TextAlignment.Center
            ' The column title sits in the single cash-column cell beside the heading row.
            .DrawText(Me.m_printStyleSheet.GetCashColumnTitle(Me.m_printStyleSheet.CashColumnTotal - 1), ccx, ccb - 0.18, cch, ccw)

            'Same Total lines
            ccb -= 0.25
            ' The two vertical rules frame the money column from the heading down to the total
            ' line.
            .DrawLine(.Width - Me.m_singPseudoRightMargin, ccb, .Width - Me.m_singPseudoRightMargin, ccy)
            .DrawLine(.Width - (Me.m_singPseudoRightMargin + (Me.m_printStyleSheet.CashColumnWidth * 0.39)), ccb, .Width - (Me.m_singPseudoRightMargin + (Me.m_printStyleSheet.CashColumnWidth * 0.39)), ccy)
            .TextAlignment = TextAlignment.Right

            strcc = ""
            ' The title is drawn two points larger than the current font, from the style sheet's
            ' Title style option, near the top of the page.
            .Font = Me.CashColumnFont(.Font.Size + 2, FontStyle.Bold)
            strcc = Me.m_printStyleSheet.GetSelectedStyle("Title").GetExtraOption("TitleText")
            .DrawText(strcc, .Margins.Left, .Margins.Top + Me.PageHeader.Height + 0.15, .Width - (.Margins.Left + (Me.m_singPseudoRightMargin)), 1)

        End With
    End Sub

    ''' <summary>
    ''' Same layout as the last continued page, but it lists every entry, has no padding rows or
    ''' page count, and always shows signatures.
    ''' </summary>
    Private Sub DrawGeneralSummaryPage(ByVal pageToDrawOn As DataDynamics.ActiveReports.Document.Page)
        Dim ccb As Single
        Dim ccx As Single
        Dim ccy As Single
        Dim ccw As Single
        Dim cch As Single
        Dim strcc As String
        Dim sectText As String
        Dim objSectTmp As CashColumnSectionInfo
        Dim objSectTmp2 As CashColumnSectionInfo

        With pageToDrawOn
            .TextAlignment = TextAlignment.Right

            'First Line
            ccx = (.Width - (Me.m_singPseudoRightMargin + 2.34))
            .Font = Me.CashColumnFont(8, FontStyle.Regular)
            ccb = .Height - (.Margins.Bottom + Me.PageFooter.Height)
            .DrawLine(ccx, ccb, .Width - (Me.m_singPseudoRightMargin), ccb) 'Ban at page bottom
            .DrawText("Date", .Margins.Left, ccb - 0.15, .Width - (.Margins.Left + (Me.m_singPseudoRightMargin) + 2.45), 0.25)
            ccb -= 0.35
            .DrawLine(ccx, ccb, .Width - (Me.m_singPseudoRightMargin), ccb)
            .DrawText("For and on behalf of", .Margins.Left, ccb - 0.15, .Width - (.Margins.Left + (Me.m_singPseudoRightMargin) + 2.45), 0.25)
            ccb -= 0.35
            .DrawLine(ccx, ccb, .Width - (Me.m_singPseudoRightMargin), ccb)
            .DrawText("Signed", .Margins.Left, ccb - 0.15, .Width - (.Margins.Left + (Me.m_singPseudoRightMargin) + 2.45), 0.25)

            'Second Line
            ccy = ccb - 0.75
            .DrawLine(.Margins.Left, ccy, .Width - (Me.m_singPseudoRightMargin), ccy)
            .Font = Me.CashColumnFont(8, FontStyle.Bold)
            .DrawText("Total carried to Tender Summary  " & Me.m_printStyleSheet.CurrencySymbol, 0, ccy - 0.18, .Width - (Me.m_singPseudoRightMargin + (Me.m_printStyleSheet.CashColumnWidth * 0.39) + 0.1), 0.25)

            'Third Line
            .Font = Me.CashColumnFont(8, FontStyle.Regular)
            ccb = ccy - 0.25
            .DrawLine(.Margins.Left, ccb, .Width - (Me.m_singPseudoRightMargin), ccb)

            'lines for Section <Number> (page <Second Summary Page #>) <Currency Symbol> or General Summary (page <General Summary Page #>) <Currency Symbol>
            'Other Lines for sections
            ccb -= 0.25
            .DrawLine(.Margins.Left, ccb, .Width - (Me.m_singPseudoRightMargin), ccb)
            ccb -= 0.25
            .DrawLine(.Margins.Left, ccb, .Width - (Me.m_singPseudoRightMargin), ccb)

            Dim listSections As New List(Of CashColumnSectionInfo)
            listSections.AddRange(Me.m_listCashColumnSections.Values)
            listSections.Sort()
            listSections.Reverse()
            If Me.m_printStyleSheet.StartSectionOnNewPage Then
                For Each objSectTmp In listSections
                    sectText = objSectTmp.SectionTitle
                    If sectText.Length > 65 Then
                        sectText = sectText.Substring(0, 65) & "..."
                    End If
                    .DrawText(sectText & " (page " & CStr(objSectTmp.FirstPage + Me.m_intPageOffset) & ") ", 0, ccb - 0.18, .Width - (Me.m_singPseudoRightMargin + (Me.m_printStyleSheet.CashColumnWidth * 0.39) + 0.1), 0.25)
                    ccb -= 0.25
                    .DrawLine(.Margins.Left, ccb, .Width - (Me.m_singPseudoRightMargin), ccb)
                Next
            Else
                For Each objSectTmp2 In listSections
                    .DrawText("Page " & CStr(objSectTmp2.FirstPage + Me.m_intPageOffset), 0, ccb - 0.18, .Width - (Me.m_singPseudoRightMargin + (Me.m_printStyleSheet.CashColumnWidth * 0.39) + 0.1), 0.25)
                    ccb -= 0.25
                    .DrawLine(.Margins.Left, ccb, .Width - (Me.m_singPseudoRightMargin), ccb)
                Next
            End If

            'total carried from previous page  //If collection then na
            ccb -= 0.25
            .DrawLine(.Margins.Left, ccb, .Width - (Me.m_singPseudoRightMargin), ccb)

            'General Summary (page <number of current summary page>, of <total number of summary pages>)
            ccb -= 0.25
            .DrawLine(.Margins.Left, ccb, .Width - (Me.m_singPseudoRightMargin), ccb)
            .Font = Me.CashColumnFont(8, FontStyle.Bold)
            .DrawText("General Summary", 0, ccb - 0.18, .Width - (Me.m_singPseudoRightMargin + (Me.m_printStyleSheet.CashColumnWidth * 0.39) + 0.1), 0.25)

            ccx = .Width - (Me.m_singPseudoRightMargin + (Me.m_printStyleSheet.CashColumnWidth * 0.39)) + 0.05
            cch = ((Me.m_printStyleSheet.CashColumnWidth * 0.39) - 0.05)
            ccw = 1
            .TextAlignment = TextAlignment.Center
            .DrawText(Me.m_printStyleSheet.GetCashColumnTitle(Me.m_printStyleSheet.CashColumnTotal - 1), ccx, ccb - 0.18, cch, ccw)

            'Same Total lines
            ccb -= 0.25
            .DrawLine(.Width - Me.m_singPseudoRightMargin, ccb, .Width - Me.m_singPseudoRightMargin, ccy)
            .DrawLine(.Width - (Me.m_singPseudoRightMargin + (Me.m_printStyleSheet.CashColumnWidth * 0.39)), ccb, .Width - (Me.m_singPseudoRightMargin + (Me.m_printStyleSheet.CashColumnWidth * 0.39)), ccy)
            .TextAlignment = TextAlignment.Right

            strcc = ""
            .Font = Me.CashColumnFont(.Font.Size + 2, FontStyle.Bold)
            strcc = Me.m_printStyleSheet.GetSelectedStyle("Title").GetExtraOption("TitleText")
            .DrawText(strcc, .Margins.Left, .Margins.Top + Me.PageHeader.Height + 0.15, .Width - (.Margins.Left + (Me.m_singPseudoRightMargin)), 1)
        End With

    End Sub

    ''' <summary>
    ''' Keeps the cash-column font family and lets each caller choose the size and style. Without a
    ''' style it uses the system default family.
    ''' </summary>
    Private Function CashColumnFont(ByVal sngSize As Single, ByVal fsStyle As FontStyle) As Font
        If Me.m_cashColmStyle Is Nothing Then Return New Font(SystemFonts.DefaultFont.FontFamily, sngSize, fsStyle)
        Return New Font(Me.m_cashColmStyle.FontFamily, sngSize, fsStyle)
    End Function

    ''' <summary>
    ''' For example, a summary from page 11 to 12 gives length 1 and leaves
    ''' m_intPageOfGeneralSummary at 12.
    ''' </summary>
    Private Sub gfSectionBasedGeneralSummary_AfterPrint(ByVal sender As Object, ByVal e As EventArgs) Handles gfSectionBasedGeneralSummary.AfterPrint
        Me.m_intLengthOfGenSummary = Me.m_intPageNumber - Me.m_intPageOfGeneralSummary
        Me.m_intPageOfGeneralSummary = Me.m_intPageNumber
    End Sub

    ''' <summary>
    ''' In flowing mode this drops the entry PageFooter_Format added for the summary's own first
    ''' page, so the summary does not list itself.
    ''' </summary>
    Private Sub gfSectionBasedGeneralSummary_BeforePrint(ByVal sender As Object, ByVal e As EventArgs) Handles gfSectionBasedGeneralSummary.BeforePrint
        Me.m_boolStartCountingPages = False
        If (Me.m_printStyleSheet.CashColumnTotal > 0 And Not Me.m_printStyleSheet.StartSectionOnNewPage) Then
            Me.m_listCashColumnSections.Remove(CStr(Me.m_intPageNumber))
        End If
        Me.m_intPageOfGeneralSummary = Me.m_intPageNumber
    End Sub

    ''' <summary>
    ''' The summary sub-report receives the live dictionary as it stands when this band is
    ''' formatted.
    ''' </summary>
    Private Sub gfSectionBasedGeneralSummary_Format(ByVal sender As Object, ByVal e As EventArgs) Handles gfSectionBasedGeneralSummary.Format
        'draw the grand total on the general summary page
        If Me.m_printStyleSheet.CashColumnTotal > 0 Then
            Me.srGeneralSummary.Report = New arSummaryCollections(Me.m_printStyleSheet, Me.m_listCashColumnSections)
            Me.gfSectionBasedGeneralSummary.Visible = True
        Else
            Me.srGeneralSummary.Visible = False
            Me.gfSectionBasedGeneralSummary.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Pages after the TOC always show headers and footers.
    ''' </summary>
    Private Sub ghTOC_AfterPrint(ByVal sender As Object, ByVal e As EventArgs) Handles ghTOC.AfterPrint
        'This event occurs at the end of the TOC
        Me.m_boolHideHFonThisPage = False
    End Sub

#End Region

#Region " ActiveReports Designer generated code "

    Public Sub InitializeReport()
        ' Loads the band layout from the embedded resource, then binds sections by name and
        ' controls by their position in each section.
        Me.LoadLayout(Me.GetType, "BrasaRa.arPrelims.rpx")

        Me.PageHeader = CType(Me.Sections("PageHeader"), DataDynamics.ActiveReports.PageHeader)
        Me.ghTitle = CType(Me.Sections("ghTitle"), DataDynamics.ActiveReports.GroupHeader)
        Me.ghTOC = CType(Me.Sections("ghTOC"), DataDynamics.ActiveReports.GroupHeader)
        Me.ghSectionCollections = CType(Me.Sections("ghSectionCollections"), DataDynamics.ActiveReports.GroupHeader)
        Me.Detail = CType(Me.Sections("Detail"), DataDynamics.ActiveReports.Detail)
        Me.gfSectionCollections = CType(Me.Sections("gfSectionCollections"), DataDynamics.ActiveReports.GroupFooter)
        Me.gfSectionBasedGeneralSummary = CType(Me.Sections("gfSectionBasedGeneralSummary"), DataDynamics.ActiveReports.GroupFooter)
        Me.gfTitle = CType(Me.Sections("gfTitle"), DataDynamics.ActiveReports.GroupFooter)
        Me.PageFooter = CType(Me.Sections("PageFooter"), DataDynamics.ActiveReports.PageFooter)
        ' Control indices follow the order in the layout resource, so reordering controls there
        ' changes which field each name refers to.
        Me.rtfHeaderLeft = CType(Me.PageHeader.Controls(0), DataDynamics.ActiveReports.RichTextBox)
        Me.rtfHeaderCentre = CType(Me.PageHeader.Controls(1), DataDynamics.ActiveReports.RichTextBox)
        Me.tbTotalPages = CType(Me.PageHeader.Controls(2), DataDynamics.ActiveReports.TextBox)
        Me.rtfHeaderRight = CType(Me.PageHeader.Controls(3), DataDynamics.ActiveReports.RichTextBox)
        Me.lnHeadLine = CType(Me.PageHeader.Controls(4), DataDynamics.ActiveReports.Line)
        Me.srTitlePage = CType(Me.ghTitle.Controls(0), DataDynamics.ActiveReports.SubReport)
        Me.srTOC = CType(Me.ghTOC.Controls(0), DataDynamics.ActiveReports.SubReport)
        Me.srSections = CType(Me.Detail.Controls(0), DataDynamics.ActiveReports.SubReport)
        Me.srGeneralSummary = CType(Me.gfSectionBasedGeneralSummary.Controls(0), DataDynamics.ActiveReports.SubReport)
        Me.rtfFooterLeft = CType(Me.PageFooter.Controls(0), DataDynamics.ActiveReports.RichTextBox)
        Me.rtfFooterCentre = CType(Me.PageFooter.Controls(1), DataDynamics.ActiveReports.RichTextBox)
        Me.tbTotalPages2 = CType(Me.PageFooter.Controls(2), DataDynamics.ActiveReports.TextBox)
        Me.rtfFooterRight = CType(Me.PageFooter.Controls(3), DataDynamics.ActiveReports.RichTextBox)
        Me.lnFooterLine = CType(Me.PageFooter.Controls(4), DataDynamics.ActiveReports.Line)
    End Sub
    ''' <summary>
    ''' Sections are declared WithEvents so that the Handles clauses above can attach to their
    ''' events.
    ''' </summary>
    Private WithEvents PageHeader As DataDynamics.ActiveReports.PageHeader
    Private WithEvents ghTitle As DataDynamics.ActiveReports.GroupHeader
    Private WithEvents ghTOC As DataDynamics.ActiveReports.GroupHeader
    Private WithEvents ghSectionCollections As DataDynamics.ActiveReports.GroupHeader
    Private WithEvents Detail As DataDynamics.ActiveReports.Detail
    Private WithEvents gfSectionCollections As DataDynamics.ActiveReports.GroupFooter
    Private WithEvents gfSectionBasedGeneralSummary As DataDynamics.ActiveReports.GroupFooter
    Private WithEvents gfTitle As DataDynamics.ActiveReports.GroupFooter
    Private WithEvents PageFooter As DataDynamics.ActiveReports.PageFooter
    Private rtfHeaderLeft As DataDynamics.ActiveReports.RichTextBox
    Private rtfHeaderCentre As DataDynamics.ActiveReports.RichTextBox
    Private tbTotalPages As DataDynamics.ActiveReports.TextBox
    Private rtfHeaderRight As DataDynamics.ActiveReports.RichTextBox
    Private lnHeadLine As DataDynamics.ActiveReports.Line
    Private srTitlePage As DataDynamics.ActiveReports.SubReport
    Private srTOC As DataDynamics.ActiveReports.SubReport
    Private srSections As DataDynamics.ActiveReports.SubReport
    Private srGeneralSummary As DataDynamics.ActiveReports.SubReport
    Private rtfFooterLeft As DataDynamics.ActiveReports.RichTextBox
    Private rtfFooterCentre As DataDynamics.ActiveReports.RichTextBox
    Private tbTotalPages2 As DataDynamics.ActiveReports.TextBox
    Private rtfFooterRight As DataDynamics.ActiveReports.RichTextBox
    Private lnFooterLine As DataDynamics.ActiveReports.Line
#End Region

End Class
