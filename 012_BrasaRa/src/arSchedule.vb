Imports System.Xml

Imports SchedData

Imports DataDynamics.ActiveReports

''' <summary>
''' Main schedule report. It runs one Detail per section, adds the title page, TOC, section
''' collections and tender summary as subreports or group sections, then draws cash columns and
''' summary tables directly onto the finished pages.
''' </summary>
Public Class arSchedule
    Inherits DataDynamics.ActiveReports.ActiveReport
    Dim m_xslDoc As Xml.Xsl.XslCompiledTransform
    Dim m_listSections As System.Collections.Generic.List(Of SDHeading)
    Dim m_intCurrent As Integer = 0
    Dim m_printStyleSheet As clsPrintStyleSheet
    Private repSectionHeading As arSchedSection
    Private m_xmlHeadersFootersRTFOutDoc As New Xml.XmlDocument
    Private m_strRTFHeaderLeft As String
    Private m_strRTFHeaderCentre As String
    Private m_strRTFHeaderRight As String
    Private m_strRTFFooterLeft As String
    Private m_strRTFFooterCentre As String
    Private m_strRTFFooterRight As String
    ''' <summary>
    ''' Zero-based index of the first TOC page, equal to the number of title pages.
    ''' </summary>
    Private m_intTocStart As Integer = 0
    Private m_intTocEnd As Integer = 0
    Private m_listSectionPages As System.Collections.Generic.List(Of String)
    ''' <summary>
    ''' A section is queued at format and taken off at print, when its page number is known.
    ''' </summary>
    Private m_quePendingSectionPages As System.Collections.Generic.Queue(Of String)
    Private m_intPageNumber As Integer = 0
    Private m_intPageOffset As Integer
    Private m_intStartCashColumnsPage As Integer 'Total pages returned before the cash columns section starts
    Private m_intEndCashColumnsPage As Integer   'Total pages returned before the end of the cash columns section
    ''' <summary>
    ''' Keyed by section number when sections start on new pages, and by page number otherwise.
    ''' </summary>
    Private m_listCashColumnSections As System.Collections.Generic.Dictionary(Of String, CashColumnSectionInfo)
    Private m_objCurrentCashColumnSectionInfo As CashColumnSectionInfo
    ''' <summary>
    ''' 1-based page number. It holds the first summary page after BeforePrint and the last after
    ''' AfterPrint.
    ''' </summary>
    Private m_intPageOfGeneralSummary As Integer 'Page number of the drawn general sumary for tracking  
    ''' <summary>
    ''' Rows per continuing summary page, set in GeneralSummary.
    ''' </summary>
    Private m_intCCDevisor As Integer
    ''' <summary>
    ''' The last summary page minus the first.
    ''' </summary>
    Private m_intLengthOfGenSummary As Integer 'Legnth of the general summary in pages
    Private m_boolStartCountingPages As Boolean = False 'After the title page has been counted we start counting pages for drawing
    'In many cases you need to track the amount of pages that will be used to print section collection, tender summary and general pages
    Private m_cashColmStyle As clsPrintStyleElement
    ''' <summary>
    ''' Read by the header at format time and the footer at print time. It covers only the page
    ''' being built.
    ''' </summary>
    Private m_boolHideHFonThisPage As Boolean = False
    Private m_singPseudoRightMargin As Single
    Private m_bDoublePageFlag As Boolean = False
    Private WithEvents PageHeader As DataDynamics.ActiveReports.PageHeader = Nothing
    Private WithEvents ghTitle As DataDynamics.ActiveReports.GroupHeader = Nothing
    Private WithEvents ghTOC As DataDynamics.ActiveReports.GroupHeader = Nothing
    Private WithEvents ghSectionCollections As DataDynamics.ActiveReports.GroupHeader = Nothing
    Private WithEvents Detail As DataDynamics.ActiveReports.Detail = Nothing
    Private WithEvents gfSectionCollections As DataDynamics.ActiveReports.GroupFooter = Nothing
    Private WithEvents gfSectionBasedGeneralSummary As DataDynamics.ActiveReports.GroupFooter = Nothing
    Private WithEvents gfTitle As DataDynamics.ActiveReports.GroupFooter = Nothing
    Private WithEvents PageFooter As DataDynamics.ActiveReports.PageFooter = Nothing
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

    Sub New(ByRef lstSect As System.Collections.Generic.List(Of SDHeading), ByRef xslDoc As Xml.Xsl.XslCompiledTransform, ByRef sStyleSheet As clsPrintStyleSheet)

        'This call is required by the Windows Form Designer.
        '
        ' Intended to replace InitializeComponent.
        InitializeReport()

        'end of replace
        'Add any initialization after the InitializeComponent() call.

        m_listCashColumnSections = New System.Collections.Generic.Dictionary(Of String, CashColumnSectionInfo)

        ' Printed numbers are m_intPageNumber plus this offset, and m_intPageNumber is 1 on the
        ' first page. A PageNumberOffset of 1 prints the first page as 1; a value of 3 prints it
        ' as 3.
        m_intPageOffset = sStyleSheet.PageNumberOffset - 1

        m_xslDoc = xslDoc
        m_listSections = lstSect
        m_printStyleSheet = sStyleSheet

        DataSource = New DataDynamics.ActiveReports.DataSources.ListDataSource(lstSect)

        'Size the controls on the report based on parameters returned from the print stylesheet
        SetMargins()
        SetControlsSize()
        If sStyleSheet.StartSectionOnNewPage Then
            Detail.NewPage = NewPage.Before
        Else
            Detail.NewPage = NewPage.None
        End If

        'Set up for the title page
        Me.ghTitle.Visible = False
        ' Values 1 and 2 both show the title page; any other value leaves it hidden.
        Select Case sStyleSheet.DisplayTitlePage
            Case TitlePageStatus.None
                Me.ghTitle.Visible = False
            Case TitlePageStatus.Prepended
                Me.ghTitle.Visible = True
            Case TitlePageStatus.Separate
                Me.ghTitle.Visible = True
        End Select

        m_listSectionPages = New System.Collections.Generic.List(Of String)
        m_quePendingSectionPages = New System.Collections.Generic.Queue(Of String)
        Dim objSect As SchedData.SDHeading
        For Each objSect In lstSect
            m_listSectionPages.Add(objSect.Number & "||" & objSect.Title & "||" & "0")
        Next


        If Me.m_printStyleSheet.DisplayTOC Then
            ' Provisional TOC with placeholder page numbers. It reserves the TOC pages, which
            ' ReportEnd replaces.
            srTOC.Report = New arTOC(m_listSectionPages, xslDoc, sStyleSheet, Nothing, 0, 0)
            m_intTocEnd = Me.Document.Pages.Count
        Else
            Me.ghTOC.Visible = False
        End If


        Me.gfSectionCollections.Visible = False
        Me.gfSectionCollections.NewPage = NewPage.None

        Me.gfSectionBasedGeneralSummary.Visible = False
        Me.gfSectionBasedGeneralSummary.NewPage = NewPage.None

        ' If there are Cash Columns then set up for the page of summary collections
        ' the display of section collections and the general summary

        If Me.m_printStyleSheet.CashColumnTotal > 0 Then
            Me.gfSectionBasedGeneralSummary.Visible = True
            Me.gfSectionBasedGeneralSummary.NewPage = NewPage.Before

            ' Section collections exist only when each section starts on a new page.
            If Me.m_printStyleSheet.StartSectionOnNewPage Then
                Me.gfSectionCollections.Visible = True
                If Me.m_printStyleSheet.DisplaySectionCollection Then
                    ' The collection gets pages of its own, and the next section starts fresh
                    ' after it.
                    Me.gfSectionCollections.NewPage = NewPage.BeforeAfter ' Display the collection on a new page
                ElseIf Me.m_printStyleSheet.StartSectionOnNewPage Then
                    ' Without collections this only forces the general summary onto a new page.
                    Me.gfSectionCollections.NewPage = NewPage.After 'Start the general summary from new page
                End If
            End If
        End If

        'Set up for the display of lines in the header and footer of the pages
        If Me.m_printStyleSheet.DisplayHFLine Then
            Me.lnHeadLine.Visible = True
            Me.lnFooterLine.Visible = True
        Else
            Me.lnHeadLine.Visible = False
            Me.lnFooterLine.Visible = False
        End If

        Me.SetHeadersFooters()

        ' A new list, so page references collected during the run start empty.
        m_listSectionPages = New System.Collections.Generic.List(Of String)

        m_boolHideHFonThisPage = False
        ' Set before the first page formats, so it governs the title page, or the TOC when there
        ' is no title page.
        If Me.ghTitle.Visible Then
            'If we aren't displaying headers and footers on the title page then hide them
            If Not Me.m_printStyleSheet.DisplayTitlePageHeadersFooters Then
                m_boolHideHFonThisPage = True
            Else
                m_boolHideHFonThisPage = False
            End If
        ElseIf Me.ghTOC.Visible Then
            If Not Me.m_printStyleSheet.DisplayTOCHeadersFooters Then
                m_boolHideHFonThisPage = True
            Else
                m_boolHideHFonThisPage = False
            End If
        End If

        
    End Sub
    Public Sub InitializeReport()
        Me.LoadLayout(Me.GetType, "BrasaRa.arSchedule.rpx")
        Me.PageHeader = CType(Me.Sections("PageHeader"), DataDynamics.ActiveReports.PageHeader)
        Me.ghTitle = CType(Me.Sections("ghTitle"), DataDynamics.ActiveReports.GroupHeader)
        Me.ghTOC = CType(Me.Sections("ghTOC"), DataDynamics.ActiveReports.GroupHeader)
        Me.ghSectionCollections = CType(Me.Sections("ghSectionCollections"), DataDynamics.ActiveReports.GroupHeader)
        Me.Detail = CType(Me.Sections("Detail"), DataDynamics.ActiveReports.Detail)
        Me.gfSectionCollections = CType(Me.Sections("gfSectionCollections"), DataDynamics.ActiveReports.GroupFooter)
        Me.gfSectionBasedGeneralSummary = CType(Me.Sections("gfSectionBasedGeneralSummary"), DataDynamics.ActiveReports.GroupFooter)
        Me.gfTitle = CType(Me.Sections("gfTitle"), DataDynamics.ActiveReports.GroupFooter)
        Me.PageFooter = CType(Me.Sections("PageFooter"), DataDynamics.ActiveReports.PageFooter)
        ' Controls are taken by their position in the layout: 0 left, 1 centre, 2 page total box,
        ' 3 right, 4 rule. Reordering them in the designer breaks these casts or swaps the boxes.
        ' The footer relies on the same order.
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
    Private Sub SetMargins()
        With Me.PageSettings.Margins
            ' Style sheet margins are multiplied by 0.39 to give report inches, treating them as
            ' centimetres. A value of 2.5 gives 0.975.
            .Top = m_printStyleSheet.MarginTop * 0.39
            .Bottom = m_printStyleSheet.MarginBottom * 0.39
            .Left = m_printStyleSheet.MarginLeft * 0.39
            ' This keeps the requested right margin even when the real one is shrunk for thumb
            ' tabs. Header thirds, cash columns and summary tables all measure from it rather than
            ' from .Right.
            m_singPseudoRightMargin = m_printStyleSheet.MarginRight * 0.39
            If m_printStyleSheet.DisplayThumbTabs Then
                'Essentially this works to allocate we std right most margin for the thumb tabs
                'which are one between 2 and 6 cm in width
                .Right = 0.078 'Minimise the printable margin so that the full width can be used by the tab 
            Else
                .Right = m_printStyleSheet.MarginRight * 0.39
            End If

        End With
    End Sub
    Private Sub SetControlsSize()
        ' Use the sizes returned from the print stylesheet to set the size
        ' of the main controls and the page
        With Me.PageSettings
            m_printStyleSheet.PaperWidth = .PaperWidth
            'This calculates the width of the usable area in a page
            Dim sngPrintWidth As Single = .PaperWidth - (.Margins.Right + .Margins.Left)
            ' When the margins are wider than the paper, the designed widths are kept.
            If sngPrintWidth > 0 Then
                Me.PrintWidth = sngPrintWidth
                Me.srSections.Width = Me.PrintWidth
                Me.srTitlePage.Width = sngPrintWidth
                Me.srTOC.Width = sngPrintWidth
                'We know that a range of string may occur in the header and footer
                'These include 
                ' Page #
                ' Page # of #
                ' Date
                ' We need a maximum of three sections in each.
                'the only sensible way to do this is drop the notion of centre-- character tabbing
                'and split it into three unless the width of the widest item in each section is wider than a third
                ',i.e. formfeed

                'Do initial formattign for each
                Dim sngThird As Single
                ' Example: paper 8.27 with left and pseudo right margins of 0.975 gives thirds of
                ' about 2.107.
                sngThird = (.PaperWidth - (m_singPseudoRightMargin + .Margins.Left)) / 3
                Me.rtfHeaderLeft.Width = sngThird
                Me.rtfHeaderCentre.Left = Me.rtfHeaderLeft.Left + Me.rtfHeaderLeft.Width
                Me.rtfHeaderCentre.Width = sngThird
                Me.rtfHeaderRight.Left = Me.rtfHeaderCentre.Left + Me.rtfHeaderCentre.Width
                Me.rtfHeaderRight.Width = sngThird
                Me.rtfFooterLeft.Width = sngThird
                Me.rtfFooterCentre.Left = Me.rtfFooterLeft.Left + Me.rtfFooterLeft.Width
                Me.rtfFooterCentre.Width = sngThird
                Me.rtfFooterRight.Left = Me.rtfFooterCentre.Left + Me.rtfFooterCentre.Width
                Me.rtfFooterRight.Width = sngThird
                Me.lnHeadLine.Left = Me.rtfHeaderLeft.Left
                Me.lnHeadLine.Width = Me.PrintWidth
                Me.lnFooterLine.Left = Me.rtfFooterLeft.Left
                Me.lnFooterLine.Width = Me.PrintWidth
            End If
        End With

        ' Set up the positions of the Cash Columns
        If Me.m_printStyleSheet.CashColumnTotal > 0 Then
            Dim intCashColumnTotal As Integer = Me.m_printStyleSheet.CashColumnTotal
            Dim sngCashColumnWidth As Single = Me.m_printStyleSheet.CashColumnWidth * 0.39
            For i As Integer = 0 To intCashColumnTotal - 1

            Next
        End If
        ' Set up the Header to use the correct space available
        Dim tmpRich As New DataDynamics.ActiveReports.RichTextBox
        tmpRich.RTF = Me.m_printStyleSheet.HeaderLeft
        ' A box whose RTF has no visible text reads back as a lone carriage return. That is the
        ' emptiness test for all six header and footer parts.
        If tmpRich.Text = vbCr Then
            'The header left is empty so check the central one
            tmpRich.RTF = Me.m_printStyleSheet.HeaderCentre
            If tmpRich.Text = vbCr Then
                'The header centre is empty so check the right one
                tmpRich.RTF = Me.m_printStyleSheet.HeaderRight
                ' With all three empty nothing changes, and the boxes keep their thirds.
                If tmpRich.Text = vbCr Then
                    'The header right, centre and left are empty
                    ' wwhhy are you reading this? It is empty - turn it off
                Else
                    'The header right is the only one with data
                    'Set the right most one to full size
                    Me.rtfHeaderRight.Left = Me.rtfHeaderLeft.Left
                    Me.rtfHeaderRight.Width = Me.PrintWidth
                    Me.rtfHeaderLeft.Visible = False
                    Me.rtfHeaderCentre.Visible = False

                End If
            Else
                'The header centre has some information so 
                'check if the right is empty
                tmpRich.RTF = Me.m_printStyleSheet.HeaderRight
                ' A centre on its own is widened to full width from the left edge. Centre with
                ' right keeps the thirds.
                If tmpRich.Text = vbCr Then
                    'There is an extant header Centre 
                    ' Set it's width to full and move it to the left most position
                    Me.rtfHeaderCentre.Left = Me.rtfHeaderLeft.Left
                    Me.rtfHeaderCentre.Width = Me.PrintWidth
                    Me.rtfHeaderLeft.Visible = False
                    Me.rtfHeaderRight.Visible = False
                Else
                    'The write process should stop at the centre one
                    'We might as just let it display and mark as needing a 
                    'message written to the log file.?
                End If
            End If
        Else
            'The header left has some text
            ' check if the header centre is empty
            tmpRich.RTF = Me.m_printStyleSheet.HeaderCentre
            ' Left with centre, with or without right, keeps the thirds.
            If tmpRich.Text = vbCr Then
                tmpRich.RTF = Me.m_printStyleSheet.HeaderRight
                If tmpRich.Text = vbCr Then
                    'right and centre are empty so just left,
                    ' reset the widths
                    Me.rtfHeaderLeft.Width = Me.PrintWidth
                    Me.rtfHeaderCentre.Visible = False
                    Me.rtfHeaderRight.Visible = False
                Else 'right has text
                    'left and right have text, centre empty
                    Me.rtfHeaderLeft.Width = Me.PrintWidth / 2
                    Me.rtfHeaderRight.Left = Me.rtfHeaderLeft.Left + Me.rtfHeaderLeft.Width
                    Me.rtfHeaderRight.Width = Me.PrintWidth / 2
                    Me.rtfHeaderCentre.Visible = False
                End If
                'Reset the widths
            End If
        End If

        ' Footer boxes follow the same rules as the header boxes.
        tmpRich.RTF = Me.m_printStyleSheet.FooterLeft
        If tmpRich.Text = vbCr Then
            'The footer left is empty so check the central one
            tmpRich.RTF = Me.m_printStyleSheet.FooterCentre
            If tmpRich.Text = vbCr Then
                'The footer centre is empty so check the right one
                tmpRich.RTF = Me.m_printStyleSheet.FooterRight
                If tmpRich.Text = vbCr Then
                    'The footer right, centre and left are empty
                    ' wwhhy are you reading this? It is empty - turn it off
                Else
                    'The footer right is the only one with data
                    'Set the right most one to full size
                    Me.rtfFooterRight.Left = Me.rtfFooterLeft.Left
                    Me.rtfFooterRight.Width = Me.PrintWidth
                    Me.rtfFooterLeft.Visible = False
                    Me.rtfFooterCentre.Visible = False

                End If
            Else
                'The footer centre has some information so 
                'check if the right is empty
                tmpRich.RTF = Me.m_printStyleSheet.FooterRight
                If tmpRich.Text = vbCr Then
                    'There is an extant footer Centre 
                    ' Set it's width to full and move it to the left most position
                    Me.rtfFooterCentre.Left = Me.rtfFooterLeft.Left
                    Me.rtfFooterCentre.Width = Me.PrintWidth
                    Me.rtfFooterLeft.Visible = False
                    Me.rtfFooterRight.Visible = False
                Else
                    'The write process should stop at the centre one
                    'We might as just let it display and mark as needing a 
                    'message written to the log file.?
                End If
            End If
        Else
            'The footer left has some text
            ' check if the footer centre is empty
            tmpRich.RTF = Me.m_printStyleSheet.FooterCentre
            If tmpRich.Text = vbCr Then
                tmpRich.RTF = Me.m_printStyleSheet.FooterRight
                If tmpRich.Text = vbCr Then
                    'right and centre are empty so just left,
                    ' reset the widths
                    Me.rtfFooterLeft.Width = Me.PrintWidth
                    Me.rtfFooterCentre.Visible = False
                    Me.rtfFooterRight.Visible = False

                Else 'right has text
                    'left and right have text, centre empty
                    Me.rtfFooterLeft.Width = Me.PrintWidth / 2
                    Me.rtfFooterRight.Left = Me.rtfFooterLeft.Left + Me.rtfFooterLeft.Width
                    Me.rtfFooterRight.Width = Me.PrintWidth / 2
                    Me.rtfFooterCentre.Visible = False
                End If
                'Reset the widths

            End If
        End If
    End Sub

    Private Sub GroupHeader1_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles ghTitle.Format
        ' Add the title page to the document
        Dim tmpTitle As arTitlePage
        Dim testTitle As arTitlePage

        ' This unrun instance goes to the subreport.
        tmpTitle = New arTitlePage(m_xslDoc, m_printStyleSheet, Nothing, 0, 0)

        ' A separate instance is run only to count its pages, which gives the index where the TOC
        ' begins.
        testTitle = New arTitlePage(m_xslDoc, m_printStyleSheet, Nothing, 0, 0)
        testTitle.Run()
        m_intTocStart = testTitle.Document.Pages.Count


        Me.srTitlePage.Report = tmpTitle

    End Sub
    Private Sub PageFooter_AfterPrint(ByVal sender As Object, ByVal e As System.EventArgs) Handles PageFooter.AfterPrint
        ' Runs once the last title page's footer has printed, so that footer keeps the title setting.
        If Not (Me.ghTitle.Visible AndAlso m_intPageNumber = m_intTocStart) Then Exit Sub
        ' This covers the page after the title: the TOC rule applies if a TOC follows, otherwise
        ' headers and footers show.
        If Me.ghTOC.Visible Then
            If Not Me.m_printStyleSheet.DisplayTOCHeadersFooters Then
                m_boolHideHFonThisPage = True
            Else
                m_boolHideHFonThisPage = False
            End If
        Else
            m_boolHideHFonThisPage = False
        End If

    End Sub
    Private Sub SetHeadersFooters()
        m_strRTFHeaderLeft = CheckHeaderFooter(Me.m_printStyleSheet.HeaderLeft)
        m_strRTFHeaderCentre = CheckHeaderFooter(Me.m_printStyleSheet.HeaderCentre)
        m_strRTFHeaderRight = CheckHeaderFooter(Me.m_printStyleSheet.HeaderRight)
        m_strRTFFooterLeft = CheckHeaderFooter(Me.m_printStyleSheet.FooterLeft)
        m_strRTFFooterCentre = CheckHeaderFooter(Me.m_printStyleSheet.FooterCentre)
        m_strRTFFooterRight = CheckHeaderFooter(Me.m_printStyleSheet.FooterRight)
    End Sub
    Private Function CheckHeaderFooter(ByVal strRTF As String) As String
        Dim strDoc As String = ""
        If m_printStyleSheet.SpecifyIssueDate Then
            ' The fixed issue date is used when specified; otherwise it is the time the report was
            ' constructed.
            strDoc = m_printStyleSheet.IssueDate.ToString(Me.m_printStyleSheet.DateFormat)
        Else
            strDoc = DateTime.Now.ToString(Me.m_printStyleSheet.DateFormat)
        End If

        ' Replace is case-sensitive and runs over the whole RTF string, so any literal DATE or
        ' TITLE in the text is substituted. This happens once at setup; PAGENO and PAGETOTAL are
        ' left for per-page handling.
        strRTF = strRTF.Replace("DATE", strDoc)
        strRTF = strRTF.Replace("TITLE", Me.m_printStyleSheet.DocTitle)
        Return strRTF
    End Function

    Private Sub PageHeader_BeforePrint(ByVal sender As Object, ByVal e As System.EventArgs) Handles PageHeader.BeforePrint
        ' This runs after PageHeader_Format, so the box already holds this page's text with PAGENO
        ' filled.
        rtfHeaderLeft.RTF = ApplyHFilltersAtPrint(rtfHeaderLeft.RTF)
        rtfHeaderCentre.RTF = ApplyHFilltersAtPrint(rtfHeaderCentre.RTF)
        rtfHeaderRight.RTF = ApplyHFilltersAtPrint(rtfHeaderRight.RTF)
    End Sub


    Private Sub PageHeader_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles PageHeader.Format


        ' This is the only page counter. It rises once per page header format, so m_intPageNumber
        ' is the 1-based number of the page being built, without the offset.
        m_intPageNumber += 1
        If m_boolHideHFonThisPage Then
            Me.rtfHeaderLeft.Visible = False
            Me.rtfHeaderCentre.Visible = False
            Me.rtfHeaderRight.Visible = False
        Else
            Me.rtfHeaderLeft.Visible = True
            Me.rtfHeaderCentre.Visible = True
            Me.rtfHeaderRight.Visible = True


            ' The boxes are refilled from the stored templates on every page. The previous page's
            ' text already had PAGENO replaced and no longer contains the token.
            rtfHeaderLeft.Clear()
            rtfHeaderCentre.Clear()
            rtfHeaderRight.Clear()
            rtfHeaderLeft.RTF = ApplyHFFilltersAtFormat(m_strRTFHeaderLeft)
            rtfHeaderCentre.RTF = ApplyHFFilltersAtFormat(m_strRTFHeaderCentre)
            rtfHeaderRight.RTF = ApplyHFFilltersAtFormat(m_strRTFHeaderRight)
        End If
    End Sub

    Private Sub PageFooter_BeforePrint(ByVal sender As Object, ByVal e As System.EventArgs) Handles PageFooter.BeforePrint
        ' Visibility is decided at print time from the same flag the header used at format time.
        ' Body formatting may have cleared it in between.
        If Me.m_boolHideHFonThisPage Then
            Me.rtfFooterLeft.Visible = False
            Me.rtfFooterCentre.Visible = False
            Me.rtfFooterRight.Visible = False
        Else
            Me.rtfFooterLeft.Visible = True
            Me.rtfFooterCentre.Visible = True
            Me.rtfFooterRight.Visible = True
            rtfFooterLeft.RTF = ApplyFFilltersAtPrint(rtfFooterLeft.RTF)
            rtfFooterCentre.RTF = ApplyFFilltersAtPrint(rtfFooterCentre.RTF)
            rtfFooterRight.RTF = ApplyFFilltersAtPrint(rtfFooterRight.RTF)
        End If
    End Sub

    Private Sub PageFooter_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles PageFooter.Format
        rtfFooterLeft.Clear()
        rtfFooterCentre.Clear()
        rtfFooterRight.Clear()
        rtfFooterLeft.RTF = ApplyHFFilltersAtFormat(m_strRTFFooterLeft)
        rtfFooterCentre.RTF = ApplyHFFilltersAtFormat(m_strRTFFooterCentre)
        rtfFooterRight.RTF = ApplyHFFilltersAtFormat(m_strRTFFooterRight)

        ' In continuous mode every counted page becomes its own entry, keyed by its page number,
        ' with SectionNumber also set to the page number. Dictionary.Add throws if the same page
        ' number is formatted twice while counting.
        If m_boolStartCountingPages And m_printStyleSheet.CashColumnTotal > 0 And Not m_printStyleSheet.StartSectionOnNewPage Then
            m_objCurrentCashColumnSectionInfo = New CashColumnSectionInfo()
            m_objCurrentCashColumnSectionInfo.FirstPage = m_intPageNumber
            m_objCurrentCashColumnSectionInfo.LastPage = m_intPageNumber
            m_objCurrentCashColumnSectionInfo.SectionNumber = m_intPageNumber
            m_objCurrentCashColumnSectionInfo.SectionTitle = ""
            m_listCashColumnSections.Add(m_intPageNumber, m_objCurrentCashColumnSectionInfo)
        End If


    End Sub

    Private Function ApplyHFFilltersAtFormat(ByVal strToFormat As String) As String
        'Insert the apge number into any instance of this

        'This breaks the . ,..-, -.- or ..- format of the rich text.
        If strToFormat.Contains("PAGENO") Then
            ' The number is padded with a space each side. Page 3 with offset 2 gives " 5 ".
            strToFormat = strToFormat.Replace("PAGENO", " " & (m_intPageNumber + m_intPageOffset) & " ")
        End If
        Return strToFormat
    End Function
    Private Function ApplyHFilltersAtPrint(ByVal strToFormat As String) As String


        If strToFormat.Contains("PAGETOTAL") Then
            ' PAGETOTAL is resolved at print time from tbTotalPages, after format has filled
            ' PAGENO. Int32.Parse throws if the box does not hold a whole number. Example: 40
            ' pages with offset 2 gives " 42 ".
            strToFormat = strToFormat.Replace("PAGETOTAL", " " & (Int32.Parse(Me.tbTotalPages.Text) + m_intPageOffset) & " ")
        End If
        Return strToFormat
    End Function
    Private Function ApplyFFilltersAtPrint(ByVal strToFormat As String) As String


        If strToFormat.Contains("PAGETOTAL") Then
            strToFormat = strToFormat.Replace("PAGETOTAL", " " & (Int32.Parse(Me.tbTotalPages2.Text) + m_intPageOffset) & " ")
        End If
        Return strToFormat

    End Function

    Private Sub Detail_AfterPrint(ByVal sender As Object, ByVal e As System.EventArgs) Handles Detail.AfterPrint
        ' The conditions and settings for each section are set when the section is first formatted and entered into the list,
        ' This applies two values, first and last page. so that a report can be produced for how much each section weighs.
        'This restricts these to set the last page of each section on a page by page basis after each section is printed.
        'This is so that the page related to start always works.
        If m_printStyleSheet.CashColumnTotal > 0 And m_printStyleSheet.StartSectionOnNewPage Then
            ' The entry was added in Detail_Format under the current Section field, and the
            ' indexer throws if it is missing. LastPage moves on after each print, so it ends on
            ' the section's final page.
            m_objCurrentCashColumnSectionInfo = Me.m_listCashColumnSections(Me.Fields("Section").Value)
            m_objCurrentCashColumnSectionInfo.LastPage = m_intPageNumber
            ' The collection is expected on the page after the section. A last page of 12 with
            ' offset 0 gives 13.
            m_objCurrentCashColumnSectionInfo.PageOfSectionCollection = m_intPageNumber + 1 + m_intPageOffset
            m_listCashColumnSections(Me.Fields("Section").Value) = m_objCurrentCashColumnSectionInfo
        End If

    End Sub
    Private Sub DrawCashColumns()

        m_cashColmStyle = m_printStyleSheet.GetSelectedStyle("Cash Column")

        If m_printStyleSheet.StartSectionOnNewPage Then
            For Each objSectTmp As CashColumnSectionInfo In Me.m_listCashColumnSections.Values
                For i As Integer = objSectTmp.FirstPage To objSectTmp.LastPage
                    ' Pages is zero-based, hence i - 1. Pages inside the front matter or beyond
                    ' the document end are skipped.
                    If i > m_intStartCashColumnsPage AndAlso (i - 1) < Me.Document.Pages.Count Then
                        Dim dblBottomPageStart As Double
                        Dim dblWidthTaken As Double
                        Dim lngMult As Long
                        Dim lngIndex As Long
                        Dim sngLeft As Single
                        Dim sngTop As Single
                        Dim sngWidth As Single
                        Dim sngHeight As Single
                        Dim strText As String
                        Dim strFont As String
                        Dim fntstyCurrent As FontStyle
                        Dim sngFontSize As Single
                        With Me.Document.Pages.Item(i - 1)
                            .ForeColor = Color.Black
                            'Reset the font incase the footers abd headers have com and messed everything up.

                            If Not m_cashColmStyle Is Nothing Then
                                With m_cashColmStyle
                                    strFont = .FontFamily.ToString
                                    fntstyCurrent = FontStyle.Regular
                                    sngFontSize = .FontSize
                                    If .Bold Then
                                        ' Style flags are distinct bits, so adding them combines
                                        ' them like Or.
                                        fntstyCurrent = fntstyCurrent + FontStyle.Bold
                                    End If
                                    If .Italic Then
                                        fntstyCurrent = fntstyCurrent + FontStyle.Italic
                                    End If
                                    If .Underline Then
                                        fntstyCurrent = fntstyCurrent + FontStyle.Underline
                                    End If
                                    If .Strikeout Then
                                        fntstyCurrent = fntstyCurrent + FontStyle.Strikeout
                                    End If
                                End With
                                .Font = New Font(m_cashColmStyle.FontFamily, sngFontSize, fntstyCurrent)

                            End If
                            ' Columns are laid out leftwards from the pseudo right margin. The two
                            ' outer rules reach halfway into the footer, and the inner rules stop
                            ' at the footer top.
                            dblBottomPageStart = .Height - (.Margins.Bottom + Me.PageFooter.Height)


                            '****** Here we place the column separators in from the right hand page edge which is the start 
                            .DrawLine(.Width - m_singPseudoRightMargin, .Margins.Top + Me.PageHeader.Height, .Width - m_singPseudoRightMargin, .Height - (.Margins.Bottom + Me.PageFooter.Height / 2))
                            '
                            .DrawLine(.Width - (m_singPseudoRightMargin + Me.m_printStyleSheet.CashColumnWidth * 0.39), .Margins.Top + Me.PageHeader.Height, .Width - (m_singPseudoRightMargin + Me.m_printStyleSheet.CashColumnWidth * 0.39), .Height - (.Margins.Bottom + Me.PageFooter.Height / 2))
                            .TextAlignment = DataDynamics.ActiveReports.TextAlignment.Center
                            'Now place the Column headers
                            sngLeft = .Width - (m_singPseudoRightMargin + Me.m_printStyleSheet.CashColumnWidth * 0.39) + 0.05
                            sngTop = .Margins.Top + Me.PageHeader.Height
                            sngWidth = Me.m_printStyleSheet.CashColumnWidth * 0.39 - 0.05
                            sngHeight = .Height - (.Margins.Bottom + Me.PageFooter.Height) - (.Margins.Top + Me.PageHeader.Height)
                            ' The rightmost column shows title CashColumnTotal - 1, and the k-th
                            ' column from the right shows CashColumnTotal - k, so title 0 is the
                            ' leftmost.
                            .DrawText(m_printStyleSheet.GetCashColumnTitle(m_printStyleSheet.CashColumnTotal - 1), sngLeft, sngTop, sngWidth, sngHeight)
                            For lngIndex = 2 To m_printStyleSheet.CashColumnTotal
                                lngMult = lngIndex
                                ' Example: columns of 2.5 (0.975 in) put the k = 3 rule 2.925 in
                                ' left of the pseudo margin.
                                dblWidthTaken = lngMult * (m_printStyleSheet.CashColumnWidth * 0.39)
                                dblWidthTaken = m_singPseudoRightMargin + dblWidthTaken
                                .DrawLine(.Width - dblWidthTaken, .Margins.Top + Me.PageHeader.Height, .Width - dblWidthTaken, .Height - (.Margins.Bottom + Me.PageFooter.Height))
                                sngLeft = .Width - dblWidthTaken + 0.05
                                .DrawText(m_printStyleSheet.GetCashColumnTitle(m_printStyleSheet.CashColumnTotal - lngIndex), sngLeft, sngTop, sngWidth, sngHeight)
                            Next
                            .DrawLine(.Margins.Left, dblBottomPageStart, .Width - m_singPseudoRightMargin, dblBottomPageStart)
                            strText = "To collection for Section <Number> (page <Summary Page #>) <Currency Symbol>"
                            strText = strText.Replace("<Number>", objSectTmp.SectionNumber)
                            strText = strText.Replace("<Summary Page #>", objSectTmp.PageOfSectionCollection)
                            strText = strText.Replace("<Currency Symbol>", m_printStyleSheet.CurrencySymbol)
                            .TextAlignment = DataDynamics.ActiveReports.TextAlignment.Right

                            ' The section's last page gets the section total wording; earlier
                            ' pages get page totals that refer to the collection.
                            DrawCashColumnTotalText(Me.Document.Pages(i - 1), objSectTmp, (i = objSectTmp.LastPage), Me.m_printStyleSheet.DisplaySectionCollection, False)
                        End With
                    End If

                Next
                If m_printStyleSheet.DisplaySectionCollection Then
                    ' Pages(LastPage) is the page after the section, so collections are drawn only
                    ' when that page exists.
                    If objSectTmp.LastPage < Me.Document.Pages.Count Then
                        DrawSectionCollections(objSectTmp)
                    End If
                End If

            Next
        Else
            'Print the continuous cash columns
            For j As Integer = m_intStartCashColumnsPage To (m_intPageOfGeneralSummary - (2 + m_intLengthOfGenSummary))

                Dim dblBottomPageStart As Double
                Dim dblWidthTaken As Double
                Dim lngMult As Long
                Dim lngIndex As Long
                Dim sngLeft As Single
                Dim sngTop As Single
                Dim sngWidth As Single
                Dim sngHeight As Single
                Dim strFont As String
                Dim fntstyCurrent As FontStyle
                Dim sngFontSize As Single
                ' j is a zero-based index from the first body page to the page before the tender
                ' summary. Example: a summary on pages 20 to 21 gives a length of 1 and an end of
                ' 21, so the last j is 21 - 3 = 18, which is page 19.
                With Me.Document.Pages.Item(j)
                    .ForeColor = Color.Black
                    'Reset the font incase the footers abd headers have com and messed everything up.

                    If Not m_cashColmStyle Is Nothing Then
                        With m_cashColmStyle

                            strFont = .FontFamily.ToString
                            fntstyCurrent = FontStyle.Regular
                            sngFontSize = .FontSize
                            If .Bold Then
                                fntstyCurrent = fntstyCurrent + FontStyle.Bold
                            End If
                            If .Italic Then
                                fntstyCurrent = fntstyCurrent + FontStyle.Italic
                            End If
                            If .Underline Then
                                fntstyCurrent = fntstyCurrent + FontStyle.Underline
                            End If
                            If .Strikeout Then
                                fntstyCurrent = fntstyCurrent + FontStyle.Strikeout
                            End If
                        End With
                        .Font = New Font(m_cashColmStyle.FontFamily, sngFontSize, fntstyCurrent)

                    End If
                    dblBottomPageStart = .Height - (.Margins.Bottom + Me.PageFooter.Height)
                    .DrawLine(.Width - m_singPseudoRightMargin, .Margins.Top + Me.PageHeader.Height, .Width - m_singPseudoRightMargin, .Height - (.Margins.Bottom + Me.PageFooter.Height / 2))
                    '
                    .DrawLine(.Width - (m_singPseudoRightMargin + Me.m_printStyleSheet.CashColumnWidth * 0.39), .Margins.Top + Me.PageHeader.Height, .Width - (m_singPseudoRightMargin + Me.m_printStyleSheet.CashColumnWidth * 0.39), .Height - (.Margins.Bottom + Me.PageFooter.Height / 2))
                    .TextAlignment = DataDynamics.ActiveReports.TextAlignment.Center
                    'Now place the Column headers
                    sngLeft = .Width - (m_singPseudoRightMargin + Me.m_printStyleSheet.CashColumnWidth * 0.39) + 0.05
                    sngTop = .Margins.Top + Me.PageHeader.Height
                    sngWidth = Me.m_printStyleSheet.CashColumnWidth * 0.39 - 0.05
                    sngHeight = .Height - (.Margins.Bottom + Me.PageFooter.Height) - (.Margins.Top + Me.PageHeader.Height)

                    .DrawText(m_printStyleSheet.GetCashColumnTitle(m_printStyleSheet.CashColumnTotal - 1), sngLeft, sngTop, sngWidth, sngHeight)
                    For lngIndex = 2 To m_printStyleSheet.CashColumnTotal
                        lngMult = lngIndex
                        dblWidthTaken = lngMult * (m_printStyleSheet.CashColumnWidth * 0.39)
                        dblWidthTaken = m_singPseudoRightMargin + dblWidthTaken
                        .DrawLine(.Width - dblWidthTaken, .Margins.Top + Me.PageHeader.Height, .Width - dblWidthTaken, .Height - (.Margins.Bottom + Me.PageFooter.Height))
                        sngLeft = .Width - dblWidthTaken + 0.05
                        .DrawText(m_printStyleSheet.GetCashColumnTitle(m_printStyleSheet.CashColumnTotal - lngIndex), sngLeft, sngTop, sngWidth, sngHeight)
                    Next
                    .DrawLine(.Margins.Left, dblBottomPageStart, .Width - m_singPseudoRightMargin, dblBottomPageStart)
                    .TextAlignment = DataDynamics.ActiveReports.TextAlignment.Right
                    ' No section entry is passed, so the wording points to the tender summary.
                    DrawCashColumnTotalText(Me.Document.Pages(j), Nothing, False, False, False)

                End With

            Next
        End If

        'Now We need to drop in the indicative tender summary anbd the general summary page
        'This must appear as follows - page per 20 (18 so signatures fit
        ' Total brought forward from previous page........................  total sum upto that page   each page takes
        'Page 1 of N     column total         sum per page               column title for last column 

        GeneralSummary()


    End Sub
    Private Sub GeneralSummary()


        'Each page needs a minimum inneredpage topo/bottommarginin order to draw right
        'Each total sum legend is about 11 liens, and each column title about 3 for a total of 12?
        'For the lines I have written the header part first so start at the very bottom and move upwards
        '18 lines if doing signatures
        '20 lines so sign off not done
        Dim intPagesOfContSumm As Integer  ' Computed from the parameters of the report 

        ' With signatures a continuing page holds 18 rows, but a single page is used for up to 22.
        ' Without signatures the figures are 20 and 25. Example: 40 entries with signatures gives
        ' 40 \ 18 = 2, remainder 4, so 3 pages; 22 entries stay on one page.
        If m_printStyleSheet.DisplaySignaturesOnFinalSummary Then
            m_intCCDevisor = 18
            If m_listCashColumnSections.Count > (22) Then
                intPagesOfContSumm = m_listCashColumnSections.Count \ m_intCCDevisor
                If m_listCashColumnSections.Count Mod m_intCCDevisor <> 0 Then
                    intPagesOfContSumm += 1
                End If
            Else
                intPagesOfContSumm = 1
            End If
        Else
            m_intCCDevisor = 20
            If m_listCashColumnSections.Count > (25) Then
                intPagesOfContSumm = m_listCashColumnSections.Count \ m_intCCDevisor
                If m_listCashColumnSections.Count Mod m_intCCDevisor <> 0 Then
                    intPagesOfContSumm += 1
                End If
            Else
                intPagesOfContSumm = 1
            End If
        End If

        Dim objListCCTmp As New System.Collections.Generic.List(Of CashColumnSectionInfo)
        objListCCTmp.AddRange(Me.m_listCashColumnSections.Values)
        ' Sort uses the default comparison of CashColumnSectionInfo. List.Sort throws
        ' InvalidOperationException if the type provides none.
        objListCCTmp.Sort()
        'And now we are ready to start printing, if we need a continuing summary do that
        If intPagesOfContSumm = 1 Then
            ' Just draw the general summary page
            DrawGeneralSummaryPage(Me.Document.Pages(m_intPageOfGeneralSummary - 1))
        Else
            ' Continuing pages fill the last n pages of the summary. With n = 3 and the summary
            ' ending on page 30, pages 28 and 29 (indexes 27 and 28) take full lists, and page 30
            ' takes the remainder with signatures. The summary subreport must have produced at
            ' least n pages.
            Dim intStartPage As Integer = (m_intPageOfGeneralSummary - intPagesOfContSumm)
            For intSummaryPage As Integer = 1 To intPagesOfContSumm - 1
                ' Each page but the last takes exactly m_intCCDevisor entries. Because the count
                ' exceeds the divisor and the page count rounds up, the last page gets between 1
                ' and the divisor.
                DrawContinuingSummaryPage(Me.Document.Pages(intStartPage), objListCCTmp.GetRange(0, m_intCCDevisor), intSummaryPage, intPagesOfContSumm, (intSummaryPage = 1))
                intStartPage += 1
                objListCCTmp.RemoveRange(0, m_intCCDevisor)
            Next
            DrawContinuingSummaryPage(Me.Document.Pages(m_intPageOfGeneralSummary - 1), objListCCTmp, intPagesOfContSumm, intPagesOfContSumm, False, True)

        End If
    End Sub
    ''' <summary>
    ''' The page is built upwards from the footer top: signatures or equal padding, the total row,
    ''' three spare rows, the section rows, padding up to the divisor, the brought-forward row and
    ''' the heading. Padding keeps every page's table the same height.
    ''' </summary>
    Private Sub DrawContinuingSummaryPage(ByVal pageToDrawOn As DataDynamics.ActiveReports.Document.Page, ByVal listSections As System.Collections.Generic.List(Of CashColumnSectionInfo), ByVal intCurrentPage As Integer, ByVal intTotalPages As Integer, Optional ByVal boolIsFirstPage As Boolean = False, Optional ByVal boolIsLastPage As Boolean = False)


        With pageToDrawOn
            .ForeColor = Color.Black
            .TextAlignment = DataDynamics.ActiveReports.TextAlignment.Right
            .Font = CashColumnFont(8, FontStyle.Regular)
            Dim sngLeft As Single
            Dim sngTop As Single
            Dim sngWidth As Single
            Dim sngHeight As Single
            sngLeft = .Width - (m_singPseudoRightMargin + 2.34)
            sngTop = .Height - (.Margins.Bottom + Me.PageFooter.Height)
            Dim sngBottomLine As Single
            'Build Up from the bottom
            If boolIsLastPage Then
                'The last page needs the signatures
                .DrawLine(sngLeft, sngTop, .Width - m_singPseudoRightMargin, sngTop)
                .DrawText("Date", .Margins.Left, sngTop - 0.15, .Width - (.Margins.Left + m_singPseudoRightMargin + 2.45), 0.25)
                sngTop -= 0.35
                .DrawLine(sngLeft, sngTop, .Width - m_singPseudoRightMargin, sngTop)
                .DrawText("For and on behalf of", .Margins.Left, sngTop - 0.15, .Width - (.Margins.Left + m_singPseudoRightMargin + 2.45), 0.25)
                sngTop -= 0.35
                .DrawLine(sngLeft, sngTop, .Width - m_singPseudoRightMargin, sngTop)
                .DrawText("Signed", .Margins.Left, sngTop - 0.15, .Width - (.Margins.Left + m_singPseudoRightMargin + 2.45), 0.25)
            Else
                'The other pages need to pad the space
                sngTop -= 0.35
                sngTop -= 0.35
            End If

            ' Both branches have moved up 0.7 by here, so the total line sits at the same height
            ' on signed and unsigned pages.
            sngTop -= 0.75
            sngBottomLine = sngTop
            .DrawLine(.Margins.Left, sngTop, .Width - m_singPseudoRightMargin, sngTop)
            'Add the next line if necessary

            .Font = CashColumnFont(8, FontStyle.Bold)
            'Total brought forward from previous page........................  total sum upto that page   each page takes

            If boolIsLastPage Then
                .DrawText("Total " & m_printStyleSheet.CurrencySymbol, 0, sngTop - 0.18, .Width - (m_singPseudoRightMargin + Me.m_printStyleSheet.CashColumnWidth * 0.39 + 0.1), 0.25)
            Else
                .DrawText("Total carried to next page  " & m_printStyleSheet.CurrencySymbol, 0, sngTop - 0.18, .Width - (m_singPseudoRightMargin + Me.m_printStyleSheet.CashColumnWidth * 0.39 + 0.1), 0.25)
            End If

            .Font = CashColumnFont(8, FontStyle.Regular)

            'Add as many lines as we need to refelc the subsections
            sngTop -= 0.25
            .DrawLine(.Margins.Left, sngTop, .Width - m_singPseudoRightMargin, sngTop)
            sngTop -= 0.25
            .DrawLine(.Margins.Left, sngTop, .Width - m_singPseudoRightMargin, sngTop)
            sngTop -= 0.25
            .DrawLine(.Margins.Left, sngTop, .Width - m_singPseudoRightMargin, sngTop)
            listSections.Sort()
            ' Rows are drawn upwards, so reversing the ascending sort makes them read ascending
            ' from top to bottom. This sorts the passed list in place.
            listSections.Reverse()
            If m_printStyleSheet.StartSectionOnNewPage Then
                For Each csTMP As CashColumnSectionInfo In listSections
                    .DrawText(csTMP.SectionTitle & " (page " & (csTMP.FirstPage + m_intPageOffset) & ") ", 0, sngTop - 0.18, .Width - (m_singPseudoRightMargin + Me.m_printStyleSheet.CashColumnWidth * 0.39 + 0.1), 0.25)

                    sngTop -= 0.25
                    .DrawLine(.Margins.Left, sngTop, .Width - m_singPseudoRightMargin, sngTop)
                Next

            Else
                For Each csTMP As CashColumnSectionInfo In listSections

                    .DrawText("Page " & (csTMP.FirstPage + m_intPageOffset), 0, sngTop - 0.18, .Width - (m_singPseudoRightMargin + Me.m_printStyleSheet.CashColumnWidth * 0.39 + 0.1), 0.25)

                    sngTop -= 0.25
                    .DrawLine(.Margins.Left, sngTop, .Width - m_singPseudoRightMargin, sngTop)
                Next
            End If
            ' Blank rows pad the page up to m_intCCDevisor entries.
            If listSections.Count < m_intCCDevisor Then

                For i As Integer = listSections.Count To m_intCCDevisor - 1
                    sngTop -= 0.25
                    .DrawLine(.Margins.Left, sngTop, .Width - m_singPseudoRightMargin, sngTop)
                Next
            End If

            sngTop -= 0.25
            .DrawLine(.Margins.Left, sngTop, .Width - m_singPseudoRightMargin, sngTop)
            If Not boolIsFirstPage Then
                .DrawText("Total carried forward from previous page  ", 0, sngTop - 0.18, .Width - (m_singPseudoRightMargin + Me.m_printStyleSheet.CashColumnWidth * 0.39 + 0.1), 0.25)
            Else
                .DrawText("Preliminaries  ", 0, sngTop - 0.18, .Width - (m_singPseudoRightMargin + Me.m_printStyleSheet.CashColumnWidth * 0.39 + 0.1), 0.25)
            End If
            sngTop -= 0.25
            .DrawLine(.Margins.Left, sngTop, .Width - m_singPseudoRightMargin, sngTop)
            .Font = CashColumnFont(8, FontStyle.Bold)
            .DrawText("Tender Summary (page " & intCurrentPage & " of " & intTotalPages & ") ", 0, sngTop - 0.18, .Width - (m_singPseudoRightMargin + Me.m_printStyleSheet.CashColumnWidth * 0.39 + 0.1), 0.25)
            'Add the Column Header at the very end
            sngLeft = .Width - (m_singPseudoRightMargin + Me.m_printStyleSheet.CashColumnWidth * 0.39) + 0.05

            sngWidth = Me.m_printStyleSheet.CashColumnWidth * 0.39 - 0.05
            sngHeight = 1
            .TextAlignment = DataDynamics.ActiveReports.TextAlignment.Center
            .DrawText(m_printStyleSheet.GetCashColumnTitle(m_printStyleSheet.CashColumnTotal - 1), sngLeft, sngTop - 0.18, sngWidth, sngHeight)
            sngTop -= 0.25
            ' The column rules run from the heading row down to the total line.
            .DrawLine(.Width - m_singPseudoRightMargin, sngTop, .Width - m_singPseudoRightMargin, sngBottomLine)
            .DrawLine(.Width - (m_singPseudoRightMargin + Me.m_printStyleSheet.CashColumnWidth * 0.39), sngTop, .Width - (m_singPseudoRightMargin + Me.m_printStyleSheet.CashColumnWidth * 0.39), sngBottomLine)
            'End the page with the report legend
            .TextAlignment = DataDynamics.ActiveReports.TextAlignment.Right
            Dim strLegend As String = ""

            ' The font is 8 point bold here, so the legend is 10 point.
            .Font = CashColumnFont(.Font.Size + 2, FontStyle.Bold)
            strLegend = m_printStyleSheet.GetSelectedStyle("Title").GetExtraOption("TitleText")
            .DrawText(strLegend, .Margins.Left, .Margins.Top + Me.PageHeader.Height + 0.15, .Width - (.Margins.Left + m_singPseudoRightMargin), 1)


        End With
    End Sub
    ''' <summary>
    ''' Single-page version. It always has signatures and lists every entry without padding, which
    ''' is why GeneralSummary allows up to 22 or 25 entries here.
    ''' </summary>
    Private Sub DrawGeneralSummaryPage(ByVal pageToDrawOn As DataDynamics.ActiveReports.Document.Page)
        With pageToDrawOn

            .ForeColor = Color.Black
            .TextAlignment = DataDynamics.ActiveReports.TextAlignment.Right
            Dim sngLeft As Single
            Dim sngTop As Single
            Dim sngWidth As Single
            Dim sngHeight As Single
            sngLeft = .Width - (m_singPseudoRightMargin + 2.34)
            .Font = CashColumnFont(8, FontStyle.Regular)
            sngTop = .Height - (.Margins.Bottom + Me.PageFooter.Height)
            Dim sngBottomLine As Single
            .DrawLine(sngLeft, sngTop, .Width - m_singPseudoRightMargin, sngTop)
            .DrawText("Date", .Margins.Left, sngTop - 0.15, .Width - (.Margins.Left + m_singPseudoRightMargin + 2.45), 0.25)
            sngTop -= 0.35
            .DrawLine(sngLeft, sngTop, .Width - m_singPseudoRightMargin, sngTop)
            .DrawText("For and on behalf of", .Margins.Left, sngTop - 0.15, .Width - (.Margins.Left + m_singPseudoRightMargin + 2.45), 0.25)
            sngTop -= 0.35
            .DrawLine(sngLeft, sngTop, .Width - m_singPseudoRightMargin, sngTop)
            .DrawText("Signed", .Margins.Left, sngTop - 0.15, .Width - (.Margins.Left + m_singPseudoRightMargin + 2.45), 0.25)

            sngTop -= 0.75
            sngBottomLine = sngTop
            .DrawLine(.Margins.Left, sngTop, .Width - m_singPseudoRightMargin, sngTop)
            'Add the next line if necessary


            .Font = CashColumnFont(8, FontStyle.Bold)
            'Total brought forward from previous page........................  total sum upto that page   each page takes
            .DrawText("Total  " & m_printStyleSheet.CurrencySymbol, 0, sngTop - 0.18, .Width - (m_singPseudoRightMargin + Me.m_printStyleSheet.CashColumnWidth * 0.39 + 0.1), 0.25)

            .Font = CashColumnFont(8, FontStyle.Regular)

            'Add as many lines as we need to refelc the subsections
            sngTop -= 0.25
            .DrawLine(.Margins.Left, sngTop, .Width - m_singPseudoRightMargin, sngTop)
            sngTop -= 0.25
            .DrawLine(.Margins.Left, sngTop, .Width - m_singPseudoRightMargin, sngTop)
            sngTop -= 0.25
            .DrawLine(.Margins.Left, sngTop, .Width - m_singPseudoRightMargin, sngTop)
            Dim listSections As New System.Collections.Generic.List(Of CashColumnSectionInfo)
            listSections.AddRange(Me.m_listCashColumnSections.Values)
            listSections.Sort()
            listSections.Reverse()
            If m_printStyleSheet.StartSectionOnNewPage Then
                For Each csTMP As CashColumnSectionInfo In listSections
                    .DrawText(csTMP.SectionTitle & " (page " & (csTMP.FirstPage + m_intPageOffset) & ") ", 0, sngTop - 0.18, .Width - (m_singPseudoRightMargin + Me.m_printStyleSheet.CashColumnWidth * 0.39 + 0.1), 0.25)

                    sngTop -= 0.25
                    .DrawLine(.Margins.Left, sngTop, .Width - m_singPseudoRightMargin, sngTop)

                Next
            Else
                For Each csTMP As CashColumnSectionInfo In listSections

                    .DrawText("Page " & (csTMP.FirstPage + m_intPageOffset), 0, sngTop - 0.18, .Width - (m_singPseudoRightMargin + Me.m_printStyleSheet.CashColumnWidth * 0.39 + 0.1), 0.25)

                    sngTop -= 0.25
                    .DrawLine(.Margins.Left, sngTop, .Width - m_singPseudoRightMargin, sngTop)

                Next
            End If

            sngTop -= 0.25
            .DrawLine(.Margins.Left, sngTop, .Width - m_singPseudoRightMargin, sngTop)
            .Font = CashColumnFont(8, FontStyle.Bold)
            .DrawText("Preliminaries", 0, sngTop - 0.18, .Width - (m_singPseudoRightMargin + Me.m_printStyleSheet.CashColumnWidth * 0.39 + 0.1), 0.25)

            sngTop -= 0.25
            .DrawLine(.Margins.Left, sngTop, .Width - m_singPseudoRightMargin, sngTop)
            .Font = CashColumnFont(8, FontStyle.Bold)
            .DrawText("Tender Summary", 0, sngTop - 0.18, .Width - (m_singPseudoRightMargin + Me.m_printStyleSheet.CashColumnWidth * 0.39 + 0.1), 0.25)
            'Add the Column Header


            sngLeft = .Width - (m_singPseudoRightMargin + Me.m_printStyleSheet.CashColumnWidth * 0.39) + 0.05
            sngWidth = Me.m_printStyleSheet.CashColumnWidth * 0.39 - 0.05
            sngHeight = 1
            .TextAlignment = DataDynamics.ActiveReports.TextAlignment.Center
            .DrawText(m_printStyleSheet.GetCashColumnTitle(m_printStyleSheet.CashColumnTotal - 1), sngLeft, sngTop - 0.18, sngWidth, sngHeight)
            sngTop -= 0.25
            .DrawLine(.Width - m_singPseudoRightMargin, sngTop, .Width - m_singPseudoRightMargin, sngBottomLine)
            .DrawLine(.Width - (m_singPseudoRightMargin + Me.m_printStyleSheet.CashColumnWidth * 0.39), sngTop, .Width - (m_singPseudoRightMargin + Me.m_printStyleSheet.CashColumnWidth * 0.39), sngBottomLine)

            'End the page with the report legend
            .TextAlignment = DataDynamics.ActiveReports.TextAlignment.Right
            Dim strLegend As String = ""

            .Font = CashColumnFont(.Font.Size + 2, FontStyle.Bold)
            strLegend = m_printStyleSheet.GetSelectedStyle("Title").GetExtraOption("TitleText")
            .DrawText(strLegend, .Margins.Left, .Margins.Top + Me.PageHeader.Height + 0.15, .Width - (.Margins.Left + m_singPseudoRightMargin), 1)


        End With
    End Sub
    Private Sub gfSectionBasedGeneralSummary_AfterPrint(ByVal sender As Object, ByVal e As System.EventArgs) Handles gfSectionBasedGeneralSummary.AfterPrint

        ' BeforePrint must run first so m_intPageOfGeneralSummary still holds the first summary
        ' page here. Example: start 20, end 22 gives a length of 2, and the field becomes 22, the
        ' last summary page.
        m_intLengthOfGenSummary = m_intPageNumber - m_intPageOfGeneralSummary
        m_intPageOfGeneralSummary = m_intPageNumber

    End Sub

    Private Sub gfSectionBasedGeneralSummary_BeforePrint(ByVal sender As Object, ByVal e As System.EventArgs) Handles gfSectionBasedGeneralSummary.BeforePrint

        ' Counting stops so the summary's own pages get no entries. Any entry already made for
        ' this page is dropped, and Remove does nothing if there is none.
        m_boolStartCountingPages = False

        If Me.m_printStyleSheet.CashColumnTotal > 0 And Not Me.m_printStyleSheet.StartSectionOnNewPage Then
            Me.m_listCashColumnSections.Remove(Me.m_intPageNumber)
        End If
        Me.m_intPageOfGeneralSummary = Me.m_intPageNumber


    End Sub

    Private Sub gfSectionBasedGeneralSummary_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles gfSectionBasedGeneralSummary.Format


        If Me.m_printStyleSheet.CashColumnTotal > 0 Then
            ' The live dictionary is passed. Entries made after this point are still added to the
            ' same object.
            srGeneralSummary.Report = New arSummaryCollections(Me.m_printStyleSheet, Me.m_listCashColumnSections)
            Me.gfSectionBasedGeneralSummary.Visible = True
        Else
            Me.srGeneralSummary.Visible = False
            Me.gfSectionBasedGeneralSummary.Visible = False
        End If

    End Sub


    ''' <summary>
    ''' Wording depends on the mode. Continuous pages and non-final section pages carry a page total
    ''' forward. A section's last page totals the section for the tender summary. The override is
    ''' for collection pages that continue onto the next page.
    ''' </summary>
    Private Sub DrawCashColumnTotalText(ByVal pageToDrawOn As DataDynamics.ActiveReports.Document.Page, ByVal objSectTmp As CashColumnSectionInfo, ByVal bIsCollectionPage As Boolean, Optional ByVal bIsSectSummary As Boolean = False, Optional ByVal bMultiPageSectionCollectionOveride As Boolean = False)
        '*************************
        '*Here we place the text linking the collection data 
        '*************************

        Dim sngBottomPageStart As Single
        Dim strTotalText As String
        Dim strCarryForwardText As String
        If Not bMultiPageSectionCollectionOveride Then
            If Not m_printStyleSheet.StartSectionOnNewPage Then
                strTotalText = "Total for page <Currency Symbol>"
                strCarryForwardText = "To be carried forward to Tender Summary (page <General Summary Page #>)  "
            Else
                If Not bIsCollectionPage Then
                    strTotalText = "Total for page <Currency Symbol>"
                    strCarryForwardText = "To be carried forward to Section <Number> collection (page <Summary Page #>)  "
                Else
                    If bIsSectSummary Then
                        strTotalText = "Total for page <Currency Symbol>"
                        strCarryForwardText = "To be carried forward to Section <Number> collection (page <Summary Page #>)  "
                    Else
                        strTotalText = "Total for Section <Number> <Currency Symbol>"

                        strCarryForwardText = "To be carried forward to Tender Summary (page <General Summary Page #>)  "

                    End If
                End If
            End If
        Else

            strTotalText = "Total for page <Currency Symbol>"
            strCarryForwardText = "To be carried to next page  "
        End If
        strTotalText = strTotalText.Replace("<Currency Symbol>", m_printStyleSheet.CurrencySymbol)
        ' Without a section entry the <Number> and <Summary Page #> placeholders stay unfilled.
        ' Only the continuous mode wording, which has none, is used that way.
        If Not objSectTmp Is Nothing Then
            strTotalText = strTotalText.Replace("<Number>", objSectTmp.SectionNumber)
            strCarryForwardText = strCarryForwardText.Replace("<Number>", objSectTmp.SectionNumber)
            If m_printStyleSheet.DisplaySectionCollection Then
                strCarryForwardText = strCarryForwardText.Replace("<Summary Page #>", objSectTmp.PageOfSectionCollection)
            Else
                ' With no separate collection pages, the reference falls back to the section's own
                ' last page. A PageOfSectionCollection of 13 prints as page 12.
                strCarryForwardText = strCarryForwardText.Replace("<Summary Page #>", objSectTmp.PageOfSectionCollection - 1)
            End If
        End If

        ' This is the last page of the tender summary, not its first. Continuing summary pages run
        ' backwards from it.
        strCarryForwardText = strCarryForwardText.Replace("<General Summary Page #>", m_intPageOfGeneralSummary + m_intPageOffset)

        With pageToDrawOn
            .ForeColor = Color.Black
            .Font = CashColumnFont(8, FontStyle.Bold)
            .TextAlignment = DataDynamics.ActiveReports.TextAlignment.Right
            sngBottomPageStart = .Height - (.Margins.Bottom + Me.PageFooter.Height)
            ' Both lines sit just below the footer-top rule, at 0.05 and 0.25, left of the
            ' rightmost cash column.
            .DrawText(strTotalText, _
              0, sngBottomPageStart + 0.05, _
              .Width - (m_singPseudoRightMargin + Me.m_printStyleSheet.CashColumnWidth * 0.39 + 0.1), 1)
            .Font = CashColumnFont(8, FontStyle.Regular)

            .DrawText(strCarryForwardText, _
              0, sngBottomPageStart + 0.25, _
              .Width - (m_singPseudoRightMargin + Me.m_printStyleSheet.CashColumnWidth * 0.39 + 0.1), 1)
        End With

    End Sub
    ''' <summary>
    ''' Draws the collection for one section on the pages following it, listing each section page
    ''' with the column for its amount. Longer sections split the list over several pages with
    ''' carried-forward rows.
    ''' </summary>
    Private Sub DrawSectionCollections(ByVal objSectTmp As CashColumnSectionInfo)

        'Draw a continuing collection column at the bottom of the page
        'First establish the number of pages it will take - 33 entries per sheet
        'A problem is that the rules on s. collections is that if the section 
        'runs over a collection is done on that page - i.e. no page ever starts
        'with the rolling over of a previous sections collection
        Dim intCountOfSectionPages As Integer
        Dim intStartPage As Integer
        Dim intEndPage As Integer
        intStartPage = objSectTmp.FirstPage
        intEndPage = objSectTmp.LastPage
        intCountOfSectionPages = 1
        If Not intStartPage = intEndPage Then 'src same page
            'src label on the one page
            intCountOfSectionPages = (intEndPage - intStartPage + 1) \ MOD_SECTION_COLLECTIONS
            If (intEndPage - intStartPage + 1) Mod MOD_SECTION_COLLECTIONS > 0 Then
                intCountOfSectionPages += 1
            End If

        End If

        For i As Integer = 0 To intCountOfSectionPages - 1
            If intCountOfSectionPages > 1 Then


                If i > 0 Then
                    intStartPage = intEndPage + 1
                    If (objSectTmp.LastPage - intStartPage) >= MOD_SECTION_COLLECTIONS Then
                        intEndPage = (intStartPage + 32)
                    Else
                        intEndPage = objSectTmp.LastPage
                    End If
                Else
                    If (objSectTmp.LastPage - intStartPage) >= MOD_SECTION_COLLECTIONS Then
                        intEndPage = (intStartPage + 32)
                    Else
                        intEndPage = objSectTmp.LastPage
                    End If
                End If

            End If

            Dim pgTMp As DataDynamics.ActiveReports.Document.Page
            ' LastPage is 1-based while Pages is 0-based, so index LastPage + i is the (i+1)-th
            ' page after the section. These are the collection pages that gfSectionCollections
            ' forces after each section.
            pgTMp = Me.Document.Pages.Item(objSectTmp.LastPage + i)
            Dim sngLeft As Single
            Dim sngTop As Single
            Dim sngWidth As Single
            Dim sngHeight As Single
            With pgTMp
                .ForeColor = Color.Black
                .TextAlignment = DataDynamics.ActiveReports.TextAlignment.Right

                Dim sngBottomPageStart As Single
                Dim strCollectionText As String

                sngBottomPageStart = .Height - (.Margins.Bottom + Me.PageFooter.Height)
                .DrawLine(.Margins.Left, sngBottomPageStart, .Width - m_singPseudoRightMargin, sngBottomPageStart)
                'Draw the column for the current total for each page

                If Not intCountOfSectionPages = 1 Then
                    If i < intCountOfSectionPages - 1 Then
                        DrawCashColumnTotalText(pgTMp, objSectTmp, True, False, True)
                    Else
                        DrawCashColumnTotalText(pgTMp, objSectTmp, True, False, False)

                    End If
                Else
                    DrawCashColumnTotalText(pgTMp, objSectTmp, True, False, False)
                End If

                .Font = CashColumnFont(8, FontStyle.Regular)


                ' Rows are drawn from the bottom up, highest page first, so they read ascending
                ' down the page. Front matter pages are skipped.
                For j As Integer = intEndPage To intStartPage Step -1
                    If j > m_intStartCashColumnsPage Then
                        'now place the collection total
                        'Draw a line from the bottom back 1" to seperate the totals
                        ' and then place the page number, description and collection amount for that page
                        .DrawLine(.Margins.Left, sngBottomPageStart, .Width - m_singPseudoRightMargin, sngBottomPageStart)
                        sngBottomPageStart -= 0.25
                        .DrawText("Page " & (j + m_intPageOffset), _
                        0, sngBottomPageStart + 0.05, _
                        .Width - (m_singPseudoRightMargin + Me.m_printStyleSheet.CashColumnWidth * 0.39 + 0.1), 1)

                    End If


                Next
                ' Only collection pages after the first carry a brought-forward row.
                If i > 0 Then
                    .DrawLine(.Margins.Left, sngBottomPageStart, .Width - m_singPseudoRightMargin, sngBottomPageStart)
                    sngBottomPageStart -= 0.25

                    .DrawText("Total carried forward from previous page ", _
                        0, sngBottomPageStart + 0.05, _
                        .Width - (m_singPseudoRightMargin + Me.m_printStyleSheet.CashColumnWidth * 0.39 + 0.1), 1)
                End If

                sngBottomPageStart -= 0.25

                sngLeft = .Width - (m_singPseudoRightMargin + Me.m_printStyleSheet.CashColumnWidth * 0.39) + 0.05
                sngTop = sngBottomPageStart + 0.05
                sngWidth = Me.m_printStyleSheet.CashColumnWidth * 0.39 - 0.05
                sngHeight = 0.25
                strCollectionText = "Collection for Section " & objSectTmp.SectionTitle
                'Draw vertical line to left of column
                .DrawLine(.Width - m_singPseudoRightMargin, sngBottomPageStart, .Width - m_singPseudoRightMargin, .Height - (.Margins.Bottom + Me.PageFooter.Height / 2))

                .DrawLine(.Width - (m_singPseudoRightMargin + Me.m_printStyleSheet.CashColumnWidth * 0.39), sngBottomPageStart, .Width - (m_singPseudoRightMargin + Me.m_printStyleSheet.CashColumnWidth * 0.39), .Height - (.Margins.Bottom + Me.PageFooter.Height / 2))
                .TextAlignment = DataDynamics.ActiveReports.TextAlignment.Center
                .DrawText(m_printStyleSheet.GetCashColumnTitle(m_printStyleSheet.CashColumnTotal - 1), sngLeft, sngTop, sngWidth, sngHeight)
                .TextAlignment = DataDynamics.ActiveReports.TextAlignment.Right
                .Font = CashColumnFont(8, FontStyle.Bold)
                .DrawText(strCollectionText, _
                  0, sngBottomPageStart + 0.05, _
                  .Width - (m_singPseudoRightMargin + Me.m_printStyleSheet.CashColumnWidth * 0.39 + 0.1), 1)

            End With

        Next

    End Sub

    ''' <summary>
    ''' The field must exist before records are read, because the group header below groups on it.
    ''' </summary>
    Private Sub arSchedule_DataInitialize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.DataInitialize

        ' here we set up the filed that the report will be drawn with.
        Me.Fields.Add("Section")

        ' we now us a grouping header to control the data control of the report
        Me.ghSectionCollections.DataField = "Section"
    End Sub
    Private Sub Detail_BeforePrint(ByVal sender As Object, ByVal e As System.EventArgs) Handles Detail.BeforePrint
        ' Body pages always show headers and footers.
        m_boolHideHFonThisPage = False
        'First thing we do is check for any pending section numbers in the queue for 
        'SectionPages, if there are any then add them to the section page collection
        If m_quePendingSectionPages.Count > 0 Then
            ' This completes an entry as "Number||Title||page", the same shape as the
            ' constructor's "||0" placeholders. One queued section is taken per print, using the
            ' page number at print time plus the offset.
            m_listSectionPages.Add(m_quePendingSectionPages.Dequeue & (m_intPageNumber + m_intPageOffset).ToString())
        End If

    End Sub

    Private Sub Detail_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles Detail.Format

        m_boolHideHFonThisPage = False

        ' m_intCurrent walks m_listSections in step with the data source. Once it passes the end,
        ' nothing is formatted.
        If m_intCurrent < m_listSections.Count Then
            Dim objSectTmp As SchedData.SDHeading


            'Select the next section 
            objSectTmp = m_listSections.Item(m_intCurrent)
            m_intCurrent = m_intCurrent + 1

            ' Set before any exit. Each new value starts a group, so every section ends with
            ' gfSectionCollections.
            Me.Fields("Section").Value = objSectTmp.Number
            If modProgress.ProgressCanceled Then
                Me.Cancel()
                Exit Sub
            End If

            If m_printStyleSheet.CashColumnTotal > 0 And Not m_printStyleSheet.StartSectionOnNewPage Then
                m_boolStartCountingPages = True
            End If

            If m_printStyleSheet.CashColumnTotal > 0 And m_printStyleSheet.StartSectionOnNewPage Then
                m_objCurrentCashColumnSectionInfo = New CashColumnSectionInfo()
                ' FirstPage is the page counter when the section is formatted.
                m_objCurrentCashColumnSectionInfo.FirstPage = m_intPageNumber
                m_objCurrentCashColumnSectionInfo.SectionNumber = objSectTmp.Number
                m_objCurrentCashColumnSectionInfo.SectionTitle = objSectTmp.Number & " " & objSectTmp.Title
                ' The section number is the dictionary key, so two sections with the same Number
                ' throw on Add.
                m_listCashColumnSections.Add(objSectTmp.Number, m_objCurrentCashColumnSectionInfo)
            End If
            Me.Detail.AddBookmark(objSectTmp.Number & " " & objSectTmp.Title)

            m_quePendingSectionPages.Enqueue(objSectTmp.Number & "||" & objSectTmp.Title & "||")
            'Update the Progress%Bar 
            Dim strTitle As String = objSectTmp.Title
            ' Long titles are cut to 24 characters, trailing spaces are trimmed, and "..." is
            ' added. A 30-character title becomes at most 27 characters.
            If strTitle.Length > 25 Then
                strTitle = strTitle.Remove(24)
                strTitle = strTitle.TrimEnd(" "c)
                strTitle = strTitle & "..."
            End If
            UpdateProgress("Processing section: " & objSectTmp.Number & " " & strTitle)

            'Create the next add the values to the section report

            repSectionHeading = New arSchedSection(m_xslDoc, m_printStyleSheet, objSectTmp.Number & " " & objSectTmp.Title)
            repSectionHeading.ReInitalise(objSectTmp)
            Me.srSections.Report = repSectionHeading
        End If

    End Sub

    ''' <summary>
    ''' Runs once every page exists. The front matter is rebuilt here with final page numbers, and
    ''' then the cash columns are drawn onto the finished pages. The TOC must be swapped in first,
    ''' because every cash column drawing finds its page by index.
    ''' </summary>
    Private Sub arSchedule_ReportEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.ReportEnd

        'Figure out how many pages cash coumns will start
        ' This should equal the number of pages in the title and summary collection report. 
        m_intStartCashColumnsPage = 0


        If m_printStyleSheet.DisplayTitlePage > TitlePageStatus.None Then

            Dim tmpTitle As arTitlePage
            tmpTitle = New arTitlePage(m_xslDoc, m_printStyleSheet, m_xmlHeadersFootersRTFOutDoc, 1, Me.Document.Pages.Count)

            tmpTitle.Run()
            ' Only the page count of this run is used. It is the zero-based index where the TOC,
            ' or else the body, begins.
            m_intStartCashColumnsPage = tmpTitle.Document.Pages.Count


        End If
        If m_printStyleSheet.DisplayTOC Then
            Dim intTocPageCount As Integer = 0
            'build an array of the pages that the headings are on - just stack the titles

            If Not Me.ghTitle.Visible Then
                m_intTocStart = 0
            End If
            Dim tocTmp As arTOC = New arTOC(m_listSectionPages, m_xslDoc, m_printStyleSheet, m_xmlHeadersFootersRTFOutDoc, m_intTocStart, Me.Document.Pages.Count)
            tocTmp.Run()
            ' After this, m_intStartCashColumnsPage is the number of title and TOC pages. That is
            ' also the zero-based index of the first body page. Cash columns and collection rows
            ' are never drawn on pages before it.
            m_intStartCashColumnsPage = m_intStartCashColumnsPage + tocTmp.Document.Pages.Count

            If Me.ghTOC.Visible Then
                intTocPageCount = tocTmp.Document.Pages.Count
                For intTocPage As Integer = 0 To intTocPageCount - 1
                    ' The number of pages removed is the final TOC's page count. The provisional
                    ' TOC built in the constructor must therefore have the same length, or the
                    ' body pages shift and every cash column index lands on the wrong page.
                    Me.Document.Pages.RemoveAt(m_intTocStart)
                Next

                Me.Document.Pages.InsertRange(m_intTocStart, tocTmp.Document.Pages)
            End If
        End If

        If m_printStyleSheet.CashColumnTotal > 0 Then
            'Draw Cash Columns
            DrawCashColumns()


        End If

    End Sub

    ''' <summary>
    ''' Pages after the TOC show headers and footers.
    ''' </summary>
    Private Sub ghTOC_AfterPrint(ByVal sender As Object, ByVal e As System.EventArgs) Handles ghTOC.AfterPrint
        ' not sure why we are resetting this
        m_boolHideHFonThisPage = False
    End Sub

    Private Sub gfSectionCollections_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles gfSectionCollections.Format
        'Measure the amount of room we need for the count of items
        ' 33 in a collection report page below the column header
        Dim intCountOfSectionPages As Integer
        Dim intCount As Integer = 0

        Dim intCountOfExtraRows As Integer
        Try
            ' If the subreport is missing or is not an arSchedSection, the count stays 0 and the
            ' footer is not extended.
            intCount = CType(Me.srSections.Report, arSchedSection).m_intPageCount
        Catch ex As Exception
            ' didn't load
        End Try

        ' Rows are estimated at 33 per collection page. Each page beyond the first adds 10 to the
        ' footer height so the collection spills onto further pages. Example: 40 section pages
        ' gives 2 pages and a height of 10.
        intCountOfSectionPages = intCount \ MOD_SECTION_COLLECTIONS
        intCountOfExtraRows = intCount Mod MOD_SECTION_COLLECTIONS
        If intCountOfExtraRows > 0 Then
            intCountOfSectionPages += 1
        End If
        'If the number of entries is greater than about 20 then we will need to add
        'some extra space for the comprehensive ending report.
        If intCountOfSectionPages > 1 Then
            'extend the size of the footer
            Me.gfSectionCollections.Height = 10 * (intCountOfSectionPages - 1)
        End If

    End Sub

    Private Function CashColumnFont(ByVal sngSize As Single, ByVal fsStyle As FontStyle) As Font
        If m_cashColmStyle Is Nothing Then Return New Font(SystemFonts.DefaultFont.FontFamily, sngSize, fsStyle)
        Return New Font(m_cashColmStyle.FontFamily, sngSize, fsStyle)
    End Function

End Class
