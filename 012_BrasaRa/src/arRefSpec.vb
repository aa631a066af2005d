' Builds a printable reference specification with ActiveReports: an optional title page, an
' optional table of contents, then one section subreport per list entry, framed by rich-text page
' headers and footers. The constructor reads the print stylesheet to set margins, control widths,
' visibility and the header/footer templates, which already have DATE and TITLE filled in. During
' the run, the Format events fill in PAGENO and the BeforePrint events fill in PAGETOTAL.
' Detail_Format and Detail_BeforePrint record the page where each section starts, and ReportEnd
' rebuilds the TOC from those pages and splices it over the placeholder TOC pages. The shared flag
' m_boolHideHFonThisPage decides whether the current page's headers and footers are shown.
Imports DataDynamics.ActiveReports
Imports DataDynamics.ActiveReports.Document
Public Class arRefSpec
    Inherits DataDynamics.ActiveReports.ActiveReport

    Dim m_xslDoc As Xml.Xsl.XslCompiledTransform
    ''' <summary>
    ''' Sections in print order; Detail_Format walks it through m_intCurrent instead of reading
    ''' values from the data source.
    ''' </summary>
    Dim m_listSections As List(Of SchedData.clsRefSpecSectionLite)
    Dim m_intCurrent As Integer = 0
    Dim m_printStyleSheet As SchedData.clsPrintStyleSheet
    Dim repSection As arRefSpecSection
    ''' <summary>
    ''' Passed, as it stands, to the title page and TOC reports rebuilt in ReportEnd.
    ''' </summary>
    Dim m_xmlHeadersFootersRTFOutDoc As New System.Xml.XmlDocument()
    ''' <summary>
    ''' The six header/footer templates after CheckHeaderFooter has replaced DATE and TITLE; PAGENO
    ''' and PAGETOTAL are still left in them for the page events to fill.
    ''' </summary>
    Dim m_strRTFHeaderLeft As String
    Dim m_strRTFHeaderCentre As String
    Dim m_strRTFHeaderRight As String
    Dim m_strRTFFooterLeft As String
    Dim m_strRTFFooterCentre As String
    Dim m_strRTFFooterRight As String
    ''' <summary>
    ''' Number of title pages, and so the page index where the TOC begins; ghTitle_Format sets it
    ''' and ReportEnd may set it again.
    ''' </summary>
    Dim m_intTocStart As Integer = 0
    Dim m_intTocEnd As Integer = 0
    ''' <summary>
    ''' Entries have the form "key||title||page", e.g. "A1||Scope||5". At first this holds
    ''' placeholders ending in 0 for the initial TOC; later it holds the real pages.
    ''' </summary>
    Dim m_listSectionPages As List(Of String)
    ''' <summary>
    ''' Entries formatted but not yet printed, "key||title||" without a page; Detail_BeforePrint
    ''' appends the page in FIFO order.
    ''' </summary>
    Dim m_quePendingSectionPages As Queue(Of String)
    ''' <summary>
    ''' Incremented once per page in PageHeader_Format, including pages whose headers are hidden.
    ''' </summary>
    Dim m_intPageNumber As Integer = 0
    ''' <summary>
    ''' PageNumberOffset minus one, added to every printed page number, so an offset of 1 prints
    ''' page 3 as 3 and an offset of 10 prints it as 12.
    ''' </summary>
    Dim m_intPageOffset As Integer
    ''' <summary>
    ''' True while the current page should show no header or footer text; the constructor sets it
    ''' for the first page and the group and detail events change it.
    ''' </summary>
    Dim m_boolHideHFonThisPage As Boolean = False
    ''' <summary>
    ''' Right margin from the stylesheet before the thumb tab adjustment, so the title page can
    ''' still use the full margin.
    ''' </summary>
    Dim m_singPseudoRightMargin As Single

    ''' <summary>
    ''' Order matters here: the layout loads first, margins must be set before SetControlsSize reads
    ''' them, and the placeholder TOC is built from the list before that list is replaced.
    ''' </summary>
    Public Sub New( _
     ByRef lstSect As List(Of SchedData.clsRefSpecSectionLite), _
     ByRef xslDoc As Xml.Xsl.XslCompiledTransform, _
     ByRef sStyleSheet As SchedData.clsPrintStyleSheet)

        MyBase.New()
        InitializeReport()
        ' Stylesheet offset 1 gives 0 here, so printed numbers equal the physical page count.
        m_intPageOffset = sStyleSheet.PageNumberOffset - 1
        m_xslDoc = xslDoc
        m_listSections = lstSect
        m_printStyleSheet = sStyleSheet
        ' One data source row per section drives one Detail pass each.
        Me.DataSource = New DataDynamics.ActiveReports.DataSources.ListDataSource(lstSect)

        Me.SetMargins()
        Me.SetControlsSize()

        If sStyleSheet.StartSectionOnNewPage Then
            Detail.NewPage = DataDynamics.ActiveReports.NewPage.Before
        Else
            Detail.NewPage = DataDynamics.ActiveReports.NewPage.None
        End If

        Me.ghTitle.Visible = False
        ' Only none, onAll and onFirst are matched; any other value keeps the title hidden as set
        ' just above.
        Select Case sStyleSheet.DisplayTitlePage
            Case SchedData.PrintTitlePageEnum.none
                Me.ghTitle.Visible = False
            Case SchedData.PrintTitlePageEnum.onAll
                Me.ghTitle.Visible = True
            Case SchedData.PrintTitlePageEnum.onFirst
                Me.ghTitle.Visible = True
        End Select

        Me.m_listSectionPages = New List(Of String)
        Me.m_quePendingSectionPages = New Queue(Of String)
        ' Placeholder entries with page 0 let the first TOC lay out the right number of lines
        ' before real page numbers exist.
        For Each sect As SchedData.clsRefSpecSectionLite In lstSect
            Me.m_listSectionPages.Add(sect.SectionKey + "||" + sect.SectionTitle + "||0")
        Next

        'only add TOC control is necessary
        If Me.m_printStyleSheet.DisplayTOC Then
            ' Instantiate the TOC subreport with it's datasource
            Me.srTOC.Report = New arTOC(Me.m_listSectionPages, xslDoc, sStyleSheet, Nothing, 0, 0)
            m_intTocEnd = Document.Pages.Count
        Else
            Me.ghTOC.Visible = False
        End If

        If Me.m_printStyleSheet.DisplayHFLine Then
            Me.lnHeadLine.Visible = True
            Me.lnFooterLine.Visible = True
        Else
            Me.lnHeadLine.Visible = False
            Me.lnFooterLine.Visible = False
        End If

        SetHeadersFooters()

        ' A new list replaces the placeholder one, which the TOC subreport keeps.
        ' Detail_BeforePrint fills this new list with the real page numbers.
        Me.m_listSectionPages = New List(Of String)
        ' Decides the first page only: a visible title page follows its own header/footer setting,
        ' otherwise a visible TOC decides; with neither, text shows.
        Me.m_boolHideHFonThisPage = False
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

    Private WithEvents PageHeader As DataDynamics.ActiveReports.PageHeader
    Private WithEvents ghTitle As DataDynamics.ActiveReports.GroupHeader
    Private WithEvents ghTOC As DataDynamics.ActiveReports.GroupHeader
    Private WithEvents Detail As DataDynamics.ActiveReports.Detail
    Private WithEvents GroupFooter2 As DataDynamics.ActiveReports.GroupFooter
    Private WithEvents GroupFooter1 As DataDynamics.ActiveReports.GroupFooter
    Private WithEvents PageFooter As DataDynamics.ActiveReports.PageFooter
    ''' <summary>
    ''' Loads the layout from the embedded resource and binds sections and controls by name and by
    ''' index, so the control order in the layout must match these indices.
    ''' </summary>
    Public Sub InitializeReport()
        Me.LoadLayout(Me.GetType, "BrasaRa.arRefSpec.rpx")
        Me.PageHeader = Me.Sections("PageHeader")
        Me.ghTitle = Me.Sections("ghTitle")
        Me.ghTOC = Me.Sections("ghTOC")
        Me.Detail = Me.Sections("Detail")
        Me.GroupFooter2 = Me.Sections("GroupFooter2")
        Me.GroupFooter1 = Me.Sections("GroupFooter1")
        Me.PageFooter = Me.Sections("PageFooter")
        Me.rtfHeaderLeft = Me.PageHeader.Controls(0)
        Me.rtfHeaderRight = Me.PageHeader.Controls(1)
        Me.rtfHeaderCentre = Me.PageHeader.Controls(2)
        Me.tbTotalPages = Me.PageHeader.Controls(3)
        Me.lnHeadLine = Me.PageHeader.Controls(4)
        Me.srTitlePage = Me.ghTitle.Controls(0)
        Me.srTOC = Me.ghTOC.Controls(0)
        Me.srSections = Me.Detail.Controls(0)
        Me.rtfFooterLeft = Me.PageFooter.Controls(0)
        Me.rtfFooterCentre = Me.PageFooter.Controls(1)
        Me.rtfFooterRight = Me.PageFooter.Controls(2)
        Me.tbTotalPages2 = Me.PageFooter.Controls(3)
        Me.lnFooterLine = Me.PageFooter.Controls(4)
    End Sub
    ''' <summary>
    ''' Each stylesheet margin is multiplied by 0.39, e.g. 2.5 becomes 0.975.
    ''' </summary>
    Private Sub SetMargins()
        With Me.PageSettings.Margins
            .Top = CSng(m_printStyleSheet.MarginTop * 0.39)
            .Bottom = CSng(m_printStyleSheet.MarginBottom * 0.39)
            .Left = CSng(m_printStyleSheet.MarginLeft * 0.39)
            .Right = CSng(m_printStyleSheet.MarginRight * 0.39)
            m_singPseudoRightMargin = .Right
            'Need to adjust right margin to leave room for thumb tabs
            If m_printStyleSheet.DisplayThumbTabs Then
                ' The original right margin is saved first; the page margin then shrinks to 0.078
                ' so the thumb tabs fit in the strip it frees.
                .Right = 0.078
            End If
        End With
    End Sub
    Private Sub SetControlsSize()
        With Me.PageSettings
            ' Usable width is paper width minus both margins minus a further 0.3, e.g. 8.5 - 0.975
            ' - 0.975 - 0.3 = 6.25.
            Me.PrintWidth = .PaperWidth - .Margins.Right - .Margins.Left - 0.3
            Me.srSections.Width = Me.PrintWidth - Me.srSections.Left
            ' The title page ignores the thumb tab margin and uses the saved right margin.
            Me.srTitlePage.Width = .PaperWidth - (m_singPseudoRightMargin + .Margins.Left)
            Me.lnHeadLine.Left = rtfHeaderLeft.Left
            Me.lnHeadLine.Width = Me.PrintWidth
            Me.lnFooterLine.Left = rtfFooterLeft.Left
            Me.lnFooterLine.Width = Me.PrintWidth

            ' Scratch box used only to turn each template's RTF into plain text; a template whose
            ' text is a single vbCr is treated as empty.
            Dim rtfTemp As New DataDynamics.ActiveReports.RichTextBox
            rtfTemp.RTF = m_printStyleSheet.HeaderLeft
            ' Only the right filled: it moves to the left position at full width. Only the centre
            ' filled: it takes the full width. Left filled with centre empty: left takes the full
            ' width, or half of it beside the right when the right is filled. Other combinations
            ' keep the layout's positions.
            If rtfTemp.Text = vbCr Then
                rtfTemp.RTF = m_printStyleSheet.HeaderCentre
                If rtfTemp.Text = vbCr Then
                    rtfTemp.RTF = m_printStyleSheet.HeaderRight
                    If rtfTemp.Text <> vbCr Then
                        Me.rtfHeaderRight.Left = Me.rtfHeaderLeft.Left
                        Me.rtfHeaderRight.Width = Me.PrintWidth
                        Me.rtfHeaderLeft.Visible = False
                        Me.rtfHeaderCentre.Visible = False
                    End If
                Else
                    rtfTemp.RTF = m_printStyleSheet.HeaderRight
                    If rtfTemp.Text = vbCr Then
                        Me.rtfHeaderCentre.Left = Me.rtfHeaderLeft.Left
                        Me.rtfHeaderCentre.Width = Me.PrintWidth
                        Me.rtfHeaderLeft.Visible = False
                        Me.rtfHeaderRight.Visible = False
                    End If
                End If
            Else
                rtfTemp.RTF = m_printStyleSheet.HeaderCentre
                If rtfTemp.Text = vbCr Then
                    rtfTemp.RTF = m_printStyleSheet.HeaderRight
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
            ' Same layout rules as the headers, applied to the three footer templates.
            rtfTemp.RTF = m_printStyleSheet.FooterLeft
            If rtfTemp.Text = vbCr Then
                rtfTemp.RTF = m_printStyleSheet.FooterCentre
                If rtfTemp.Text = vbCr Then
                    rtfTemp.RTF = m_printStyleSheet.FooterRight
                    If rtfTemp.Text <> vbCr Then
                        Me.rtfFooterRight.Left = Me.rtfFooterLeft.Left
                        Me.rtfFooterRight.Width = Me.PrintWidth
                        Me.rtfFooterLeft.Visible = False
                        Me.rtfFooterCentre.Visible = False
                    End If
                Else
                    rtfTemp.RTF = m_printStyleSheet.FooterRight
                    If rtfTemp.Text = vbCr Then
                        Me.rtfFooterCentre.Left = Me.rtfFooterLeft.Left
                        Me.rtfFooterCentre.Width = Me.PrintWidth
                        Me.rtfFooterLeft.Visible = False
                        Me.rtfFooterRight.Visible = False
                    End If
                End If
            Else
                rtfTemp.RTF = m_printStyleSheet.FooterCentre
                If rtfTemp.Text = vbCr Then
                    rtfTemp.RTF = m_printStyleSheet.FooterRight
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
        End With
    End Sub
    Private Sub SetHeadersFooters()
        m_strRTFHeaderLeft = CheckHeaderFooter(m_printStyleSheet.HeaderLeft)
        m_strRTFHeaderCentre = CheckHeaderFooter(m_printStyleSheet.HeaderCentre)
        m_strRTFHeaderRight = CheckHeaderFooter(m_printStyleSheet.HeaderRight)
        m_strRTFFooterLeft = CheckHeaderFooter(m_printStyleSheet.FooterLeft)
        m_strRTFFooterCentre = CheckHeaderFooter(m_printStyleSheet.FooterCentre)
        m_strRTFFooterRight = CheckHeaderFooter(m_printStyleSheet.FooterRight)
    End Sub
    ''' <summary>
    ''' Replaces every DATE with the fixed issue date, or with the current time when no issue date
    ''' is set, both in the stylesheet's date format, and every TITLE with the document title. Runs
    ''' once, so all pages share one date.
    ''' </summary>
    Private Function CheckHeaderFooter(ByVal strRTF As String) As String
        Dim strDate As String = ""
        If m_printStyleSheet.SpecifyIssueDate Then
            strDate = m_printStyleSheet.IssueDate.ToString(m_printStyleSheet.DateFormat)
        Else
            strDate = Now.ToString(m_printStyleSheet.DateFormat)
        End If
        strRTF = strRTF.Replace("DATE", strDate)

        strRTF = strRTF.Replace("TITLE", m_printStyleSheet.DocTitle)
        Return strRTF
    End Function

    Private rtfHeaderLeft As DataDynamics.ActiveReports.RichTextBox
    Private rtfHeaderRight As DataDynamics.ActiveReports.RichTextBox
    Private rtfHeaderCentre As DataDynamics.ActiveReports.RichTextBox
    Private tbTotalPages As DataDynamics.ActiveReports.TextBox
    Private lnHeadLine As DataDynamics.ActiveReports.Line
    Private srTitlePage As DataDynamics.ActiveReports.SubReport
    Private srTOC As DataDynamics.ActiveReports.SubReport
    Private srSections As DataDynamics.ActiveReports.SubReport

    ''' <summary>
    ''' Runs when the detail prints, after the page header has counted this page, so the oldest
    ''' queued section receives the page it actually starts on, e.g. page 5 with offset 0 gives
    ''' "A1||Scope||5".
    ''' </summary>
    Private Sub Detail_BeforePrint(ByVal sender As Object, ByVal e As System.EventArgs) Handles Detail.BeforePrint
        ' Section pages always show headers and footers, whatever the title or TOC settings were.
        Me.m_boolHideHFonThisPage = False

        If m_quePendingSectionPages.Count > 0 Then
            Me.m_listSectionPages.Add(Me.m_quePendingSectionPages.Dequeue() & CStr(Me.m_intPageNumber + m_intPageOffset))
        End If

    End Sub

    Private Sub Detail_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles Detail.Format
        Me.m_boolHideHFonThisPage = False
        ' Cancelling the report stops the run at the next section.
        If modProgress.ProgressCanceled Then
            Me.Cancel()
            Exit Sub
        End If
        ' Guards against formatting more details than there are sections.
        If Me.m_intCurrent < Me.m_listSections.Count Then
            Dim refSect As SchedData.clsRefSpecSectionLite = m_listSections(m_intCurrent)
            m_intCurrent += 1
            Me.Fields("Section").Value = refSect.SectionKey
            Me.Fields("Section Title").Value = refSect.SectionTitle
            ' The page is still unknown at format time, so the entry waits in the queue for
            ' Detail_BeforePrint.
            Me.m_quePendingSectionPages.Enqueue(refSect.SectionKey & "||" & refSect.SectionTitle & "||")
            Me.Detail.AddBookmark(refSect.SectionKey & " " & refSect.SectionTitle)

            refSect.SetStyleSheetElement(m_printStyleSheet.RetrieveStyleSheet.DocumentElement)
            modProgress.UpdateProgress("Processing section: " & refSect.SectionKey)
            ' A new section report each time, so no state carries over from the previous section.
            repSection = New arRefSpecSection(Me.m_xslDoc, Me.m_printStyleSheet)
            repSection.ReInitalise(refSect)
            Me.srSections.Report = repSection
        End If
    End Sub

    ''' <summary>
    ''' A second copy is run on its own only to count title pages; that count becomes the index
    ''' where the TOC starts, and the first copy is printed.
    ''' </summary>
    Private Sub ghTitle_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles ghTitle.Format
        Dim repTitlePage As New arTitlePage(m_xslDoc, m_printStyleSheet, Nothing, 0, 0)
        Dim repTitlePage2 As New arTitlePage(m_xslDoc, m_printStyleSheet, Nothing, 0, 0)
        repTitlePage2.Run()
        Me.m_intTocStart = repTitlePage2.Document.Pages.Count

        Me.srTitlePage.Report = repTitlePage

    End Sub
    ''' <summary>
    ''' Once the last title page is done, the flag switches to the TOC's setting for the pages that
    ''' follow.
    ''' </summary>
    Private Sub PageFooter_AfterPrint(ByVal sender As Object, ByVal e As System.EventArgs) Handles PageFooter.AfterPrint
        ' Runs once the last title page's footer has printed, so that footer keeps the title setting.
        If Not (Me.ghTitle.Visible AndAlso m_intPageNumber = Me.m_intTocStart) Then Exit Sub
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
    ''' PAGETOTAL is filled at print time from tbTotalPages, which must hold an integer by then or
    ''' Integer.Parse throws; the total is shifted by the same offset as page numbers.
    ''' </summary>
    Private Sub PageHeader_BeforePrint(ByVal sender As Object, ByVal e As System.EventArgs) Handles PageHeader.BeforePrint
        rtfHeaderLeft.RTF = ApplyHFilltersAtPrint(rtfHeaderLeft.RTF)
        rtfHeaderCentre.RTF = ApplyHFilltersAtPrint(rtfHeaderCentre.RTF)
        rtfHeaderRight.RTF = ApplyHFilltersAtPrint(rtfHeaderRight.RTF)
    End Sub

    ''' <summary>
    ''' The page counter goes up before the hide check, so hidden pages still count towards PAGENO
    ''' and the TOC.
    ''' </summary>
    Private Sub PageHeader_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles PageHeader.Format
        m_intPageNumber = m_intPageNumber + 1
        If m_boolHideHFonThisPage Then
            Me.rtfHeaderLeft.Visible = False
            Me.rtfHeaderCentre.Visible = False
            Me.rtfHeaderRight.Visible = False
            Exit Sub
        Else
            Me.rtfHeaderLeft.Visible = True
            Me.rtfHeaderCentre.Visible = True
            Me.rtfHeaderRight.Visible = True
        End If
        ' The boxes reload from the stored templates on every page; reusing the previous page's
        ' text would leave no PAGENO placeholder to replace.
        Me.rtfHeaderLeft.Clear()
        Me.rtfHeaderCentre.Clear()
        Me.rtfHeaderRight.Clear()
        rtfHeaderLeft.RTF = ApplyHFFilltersAtFormat(m_strRTFHeaderLeft)
        rtfHeaderCentre.RTF = ApplyHFFilltersAtFormat(m_strRTFHeaderCentre)
        rtfHeaderRight.RTF = ApplyHFFilltersAtFormat(m_strRTFHeaderRight)
    End Sub

    Private rtfFooterLeft As DataDynamics.ActiveReports.RichTextBox
    Private rtfFooterCentre As DataDynamics.ActiveReports.RichTextBox
    Private rtfFooterRight As DataDynamics.ActiveReports.RichTextBox
    Private tbTotalPages2 As DataDynamics.ActiveReports.TextBox
    Private lnFooterLine As DataDynamics.ActiveReports.Line

    ''' <summary>
    ''' Footers read the hide flag at print time, so a change made by an AfterPrint handler on an
    ''' earlier page already applies here.
    ''' </summary>
    Private Sub PageFooter_BeforePrint(ByVal sender As Object, ByVal e As System.EventArgs) Handles PageFooter.BeforePrint
        If Me.m_boolHideHFonThisPage Then
            Me.rtfFooterLeft.Visible = False
            Me.rtfFooterCentre.Visible = False
            Me.rtfFooterRight.Visible = False
            Exit Sub
        Else
            Me.rtfFooterLeft.Visible = True
            Me.rtfFooterCentre.Visible = True
            Me.rtfFooterRight.Visible = True
        End If
        rtfFooterLeft.RTF = ApplyFFilltersAtPrint(rtfFooterLeft.RTF)
        rtfFooterCentre.RTF = ApplyFFilltersAtPrint(rtfFooterCentre.RTF)
        rtfFooterRight.RTF = ApplyFFilltersAtPrint(rtfFooterRight.RTF)
    End Sub

    ''' <summary>
    ''' No counter increment here: the footer uses the number the header on the same page set.
    ''' </summary>
    Private Sub PageFooter_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles PageFooter.Format
        Me.rtfFooterLeft.Clear()
        Me.rtfFooterCentre.Clear()
        Me.rtfFooterRight.Clear()
        rtfFooterLeft.RTF = ApplyHFFilltersAtFormat(m_strRTFFooterLeft)
        rtfFooterCentre.RTF = ApplyHFFilltersAtFormat(m_strRTFFooterCentre)
        rtfFooterRight.RTF = ApplyHFFilltersAtFormat(m_strRTFFooterRight)
    End Sub

    ''' <summary>
    ''' Page 4 with offset 0 turns "Page PAGENO" into "Page 4".
    ''' </summary>
    Private Function ApplyHFFilltersAtFormat(ByVal strToFormat As String) As String
        'If this function is called before PageNumber has been incremented, then the first parameter will have to be ~Me.Pagenumber+1~.
        'Doesnt appear to be called though befor PageNumber increment.
        If strToFormat.Contains("PAGENO") Then
            strToFormat = strToFormat.Replace("PAGENO", m_intPageNumber + m_intPageOffset)
        End If
        Return strToFormat
    End Function

    Private Function ApplyHFilltersAtPrint(ByVal strToFormat As String) As String
        If strToFormat.Contains("PAGETOTAL") Then
            strToFormat = strToFormat.Replace("PAGETOTAL", Integer.Parse(tbTotalPages.Text) + m_intPageOffset)
        End If
        Return strToFormat
    End Function

    ''' <summary>
    ''' Same as the header version but reads tbTotalPages2, the footer's total box.
    ''' </summary>
    Private Function ApplyFFilltersAtPrint(ByVal strToFormat As String) As String
        If strToFormat.Contains("PAGETOTAL") Then
            strToFormat = strToFormat.Replace("PAGETOTAL", Integer.Parse(tbTotalPages2.Text) + m_intPageOffset)
        End If
        Return strToFormat
    End Function

    ''' <summary>
    ''' Declares the fields that Detail_Format fills for each section.
    ''' </summary>
    Private Sub arRefSpec_DataInitialize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.DataInitialize
        Me.Fields.Add("Section")
        Me.Fields.Add("Section Title")

    End Sub

    ''' <summary>
    ''' After all pages exist, the TOC is rebuilt with the real section pages and total page count.
    ''' </summary>
    Private Sub arRefSpec_ReportEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ReportEnd
        ' A title page rerun with the header/footer document and total page count; its page count
        ' becomes the new TOC start.
        If m_printStyleSheet.DisplayTitlePage = SchedData.PrintTitlePageEnum.all Then
            Dim repTitlePage As New arTitlePage(m_xslDoc, m_printStyleSheet, Me.m_xmlHeadersFootersRTFOutDoc, 1, Me.Document.Pages.Count)
            repTitlePage.Run()
            Me.m_intTocStart = repTitlePage.Document.Pages.Count
        End If

        If m_printStyleSheet.DisplayTOC Then
            Dim tocCount As Integer = 0
            ' Without a title page, the TOC starts at the first page.
            If Not Me.ghTitle.Visible Then
                m_intTocStart = 0
            End If
            Dim repTOC As New arTOC(Me.m_listSectionPages, m_xslDoc, m_printStyleSheet, Me.m_xmlHeadersFootersRTFOutDoc, Me.m_intTocStart, Me.Document.Pages.Count)
            repTOC.Run()
            If Me.ghTOC.Visible Then
                tocCount = repTOC.Document.Pages.Count

                ' Each RemoveAt at the same index removes the next page of the placeholder TOC,
                ' e.g. start 2 and 3 TOC pages removes pages 2 to 4. The count comes from the
                ' rebuilt TOC, so this assumes the placeholder TOC had the same number of pages.
                For pagenumber As Integer = 0 To tocCount - 1
                    Document.Pages.RemoveAt(m_intTocStart)
                Next

                ' The rebuilt pages go where the placeholder stood, keeping later page numbers in
                ' place.
                Me.Document.Pages.InsertRange(m_intTocStart, repTOC.Document.Pages)
            End If

        End If


    End Sub

    ''' <summary>
    ''' After the TOC has printed, the pages that follow show headers and footers again.
    ''' </summary>
    Private Sub ghTOC_AfterPrint(ByVal sender As Object, ByVal e As System.EventArgs) Handles ghTOC.AfterPrint
        Me.m_boolHideHFonThisPage = False
    End Sub
End Class
