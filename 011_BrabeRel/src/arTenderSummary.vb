' Builds a tender financial summary report from print options and a tender-summary XML document.
' Setup applies margins, control widths, fonts, the optional notes block and the revision and
' title flags, then makes the group header tall enough that the engine produces enough pages for
' all item rows. When the report ends, the table is drawn straight onto the rendered pages. A
' single-page document is drawn bottom-up from a freshly built list, and a multi-page document is
' drawn top-down by dequeuing items. The drawing routines rely on fields set during setup: the
' item queue, the items-per-page count, the extra-last-page flag, the revision flag and the fonts.
Option Explicit On

Imports BrabeRel.modPublicMethods

Imports System.Collections.Generic

Public Class arTenderSummary

    ''' <summary>
    ''' Order matters here. The margins must be set before SetControlsSize, because the widths are
    ''' derived from them. The notes visibility must be settled before StretchGroupHeaderForItems, which reads
    ''' txtAddtionalNotes.Visible to size the last page.
    ''' </summary>
    Private Sub InitializeCustom(ByVal objPrintOptions As clsPrintOptions, _
                                    ByRef objSpecification As SpecData2.Specification)
        ' Reused first for each queued TSItem, then assigned a default-constructed item after the
        ' loop.
        Dim objItem As clsTenderItem

        m_objPrintOptions = objPrintOptions
        ' Every later step reads this one document: the notes node, the root flags, the currency
        ' symbol and the item children.
        m_xmlTenderSummary = objPrintOptions.TenderSummaryXML

        'run setup routines
        SetMargins()
        SetControlsSize()

        txtDocumentTitle.Text = objSpecification.Title
        SetReportTypeValue()
        'Set style
        Dim intR, intG, intB As Integer

        ' The colour code is split into three integers, which are then combined as red, green and
        ' blue into the colour used for all report text and drawn captions.
        GetColorCodeToRGB(objSpecification.StyleSheet.TenderSummaryStyle.Color, intR, intG, intB)
        m_objFontColour = System.Drawing.Color.FromArgb(intR, intG, intB)

        ' The drawing routines use these two 10-point fonts for table text. The designed text
        ' boxes below take only the font family and keep their own size and style.
        m_objFont = New Drawing.Font(objSpecification.StyleSheet.TenderSummaryStyle.Font, 10, Drawing.FontStyle.Regular)
        m_objFontBold = New Drawing.Font(objSpecification.StyleSheet.TenderSummaryStyle.Font, 10, Drawing.FontStyle.Bold)

        txtDocumentTitle.ForeColor = m_objFontColour
        txtDocumentTitle.Font = New Drawing.Font(m_objFont.FontFamily, txtDocumentTitle.Font.Size, txtDocumentTitle.Font.Style)
        txtReportType.ForeColor = m_objFontColour
        txtReportType.Font = New Drawing.Font(m_objFont.FontFamily, txtReportType.Font.Size, txtReportType.Font.Style)
        txtAddtionalNotes.ForeColor = m_objFontColour
        txtAddtionalNotes.Font = New Drawing.Font(m_objFont.FontFamily, txtAddtionalNotes.Font.Size, txtAddtionalNotes.Font.Style)
        tbBehalf.ForeColor = m_objFontColour
        tbBehalf.Font = New Drawing.Font(m_objFont.FontFamily, tbBehalf.Font.Size, tbBehalf.Font.Style)
        tbSign.ForeColor = m_objFontColour
        tbSign.Font = New Drawing.Font(m_objFont.FontFamily, tbSign.Font.Size, tbSign.Font.Style)
        tbDate.ForeColor = m_objFontColour
        tbDate.Font = New Drawing.Font(m_objFont.FontFamily, tbDate.Font.Size, tbDate.Font.Style)

        Dim xmlNotesNode As Xml.XmlElement
        ' The XPath searches the whole document and returns the first Notes element. The notes
        ' show only when Enabled is exactly "True", because the comparison is case-sensitive. A
        ' missing node and any other value both hide the notes and shift the signature block.
        xmlNotesNode = m_xmlTenderSummary.SelectSingleNode("//Notes")
        If Not xmlNotesNode Is Nothing Then
            If xmlNotesNode.GetAttribute("Enabled") = "True" Then
                txtAddtionalNotes.Visible = True
                txtAddtionalNotes.Text = xmlNotesNode.InnerText
            Else
                txtAddtionalNotes.Visible = False
                AdjustForNoNotes()
            End If
        Else
            txtAddtionalNotes.Visible = False
            AdjustForNoNotes()
        End If

        ' Runs after the visibility branch above, so the last-page row limit of 20 or 23 matches
        ' the final state of the notes box.
        StretchGroupHeaderForItems()

        ' An attribute that is missing gives an empty string, so only an exact "True" turns
        ' revisions on. SuppressRevisions is checked second, so it wins when both attributes are
        ' "True".
        If m_xmlTenderSummary.DocumentElement.GetAttribute("HasRevisions") = "True" Then
            m_bShowRevisions = True
        Else
            m_bShowRevisions = False
        End If

        If m_xmlTenderSummary.DocumentElement.GetAttribute("SuppressRevisions") = "True" Then
            m_bShowRevisions = False
        End If

        ' When the override is absent, m_bTitleOverride is left untouched and the default
        ' "Financial Summary" caption is drawn.
        If m_xmlTenderSummary.DocumentElement.GetAttribute("HasTitleOverride") = "True" Then
            m_bTitleOverride = True
            m_strTitleOverride = m_xmlTenderSummary.DocumentElement.GetAttribute("TitleOverride")
        End If

        ' Drawn as the cost column heading and appended to each Total label. A missing attribute
        ' leaves it empty.
        m_strCurrencySymbol = m_xmlTenderSummary.DocumentElement.GetAttribute("CurrencySymbol")

        ' Rebuilt on each call. DrawMultiTables empties this queue in document order, and any
        ' items still left after the last page are reported.
        m_lstOfItems = New Queue(Of clsTenderItem)

        ' The loop variable is typed XmlElement, so each child of the root is expected to be an
        ' element. Only children named TSItem become items.
        For Each xmlTSItem As Xml.XmlElement In m_xmlTenderSummary.DocumentElement.ChildNodes
            If xmlTSItem.Name = "TSItem" Then
                objItem = New clsTenderItem(xmlTSItem)
                m_lstOfItems.Enqueue(objItem)
            End If
        Next

        objItem = New clsTenderItem
    End Sub

    ''' <summary>
    ''' Works out how many row-heights the group header must reserve so that the layout engine
    ''' creates enough pages. It also stores m_intItemsPerPage and m_bExtraLastPageFlag, which
    ''' DrawMultiTables later uses to place rows on each page.
    ''' </summary>
    Private Sub StretchGroupHeaderForItems()
        Dim intMaxItemsPerPage, intLeftOverRows, intPages, intHeaderRows As Integer
        Dim intLines As Integer
        Dim sngPageHeight, sngPrintRegion As Single
        Dim intProportionalRows As Integer
        Dim intTotalItems As Integer

        intHeaderRows = 6
        sngPageHeight = PageSettings.PaperHeight
        sngPrintRegion = PageSettings.Margins.Top + PageSettings.Margins.Bottom + ReportHeader.Height
        ' The Single product is rounded to a whole number before integer division. For example, an
        ' available height of 9 gives 90 \ 3 = 30 rows per page.
        intMaxItemsPerPage = ((sngPageHeight - sngPrintRegion) * 10) \ 3
        ' The count covers every child of the root, minus one.
        intTotalItems = m_xmlTenderSummary.DocumentElement.ChildNodes.Count - 1
        intPages = intTotalItems \ intMaxItemsPerPage
        intLeftOverRows = intTotalItems Mod intMaxItemsPerPage

        ' Adds six rows for each full page. Example: 39 items at 30 per page gives 1 page with 9
        ' left over, then 39 + 6 = 45 proportional rows, so intLines is 1 and 15 rows are left
        ' over.
        intProportionalRows = intTotalItems + (intPages * intHeaderRows)

        intLines = intProportionalRows \ intMaxItemsPerPage
        intLeftOverRows = intProportionalRows Mod intMaxItemsPerPage

        'If we have to have a plus even layout
        If intLeftOverRows = 0 Then
            m_bExtraLastPageFlag = True
            intLines = intLines + 1
        ElseIf intLines <> intPages Then
            intLeftOverRows = intLeftOverRows + 4
        End If

        ' The last page holds up to 20 leftover rows when notes show and 23 when they do not. A
        ' larger remainder adds a full page and is reduced by 19 or 22. Example: 25 leftover rows
        ' with notes become one more page plus 6 rows.
        If txtAddtionalNotes.Visible Then
            If intLeftOverRows > 20 Then
                m_bExtraLastPageFlag = True
                intLines = intLines + 1
                intLeftOverRows = intLeftOverRows - 19
            End If
        Else
            If intLeftOverRows > 23 Then
                m_bExtraLastPageFlag = True
                intLines = intLines + 1
                intLeftOverRows = intLeftOverRows - 22
            End If
        End If

        ' Example: 1 line at 30 per page plus 15 leftover rows gives 45 rows.
        m_intFinalCountOfItems = intLines * intMaxItemsPerPage + intLeftOverRows
        m_intItemsPerPage = intMaxItemsPerPage
        ' The header height, not its content, is what forces the engine to create the pages that
        ' the ReportEnd drawing then fills.
        GroupHeader1.Height = m_intFinalCountOfItems * SINGLE_ROW_HEIGHT
    End Sub

    ''' <summary>
    ''' Converts the four print-option margins with TWIPS_TOINCHES. SetControlsSize and every
    ''' drawing routine measure from these values, so this must run first.
    ''' </summary>
    Private Sub SetMargins()
        With PageSettings.Margins
            .Top = m_objPrintOptions.TopMargin / TWIPS_TOINCHES
            .Bottom = m_objPrintOptions.BottomMargin / TWIPS_TOINCHES
            .Left = m_objPrintOptions.LeftMargin / TWIPS_TOINCHES
            .Right = m_objPrintOptions.RightMargin / TWIPS_TOINCHES
        End With
    End Sub

    Private Sub SetControlsSize()
        With PageSettings
            ' The printable width is the paper width minus both margins and a further 0.3.
            ' Example: paper 8.5 wide with margins of 1 gives 6.2.
            Me.PrintWidth = .PaperWidth - .Margins.Right - .Margins.Left - 0.3

            ' Each control is widened to end at the right edge of the print width. Example: with
            ' PrintWidth 6.2, a control whose Left is 0.5 gets a width of 5.7.
            txtAddtionalNotes.Width = PrintWidth - txtAddtionalNotes.Left
            txtDocumentTitle.Width = PrintWidth - txtDocumentTitle.Left
            txtReportType.Width = PrintWidth - txtReportType.Left
            lnSplit.Width = PrintWidth - lnSplit.Left

            lnSign.Width = PrintWidth - lnSign.Left
            lnBehalf.Width = PrintWidth - lnBehalf.Left
            lnDate.Width = PrintWidth - lnDate.Left
        End With
    End Sub

    ''' <summary>
    ''' Moves the signature block up by one unit and shrinks the footer by the same amount. Both
    ''' table drawers use ReportFooter.Height to place the table bottom on the last page, so this
    ''' also lowers the table. Each call shifts again, so it should run once per layout.
    ''' </summary>
    Private Sub AdjustForNoNotes()
        tbSign.Top = tbSign.Top - 1
        tbBehalf.Top = tbBehalf.Top - 1
        tbDate.Top = tbDate.Top - 1

        lnSplit.Visible = False

        ' Both ends of each line move together so the lines stay horizontal.
        lnSign.Y1 = lnSign.Y1 - 1
        lnSign.Y2 = lnSign.Y2 - 1
        lnBehalf.Y1 = lnBehalf.Y1 - 1
        lnBehalf.Y2 = lnBehalf.Y2 - 1
        lnDate.Y1 = lnDate.Y1 - 1
        lnDate.Y2 = lnDate.Y2 - 1

        With ReportFooter
            .Height = .Height - 1
        End With
    End Sub

    ''' <summary>
    ''' A custom report shows its subtitle only when enabled; otherwise it gets a single space. The
    ''' listed report types get fixed headings. Any other type leaves the designed text unchanged.
    ''' </summary>
    Private Sub SetReportTypeValue()
        Select Case m_objPrintOptions.ReportType
            Case SpecData2.smReportType.cwCustomReport
                If m_objPrintOptions.ShowDocumentSubtitle Then
                    txtReportType.Text = m_objPrintOptions.DocumentSubtitle
                Else
                    txtReportType.Text = " "
                End If
            Case SpecData2.smReportType.cwCARActionReport
                txtReportType.Text = "Contract Administrator's Action Report "
            Case SpecData2.smReportType.cwFMActionReport
                txtReportType.Text = "Main Contractor's Actions Report "
            Case SpecData2.smReportType.cwFMHandoverReport
                txtReportType.Text = "Maintenance Log "
            Case SpecData2.smReportType.cwFMO_Report
                txtReportType.Text = "Manufacturer's Product Report "
            Case SpecData2.smReportType.cwHandSReport
                txtReportType.Text = "Health and Safety Considerations "
        End Select
    End Sub

#Region "Draw Section"
    ''' <summary>
    ''' Handles ReportEnd, when Document.Pages holds every rendered page. It chooses bottom-up
    ''' drawing for a single page and per-page drawing otherwise.
    ''' </summary>
    Private Sub arTenderSummary_ReportEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ReportEnd
        Dim datDocumentPage As DataDynamics.ActiveReports.Document.Page

        datDocumentPage = Document.Pages(0)
        datDocumentPage.ForeColor = System.Drawing.Color.Red
        datDocumentPage.TextAlignment = DataDynamics.ActiveReports.TextAlignment.Center

        If Document.Pages.Count = 1 Then
            DrawTableData()
        Else
            DrawMultiTables()
        End If
    End Sub

    ''' <summary>
    ''' Draws a framed table on every page. Each page gets a caption row, item rows taken from
    ''' m_lstOfItems, a blank row and a Total row. Pages after the first also start with a
    ''' brought-forward label.
    ''' </summary>
    Private Sub DrawMultiTables()
        Dim sngBottom As Single
        Dim sngSideExternal As Single
        Dim boolFinalPage As Boolean
        Dim intCurrentItemsPerPage As Integer
        Dim objItem As clsTenderItem
        Dim sngColumn2Width As Single
        Dim sngSideInternal As Single
        Dim i As Integer
        Dim sngTop As Single
        Dim sngTopCaptionCurrentPage As Single
        Dim strText As String

        Dim boolContinuedFlag As Boolean = False
        Dim intCountExtra As Integer = m_intItemsPerPage
        Dim boolExtraPage As Boolean = False

        ' The right edge of the table is the left margin plus PrintWidth. The description column
        ' takes the space left of the revision column, which sits 1.7 from the right edge, less
        ' 0.1. Example: margin 1 and PrintWidth 6.2 give an edge at 7.2 and a width of 4.4.
        ' Without revisions the column also takes the small cell's width.
        sngSideExternal = PrintWidth + PageSettings.Margins.Left
        sngSideInternal = PageSettings.Margins.Left
        sngColumn2Width = sngSideExternal - (1.7F + sngSideInternal + 0.1)
        If Not m_bShowRevisions Then
            sngColumn2Width = sngColumn2Width + SINGLE_SMALL_CELL_WIDTH
        End If

        'range through each page of the report
        For Each datDocumentPage As DataDynamics.ActiveReports.Document.Page In Document.Pages
            With datDocumentPage
                intCurrentItemsPerPage = m_intItemsPerPage
                ' The final page uses a fixed row count of 24 with notes or 27 without, instead of
                ' m_intItemsPerPage.
                If Document.Pages.IndexOf(datDocumentPage) = Document.Pages.Count - 1 Then
                    boolFinalPage = True
                    If txtAddtionalNotes.Visible Then
                        intCurrentItemsPerPage = 24
                    Else
                        intCurrentItemsPerPage = 27
                    End If
                End If
                .ForeColor = Color.Gray

                If Document.Pages.IndexOf(datDocumentPage) = Document.Pages.Count - 1 Then
                    ' Only the last page carries the footer, so its table ends above the footer as
                    ' well as the bottom margin.
                    sngBottom = .Height - (ReportFooter.Height + PageSettings.Margins.Bottom)
                Else
                    sngBottom = .Height - (PageSettings.Margins.Bottom)
                End If

                .DrawLine(PageSettings.Margins.Left, sngBottom, sngSideExternal, sngBottom)
                ' The table is hung up from its bottom edge by the page's row count. The first
                ' rule sits one row below the top to close off the caption row.
                sngTopCaptionCurrentPage = sngBottom - (intCurrentItemsPerPage * SINGLE_ROW_HEIGHT)
                .DrawLine(PageSettings.Margins.Left, sngTopCaptionCurrentPage + SINGLE_ROW_HEIGHT, sngSideExternal, sngTopCaptionCurrentPage + SINGLE_ROW_HEIGHT)

                .DrawLine(sngSideExternal, sngTopCaptionCurrentPage, sngSideExternal, sngBottom)

                .DrawLine(sngSideExternal - SINGLE_SMALL_CELL_WIDTH, sngTopCaptionCurrentPage, sngSideExternal - SINGLE_SMALL_CELL_WIDTH, sngBottom)
                If m_bShowRevisions Then
                    ' Stops one row short of the bottom, so the Total label can extend across the
                    ' revision column.
                    .DrawLine(sngSideExternal - 1.7F, sngTopCaptionCurrentPage, sngSideExternal - 1.7F, sngBottom - SINGLE_ROW_HEIGHT)
                End If

                'HEADERS ON EACH PAGE
                .ForeColor = m_objFontColour
                .Font = m_objFontBold
                .VerticalTextAlignment = DataDynamics.ActiveReports.VerticalTextAlignment.Middle
                .TextAlignment = DataDynamics.ActiveReports.TextAlignment.Center
                If m_bTitleOverride Then
                    .DrawText(m_strTitleOverride, sngSideInternal, sngTopCaptionCurrentPage, sngColumn2Width, SINGLE_ROW_HEIGHT)
                Else
                    .DrawText("Financial Summary", sngSideInternal, sngTopCaptionCurrentPage, sngColumn2Width, SINGLE_ROW_HEIGHT)
                End If
                .TextAlignment = DataDynamics.ActiveReports.TextAlignment.Right
                If m_bShowRevisions Then
                    .DrawText("Revision", sngSideExternal - 1.7F + 0.05, sngTopCaptionCurrentPage, 0.75, SINGLE_ROW_HEIGHT)
                End If
                .DrawText(m_strCurrencySymbol, sngSideExternal - SINGLE_SMALL_CELL_WIDTH + 0.05, sngTopCaptionCurrentPage, 0.75, SINGLE_ROW_HEIGHT)

                ''''''PAGE INTERIOR DRAWING'''''
                intCurrentItemsPerPage = intCurrentItemsPerPage - 2
                sngTop = sngTopCaptionCurrentPage + 0.6F
                'range through each item being drawn in on the current page
                For i = 1 To intCurrentItemsPerPage
                    .ForeColor = Color.Gray
                    .DrawLine(PageSettings.Margins.Left, sngTop, sngSideExternal, sngTop)

                    .ForeColor = m_objFontColour
                    .Font = m_objFont
                    .VerticalTextAlignment = DataDynamics.ActiveReports.VerticalTextAlignment.Middle
                    ' Alignment is reset on every row because the revision and cost cells leave it
                    ' set to Right.
                    .TextAlignment = DataDynamics.ActiveReports.TextAlignment.Center

                    Select Case i
                        Case intCurrentItemsPerPage - 1
                            '''''''''''''''[_________]
                        Case intCurrentItemsPerPage
                            'Place the Total row at the bottom of each page
                            .Font = m_objFontBold
                            If boolFinalPage Then
                                strText = "Total " & m_strCurrencySymbol
                            Else
                                strText = "Total to next page " & m_strCurrencySymbol
                            End If
                            If Not m_bShowRevisions Then
                                .DrawText(strText, sngSideInternal, sngTop, sngColumn2Width, SINGLE_ROW_HEIGHT)
                            Else
                                .DrawText(strText, sngSideInternal, sngTop, sngColumn2Width + SINGLE_SMALL_CELL_WIDTH, SINGLE_ROW_HEIGHT)
                            End If
                        Case Else
                            ' Page 0 has no brought-forward rows, so its item rows start at row 1.
                            If i = 1 AndAlso Document.Pages.IndexOf(datDocumentPage) <> 0 Then
                                'Put in the Total brought Forward if not first page
                                .ForeColor = m_objFontColour
                                .Font = New Drawing.Font(m_objFont, System.Drawing.FontStyle.Italic)
                                .DrawText("Total from previous page", sngSideInternal, sngTop, sngColumn2Width, SINGLE_ROW_HEIGHT)
                            ElseIf i = 2 AndAlso Document.Pages.IndexOf(datDocumentPage) <> 0 Then
                                'Double Blank Line for the Total Brought Forward
                            Else
                                If m_lstOfItems.Count > 0 Then
                                    ' On a non-final page, with the extra-last-page flag set and
                                    ' exactly three items left, the label is drawn once and the
                                    ' remaining rows stay empty. Those three items then fall to
                                    ' the final page. The flag is never reset, so the label
                                    ' appears only once in the document.
                                    If m_lstOfItems.Count = 3 AndAlso _
                                            (m_bExtraLastPageFlag AndAlso Not boolFinalPage) Then
                                        If Not boolContinuedFlag Then
                                            .ForeColor = System.Drawing.Color.Gray
                                            .Font = New Drawing.Font(m_objFont, System.Drawing.FontStyle.Italic)
                                            .DrawText("(Continued on next page)", sngSideInternal, sngTop, sngColumn2Width, SINGLE_ROW_HEIGHT)
                                            boolContinuedFlag = True
                                        End If
                                    Else
                                        ' Items leave the queue in XML order. Once the queue is
                                        ' empty, later rows get only their rule.
                                        objItem = m_lstOfItems.Dequeue

                                        .DrawText(objItem.Code & " " & objItem.Title, sngSideInternal, sngTop, sngColumn2Width, SINGLE_ROW_HEIGHT)
                                        If m_bShowRevisions Then
                                            .TextAlignment = DataDynamics.ActiveReports.TextAlignment.Right
                                            .DrawText(objItem.Revision, sngSideExternal - 1.7F + 0.05, sngTop, 0.75, SINGLE_ROW_HEIGHT)
                                        End If


                                        If objItem.Cost <> 0 Then
                                            .TextAlignment = DataDynamics.ActiveReports.TextAlignment.Right
                                            ' The current culture's currency format is used
                                            ' without its symbol, because the symbol already
                                            ' heads the column. For example, £1,234.50 becomes
                                            ' 1,234.50. A zero cost leaves the cell blank.
                                            .DrawText(FormatCostWithoutSymbol(objItem.Cost), sngSideExternal - SINGLE_SMALL_CELL_WIDTH + 0.05, sngTop, 0.75, SINGLE_ROW_HEIGHT)
                                        End If
                                    End If
                                End If
                            End If
                    End Select
                    sngTop = sngTop + SINGLE_ROW_HEIGHT
                Next
            End With
        Next

        ' Any items still queued did not fit on the rendered pages, and their count is shown to
        ' the user.
        If m_lstOfItems.Count > 0 Then
            MessageBox.Show("Problem displaying all items, number of missing items is:" & m_lstOfItems.Count)
        End If
    End Sub

    ''' <summary>
    ''' Draws horizontal rules one row apart on every page. They run from the table bottom up to the
    ''' top margin, or up to below the report header on the first page.
    ''' </summary>
    Private Sub DrawRuledRows()
        Dim sngTop As Single
        Dim sngBottom As Single
        Dim sngSide As Single

        For Each datDocumentPage As DataDynamics.ActiveReports.Document.Page In Document.Pages
            With datDocumentPage

                sngSide = PrintWidth + PageSettings.Margins.Left
                .ForeColor = Color.Gray

                If Document.Pages.IndexOf(datDocumentPage) = Document.Pages.Count - 1 Then
                    sngBottom = .Height - (ReportFooter.Height + PageSettings.Margins.Bottom)
                Else
                    sngBottom = .Height - (PageSettings.Margins.Bottom)
                End If

                If Document.Pages.IndexOf(datDocumentPage) = 0 Then
                    sngTop = PageSettings.Margins.Top + ReportHeader.Height
                Else
                    sngTop = PageSettings.Margins.Top
                End If

                .DrawLine(PageSettings.Margins.Left, sngBottom, sngSide, sngBottom) 'bottom
                .DrawLine(PageSettings.Margins.Left, sngTop, sngSide, sngTop) 'top

                ' The loop subtracts before drawing, so when the gap is not a whole number of rows
                ' the last rule lands above sngTop.
                While sngBottom > sngTop
                    sngBottom = sngBottom - SINGLE_ROW_HEIGHT
                    .DrawLine(PageSettings.Margins.Left, sngBottom, sngSide, sngBottom)
                End While
            End With


        Next

    End Sub

    ''' <summary>
    ''' Draws the whole table on the single page from the bottom up. The Total row sits above the
    ''' footer, items run upward in reverse XML order, and the caption goes in the row above the
    ''' last item.
    ''' </summary>
    Private Sub DrawTableData()
        Dim sngBottom As Single
        Dim sngSideExternal As Single
        Dim sngTop As Single
        Dim sngSideInternal As Single
        Dim sngColumn2Width As Single
        Dim lstOfItems As List(Of clsTenderItem)
        Dim objItem As clsTenderItem

        Dim objDocumentPage As DataDynamics.ActiveReports.Document.Page
        objDocumentPage = Document.Pages(0)
        objDocumentPage.ForeColor = Color.Gray


        sngBottom = objDocumentPage.Height - (ReportFooter.Height + PageSettings.Margins.Bottom)
        ' The vertical lines reach up the number of root children plus three rows above the
        ' footer. Example: 10 children give 13 rows.
        sngTop = objDocumentPage.Height - ((m_xmlTenderSummary.DocumentElement.ChildNodes.Count + 3) * SINGLE_ROW_HEIGHT + (ReportFooter.Height + PageSettings.Margins.Bottom))
        sngSideExternal = PrintWidth + PageSettings.Margins.Left
        sngSideInternal = PageSettings.Margins.Left
        sngColumn2Width = sngSideExternal - (1.7F + sngSideInternal + 0.1)
        If Not m_bShowRevisions Then
            sngColumn2Width = sngColumn2Width + SINGLE_SMALL_CELL_WIDTH
        End If

        objDocumentPage.DrawLine(sngSideExternal, sngTop, sngSideExternal, sngBottom) 'down
        objDocumentPage.DrawLine(sngSideExternal - SINGLE_SMALL_CELL_WIDTH, sngTop, sngSideExternal - SINGLE_SMALL_CELL_WIDTH, sngBottom) 'down
        If m_bShowRevisions Then
            objDocumentPage.DrawLine(sngSideExternal - 1.7F, sngTop, sngSideExternal - 1.7F, sngBottom - SINGLE_ROW_HEIGHT) 'down
        End If

        objDocumentPage.DrawLine(PageSettings.Margins.Left, sngBottom, sngSideExternal, sngBottom)
        objDocumentPage.DrawLine(PageSettings.Margins.Left, sngBottom - SINGLE_ROW_HEIGHT, sngSideExternal, sngBottom - SINGLE_ROW_HEIGHT)


        objDocumentPage.ForeColor = m_objFontColour
        objDocumentPage.Font = m_objFontBold
        objDocumentPage.VerticalTextAlignment = DataDynamics.ActiveReports.VerticalTextAlignment.Middle
        objDocumentPage.TextAlignment = DataDynamics.ActiveReports.TextAlignment.Center

        If Not m_bShowRevisions Then
            objDocumentPage.DrawText("Total " & m_strCurrencySymbol, sngSideInternal, sngBottom - SINGLE_ROW_HEIGHT, sngColumn2Width, SINGLE_ROW_HEIGHT)
        Else
            objDocumentPage.DrawText("Total " & m_strCurrencySymbol, sngSideInternal, sngBottom - SINGLE_ROW_HEIGHT, sngColumn2Width + SINGLE_SMALL_CELL_WIDTH, SINGLE_ROW_HEIGHT)
        End If

        ' A default-constructed item pads each end of the list. After Reverse, the loop visits the
        ' last XML item first, so drawing upward keeps document order when read from the top.
        lstOfItems = New List(Of clsTenderItem)
        lstOfItems.Add(New clsTenderItem)

        For Each xmlTSItem As Xml.XmlElement In m_xmlTenderSummary.DocumentElement.ChildNodes
            If xmlTSItem.Name = "TSItem" Then
                objItem = New clsTenderItem(xmlTSItem)
                lstOfItems.Add(objItem)
            End If
        Next
        objItem = New clsTenderItem
        lstOfItems.Add(objItem)

        lstOfItems.Reverse()

        ' Item rows start 0.6 above the bottom edge and move up one row height per item. The value
        ' left in sngTop after the loop is where the caption row is drawn.
        sngTop = sngBottom - 0.6F

        For Each objItem In lstOfItems
            objDocumentPage.ForeColor = Color.Gray
            objDocumentPage.DrawLine(PageSettings.Margins.Left, sngTop, sngSideExternal, sngTop)

            ' Rows of Space type get only their rule, with no text.
            If objItem.Type <> clsTenderItem.enTenderItemType.Space Then
                objDocumentPage.ForeColor = m_objFontColour
                objDocumentPage.Font = m_objFont
                objDocumentPage.VerticalTextAlignment = DataDynamics.ActiveReports.VerticalTextAlignment.Middle
                objDocumentPage.TextAlignment = DataDynamics.ActiveReports.TextAlignment.Center

                objDocumentPage.DrawText(objItem.Code & " " & objItem.Title, sngSideInternal, sngTop, sngColumn2Width, SINGLE_ROW_HEIGHT)
                objDocumentPage.TextAlignment = DataDynamics.ActiveReports.TextAlignment.Right
                If m_bShowRevisions Then
                    objDocumentPage.DrawText(objItem.Revision, sngSideExternal - 1.7F + 0.05, sngTop, 0.75, SINGLE_ROW_HEIGHT)
                End If

                ' A zero cost leaves the cell blank, as in the multi-page path.
                If objItem.Cost <> 0 Then
                    objDocumentPage.DrawText(FormatCostWithoutSymbol(objItem.Cost), sngSideExternal - SINGLE_SMALL_CELL_WIDTH + 0.05, sngTop, 0.75, SINGLE_ROW_HEIGHT)
                End If
            End If
            sngTop = sngTop - SINGLE_ROW_HEIGHT
        Next
        objDocumentPage.ForeColor = m_objFontColour
        objDocumentPage.Font = m_objFontBold
        objDocumentPage.VerticalTextAlignment = DataDynamics.ActiveReports.VerticalTextAlignment.Middle
        objDocumentPage.TextAlignment = DataDynamics.ActiveReports.TextAlignment.Center
        ' The caption row mirrors the multi-page header: an override title or "Financial Summary",
        ' an optional Revision heading, and the currency symbol over the cost column.
        If m_bTitleOverride Then
            objDocumentPage.DrawText(m_strTitleOverride, sngSideInternal, sngTop, sngColumn2Width, SINGLE_ROW_HEIGHT)
        Else
            objDocumentPage.DrawText("Financial Summary", sngSideInternal, sngTop, sngColumn2Width, SINGLE_ROW_HEIGHT)
        End If
        objDocumentPage.TextAlignment = DataDynamics.ActiveReports.TextAlignment.Right

        If m_bShowRevisions Then
            objDocumentPage.DrawText("Revision", sngSideExternal - 1.7F + 0.05, sngTop, 0.75, SINGLE_ROW_HEIGHT)
        End If
        objDocumentPage.DrawText(m_strCurrencySymbol, sngSideExternal - SINGLE_SMALL_CELL_WIDTH + 0.05, sngTop, 0.75, SINGLE_ROW_HEIGHT)

    End Sub
#End Region

End Class
