Imports SchedData

''' <summary>
''' The print wizard's set-up: the constructor for a document type, the section and trade lists,
''' the controls filled from a print style sheet, the style preview page, and the handlers that
''' write each layout, header/footer and style change back into the sheet.
''' </summary>
Partial Public Class frmPrintOptions

    ''' <summary>
    ''' Six display names in the order header left, centre and right, then footer left, centre and
    ''' right. SetUpHFValues uses the same order for its value and box arrays.
    ''' </summary>
    Private Shared ReadOnly HF_NAMES As String() = {"Header Left", "Header Centre", "Header Right", "Footer Left", "Footer Centre", "Footer Right"}

    ''' <summary>
    ''' The document type is stored before anything reads it. ShowInlineHelp at the end of this
    ''' constructor and SetUpPrintOptions later both branch on m_docTypeSelected.
    ''' </summary>
    Public Sub New(ByVal docType As PrintDocumentType)
        Me.InitializeComponent()
        Me.m_docTypeSelected = docType
        Me.Icon = My.Resources.quavovex_scheduler
        ' Trades are listed for a schedule of work only.
        Dim bSchedule As Boolean = (docType = PrintDocumentType.ScheduleOfWork)
        Me.radTrades.Visible = bSchedule
        Me.tvTrades.Visible = bSchedule
        Me.comboHFName.Items.AddRange(HF_NAMES)
        ' Runs before any sheet or section list is loaded, so help text matches the radios'
        ' designer state from the start. radContent_CheckedChanged calls it again whenever the
        ' content choice changes.
        Me.ShowInlineHelp()
    End Sub

    ''' <summary>
    ''' True when the incomplete-insert warning is to be given before printing.
    ''' </summary>
    Public ReadOnly Property CheckForIncompeteItems() As Boolean
        Get
            ' Reads the live checkbox, so a change the user makes counts. RefreshStyleSheet sets
            ' the checkbox from the sheet's WarnOnIncompeteItems.
            Return Me.cbCheckForIncompleateContent.Checked
        End Get
    End Property

    ''' <summary>
    ''' Lists the sections (display text and key; a prelims section with an empty key starts
    ''' unchecked) and the trades, and shows the style sheet being edited.
    ''' </summary>
    Public Sub SetUpPrintOptions(ByVal dSections As Dictionary(Of String, String), ByVal sSheet As clsPrintStyleSheet, ByVal lstTrades As List(Of String), ByVal bExport As Boolean)
        ' In export mode only the button caption changes here. The ampersand makes E the button's
        ' access key.
        Me.m_boolExport = bExport
        If bExport Then Me.btnPrint.Text = "&Export..."

        ' Clearing first lets this method be called again without duplicating nodes.
        Me.tvSections.Nodes.Clear()
        For Each kvp As KeyValuePair(Of String, String) In dSections
            Dim tn As New TreeNode(kvp.Key)
            ' The display text is "key title", so an empty value still gives the key.
            tn.Tag = If(kvp.Value <> "", kvp.Value, kvp.Key.Split(" "c)(0))
            ' Sections start checked only for prelims, and only those with a non-empty value. For
            ' example, key "A10 Project particulars" with value "" gets Tag "A10" and stays
            ' unchecked. For every other document type each node starts unchecked.
            tn.Checked = (Me.m_docTypeSelected = PrintDocumentType.Prelims AndAlso kvp.Value <> "")
            Me.tvSections.Nodes.Add(tn)
        Next

        Me.tvTrades.Nodes.Clear()
        ' A Nothing trade list is treated like an empty one.
        If lstTrades IsNot Nothing Then
            For Each strTrade As String In lstTrades
                Me.tvTrades.Nodes.Add(strTrade)
            Next
        End If
        ' With no trades listed, the trades radio is disabled, so a trades report cannot be
        ' chosen.
        Me.radTrades.Enabled = Me.tvTrades.Nodes.Count > 0

        Me.RefreshStyleSheet(sSheet)
    End Sub

    ''' <summary>
    ''' Shows a style sheet: layout, cash columns, styles and headers/footers. The change handlers
    ''' write into this sheet from now on.
    ''' </summary>
    Public Sub RefreshStyleSheet(ByVal sSheet As clsPrintStyleSheet)
        ' The new sheet is stored before any control is filled. Filling a control raises its
        ' change handler, which writes the value back into m_printStyleSheet, so that write must
        ' land in this sheet and not the previous one.
        Me.m_printStyleSheet = sSheet
        ' Both selections are cleared so the font checkboxes cannot edit a style element of the
        ' previous sheet until a style is picked again.
        Me.m_selectedStyleElement = Nothing
        Me.m_selectedHFElement = Nothing

        ' SetNumber clamps each value into the control's range, because NumericUpDown.Value throws
        ' ArgumentOutOfRangeException outside Minimum..Maximum.
        SetNumber(Me.nudLayoutTop, sSheet.MarginTop)
        SetNumber(Me.nudLayoutBottom, sSheet.MarginBottom)
        SetNumber(Me.nudLayoutLeft, sSheet.MarginLeft)
        SetNumber(Me.nudLayoutRight, sSheet.MarginRight)
        ' Shown as text; txtLayoutPageNumberStart_TextChanged parses it back into
        ' PageNumberOffset.
        Me.txtLayoutPageNumberStart.Text = CStr(sSheet.PageNumberOffset)

        Me.txtCustomTitlePage.Text = sSheet.TitlePageLocation
        ' Separate selects the custom radio and None selects the none radio. Any other status,
        ' including Prepended, selects the default radio. Checking a radio raises
        ' radTitlePage_CheckedChanged, which stores the matching status again.
        Select Case sSheet.DisplayTitlePage
            Case TitlePageStatus.None : Me.radTitlePageNone.Checked = True
            Case TitlePageStatus.Separate : Me.radTitlePageCustom.Checked = True
            Case Else : Me.radTitlePageDefault.Checked = True
        End Select
        Me.chkLayoutDisplayTOC.Checked = sSheet.DisplayTOC
        Me.chkLayoutDisplayHFOnTOC.Checked = sSheet.DisplayTOCHeadersFooters
        Me.chkLayoutDisplayHFOnTitlePage.Checked = sSheet.DisplayTitlePageHeadersFooters
        Me.chkLayoutCrossRefRS.Checked = sSheet.RefSpecCrossRefs
        ' DateTimePicker.Value throws outside MinDate..MaxDate, so an out-of-range date leaves the
        ' picker unchanged. The picker is set before the checkbox because the checkbox handler
        ' copies the picker's date into IssueDate.
        If sSheet.IssueDate >= Me.dtpIssueDate.MinDate AndAlso sSheet.IssueDate <= Me.dtpIssueDate.MaxDate Then Me.dtpIssueDate.Value = sSheet.IssueDate
        Me.chkLayoutSpecifyIssueDate.Checked = sSheet.SpecifyIssueDate
        ' Set directly because CheckedChanged does not fire when the checked state is unchanged,
        ' so the handler would not enable the picker.
        Me.dtpIssueDate.Enabled = sSheet.SpecifyIssueDate
        Me.comboLayoutSymbol.Text = sSheet.CurrencySymbol
        Me.chkSectionPageBreak.Checked = sSheet.StartSectionOnNewPage
        Me.chkThumbTabs.Checked = sSheet.DisplayThumbTabs
        Me.chkHFDisplayLine.Checked = sSheet.DisplayHFLine
        Me.cbStylesHideNRTrade.Checked = sSheet.HideNRTrades
        Me.cbCheckForIncompleateContent.Checked = sSheet.WarnOnIncompeteItems

        SetNumber(Me.nudNumberOfCashColumns, sSheet.CashColumnTotal)
        SetNumber(Me.nudCashColumnWidth, sSheet.CashColumnWidth)
        Dim txtTitles As TextBox() = {Me.txtCashColumn01, Me.txtCashColumn02, Me.txtCashColumn03, Me.txtCashColumn04}
        Dim lblTitles As Label() = {Me.llCashColumn01, Me.llCashColumn02, Me.llCashColumn03, Me.llCashColumn04}
        ' All four titles are loaded, and box i shows only while i < CashColumnTotal. For example,
        ' a total of 2 shows columns 1 and 2 (indexes 0 and 1) and hides 3 and 4. Setting each
        ' Text raises txtCashColumn_TextChanged, which writes the title back.
        For i As Integer = 0 To 3
            txtTitles(i).Text = sSheet.GetCashColumnTitle(i)
            txtTitles(i).Visible = i < sSheet.CashColumnTotal
            lblTitles(i).Visible = i < sSheet.CashColumnTotal
        Next
        Me.lblCCTitles.Visible = sSheet.CashColumnTotal > 0

        ' Clearing also drops the current selection. "Whole Document" is item 0 and stands for no
        ' style; comboStylesName_SelectedIndexChanged turns it into Nothing.
        Me.comboStylesName.Items.Clear()
        Me.comboStylesName.Items.Add("Whole Document")
        For Each strStyle As String In sSheet.GetListOfStyles()
            Me.comboStylesName.Items.Add(strStyle)
        Next

        ' Headers, footers and the preview are filled after every other control.
        Me.SetUpHFValues()
        Me.UpdateAllPreviewStyles()
    End Sub

    ''' <summary>
    ''' Fills the six header and footer boxes from the sheet (RTF, or plain text when the value is
    ''' not RTF).
    ''' </summary>
    Private Sub SetUpHFValues()
        ' With no sheet loaded there is nothing to show and nowhere to write.
        If Me.m_printStyleSheet Is Nothing Then Exit Sub
        Dim sSheet As clsPrintStyleSheet = Me.m_printStyleSheet
        ' Values are read first: each box's TextChanged writes back into the sheet.
        Dim strValues As String() = {sSheet.HeaderLeft, sSheet.HeaderCentre, sSheet.HeaderRight, sSheet.FooterLeft, sSheet.FooterCentre, sSheet.FooterRight}
        Dim rtbBoxes As RichTextBox() = {Me.rtbHeaderLeft, Me.rtbHeaderCentre, Me.rtbHeaderRight, Me.rtbFooterLeft, Me.rtbFooterCentre, Me.rtbFooterRight}
        For i As Integer = 0 To 5
            ' A value counts as RTF when, after leading whitespace, it starts with "{\rtf".
            ' Anything else, including Nothing, is set as plain text, because the Rtf setter
            ' throws ArgumentException on text that is not RTF. The box's TextChanged handler then
            ' stores its Rtf, so a plain value like "Page 1" is kept as RTF from then on.
            If strValues(i) IsNot Nothing AndAlso strValues(i).TrimStart().StartsWith("{\rtf") Then
                rtbBoxes(i).Rtf = strValues(i)
            Else
                rtbBoxes(i).Text = If(strValues(i), "")
            End If
        Next
    End Sub

    ''' <summary>
    ''' Clamps into the control's range. For example, 250 with Maximum 100 shows 100, and -3 with
    ''' Minimum 0 shows 0.
    ''' </summary>
    Private Shared Sub SetNumber(ByVal nud As NumericUpDown, ByVal value As Decimal)
        nud.Value = Math.Min(nud.Maximum, Math.Max(nud.Minimum, value))
    End Sub

    ''' <summary>
    ''' Loads the style preview page; the page calls OFS_StylesSetUP and OFS_StylesItemClicked
    ''' through window.external.
    ''' </summary>
    Private Sub frmPrintOptions_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Set before DocumentText so the page's script can reach window.external as soon as it
        ' loads.
        Me.wbPreview.ObjectForScripting = Me
        Me.wbPreview.DocumentText = My.Resources.stylesPreview
    End Sub

    ''' <summary>
    ''' Shows the help text for the document type and the content chosen.
    ''' </summary>
    Private Sub ShowInlineHelp()
        Dim strHelp As String
        Select Case Me.m_docTypeSelected
            Case PrintDocumentType.RefSpec
                ' For a reference specification or prelims, only the sections radio selects the
                ' selection help; any other radio gives the "all" text.
                strHelp = If(Me.radContentSections.Checked, INLINE_HELP_REF_SPEC_SELECTION, INLINE_HELP_REF_SPEC_ALL)
            Case PrintDocumentType.Prelims
                strHelp = If(Me.radContentSections.Checked, INLINE_HELP_PRELIM_SELECTION, INLINE_HELP_PRELIM_ALL)
            Case Else
                ' For other document types, a trades report takes priority, then a section
                ' selection, then the whole schedule.
                If Me.radTrades.Checked Then
                    strHelp = INLINE_HELP_SCHEDULE_TRADES
                Else
                    strHelp = If(Me.radContentSections.Checked, INLINE_HELP_SCHEDULE_SELECTION, INLINE_HELP_SCHEDULE_ALL)
                End If
        End Select
        ' Every help constant is assigned as RTF.
        Me.rtbInfo.Rtf = strHelp
    End Sub

#Region "Content"

    ''' <summary>
    ''' The section list is used for a selection only and the trade list for a trades report. A
    ''' switch to or from trades sets the preview page up again for its layout.
    ''' </summary>
    Private Sub radContent_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radContentWhole.CheckedChanged, radContentSections.CheckedChanged, radTrades.CheckedChanged, radContentFullTrades.CheckedChanged
        ' A radio change raises this handler twice, once for the radio losing its check and once
        ' for the one gaining it. The unchecked call is dropped so the work runs once.
        If Not DirectCast(sender, RadioButton).Checked Then Exit Sub
        Me.tvSections.Enabled = Me.radContentSections.Checked
        Me.tvTrades.Enabled = Me.radTrades.Checked
        Me.cbStylesHideNRTrade.Visible = Me.radTrades.Checked
        Me.ShowInlineHelp()
        ' The preview is set up again only once m_boolPreviewReady is set, so a content change
        ' before the page is ready does not call into it.
        If Me.m_boolPreviewReady Then Me.OFS_StylesSetUP()
    End Sub

#End Region

#Region "Layout"

    Private Sub radTitlePage_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radTitlePageDefault.CheckedChanged, radTitlePageCustom.CheckedChanged, radTitlePageNone.CheckedChanged
        ' These lines run before the guard, so the browse controls follow the custom radio even
        ' when no sheet is loaded.
        Me.txtCustomTitlePage.Enabled = Me.radTitlePageCustom.Checked
        Me.btnBrowseCustomTitlePage.Enabled = Me.radTitlePageCustom.Checked
        ' Only the newly checked radio writes the status into the sheet.
        If Me.m_printStyleSheet Is Nothing OrElse Not DirectCast(sender, RadioButton).Checked Then Exit Sub
        ' 0 = none, 1 = the default title page, 2 = a custom .rtf title page.
        If sender Is Me.radTitlePageNone Then
            Me.m_printStyleSheet.DisplayTitlePage = TitlePageStatus.None
        ElseIf sender Is Me.radTitlePageDefault Then
            Me.m_printStyleSheet.DisplayTitlePage = TitlePageStatus.Prepended
        Else
            ' The only sender left here is radTitlePageCustom.
            Me.m_printStyleSheet.DisplayTitlePage = TitlePageStatus.Separate
        End If
    End Sub

    Private Sub btnBrowseCustomTitlePage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowseCustomTitlePage.Click
        Using dlgOpen As New OpenFileDialog
            dlgOpen.Title = "Select Custom Title Page"
            dlgOpen.Filter = "Rich Text Format (*.rtf)|*.rtf"
            dlgOpen.CheckFileExists = True
            If dlgOpen.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                ' Setting Text raises txtCustomTitlePage_TextChanged, which stores the path in
                ' TitlePageLocation. A cancelled dialog leaves the path unchanged.
                Me.txtCustomTitlePage.Text = dlgOpen.FileName
            End If
        End Using
    End Sub

    Private Sub txtCustomTitlePage_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtCustomTitlePage.TextChanged
        If Me.m_printStyleSheet IsNot Nothing Then
            ' Stored on every change, so a typed path is kept as well as a browsed one.
            Me.m_printStyleSheet.TitlePageLocation = Me.txtCustomTitlePage.Text
        End If
    End Sub

    Private Sub chkLayoutDisplayTOC_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkLayoutDisplayTOC.CheckedChanged
        ' The headers-on-contents option is enabled only while a table of contents is shown. This
        ' runs whether or not a sheet is loaded.
        Me.chkLayoutDisplayHFOnTOC.Enabled = Me.chkLayoutDisplayTOC.Checked
        If Me.m_printStyleSheet IsNot Nothing Then
            Me.m_printStyleSheet.DisplayTOC = Me.chkLayoutDisplayTOC.Checked
        End If
    End Sub

    Private Sub chkLayoutCrossRefRS_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkLayoutCrossRefRS.CheckedChanged
        If Me.m_printStyleSheet IsNot Nothing Then
            Me.m_printStyleSheet.RefSpecCrossRefs = Me.chkLayoutCrossRefRS.Checked
        End If
    End Sub

    Private Sub chkLayoutSpecifyIssueDate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkLayoutSpecifyIssueDate.CheckedChanged
        Me.dtpIssueDate.Enabled = Me.chkLayoutSpecifyIssueDate.Checked
        If Me.m_printStyleSheet IsNot Nothing Then
            Me.m_printStyleSheet.SpecifyIssueDate = Me.chkLayoutSpecifyIssueDate.Checked
            ' The picker's current date is copied whether the box is being checked or unchecked.
            ' .Date drops the time part.
            Me.m_printStyleSheet.IssueDate = Me.dtpIssueDate.Value.Date
        End If
    End Sub

    ''' <summary>
    ''' Only a whole number is taken; ValidateSettings reports anything else.
    ''' </summary>
    Private Sub txtLayoutPageNumberStart_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLayoutPageNumberStart.TextChanged
        Dim iValue As Integer
        ' A failed parse leaves the previous offset in the sheet. For example, "3" stores 3, but
        ' "3a" or "" changes nothing.
        If Me.m_printStyleSheet IsNot Nothing AndAlso Integer.TryParse(Me.txtLayoutPageNumberStart.Text, iValue) Then
            Me.m_printStyleSheet.PageNumberOffset = iValue
        End If
    End Sub

    ''' <summary>
    ''' The boxes hold the titles of cash columns 1 to 4 (indexes 0 to 3).
    ''' </summary>
    Private Sub txtCashColumn_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtCashColumn01.TextChanged, txtCashColumn02.TextChanged, txtCashColumn03.TextChanged, txtCashColumn04.TextChanged
        If Me.m_printStyleSheet Is Nothing Then Exit Sub
        Dim txtSender As TextBox = DirectCast(sender, TextBox)
        ' The index comes from the control's name. For example, "txtCashColumn03" gives "03", then
        ' 3, then index 2. CInt throws if a box's name does not end in digits.
        Me.m_printStyleSheet.SetCashColumnTitle(CInt(txtSender.Name.Substring("txtCashColumn".Length)) - 1, txtSender.Text)
    End Sub

#End Region

#Region "Styles"

    ''' <summary>
    ''' Selects the style the font options edit ("Whole Document" selects none).
    ''' </summary>
    Private Sub comboStylesName_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comboStylesName.SelectedIndexChanged
        If Me.m_printStyleSheet Is Nothing Then Exit Sub
        ' CStr of no selection is Nothing, which is treated like "Whole Document".
        Dim strName As String = CStr(Me.comboStylesName.SelectedItem)
        If strName Is Nothing OrElse strName = "Whole Document" Then
            Me.m_selectedStyleElement = Nothing
        Else
            Me.m_selectedStyleElement = Me.m_printStyleSheet.GetSelectedStyle(strName)
        End If
        ' The checkboxes are updated only when a style is found. Setting them raises their
        ' handlers, which write the same values into the new element and refresh the preview.
        If Me.m_selectedStyleElement IsNot Nothing Then
            Me.chkStyleFontUnderline.Checked = Me.m_selectedStyleElement.Underline
            Me.chkStyleFontStrikeout.Checked = Me.m_selectedStyleElement.Strikeout
        End If
        ' Every preview style is refreshed first, then the selected one.
        Me.UpdateAllPreviewStyles()
        Me.UpdatePreviewStyle()
    End Sub

    Private Sub chkStyleFontUnderline_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkStyleFontUnderline.CheckedChanged
        ' With no style selected, ticking the box changes nothing in the sheet.
        If Me.m_selectedStyleElement IsNot Nothing Then
            Me.m_selectedStyleElement.Underline = Me.chkStyleFontUnderline.Checked
            Me.UpdatePreviewStyle()
        End If
    End Sub

    Private Sub chkStyleFontStrikeout_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkStyleFontStrikeout.CheckedChanged
        If Me.m_selectedStyleElement IsNot Nothing Then
            Me.m_selectedStyleElement.Strikeout = Me.chkStyleFontStrikeout.Checked
            Me.UpdatePreviewStyle()
        End If
    End Sub

#End Region

#Region "Headers and footers"

    Private Sub rtbHeaderLeft_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rtbHeaderLeft.TextChanged
        If Me.m_printStyleSheet IsNot Nothing Then
            ' Rtf is stored rather than Text so formatting is kept. SetUpHFValues recognises the
            ' value as RTF when it loads it again.
            Me.m_printStyleSheet.HeaderLeft = Me.rtbHeaderLeft.Rtf
        End If
    End Sub

    Private Sub rtbHeaderCentre_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rtbHeaderCentre.TextChanged
        If Me.m_printStyleSheet IsNot Nothing Then
            Me.m_printStyleSheet.HeaderCentre = Me.rtbHeaderCentre.Rtf
        End If
    End Sub

    Private Sub rtbHeaderRight_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rtbHeaderRight.TextChanged
        If Me.m_printStyleSheet IsNot Nothing Then
            Me.m_printStyleSheet.HeaderRight = Me.rtbHeaderRight.Rtf
        End If
    End Sub

    Private Sub rtbFooterLeft_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rtbFooterLeft.TextChanged
        If Me.m_printStyleSheet IsNot Nothing Then
            Me.m_printStyleSheet.FooterLeft = Me.rtbFooterLeft.Rtf
        End If
    End Sub

#End Region

End Class
