' Builds a table-of-contents report from a list of pipe-delimited section strings. The constructor
' binds the layout's sections and controls, sizes them from the print style sheet, and runs the
' XSLT over tiny placeholder XML documents to get RTF templates containing TEXTTOREPLACE. The
' title template fills the TOC heading, and the body template is kept for the column labels and
' every row. As the report engine formats each Detail, a cursor walks the section list and fills
' the code, truncated title and page number. Header and footer Format events number the pages and
' substitute DATE, TITLE, PAGENO and PAGETOTAL tokens through ApplyHFFillters.
Imports SchedData

Public Class arTOC
    Inherits DataDynamics.ActiveReports.ActiveReport

    ''' <summary>
    ''' Each entry is split on "|" and fields 0 (section code), 2 (title) and 4 (page number) are
    ''' read, so an entry with fewer than five fields makes Detail_Format throw
    ''' IndexOutOfRangeException.
    ''' </summary>
    Private m_listSections As Generic.List(Of String)
    ''' <summary>
    ''' Cursor into m_listSections, advanced once per Detail format; nothing in this class resets
    ''' it.
    ''' </summary>
    Private m_intCurrent As Integer = 0
    Private m_xslDoc As System.Xml.Xsl.XslCompiledTransform
    Private m_printStyleSheet As SchedData.clsPrintStyleSheet
    Private m_xmlHeaderFooterDoc As New Xml.XmlDocument
    ''' <summary>
    ''' Starts at intStartPageNo and is incremented in PageHeader_Format before use, so the first
    ''' header shows intStartPageNo + 1 (plus the offset).
    ''' </summary>
    Private m_intPageNumber As Integer
    Private m_intPageCount As Integer
    ''' <summary>
    ''' Added to both PAGENO and PAGETOTAL; a style-sheet PageNumberOffset of 1 gives 0 and leaves
    ''' numbering unchanged, and 3 adds 2.
    ''' </summary>
    Private m_intPageOffset As Integer
    ''' <summary>
    ''' Body-style RTF template holding TEXTTOREPLACE, reused for the column labels and every detail
    ''' row.
    ''' </summary>
    Private m_strRAWRTF As String
    ''' <summary>
    ''' Taken from the "Contents Body" style and used only to choose the title truncation length.
    ''' </summary>
    Private m_intTocFontSize As Integer

    Private WithEvents PageHeader As DataDynamics.ActiveReports.PageHeader = Nothing
    Private WithEvents GroupHeader1 As DataDynamics.ActiveReports.GroupHeader = Nothing
    Private WithEvents Detail As DataDynamics.ActiveReports.Detail = Nothing
    Private WithEvents GroupFooter1 As DataDynamics.ActiveReports.GroupFooter = Nothing
    Private WithEvents PageFooter As DataDynamics.ActiveReports.PageFooter = Nothing
    Private rtfHeaderLeft As DataDynamics.ActiveReports.RichTextBox
    Private rtfHeaderCentre As DataDynamics.ActiveReports.RichTextBox
    Private rtfHeaderRight As DataDynamics.ActiveReports.RichTextBox
    Private lnHeadLine As DataDynamics.ActiveReports.Line
    Private rtbTOCLabel As DataDynamics.ActiveReports.RichTextBox
    Private rtbTitle As DataDynamics.ActiveReports.RichTextBox
    Private rtbPage As DataDynamics.ActiveReports.RichTextBox
    Private lnTbl As DataDynamics.ActiveReports.Line
    Private rtbContentSection As DataDynamics.ActiveReports.RichTextBox
    Private rtbSectionCode As DataDynamics.ActiveReports.RichTextBox
    Private rtbPageNum As DataDynamics.ActiveReports.RichTextBox
    Private rtfFooterRight As DataDynamics.ActiveReports.RichTextBox
    Private rtfFooterCentre As DataDynamics.ActiveReports.RichTextBox
    Private rtfFooterLeft As DataDynamics.ActiveReports.RichTextBox
    Private lnFooterLine As DataDynamics.ActiveReports.Line

    ''' <summary>
    ''' The ByRef arguments are only read here. InitializeReport has to run first because every
    ''' control used below is bound there.
    ''' </summary>
    Public Sub New(ByVal lstSect As Generic.List(Of String), ByRef xslDoc As System.Xml.Xsl.XslCompiledTransform, ByRef sStyleSheet As SchedData.clsPrintStyleSheet, Optional ByVal xmlHeadersFooters As Xml.XmlDocument = Nothing, Optional ByVal intStartPageNo As Integer = 0, Optional ByVal intPageCount As Integer = 0)

        InitializeReport()

        'Compensating for a starting offset.
        m_intPageOffset = sStyleSheet.PageNumberOffset - 1

        m_listSections = lstSect
        ' The list data source makes the engine produce one Detail per entry, but Detail_Format
        ' reads m_listSections through m_intCurrent rather than through bound fields.
        Dim lstSource As New DataDynamics.ActiveReports.DataSources.ListDataSource(lstSect)
        m_xslDoc = xslDoc
        m_printStyleSheet = sStyleSheet
        m_xmlHeaderFooterDoc = xmlHeadersFooters
        m_intPageNumber = intStartPageNo
        m_intPageCount = intPageCount
        ' SetMargins must come before SetControlsSize, which derives PrintWidth from these
        ' margins.
        SetMargins()
        SetControlsSize()
        DataSource = lstSource

        ' Visibility is fixed here, but the Format handlers still clear and refill the header and
        ' footer text boxes.
        If sStyleSheet.DisplayTOCHeadersFooters = True Then
            PageHeader.Visible = True
            PageFooter.Visible = True
        Else
            PageHeader.Visible = False
            PageFooter.Visible = False
        End If

        If m_printStyleSheet.DisplayHFLine = True Then
            lnHeadLine.Visible = True
            lnFooterLine.Visible = True
        Else
            lnHeadLine.Visible = False
            lnFooterLine.Visible = False
        End If


        ' parse the RTF format data for the TOC
        ' in the XSLT, TOC section body content is replaced with "TEXTTOREPLACE"
        ' so write a <ContentsTitleStyle /> element into an XML string and
        ' run the XSLT on this to get the RTF format to display the title


        Dim sb As System.Text.StringBuilder
        Dim strRAWRTF As String
        Dim sw As System.IO.StringWriter


        ' get style for TOC Title
        Dim xmlDoc As New Xml.XmlDocument
        Dim xsltArg As New Xml.Xsl.XsltArgumentList()
        ' The DocumentElement parameter tells the stylesheet which element to render, matching the
        ' element placed under Schedule below.
        xsltArg.AddParam("DocumentElement", "", "TOCTitle")
        xmlDoc.LoadXml("<Schedule><StyleSheet /><TOCTitle /></Schedule>")
        Dim xe As Xml.XmlElement = xmlDoc.DocumentElement.FirstChild
        ' The StyleSheet element receives a ContentsTitleStyle child filled from the "Contents
        ' Title" style. This is the only formatting input the transform sees.
        xe.AppendChild(m_printStyleSheet.GetSelectedStyle("Contents Title").PopulateXmlElementAsRTFForPrinting(xmlDoc.CreateElement("ContentsTitleStyle")))
        xe = xmlDoc.DocumentElement.LastChild
        ' Gives the TOCTitle element non-empty dummy text to transform.
        xe.InnerText = "DummyData"
        m_intTocFontSize = m_printStyleSheet.GetSelectedStyle("Contents Body").FontSize
        sb = New Text.StringBuilder()
        ' The writer wraps sb, so after Transform the RTF output is read back from sb.
        sw = New IO.StringWriter(sb)
        m_xslDoc.Transform(xmlDoc, xsltArg, sw)
        strRAWRTF = sb.ToString

        rtbTOCLabel.Clear()
        rtbTOCLabel.RTF = strRAWRTF.Replace("TEXTTOREPLACE", "Table of Contents")

        ' The same transform is repeated with the "Contents Body" style and a TOCBody element to
        ' produce the template used for the table body.
        xmlDoc = New Xml.XmlDocument
        xsltArg = New Xml.Xsl.XsltArgumentList()
        xsltArg.AddParam("DocumentElement", "", "TOCBody")
        xmlDoc.LoadXml("<Schedule><StyleSheet /><TOCBody /></Schedule>")
        xe = xmlDoc.DocumentElement.FirstChild
        xe.AppendChild(m_printStyleSheet.GetSelectedStyle("Contents Body").PopulateXmlElementAsRTFForPrinting(xmlDoc.CreateElement("ContentsBodyStyle")))
        xe = xmlDoc.DocumentElement.LastChild
        xe.InnerText = "DummyData"
        sb = New Text.StringBuilder()
        sw = New IO.StringWriter(sb)
        m_xslDoc.Transform(xmlDoc, xsltArg, sw)

        m_strRAWRTF = sb.ToString

        rtbPage.Clear()
        ' Centre alignment is set both before and after the RTF is assigned.
        rtbPage.SelectionAlignment = DataDynamics.ActiveReports.TextAlignment.Center
        rtbPage.RTF = m_strRAWRTF.Replace("TEXTTOREPLACE", "Page")
        rtbPage.SelectionAlignment = DataDynamics.ActiveReports.TextAlignment.Center

        rtbTitle.Clear()
        rtbTitle.RTF = m_strRAWRTF.Replace("TEXTTOREPLACE", "Title")
    End Sub

    Public Sub InitializeReport()
        ' Loads the layout resource named "BrasaRa.arTOC.rpx". The index-based lookups below
        ' depend on the control order in that layout, so reordering its controls breaks these
        ' assignments.
        LoadLayout(Me.GetType, "BrasaRa.arTOC.rpx")

        PageHeader = Sections("PageHeader")
        GroupHeader1 = Sections("GroupHeader1")
        Detail = Sections("Detail")
        GroupFooter1 = Sections("GroupFooter1")
        PageFooter = Sections("PageFooter")

        rtfHeaderLeft = PageHeader.Controls(0)
        rtfHeaderCentre = PageHeader.Controls(1)
        rtfHeaderRight = PageHeader.Controls(2)
        lnHeadLine = PageHeader.Controls(3)
        rtbTOCLabel = GroupHeader1.Controls(0)
        rtbTitle = GroupHeader1.Controls(1)
        rtbPage = GroupHeader1.Controls(2)
        lnTbl = GroupHeader1.Controls(3)
        rtbContentSection = Detail.Controls(0)
        rtbSectionCode = Detail.Controls(1)
        rtbPageNum = Detail.Controls(2)
        rtfFooterRight = PageFooter.Controls(0)
        rtfFooterCentre = PageFooter.Controls(1)
        rtfFooterLeft = PageFooter.Controls(2)
        lnFooterLine = PageFooter.Controls(3)
    End Sub

    ''' <summary>
    ''' Runs once per data row and fills the three row fields from the next list entry.
    ''' </summary>
    Private Sub Detail_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles Detail.Format
        ' Guards against reading past the list end if the engine formats more details than there
        ' are entries.
        If m_intCurrent < m_listSections.Count Then
            Dim intMax As Integer
            Dim strReplace As String

            ' get the current section line
            Dim strLine As String = m_listSections(m_intCurrent)
            m_intCurrent += 1

            'clear all fields
            rtbContentSection.Clear()
            rtbSectionCode.Clear()
            rtbPageNum.Clear()


            ' Field 2 is the title shown in the content column.
            strReplace = strLine.Split("|"c)(2)

            ' the TOC disappears off the page if the fonts get too large and the replacement text is too long
            ' we should therefore truncate the replacment text if necessary...
            intMax = 60
            ' The limit shrinks as the body font grows. For example, at font size 11 the limit is
            ' 50, so a 58-character title becomes its first 50 characters plus "...". Every
            ' integer size matches a case, so the initial 60 is overwritten each time.
            Select Case m_intTocFontSize
                Case Is <= 8
                    intMax = 75
                Case 10, 9
                    intMax = 60
                Case 12, 11
                    intMax = 50
                Case 14, 13
                    intMax = 40
                Case Is >= 15
                    ' completely arbitrary truncation
                    intMax = 35
            End Select

            If strReplace.Length > intMax Then
                strReplace = strReplace.Substring(0, intMax) & "..."
            End If

            ' populate the RTF fields, using the template gleaned from the XSLT formatting
            rtbContentSection.RTF = m_strRAWRTF.Replace("TEXTTOREPLACE", strReplace)
            rtbSectionCode.RTF = m_strRAWRTF.Replace("TEXTTOREPLACE", strLine.Split("|"c)(0))
            ' Field 4 is the page number, which is written as given and not adjusted by the page
            ' offset.
            rtbPageNum.RTF = m_strRAWRTF.Replace("TEXTTOREPLACE", strLine.Split("|"c)(4))
            rtbPageNum.SelectionAlignment = DataDynamics.ActiveReports.TextAlignment.Center
        End If
    End Sub

    ''' <summary>
    ''' Fires once per page, so incrementing here keeps m_intPageNumber equal to the page being
    ''' printed before the header tokens are resolved.
    ''' </summary>
    Private Sub PageHeader_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles PageHeader.Format
        m_intPageNumber += 1

        rtfHeaderLeft.Clear()
        rtfHeaderCentre.Clear()
        rtfHeaderRight.Clear()

        ' Without a header/footer document the boxes stay cleared, so the header prints empty.
        If (m_xmlHeaderFooterDoc Is Nothing) = False Then
            rtfHeaderLeft.RTF = ApplyHFFillters(m_printStyleSheet.HeaderLeft)
            rtfHeaderCentre.RTF = ApplyHFFillters(m_printStyleSheet.HeaderCentre)
            rtfHeaderRight.RTF = ApplyHFFillters(m_printStyleSheet.HeaderRight)
        End If

    End Sub

    ''' <summary>
    ''' Unlike the header, this does not advance the page counter, so PAGENO in the footer shows the
    ''' same number as the header on that page.
    ''' </summary>
    Private Sub PageFooter_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles PageFooter.Format

        rtfFooterLeft.Clear()
        rtfFooterCentre.Clear()
        rtfFooterRight.Clear()

        If (m_xmlHeaderFooterDoc Is Nothing) = False Then
            rtfFooterLeft.RTF = ApplyHFFillters(m_printStyleSheet.FooterLeft)
            rtfFooterCentre.RTF = ApplyHFFillters(m_printStyleSheet.FooterCentre)
            rtfFooterRight.RTF = ApplyHFFillters(m_printStyleSheet.FooterRight)
        End If

    End Sub

    ''' <summary>
    ''' Plain substring replacement on the raw RTF. DATE is substituted first, then TITLE, then the
    ''' page tokens, so a document title that itself contains PAGENO or PAGETOTAL gets those
    ''' substituted too.
    ''' </summary>
    Private Function ApplyHFFillters(ByVal strToFormat As String) As String
        Dim strIssueDate As String = ""

        ' A fixed issue date from the style sheet takes precedence. Otherwise the current time at
        ' formatting is used, both in the style sheet's DateFormat.
        If m_printStyleSheet.SpecifyIssueDate = True Then
            strIssueDate = m_printStyleSheet.IssueDate.ToString(m_printStyleSheet.DateFormat)
        Else
            strIssueDate = Date.Now.ToString(m_printStyleSheet.DateFormat)
        End If

        strToFormat = strToFormat.Replace("DATE", strIssueDate)
        strToFormat = strToFormat.Replace("TITLE", m_printStyleSheet.DocTitle)

        If strToFormat.Contains("PAGENO") = True Then
            ' For example, page 3 with PageNumberOffset 5 gives 3 + 4 = 7.
            strToFormat = strToFormat.Replace("PAGENO", CStr(m_intPageNumber + m_intPageOffset))
        End If

        If strToFormat.Contains("PAGETOTAL") = True Then
            ' The total comes from the constructor's intPageCount rather than from counting pages
            ' here. With intPageCount 0 and offset 0 it prints 0.
            strToFormat = strToFormat.Replace("PAGETOTAL", CStr(m_intPageCount + m_intPageOffset))
        End If

        Return strToFormat
    End Function

    Private Sub SetMargins()
        With Me.PageSettings.Margins
            ' Each style-sheet margin is multiplied by 0.39, so a value of 2.5 gives 0.975.
            .Top = m_printStyleSheet.MarginTop * 0.39
            .Bottom = m_printStyleSheet.MarginBottom * 0.39
            .Left = m_printStyleSheet.MarginLeft * 0.39
            .Right = m_printStyleSheet.MarginRight * 0.39
        End With
    End Sub

    Private Sub SetControlsSize()
        Dim rtbTemp As DataDynamics.ActiveReports.RichTextBox
        With Me.PageSettings
            ' For example, an 8.5 paper width with 1.0 left and right margins gives a PrintWidth
            ' of 6.5, so each third is about 2.167.
            Me.PrintWidth = .PaperWidth - (.Margins.Right + .Margins.Left)
            Me.rtfHeaderLeft.Width = Me.PrintWidth / 3
            Me.rtfHeaderCentre.Left = rtfHeaderLeft.Left + rtfHeaderLeft.Width
            Me.rtfHeaderCentre.Width = Me.PrintWidth / 3
            Me.rtfHeaderRight.Left = rtfHeaderCentre.Left + rtfHeaderCentre.Width
            Me.rtfHeaderRight.Width = Me.PrintWidth / 3
            Me.rtfFooterLeft.Width = Me.PrintWidth / 3
            Me.rtfFooterCentre.Left = rtfFooterLeft.Left + rtfFooterLeft.Width
            Me.rtfFooterCentre.Width = Me.PrintWidth / 3
            Me.rtfFooterRight.Left = rtfFooterCentre.Left + rtfFooterCentre.Width
            Me.rtfFooterRight.Width = Me.PrintWidth / 3
            Me.lnHeadLine.Left = rtfHeaderLeft.Left
            Me.lnHeadLine.Width = Me.PrintWidth
            Me.lnFooterLine.Left = rtfFooterLeft.Left
            Me.lnFooterLine.Width = Me.PrintWidth
            ' The "Page" label and the row page numbers share a left edge 0.563 inside the right
            ' end of the footer's right box. The content column is then stretched to meet them,
            ' and the table line ends at the label's right edge.
            Me.rtbPageNum.Left = rtfFooterRight.Left + rtfFooterRight.Width - 0.563
            Me.rtbPage.Left = rtfFooterRight.Left + rtfFooterRight.Width - 0.563
            Me.lnTbl.X2 = rtbPage.Left + rtbPage.Width
            Me.rtbContentSection.Width = rtbPageNum.Left - rtbContentSection.Left
        End With
        ' Squash any white space
        rtbTemp = New DataDynamics.ActiveReports.RichTextBox
        rtbTemp.RTF = Me.m_printStyleSheet.HeaderLeft
        ' When left and centre are empty and right is not, right spans the full width. When only
        ' the centre has content, it spans the full width. When left and centre are empty and
        ' right has content too, the three-thirds layout stays.
        If rtbTemp.Text = vbCr Then
            rtbTemp.RTF = Me.m_printStyleSheet.HeaderCentre
            If rtbTemp.Text = vbCr Then
                rtbTemp.RTF = Me.m_printStyleSheet.HeaderRight
                If rtbTemp.Text <> vbCr Then
                    Me.rtfHeaderRight.Left = Me.rtfHeaderLeft.Left
                    Me.rtfHeaderRight.Width = Me.PrintWidth
                    Me.rtfHeaderLeft.Visible = False
                    Me.rtfHeaderCentre.Visible = False
                End If
            Else
                ' centre not white space
                rtbTemp.RTF = Me.m_printStyleSheet.HeaderRight
                If rtbTemp.Text = vbCr Then
                    Me.rtfHeaderCentre.Left = Me.rtfHeaderLeft.Left
                    Me.rtfHeaderCentre.Width = Me.PrintWidth
                    Me.rtfHeaderLeft.Visible = False
                    Me.rtfHeaderRight.Visible = False
                End If
            End If
        Else
            ' left not white space so check centre for white space
            rtbTemp.RTF = Me.m_printStyleSheet.HeaderCentre
            If rtbTemp.Text = vbCr Then
                rtbTemp.RTF = Me.m_printStyleSheet.HeaderRight
                If rtbTemp.Text = vbCr Then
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

        ' Squash any white space
        rtbTemp.RTF = Me.m_printStyleSheet.FooterLeft
        ' The footer follows the same collapse rules as the header, evaluated independently, so
        ' header and footer can end up with different column layouts.
        If rtbTemp.Text = vbCr Then
            rtbTemp.RTF = Me.m_printStyleSheet.FooterCentre
            If rtbTemp.Text = vbCr Then
                rtbTemp.RTF = Me.m_printStyleSheet.FooterRight
                If rtbTemp.Text <> vbCr Then
                    Me.rtfFooterRight.Left = Me.rtfFooterLeft.Left
                    Me.rtfFooterRight.Width = Me.PrintWidth
                    Me.rtfFooterLeft.Visible = False
                    Me.rtfFooterCentre.Visible = False
                End If
            Else
                ' centre not white space
                rtbTemp.RTF = Me.m_printStyleSheet.FooterRight
                If rtbTemp.Text = vbCr Then
                    Me.rtfFooterCentre.Left = Me.rtfFooterLeft.Left
                    Me.rtfFooterCentre.Width = Me.PrintWidth
                    Me.rtfFooterLeft.Visible = False
                    Me.rtfFooterRight.Visible = False
                End If
            End If
        Else
            ' left not white space so check centre for white space
            rtbTemp.RTF = Me.m_printStyleSheet.FooterCentre
            If rtbTemp.Text = vbCr Then
                rtbTemp.RTF = Me.m_printStyleSheet.FooterRight
                If rtbTemp.Text = vbCr Then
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

End Class
