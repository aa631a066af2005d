' Builds the table of contents pages as an unbound ActiveReports report. The constructor loads the
' layout and stores the specification, bookmark collection and print options. It then sets
' margins, styles and control sizes before any data is read. During the run, FetchData walks the
' bookmark collection one item per row through MoveToNextItem, turning each group or section entry
' into key, title and page-number values. Page header and footer events fill placeholder fields in
' the rich text boxes with specification details and with page numbers built by SetPageNumbers,
' shared through three string fields. At report end the page total is read back and exposed
' through PageCount.
Option Strict Off
Option Explicit On
Imports SpecData2
Imports DataDynamics.ActiveReports
Imports DataDynamics.ActiveReports.Document
Imports MelreRix.modPublicValues

Public Class arTableOfContents 
    Inherits DataDynamics.ActiveReports.ActiveReport

    Private WithEvents ReportHeader As DataDynamics.ActiveReports.ReportHeader
    Private WithEvents PageHeader As DataDynamics.ActiveReports.PageHeader
    Private WithEvents GroupHeader1 As DataDynamics.ActiveReports.GroupHeader
    Private WithEvents GroupHeader2 As DataDynamics.ActiveReports.GroupHeader
    Private WithEvents GroupHeader3 As DataDynamics.ActiveReports.GroupHeader
    Private WithEvents Detail As DataDynamics.ActiveReports.Detail
    Private WithEvents GroupFooter3 As DataDynamics.ActiveReports.GroupFooter
    Private WithEvents GroupFooter2 As DataDynamics.ActiveReports.GroupFooter
    Private WithEvents GroupFooter1 As DataDynamics.ActiveReports.GroupFooter
    Private WithEvents PageFooter As DataDynamics.ActiveReports.PageFooter
    Private WithEvents ReportFooter As DataDynamics.ActiveReports.ReportFooter
    Private Label1 As DataDynamics.ActiveReports.Label
    Private txtPageNumber As DataDynamics.ActiveReports.TextBox
    Private Label2 As DataDynamics.ActiveReports.Label
    Private txtPageTotal As DataDynamics.ActiveReports.TextBox
    Private rtfHeaderLeft As DataDynamics.ActiveReports.RichTextBox
    Private rtfHeaderCentre As DataDynamics.ActiveReports.RichTextBox
    Private rtfHeaderRight As DataDynamics.ActiveReports.RichTextBox
    Private lnHeader As DataDynamics.ActiveReports.Line
    Private txtTOC As DataDynamics.ActiveReports.TextBox
    Private lblTitle As DataDynamics.ActiveReports.Label
    Private lblPage As DataDynamics.ActiveReports.Label
    Private Line1 As DataDynamics.ActiveReports.Line
    Private txtGroupKey As DataDynamics.ActiveReports.TextBox
    Private txtGroupTitle As DataDynamics.ActiveReports.TextBox
    Private txtGroupPageNumber As DataDynamics.ActiveReports.TextBox
    Private txtSectionPageNumber As DataDynamics.ActiveReports.TextBox
    Private txtSectionTitle As DataDynamics.ActiveReports.TextBox
    Private txtSectionKey As DataDynamics.ActiveReports.TextBox
    Private rtfFooterLeft As DataDynamics.ActiveReports.RichTextBox
    Private rtfFooterCentre As DataDynamics.ActiveReports.RichTextBox
    Private rtfFooterRight As DataDynamics.ActiveReports.RichTextBox
    Private lnFooter As DataDynamics.ActiveReports.Line
    ''' <summary>
    ''' Items are read by 1-based position using m_nIndex. Schedules chosen for printing are
    ''' appended to it during construction.
    ''' </summary>
    Private m_colBookmarks As Collection '95 mod 96 optionset is an entry in this collection for empty list items where no section key or group key exists
    Private m_objPrintOptions As clsPrintOptions
    ''' <summary>
    ''' Added to each item's page number. It starts as the constructor's offset and grows by the
    ''' title page count when a title page is shown.
    ''' </summary>
    Private m_nPageOffset As Integer = 0
    Private m_objSpecification As SpecData2.Specification
    ''' <summary>
    ''' Counts the groups so far whose key is longer than two characters and ends in "A".
    ''' MoveToNextItem raises it and FetchData reads it to number repeated A groups.
    ''' </summary>
    Private m_intAGroupCount As Integer = 0
    ''' <summary>
    ''' 1-based position of the current bookmark. It is 0 before the first fetch, so the first
    ''' MoveToNextItem call points at item 1.
    ''' </summary>
    Private m_nIndex As Integer = 0
    ''' <summary>
    ''' Filled only at ReportEnd from the page-total text box, and returned by PageCount.
    ''' </summary>
    Private m_nPageTotal As Integer = 0
    ''' <summary>
    ''' m_strPageNumber, m_strPageXofY and m_strPageTotal are written by SetPageNumbers and read by
    ''' SetPageNumberingHeaderFooterInfo. When page numbering is section specific, all three hold a
    ''' single space.
    ''' </summary>
    Private m_strPageNumber As String
    Private m_strPageXofY As String
    Private m_strPageTotal As String


    ''' <summary>
    ''' Order matters: InitializeReport must run first so the section and control fields exist
    ''' before InitializeCustom sizes and styles them.
    ''' </summary>
    <CLSCompliant(False)> _
    Public Sub New(ByVal objSpecification As SpecData2.Specification, ByVal colBookmarks As Collection, Optional ByVal objPrintOptions As clsPrintOptions = Nothing, Optional ByVal nPageOffset As Integer = 0, Optional ByVal colSchedulesToPrint As Collection = Nothing)
        MyBase.New()
        Me.InitializeReport()
        Me.InitializeCustom(objSpecification, colBookmarks, objPrintOptions, nPageOffset, colSchedulesToPrint)
    End Sub


    Public Sub InitializeReport()
        ' The layout is loaded from an embedded resource named after the report. Sections are then
        ' found by name and controls by their position in each section, so reordering controls in
        ' the layout changes which field each index lands in.
        Me.LoadLayout(Me.GetType, "BrabeRel.arTableOfContents.rpx")
        Me.ReportHeader = Me.Sections.Item("ReportHeader")
        Me.PageHeader = Me.Sections.Item("PageHeader")
        Me.GroupHeader1 = Me.Sections.Item("GroupHeader1")
        Me.GroupHeader2 = Me.Sections.Item("GroupHeader2")
        Me.GroupHeader3 = Me.Sections.Item("GroupHeader3")
        Me.Detail = Me.Sections.Item("Detail")
        Me.GroupFooter3 = Me.Sections.Item("GroupFooter3")
        Me.GroupFooter2 = Me.Sections.Item("GroupFooter2")
        Me.GroupFooter1 = Me.Sections.Item("GroupFooter1")
        Me.PageFooter = Me.Sections.Item("PageFooter")
        Me.ReportFooter = Me.Sections.Item("ReportFooter")
        Me.Label1 = PageHeader.Controls(0)
        Me.txtPageNumber = PageHeader.Controls(1)
        Me.Label2 = PageHeader.Controls(2)
        Me.txtPageTotal = PageHeader.Controls(3)
        Me.rtfHeaderLeft = PageHeader.Controls(4)
        Me.rtfHeaderCentre = PageHeader.Controls(5)
        Me.rtfHeaderRight = PageHeader.Controls(6)
        Me.lnHeader = PageHeader.Controls(7)
        Me.txtTOC = GroupHeader1.Controls(0)
        Me.lblTitle = GroupHeader1.Controls(1)
        Me.lblPage = GroupHeader1.Controls(2)
        Me.Line1 = GroupHeader1.Controls(3)
        Me.txtGroupKey = GroupHeader2.Controls(0)
        Me.txtGroupTitle = GroupHeader2.Controls(1)
        Me.txtGroupPageNumber = GroupHeader2.Controls(2)
        Me.txtSectionPageNumber = GroupHeader3.Controls(0)
        Me.txtSectionTitle = GroupHeader3.Controls(1)
        Me.txtSectionKey = GroupHeader3.Controls(2)
        Me.rtfFooterLeft = PageFooter.Controls(0)
        Me.rtfFooterCentre = PageFooter.Controls(1)
        Me.rtfFooterRight = PageFooter.Controls(2)
        Me.lnFooter = PageFooter.Controls(3)
    End Sub


    ''' <summary>
    ''' Stores the inputs, adjusts the page offset, then applies margins, styles and control sizes.
    ''' SetStyles must come before SetControlsSize because it loads the header and footer RTF that
    ''' SetControlsSize tests for emptiness.
    ''' </summary>
    Private Sub InitializeCustom(ByVal objSpecification As SpecData2.Specification, ByVal colBookmarks As Collection, Optional ByVal objPrintOptions As clsPrintOptions = Nothing, Optional ByVal nPageOffset As Integer = 0, Optional ByVal colSchedulesToPrint As Collection = Nothing)
        m_objSpecification = objSpecification
        m_colBookmarks = colBookmarks
        m_objPrintOptions = objPrintOptions
        m_nPageOffset = nPageOffset

        'Place selected schedules in the collection of bookmarks, then they can appear in the table of contents.
        If Not colSchedulesToPrint Is Nothing Then
            If m_objPrintOptions.ShowSchedulesOnTOC Then
                For Each fil As clsItemDetails In colSchedulesToPrint
                    m_colBookmarks.Add(fil)
                Next
            End If
        End If

        'If there's an explicit title page, and it's printing, add on the required offset.
        If m_objPrintOptions.ShowTitlePage Then
            m_nPageOffset = m_nPageOffset + m_objPrintOptions.TitlePageCount
        ElseIf m_objPrintOptions.ShowCustomTitlePage Then
            m_nPageOffset = m_nPageOffset + m_objPrintOptions.CustomTitlePageCount
        End If

        ' Resetting the row index and the A-group count puts FetchData back at the first bookmark.
        m_nIndex = 0
        m_intAGroupCount = 0

        SetMargins()
        SetStyles()
        SetControlsSize()
    End Sub

    ''' <summary>
    ''' Returns the page total captured at ReportEnd, so it reads 0 until the report has finished
    ''' running. Assigning to it has no effect.
    ''' </summary>
    Public Property PageCount() As Integer
        Get
            Return m_nPageTotal
        End Get
        Set(ByVal value As Integer)
        End Set
    End Property

    ''' <summary>
    ''' Each margin from the print options is divided by TWIPS_TOINCHES before being given to the
    ''' page settings.
    ''' </summary>
    Private Sub SetMargins()
        With Me.PageSettings.Margins 'In inches
            .Top = m_objPrintOptions.TopMargin / TWIPS_TOINCHES
            .Bottom = m_objPrintOptions.BottomMargin / TWIPS_TOINCHES
            .Left = m_objPrintOptions.LeftMargin / TWIPS_TOINCHES
            .Right = m_objPrintOptions.RightMargin / TWIPS_TOINCHES
        End With
    End Sub

    ''' <summary>
    ''' Widens the layout to fill the paper, then collapses empty header and footer boxes, then
    ''' places the separator lines. It runs once, during construction, after SetMargins and
    ''' SetStyles.
    ''' </summary>
    Private Sub SetControlsSize()
        With Me.PageSettings
            'Set width of controls on the page according to page size
            Dim sngSpareSpace As Single
            ' Spare space is the paper width left after both margins and the designed print width.
            ' Example: 8.5 inch paper, 1 inch margins on each side and a 6 inch print width leave
            ' 0.5 inch, so PrintWidth becomes 6.5. A zero or negative result keeps the designed
            ' widths.
            sngSpareSpace = (.PaperWidth - (.Margins.Right + .Margins.Left + Me.PrintWidth))
            If sngSpareSpace > 0 Then
                Me.PrintWidth = Me.PrintWidth + sngSpareSpace

                'SectionKey and group title
                txtTOC.Width += sngSpareSpace
                ' The spare space is split evenly across the key, title and page-number columns,
                ' about 0.167 inch each in the example. Each column is moved to start 0.062 inch
                ' after the end of the one before it.
                txtGroupKey.Width += (sngSpareSpace / 3)
                txtGroupTitle.Left = txtGroupKey.Left + txtGroupKey.Width + 0.062
                txtGroupTitle.Width += sngSpareSpace / 3
                txtGroupPageNumber.Left = txtGroupTitle.Left + txtGroupTitle.Width + 0.062
                txtGroupPageNumber.Width += (sngSpareSpace / 3)

                ' Column headings and section rows copy the group row's positions, so all three
                ' row kinds stay aligned.
                lblTitle.Left = txtGroupKey.Left
                lblTitle.Width = txtGroupKey.Width
                lblPage.Left = txtGroupPageNumber.Left
                lblPage.Width = txtGroupPageNumber.Width

                txtSectionKey.Left = txtGroupKey.Left
                txtSectionKey.Width = txtGroupKey.Width
                txtSectionTitle.Left = txtGroupTitle.Left
                txtSectionTitle.Width = txtGroupTitle.Width
                txtSectionPageNumber.Left = txtGroupPageNumber.Left
                txtSectionPageNumber.Width = txtGroupPageNumber.Width

                'Header and footer
                rtfHeaderLeft.Width = Me.PrintWidth / 3
                rtfHeaderCentre.Left = rtfHeaderLeft.Left + rtfHeaderLeft.Width
                rtfHeaderCentre.Width = Me.PrintWidth / 3
                rtfHeaderRight.Left = rtfHeaderCentre.Left + rtfHeaderCentre.Width
                rtfHeaderRight.Width = Me.PrintWidth / 3
                rtfFooterLeft.Width = Me.PrintWidth / 3
                rtfFooterCentre.Left = rtfFooterLeft.Left + rtfFooterLeft.Width
                rtfFooterCentre.Width = Me.PrintWidth / 3
                rtfFooterRight.Left = rtfFooterCentre.Left + rtfFooterCentre.Width
                rtfFooterRight.Width = Me.PrintWidth / 3

                'Don't clip the footer as it bunches it up too much.
                rtfFooterLeft.Top = PageFooter.Height
                rtfFooterCentre.Top = PageFooter.Height
                rtfFooterRight.Top = PageFooter.Height

            End If
        End With

        ' A box whose text is a single carriage return counts as empty; its RTF was loaded by
        ' SetStyles. If only the right box is filled, it spans the whole width from the left edge.
        ' If only the centre is filled, it spans the whole width. If only the left is filled, it
        ' widens to the whole width. With left and right filled and the centre empty, each takes
        ' half. Any other combination keeps the thirds.
        If rtfHeaderLeft.Text = vbCr Then
            If rtfHeaderCentre.Text = vbCr Then
                If rtfHeaderRight.Text = vbCr Then
                Else ' Everything else collapses left
                    rtfHeaderRight.Left = rtfHeaderLeft.Left
                    rtfHeaderRight.Width = Me.PrintWidth
                    rtfHeaderLeft.Visible = False 'Hide this header - not needed
                    rtfHeaderCentre.Visible = False 'Hide this header - not needed
                End If
            ElseIf rtfHeaderRight.Text = vbCr Then ' Everything else collapses left
                rtfHeaderCentre.Left = rtfHeaderLeft.Left
                rtfHeaderCentre.Width = Me.PrintWidth
                rtfHeaderLeft.Visible = False 'Hide this header - not needed
                rtfHeaderRight.Visible = False 'Hide this header - not needed
            End If
        ElseIf rtfHeaderCentre.Text = vbCr Then
            If rtfHeaderRight.Text = vbCr Then ' Everything else collapses left
                rtfHeaderLeft.Width = Me.PrintWidth
                rtfHeaderCentre.Visible = False 'Hide this header - not needed
                rtfHeaderRight.Visible = False 'Hide this header - not needed
            Else ' Everything else collapses left
                rtfHeaderLeft.Width = Me.PrintWidth / 2
                rtfHeaderRight.Left = rtfHeaderLeft.Left + rtfHeaderLeft.Width
                rtfHeaderRight.Width = Me.PrintWidth / 2
                rtfHeaderCentre.Visible = False 'Hide this header - not needed
            End If
        End If


        ' Footer boxes follow the same collapsing rules as the header boxes above.
        If rtfFooterLeft.Text = vbCr Then
            If rtfFooterCentre.Text = vbCr Then
                If rtfFooterRight.Text = vbCr Then
                Else ' Everything else collapses left
                    rtfFooterRight.Left = rtfFooterLeft.Left
                    rtfFooterRight.Width = Me.PrintWidth
                    rtfFooterLeft.Visible = False 'Hide this footer - not needed
                    rtfFooterCentre.Visible = False 'Hide this footer - not needed
                End If
            ElseIf rtfFooterRight.Text = vbCr Then ' Everything else collapses left
                rtfFooterCentre.Left = rtfFooterLeft.Left
                rtfFooterCentre.Width = Me.PrintWidth
                rtfFooterLeft.Visible = False 'Hide this footer - not needed
                rtfFooterRight.Visible = False 'Hide this footer - not needed
            End If
        ElseIf rtfFooterCentre.Text = vbCr Then
            If rtfFooterRight.Text = vbCr Then ' Everything else collapses left
                rtfFooterLeft.Width = Me.PrintWidth
                rtfFooterCentre.Visible = False 'Hide this footer - not needed
                rtfFooterRight.Visible = False 'Hide this footer - not needed
            Else ' Everything else collapses left
                rtfFooterLeft.Width = Me.PrintWidth / 2
                rtfFooterRight.Left = rtfFooterLeft.Left + rtfFooterLeft.Width
                rtfFooterRight.Width = Me.PrintWidth / 2
                rtfFooterCentre.Visible = False 'Hide this footer - not needed
            End If
        End If

        ' Separator lines show only when the style sheet enables headers and footers on the table
        ' of contents and the matching separator option is set. A shown line starts at its left
        ' box's edge and spans the full print width.
        With m_objSpecification.StyleSheet
            If .ShowHeaderFooterOnTOC Then
                If .ShowHeaderSeparatorLine Then
                    lnHeader.Left = rtfHeaderLeft.Left
                    lnHeader.Width = Me.PrintWidth
                    lnHeader.Visible = True
                Else
                    lnHeader.Visible = False
                End If

                If .ShowFooterSeparatorLine Then
                    lnFooter.Left = rtfFooterLeft.Left
                    lnFooter.Width = Me.PrintWidth
                    lnFooter.Visible = True
                Else
                    lnFooter.Visible = False
                End If
            Else
                lnHeader.Visible = False
                lnFooter.Visible = False
            End If
        End With
    End Sub


    ''' <summary>
    ''' Copies the specification's table-of-contents character formats onto four named report
    ''' styles, then loads the header and footer RTF from the page layout.
    ''' </summary>
    Private Sub SetStyles()
        Dim intRed As Integer
        Dim intBlue As Integer
        Dim intGreen As Integer
        Dim objStyle As Style
        Dim objCharFormat As CharFormat = Nothing
        Dim nIndex As Integer
        Dim strStyleName As String = ""

        For nIndex = 0 To Me.StyleSheet.Count - 1

            ' Style names map as follows: TOCTitle takes the title style, TOCHeading the title bar
            ' style, GroupKey the group style and SectionKey the work section style.
            With Me.StyleSheet(nIndex)
                If .Name = "TOCTitle" Then
                    strStyleName = "TOCTitle"
                    objCharFormat = m_objSpecification.StyleSheet.TOCtitleStyle
                ElseIf .Name = "TOCHeading" Then
                    strStyleName = "TOCHeading"
                    objCharFormat = m_objSpecification.StyleSheet.TOCtitleBarStyle
                ElseIf .Name = "GroupKey" Then
                    strStyleName = "GroupKey"
                    objCharFormat = m_objSpecification.StyleSheet.TOCgroupStyle
                ElseIf .Name = "SectionKey" Then
                    strStyleName = "SectionKey"
                    objCharFormat = m_objSpecification.StyleSheet.TOCworksectionStyle
                End If
            End With

            If strStyleName <> "" Then
                If Not objCharFormat Is Nothing Then
                    objStyle = Me.StyleSheet.Item(strStyleName)
                    With objCharFormat
                        objStyle.FontName = .Font
                        ' The stored size is divided by 20 to give the point size, so a stored 240
                        ' becomes 12.
                        objStyle.FontSize = CSng(.FontSize / 20)
                        objStyle.FontBold = .Bold
                        objStyle.FontItalic = .Italic
                        objStyle.FontStrikeThrough = .Strikeout
                        objStyle.FontUnderline = .Underline
                        ' The fore colour is built from the three integers GetColorCodeToRGB
                        ' leaves in intRed, intGreen and intBlue.
                        Call GetColorCodeToRGB(.Color, intRed, intGreen, intBlue)
                        objStyle.ForeColor = System.Drawing.Color.FromArgb(intRed, intGreen, intBlue)
                    End With
                    objStyle = Nothing
                End If
            End If
        Next

        ' The boxes receive RTF containing placeholder fields, which the page header and footer
        ' events replace on each page.
        With m_objSpecification.PageLayout
            'header and footer
            rtfHeaderLeft.RTF = .HeaderLeft
            rtfHeaderCentre.RTF = .HeaderCentre
            rtfHeaderRight.RTF = .HeaderRight

            rtfFooterLeft.RTF = .FooterLeft
            rtfFooterCentre.RTF = .FooterCentre
            rtfFooterRight.RTF = .FooterRight
        End With
    End Sub


    ''' <summary>
    ''' Declares the four unbound fields the layout reads, each starting as an empty string.
    ''' FetchData then fills them row by row.
    ''' </summary>
    Private Sub arTableOfContents_DataInitialize(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.DataInitialize
        'Display table of contents
        Fields.Add("GroupKey")
        Fields.Add("GroupTitle")
        Fields.Add("SectionKey")
        Fields.Add("SectionTitle")
        Me.Fields("GroupKey").Value = ""
        Me.Fields("GroupTitle").Value = ""
        Me.Fields("SectionKey").Value = ""
        Me.Fields("SectionTitle").Value = ""
    End Sub


    ''' <summary>
    ''' Each call advances to the next bookmark and sets the fields and page-number boxes for one
    ''' row. Fields are not reset between rows, so any value not assigned here keeps the previous
    ''' row's value. A group row clears the section values, and any row sets the group key only when
    ''' its group title is non-empty.
    ''' </summary>
    Private Sub arTableOfContents_FetchData(ByVal sender As Object, ByVal eArgs As DataDynamics.ActiveReports.ActiveReport.FetchEventArgs) Handles MyBase.FetchData
        Dim objItemDetails As clsItemDetails = Nothing
        Dim strKey As String = ""
        Dim strArrangementKey As String = ""
        Dim strSectionKey As String = ""

        ' EOF is the inverse of MoveToNextItem, which returns False once the index passes the last
        ' bookmark or when there is no collection.
        eArgs.EOF = Not MoveToNextItem()

        If eArgs.EOF = False Then
            ' Collection items are 1-based, matching m_nIndex after MoveToNextItem has moved it.
            objItemDetails = m_colBookmarks.Item(m_nIndex)

            If Not objItemDetails Is Nothing Then
                With objItemDetails
                    If .GroupKey <> "" Then
                        strKey = .GroupKey
                        strArrangementKey = strKey
                        ' In prelims, a group key longer than two characters that ends in A is
                        ' shortened to its last character, so XYZA becomes A. From the second such
                        ' group on, the shown key gains the count: with m_intAGroupCount at 2 it
                        ' becomes A(2). strArrangementKey stays a plain A, so section keys under
                        ' it carry no count.
                        If m_objPrintOptions.IsPrelims Then
                            If .GroupKey.Length > 2 Then
                                If .GroupKey.EndsWith("A") Then
                                    'ToC will look better if the A group shows without the QUAVOVEX caveat on the end.
                                    strKey = .GroupKey.Substring(.GroupKey.Length - 1)
                                    strArrangementKey = strKey
                                    If (m_intAGroupCount > 1) AndAlso (strKey = "A") Then
                                        strKey = strKey & "(" & CStr(m_intAGroupCount) & ")"
                                    End If
                                End If
                            End If
                        End If

                    End If

                    If .GroupTitle <> "" Then
                        Fields("GroupKey").Value = strKey
                    End If

                    ' Schedule rows always set the group key and title, pass the key through
                    ' GetScheduleDisplayKey first, and show no group page number.
                    If .IsSchedule Then
                        strKey = strKey
                        GetScheduleDisplayKey(strKey)
                        Fields("GroupKey").Value = strKey
                        Fields("GroupTitle").Value = .GroupTitle
                        Me.txtGroupPageNumber.Text = ""
                    End If

                    ' The group page number is the item's page plus m_nPageOffset; for example,
                    ' page 3 with an offset of 2 shows 5. It is blank for schedules and when
                    ' numbering is section specific.
                    If .ItemType = clsItemDetails.ItemTypes.Group Then
                        Fields("GroupTitle").Value = .GroupTitle
                        If Not .IsSchedule Then
                            If Not m_objPrintOptions.SectionSpecificPageNumbering Then
                                'Add in offset of the table of contents pages.
                                'Self - OK
                                Me.txtGroupPageNumber.Text = CStr(.PageNumber + m_nPageOffset)
                            Else
                                Me.txtGroupPageNumber.Text = ""
                            End If
                        Else
                            Me.txtGroupPageNumber.Text = ""
                        End If
                        Fields("SectionKey").Value = ""
                        Fields("SectionTitle").Value = ""
                        Me.txtSectionPageNumber.Text = ""
                    End If

                    ' A section row's key joins the arrangement key and the section key, so group
                    ' key B and section key 12 show B12. For schedules, the keys pass through
                    ' GetScheduleDisplayKey and the key is drawn in white instead of the
                    ' SectionKey style's colour.
                    If .ItemType = clsItemDetails.ItemTypes.Section Then
                        strSectionKey = .SectionKey
                        If Not .IsSchedule Then
                            Me.txtSectionKey.ForeColor = CType(StyleSheet.Item("SectionKey").ForeColor, System.Drawing.Color)
                        Else
                            GetScheduleDisplayKey(strKey)
                            GetScheduleDisplayKey(strArrangementKey)
                            GetScheduleDisplayKey(strSectionKey)
                            Me.txtSectionKey.ForeColor = System.Drawing.Color.White
                        End If
                        Fields("SectionKey").Value = strArrangementKey + strSectionKey
                        Fields("SectionTitle").Value = .SectionTitle


                        ' Section page numbers follow the same rule as group page numbers: page
                        ' plus offset, left blank for schedules or section-specific numbering.
                        If Not .IsSchedule Then
                            If Not m_objPrintOptions.SectionSpecificPageNumbering Then
                                'Add in offset of the table of contents pages.
                                'Self - OK
                                Me.txtSectionPageNumber.Text = CStr(.PageNumber + m_nPageOffset)
                            Else
                                Me.txtSectionPageNumber.Text = ""
                            End If
                        Else
                            Me.txtSectionPageNumber.Text = ""
                        End If

                    End If
                End With
            End If
        End If
    End Sub


    ''' <summary>
    ''' Advances m_nIndex before checking it, so the first call moves from 0 to 1. It returns True
    ''' for any index within the collection even when that slot is Nothing, and FetchData then sets
    ''' nothing for that row.
    ''' </summary>
    Private Function MoveToNextItem() As Boolean
        'Return True or False according to whether or not there is a next item to print
        m_nIndex = m_nIndex + 1
        If Not m_colBookmarks Is Nothing Then
            If m_nIndex > m_colBookmarks.Count Then Return False

            Dim item As clsItemDetails = m_colBookmarks.Item(m_nIndex)
            If Not item Is Nothing Then
                With item
                    ' The A-group count is raised here, before FetchData reads the row. So the
                    ' first A group sees a count of 1 and shows "A", and the second sees 2 and
                    ' shows "A(2)". Only keys longer than two characters are counted, matching
                    ' the keys FetchData shortens.
                    If item.ItemType = clsItemDetails.ItemTypes.Group AndAlso .GroupKey.Length > 2 AndAlso .GroupKey.Substring(.GroupKey.Length - 1) = "A" Then
                        m_intAGroupCount = m_intAGroupCount + 1
                    End If
                End With
            End If
            Return True
        Else
            Return False
        End If
    End Function
    
    ''' <summary>
    ''' Runs each time the page header is formatted. It sets header and footer visibility from the
    ''' print option, blanks work-section placeholders, fills specification placeholders and sets
    ''' each box's alignment. Page-number placeholders are left for the BeforePrint handler.
    ''' </summary>
    Private Sub PageHeader_Format(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PageHeader.Format
        'Replace document title, subtitle, project number.
        'Same tricks are used here as in the headers and footers in the main document.

        PageHeader.Visible = m_objPrintOptions.ShowHeaderAndFooterOnTableOfContentsPage
        PageFooter.Visible = m_objPrintOptions.ShowHeaderAndFooterOnTableOfContentsPage

        ClearWorksectionFields(rtfHeaderLeft)
        ClearWorksectionFields(rtfHeaderCentre)
        ClearWorksectionFields(rtfHeaderRight)

        ReplaceSpecificationFields(rtfHeaderLeft)
        ReplaceSpecificationFields(rtfHeaderCentre)
        ReplaceSpecificationFields(rtfHeaderRight)

        rtfHeaderLeft.SelectionAlignment = TextAlignment.Left
        rtfHeaderCentre.SelectionAlignment = TextAlignment.Center
        rtfHeaderRight.SelectionAlignment = TextAlignment.Right

    End Sub

    ''' <summary>
    ''' Each work-section placeholder is replaced with a single space, so it prints blank on
    ''' contents pages.
    ''' </summary>
    Private Sub ClearWorksectionFields(ByVal rtfTextBox As DataDynamics.ActiveReports.RichTextBox)
        rtfTextBox.ReplaceField("SectionCode", " ")
        rtfTextBox.ReplaceField("SectionTitle", " ")
        rtfTextBox.ReplaceField("SectionStatus", " ")
        rtfTextBox.ReplaceField("SectRevDate", " ")
        rtfTextBox.ReplaceField("SectRevNumber", " ")
        rtfTextBox.ReplaceField("SectRevPurpose", " ")
    End Sub

    ''' <summary>
    ''' Page numbers are built here and again in PageFooter_Format. An exception is swallowed,
    ''' leaving the strings from the previous call, or Nothing before any call has succeeded.
    ''' </summary>
    Private Sub PageHeader_BeforePrint(ByVal sender As Object, ByVal e As System.EventArgs) Handles PageHeader.BeforePrint

        Try
            SetPageNumbers()
        Catch ex As System.Exception
        End Try

        SetPageNumberingHeaderFooterInfo(rtfHeaderLeft)
        SetPageNumberingHeaderFooterInfo(rtfHeaderCentre)
        SetPageNumberingHeaderFooterInfo(rtfHeaderRight)

    End Sub

    ''' <summary>
    ''' Footer counterpart of PageHeader_Format. It also rebuilds the page-number strings, because
    ''' PageFooter_BeforePrint reads them.
    ''' </summary>
    Private Sub PageFooter_Format(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PageFooter.Format

        Try
            SetPageNumbers()
        Catch ex As System.Exception
        End Try

        ClearWorksectionFields(rtfFooterLeft)
        ClearWorksectionFields(rtfFooterCentre)
        ClearWorksectionFields(rtfFooterRight)

        ReplaceSpecificationFields(rtfFooterLeft)
        ReplaceSpecificationFields(rtfFooterCentre)
        ReplaceSpecificationFields(rtfFooterRight)

        rtfFooterLeft.SelectionAlignment = TextAlignment.Left
        rtfFooterCentre.SelectionAlignment = TextAlignment.Center
        rtfFooterRight.SelectionAlignment = TextAlignment.Right

    End Sub

    Private Sub PageFooter_BeforePrint(ByVal sender As Object, ByVal e As System.EventArgs) Handles PageFooter.BeforePrint

        SetPageNumberingHeaderFooterInfo(rtfFooterLeft)
        SetPageNumberingHeaderFooterInfo(rtfFooterCentre)
        SetPageNumberingHeaderFooterInfo(rtfFooterRight)

    End Sub


    ''' <summary>
    ''' Date and Time take the current clock when the section is formatted. Date is shown as day,
    ''' short month name and four-digit year; Time as hour, minutes and AM/PM.
    ''' </summary>
    Private Sub ReplaceSpecificationFields(ByVal rtfTextBox As DataDynamics.ActiveReports.RichTextBox)
        'Replace document title, subtitle, project number.

        rtfTextBox.ReplaceField("Project", m_objSpecification.Title)
        rtfTextBox.ReplaceField("Date", Format(Now, "d MMM yyyy"))
        rtfTextBox.ReplaceField("Time", Format(Now, "h:mmtt"))
        SetReportTypeHeaderFooter(rtfTextBox)
        ' Replace document sub-title
        rtfTextBox.ReplaceField("DocumentSubtitle", m_objPrintOptions.DocumentSubtitle)

    End Sub

    ''' <summary>
    ''' Maps the print options' report type to a label with a trailing space. None gives a single
    ''' space, and a type not listed leaves an empty string.
    ''' </summary>
    Private Sub SetReportTypeHeaderFooter(ByVal rtfTextBox As DataDynamics.ActiveReports.RichTextBox)
        ' Replace Report Type Header Footer
        Dim strTemp As String = ""

        Select Case m_objPrintOptions.ReportType

            Case SpecData2.smReportType.None
                strTemp = " "
            Case SpecData2.smReportType.CAsActions
                strTemp = "Contract Administrator's Action Report "
            Case SpecData2.smReportType.MCsActions
                strTemp = "Main Contractor's Actions Report "
            Case SpecData2.smReportType.MaintenanceLog
                strTemp = "Maintenance Log "
            Case SpecData2.smReportType.Manufacturer
                strTemp = "Manufacturer's Product Report "
            Case SpecData2.smReportType.HealthAndSafety
                strTemp = "Health and Safety considerations "
        End Select

        rtfTextBox.ReplaceField("ReportType", strTemp)

    End Sub

    ''' <summary>
    ''' Builds the three page-number strings. With numbering not section specific, a page number of
    ''' 2, StartPageOffset 3 and a one-page title page give 6. With a PageTotal of 40, the combined
    ''' text is Page 6  of  40.
    ''' </summary>
    Private Sub SetPageNumbers()

        If m_objPrintOptions.SectionSpecificPageNumbering Then
            ' Page numbers need to be section specific.
            ' Therefore, all manually entered page numbers should 
            ' be omitted from the the output report.
            m_strPageNumber = " "
            m_strPageTotal = " "
            m_strPageXofY = " "
        Else
            ' Page numbers are not section specific.
            ' Therefore, utilise those manually entered page number fields.

            'Include offset from the front matter.
            'Self - OK
            m_strPageNumber = CStr(txtPageNumber.Value + m_objPrintOptions.StartPageOffset)

            'If the title page exists, add one to the number on the page.
            If m_objPrintOptions.ShowTitlePage Then
                ' The numeric sum is converted back to text when assigned to the String field,
                ' which Option Strict Off allows.
                m_strPageNumber = CDbl(m_strPageNumber) + m_objPrintOptions.TitlePageCount
            ElseIf m_objPrintOptions.ShowCustomTitlePage Then
                m_strPageNumber = CDbl(m_strPageNumber) + m_objPrintOptions.CustomTitlePageCount
            End If

            m_strPageTotal = CStr(m_objPrintOptions.PageTotal)
            m_strPageXofY = "Page " & m_strPageNumber & "  of  " & m_strPageTotal

        End If

    End Sub

    ''' <summary>
    ''' An error in one replacement is swallowed, and any replacements after it in the same box are
    ''' skipped.
    ''' </summary>
    Private Sub SetPageNumberingHeaderFooterInfo(ByVal rtfTextBox As DataDynamics.ActiveReports.RichTextBox)
        'Replace page number and page total with values defined from within the document.
        Try
            rtfTextBox.ReplaceField("PageNo", m_strPageNumber)
            rtfTextBox.ReplaceField("PageTotal", m_strPageTotal)
            rtfTextBox.ReplaceField("PageXofY", m_strPageXofY)
        Catch ex As System.Exception
        End Try
    End Sub


    ''' <summary>
    ''' The page-total box's text at report end is converted to an integer and kept for PageCount.
    ''' </summary>
    Private Sub arTableOfContents_ReportEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.ReportEnd
        m_nPageTotal = CInt(txtPageTotal.Text)
    End Sub


End Class
