' Implements the print-options dialog's header/footer editing, the print and preview commands and
' the one-font-style preview. Clicking a header or footer RichTextBox makes it the target of the
' quick-insert buttons, which insert placeholder words or paste a size-checked logo image. Print,
' Preview, OK, Apply and Save Style Sheet follow one order: store any pending style element in
' m_printStyleSheet, run ValidateSettings and the content checks, then raise ApplySettings before
' the action's own event. The style preview is a WebBrowser page whose divStyle* elements receive
' inline CSS built from the stylesheet's style elements. That CSS is built only after
' OFS_StylesSetUP has run the page script and set m_boolPreviewReady.
Partial Public Class frmPrintOptions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' ApplySettings handlers receive the stylesheet being edited, while the other delegates carry
    ''' no data, so subscribers read the user's choices back through the Friend properties in the
    ''' Print Selection region.
    ''' </summary>
    Public Delegate Sub ApplySettingsEventHandler(ByVal sSheet As SchedData.clsPrintStyleSheet)
    Public Delegate Sub LoadStyleSheetEventHandler()
    Public Delegate Sub PreviewDocumentEventHandler()
    Public Delegate Sub PrintDocumentEventHandler()
    Public Delegate Sub SaveStyleSheetEventHandler()

#Region "Tab Page - Header and Footer"

    ''' <summary>
    ''' Writes the box's RTF, not its plain text, into the stylesheet on every edit, so formatting
    ''' and pasted images are kept; edits made before a stylesheet is assigned are not stored.
    ''' </summary>
    Private Sub tbFooterCentre_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rtbFooterCentre.TextChanged
        If Me.m_printStyleSheet IsNot Nothing Then
            Me.m_printStyleSheet.FooterCentre = rtbFooterCentre.Rtf
        End If
    End Sub

    Private Sub tbFooterRight_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rtbFooterRight.TextChanged
        If Me.m_printStyleSheet IsNot Nothing Then
            Me.m_printStyleSheet.FooterRight = rtbFooterRight.Rtf
        End If
    End Sub

    ''' <summary>
    ''' The Handles list routes all six header and footer boxes here, and sender.name is late-bound,
    ''' which needs Option Strict to be off.
    ''' </summary>
    Private Sub headerFooter_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles rtbHeaderLeft.MouseClick _
                                                                                                                            , rtbFooterLeft.MouseClick _
                                                                                                                            , rtbHeaderCentre.MouseClick _
                                                                                                                            , rtbFooterCentre.MouseClick _
                                                                                                                            , rtbHeaderRight.MouseClick _
                                                                                                                            , rtbFooterRight.MouseClick

        ' Records the clicked box as the target for headerFooter_QuickButtons and for the logo
        ' paste.
        Me.m_tbActiveHeaderFooter = DirectCast(sender, RichTextBox)
        ' Keeps comboHFName showing the region the user clicked, so the combo and the active box
        ' point at the same region.
        Select Case sender.name
            Case "rtbHeaderLeft"
                Me.comboHFName.SelectedItem = "Header Left"
            Case "rtbHeaderCentre"
                Me.comboHFName.SelectedItem = "Header Centre"
            Case "rtbHeaderRight"
                Me.comboHFName.SelectedItem = "Header Right"
            Case "rtbFooterLeft"
                Me.comboHFName.SelectedItem = "Footer Left"
            Case "rtbFooterCentre"
                Me.comboHFName.SelectedItem = "Footer Centre"
            Case "rtbFooterRight"
                Me.comboHFName.SelectedItem = "Footer Right"
        End Select

    End Sub

    ''' <summary>
    ''' Same work as headerFooter_MouseClick, but MouseDown fires first, so the active box and combo
    ''' are already set even when the press never completes as a click.
    ''' </summary>
    Private Sub headerFooter_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles rtbHeaderLeft.MouseDown _
                                                                                                                            , rtbFooterLeft.MouseDown _
                                                                                                                            , rtbHeaderCentre.MouseDown _
                                                                                                                            , rtbFooterCentre.MouseDown _
                                                                                                                            , rtbHeaderRight.MouseDown _
                                                                                                                            , rtbFooterRight.MouseDown

        Me.m_tbActiveHeaderFooter = DirectCast(sender, RichTextBox)
        Select Case sender.name
            Case "rtbHeaderLeft"
                Me.comboHFName.SelectedItem = "Header Left"
            Case "rtbHeaderCentre"
                Me.comboHFName.SelectedItem = "Header Centre"
            Case "rtbHeaderRight"
                Me.comboHFName.SelectedItem = "Header Right"
            Case "rtbFooterLeft"
                Me.comboHFName.SelectedItem = "Footer Left"
            Case "rtbFooterCentre"
                Me.comboHFName.SelectedItem = "Footer Centre"
            Case "rtbFooterRight"
                Me.comboHFName.SelectedItem = "Footer Right"
        End Select

    End Sub

    ''' <summary>
    ''' One handler serves all six quick buttons; sender.name picks the action, and nothing happens
    ''' until a header or footer box has been clicked.
    ''' </summary>
    Private Sub headerFooter_QuickButtons(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHFLogo.Click _
                                                                                                        , btnHFPageTotal.Click _
                                                                                                        , btnHFPageNo.Click _
                                                                                                        , btnHFPageXOfY.Click _
                                                                                                        , btnHFDate.Click _
                                                                                                        , btnHFDocumentTitle.Click

        Dim bSelected As Boolean

        If Me.m_tbActiveHeaderFooter IsNot Nothing Then

            ' A non-empty selection means the insert replaces that selection; otherwise the text
            ' is appended to the end of the box, not at the caret.
            If Me.m_tbActiveHeaderFooter.SelectedText <> "" Then
                bSelected = True
            End If

            Select Case sender.name

                Case "btnHFPageXOfY"
                    If bSelected Then
                        ' Example: with "xx" selected in "Ref xx", the box becomes "Ref Page
                        ' PAGENO of PAGETOTAL"; with nothing selected, the words go after the last
                        ' character.
                        Me.m_tbActiveHeaderFooter.SelectedText = "Page PAGENO of PAGETOTAL"
                    Else
                        Me.m_tbActiveHeaderFooter.AppendText("Page PAGENO of PAGETOTAL")
                    End If

                Case "btnHFPageNo"
                    If bSelected Then
                        Me.m_tbActiveHeaderFooter.SelectedText = "PAGENO"
                    Else
                        Me.m_tbActiveHeaderFooter.AppendText("PAGENO")
                    End If

                Case "btnHFPageTotal"
                    If bSelected Then
                        Me.m_tbActiveHeaderFooter.SelectedText = "PAGETOTAL"
                    Else
                        Me.m_tbActiveHeaderFooter.AppendText("PAGETOTAL")
                    End If

                Case "btnHFDate"
                    If bSelected Then
                        Me.m_tbActiveHeaderFooter.SelectedText = "DATE"
                    Else
                        Me.m_tbActiveHeaderFooter.AppendText("DATE")
                    End If

                Case "btnHFDocumentTitle"
                    If bSelected Then
                        Me.m_tbActiveHeaderFooter.SelectedText = "TITLE"
                    Else
                        Me.m_tbActiveHeaderFooter.AppendText("TITLE")
                    End If

                Case "btnHFLogo"
                    ' The logo branch loads an image, rejects it when it exceeds the size limits,
                    ' and otherwise pastes it into the active box as embedded RTF content.
                    Dim imgLogo As Image
                    Dim sMessage As String
                    Dim iLogoHeight As Integer
                    Dim dlgFileOpen As New OpenFileDialog

                    With dlgFileOpen

                        ' The filter string is description|pattern pairs joined by pipes, so the
                        ' first entry offers all five image extensions at once and each later
                        ' entry offers one format.
                        .Filter = "All Pictures (*.bmp;*.jpg;*.gif;*.png;*.tiff) |*.bmp;*.jpg;*.gif;*.png;*.tiff" & _
                                           "|Windows Bitmap (*.bmp)|*.bmp" & _
                                           "|JPEG File Interchange Format (*.jpg)|*.jpg" & _
                                           "|Graphics Interchange Format (*.gif)|*.gif" & _
                                           "|Portable Network Graphics (*.png)|*.png" & _
                                           "|Tag Image File Format (*.tiff)|*.tiff"

                        .Title = "Select Logo File"

                        If .ShowDialog = Windows.Forms.DialogResult.OK Then

                            ' Image.FromFile holds the file open until the image is disposed
                            ' further down.
                            imgLogo = Image.FromFile(.FileName)

                            'check if a header or footer and figure out which maximum height to use
                            If Me.m_tbActiveHeaderFooter.Name.Contains("Footer") Then
                                iLogoHeight = MAX_LOGO_FOOTER_HEIGHT
                            Else
                                iLogoHeight = MAX_LOGO_HEIGHT
                            End If

                            ' Either dimension over its limit rejects the image. Example: an image
                            ' exactly MAX_LOGO_WIDTH wide passes on width, but one pixel more
                            ' fails, whatever its height.
                            If imgLogo.Width > MAX_LOGO_WIDTH _
                            OrElse imgLogo.Height > iLogoHeight Then

                                sMessage = "The selected logo file is too large to be used as a header or footer." & vbCrLf & _
                                           "Logos can be no larger than {0} x {1} pixels else clipping may occur." & _
                                           " The selected logo is {2} x {3} pixels."
                                ' Placeholders {0} and {1} are the limits that apply to this
                                ' region, and {2} and {3} are the image's own size, so the message
                                ' names the footer limit when a footer box is active.
                                sMessage = String.Format(sMessage, _
                                                         (MAX_LOGO_WIDTH).ToString, _
                                                         (iLogoHeight).ToString, _
                                                         (imgLogo.Width).ToString, _
                                                         (imgLogo.Height).ToString)

                                System.Windows.Forms.MessageBox.Show(Me, sMessage, "QUAVOVEX Scheduler Publisher", MessageBoxButtons.OK, MessageBoxIcon.Warning)

                            Else

                                ' The RichTextBox takes images through Paste, so the image goes on
                                ' the clipboard first; True keeps it there after the application
                                ' exits, and any earlier clipboard contents are replaced.
                                Clipboard.SetDataObject(imgLogo, True)
                                Me.m_tbActiveHeaderFooter.Paste()

                            End If

                            ' Disposal runs on both the accepted and the rejected path, which
                            ' releases the file lock.
                            imgLogo.Dispose()

                        End If

                    End With
                    dlgFileOpen.Dispose()

            End Select

        End If


    End Sub

    ''' <summary>
    ''' Order matters: pending element edits go into the stylesheet before validation, and
    ''' ApplySettings is raised before PrintDocument, so print handlers see the stylesheet already
    ''' applied.
    ''' </summary>
    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click

        ' Stores the header/footer element being edited under its own name, so changes not yet
        ' saved by a selection change are not lost.
        If Me.m_selectedHFElement IsNot Nothing Then
            Me.m_printStyleSheet.SaveSelectedHFStyle(Me.m_selectedHFElement.Name, Me.m_selectedHFElement)
        End If
        If Me.m_selectedStyleElement IsNot Nothing Then
            Me.m_printStyleSheet.SaveSelectedStyle(Me.m_selectedStyleElement.Name, Me.m_selectedStyleElement)
        End If


        If Me.ValidateSettings = False Then
            Exit Sub
        End If
        If Me.radContentSections.Checked Then
            Dim bAtLeastOne As Boolean
            Dim tnTemp As TreeNode

            ' Only root nodes of tvSections are checked here, so a checked child under an
            ' unchecked root does not count as a selection.
            For Each tnTemp In Me.tvSections.Nodes
                If tnTemp.Checked Then
                    bAtLeastOne = True
                    Exit For
                End If
            Next

            ' With the reduced-section option chosen and no root node checked, the dialog jumps to
            ' the Content tab so the user can tick a section.
            If bAtLeastOne = False Then
                System.Windows.Forms.MessageBox.Show("At least one section must be selected to print.", "QUAVOVEX Scheduler Printing", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.TabControl1.SelectTab(Me.tpContent)
                Me.tvSections.Focus()
                Exit Sub
            End If
        End If
        If Me.radTrades.Checked Then
            ' A trade report needs a selected node, because GetTradeToPrint reads
            ' SelectedNode.Text without a null check.
            If Me.tvTrades.SelectedNode Is Nothing Then
                System.Windows.Forms.MessageBox.Show("A trade must be selected to print a trade report.", "QUAVOVEX Scheduler Printing", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.TabControl1.SelectTab(Me.tpContent)
                Me.tvTrades.Focus()
                Exit Sub
            End If
        End If
        ' Disabling the buttons stops a second print or preview from starting while the first
        ' runs; EnableButtons is the public counterpart that turns them back on.
        Me.DeEnableButtons()
        RaiseEvent ApplySettings(Me.m_printStyleSheet)
        RaiseEvent PrintDocument()


    End Sub

    ''' <summary>
    ''' Runs the same save, validate and content checks as btnPrint_Click, in the same order, but
    ''' ends by raising PreviewDocument.
    ''' </summary>
    Private Sub btnPrintPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrintPreview.Click

        If Me.m_selectedHFElement IsNot Nothing Then
            Me.m_printStyleSheet.SaveSelectedHFStyle(Me.m_selectedHFElement.Name, Me.m_selectedHFElement)
        End If
        If Me.m_selectedStyleElement IsNot Nothing Then
            Me.m_printStyleSheet.SaveSelectedStyle(Me.m_selectedStyleElement.Name, Me.m_selectedStyleElement)
        End If


        If Me.ValidateSettings = False Then
            Exit Sub
        End If
        If Me.radContentSections.Checked Then
            Dim bAtLeastOne As Boolean
            Dim tnTemp As TreeNode

            For Each tnTemp In Me.tvSections.Nodes
                If tnTemp.Checked Then
                    bAtLeastOne = True
                    Exit For
                End If
            Next

            If bAtLeastOne = False Then
                System.Windows.Forms.MessageBox.Show("At least one section must be selected to print.", "QUAVOVEX Scheduler Printing", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.TabControl1.SelectTab(Me.tpContent)
                Me.tvSections.Focus()
                Exit Sub
            End If
        End If
        If Me.radTrades.Checked Then
            If Me.tvTrades.SelectedNode Is Nothing Then
                System.Windows.Forms.MessageBox.Show("A trade must be selected to print a trade report.", "QUAVOVEX Scheduler Printing", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.TabControl1.SelectTab(Me.tpContent)
                Me.tvTrades.Focus()
                Exit Sub
            End If
        End If
        Me.DeEnableButtons()
        RaiseEvent ApplySettings(Me.m_printStyleSheet)
        RaiseEvent PreviewDocument()

    End Sub

    ''' <summary>
    ''' Saves pending elements, validates and applies, then closes; unlike Print and Preview, it
    ''' does not check the section or trade selection.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        If Me.m_selectedHFElement IsNot Nothing Then
            Me.m_printStyleSheet.SaveSelectedHFStyle(Me.m_selectedHFElement.Name, Me.m_selectedHFElement)
        End If
        If Me.m_selectedStyleElement IsNot Nothing Then
            Me.m_printStyleSheet.SaveSelectedStyle(Me.m_selectedStyleElement.Name, Me.m_selectedStyleElement)
        End If
        If Me.ValidateSettings = False Then
            Exit Sub
        End If
        RaiseEvent ApplySettings(Me.m_printStyleSheet)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Like OK, but leaves the dialog open and the buttons enabled after applying.
    ''' </summary>
    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click

        If Me.m_selectedHFElement IsNot Nothing Then
            Me.m_printStyleSheet.SaveSelectedHFStyle(Me.m_selectedHFElement.Name, Me.m_selectedHFElement)
        End If
        If Me.m_selectedStyleElement IsNot Nothing Then
            Me.m_printStyleSheet.SaveSelectedStyle(Me.m_selectedStyleElement.Name, Me.m_selectedStyleElement)
        End If

        If Me.ValidateSettings = False Then
            Exit Sub
        End If

        RaiseEvent ApplySettings(Me.m_printStyleSheet)

    End Sub

    ''' <summary>
    ''' Closes without raising ApplySettings, but footer text written by the TextChanged handlers
    ''' has already gone into m_printStyleSheet.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' The stylesheet is applied before SaveStyleSheet is raised, so the saved sheet includes the
    ''' pending element edits and passes validation.
    ''' </summary>
    Private Sub btnSaveStyleSheet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStyleSaveStyleSheet.Click

        If Me.m_selectedHFElement IsNot Nothing Then
            Me.m_printStyleSheet.SaveSelectedHFStyle(Me.m_selectedHFElement.Name, Me.m_selectedHFElement)
        End If
        If Me.m_selectedStyleElement IsNot Nothing Then
            Me.m_printStyleSheet.SaveSelectedStyle(Me.m_selectedStyleElement.Name, Me.m_selectedStyleElement)
        End If
        If Me.ValidateSettings = False Then
            Exit Sub
        End If
        RaiseEvent ApplySettings(Me.m_printStyleSheet)
        RaiseEvent SaveStyleSheet()

    End Sub

    ''' <summary>
    ''' Raised directly, without storing pending element edits or validating, since loading replaces
    ''' the current settings.
    ''' </summary>
    Private Sub btnLoadStyleSheet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStyleLoadStyleSheet.Click

        RaiseEvent LoadStyleSheet()

    End Sub

    ''' <summary>
    ''' Returns False at the first failed check, after it has shown a message and moved focus to the
    ''' offending control, so callers only need to exit.
    ''' </summary>
    Private Function ValidateSettings() As Boolean

        Dim iValue As Integer = 0

        ' The starting page number must parse as an Integer; blank or non-numeric text fails here.
        If Integer.TryParse(Me.txtLayoutPageNumberStart.Text, iValue) = False Then
            System.Windows.Forms.MessageBox.Show("Please enter a page number.", "QUAVOVEX Scheduler Printing", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.TabControl1.SelectTab(Me.tpLayout)
            Me.txtLayoutPageNumberStart.SelectAll()
            Me.txtLayoutPageNumberStart.Focus()
            Return False
        End If
        ' Only negative values are rejected, so zero passes this check.
        If iValue < 0 Then
            System.Windows.Forms.MessageBox.Show("Please enter a positive page number.", "QUAVOVEX Scheduler Printing", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.TabControl1.SelectTab(Me.tpLayout)
            Me.txtLayoutPageNumberStart.SelectAll()
            Me.txtLayoutPageNumberStart.Focus()
            Return False
        End If

        'if cash columns chosen then makes sure the columns can fit in the space provided
        If Me.m_printStyleSheet.CashColumnTotal * Me.m_printStyleSheet.CashColumnWidth > 10 Then
            System.Windows.Forms.MessageBox.Show("The total width of the shown cash columns cannot exceed 10cm.", "QUAVOVEX Scheduler Printing", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.TabControl1.SelectTab(Me.tpLayout)
            Me.nudNumberOfCashColumns.Select()
            Me.nudNumberOfCashColumns.Focus()
            Return False
        End If

        ' The title-page file is only checked when the custom title page option is chosen.
        If Me.radTitlePageCustom.Checked Then
            If Me.txtCustomTitlePage.Text = "" Then

                If System.Windows.Forms.MessageBox.Show("If printing with a custom title page, you must specify a custom title page .rtf file." & vbCrLf & vbCrLf & _
                                "Do you wish to locate one now?", "QUAVOVEX Scheduler Printing", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                    ' PerformClick runs the browse handler at once, so the textbox is re-read
                    ' right after it; cancelling the browse or choosing a missing file fails
                    ' validation.
                    Me.btnBrowseCustomTitlePage.PerformClick()
                    If My.Computer.FileSystem.FileExists(Me.txtCustomTitlePage.Text) = False Then
                        Return False
                    End If
                Else
                    Return False
                End If
            ElseIf My.Computer.FileSystem.FileExists(Me.txtCustomTitlePage.Text) = False Then
                If System.Windows.Forms.MessageBox.Show("Sorry the custom title page file " & Me.txtCustomTitlePage.Text & " could not be found." & vbCrLf & vbCrLf & _
                                "Do you want to browse to it now?", "QUAVOVEX Scheduler Printing", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                    Me.btnBrowseCustomTitlePage.PerformClick()
                    If My.Computer.FileSystem.FileExists(Me.txtCustomTitlePage.Text) = False Then
                        Return False
                    End If
                Else
                    Return False
                End If
            End If
        End If

        Return True


    End Function

    ''' <summary>
    ''' Restores every button that DeEnableButtons turns off; the two lists must stay in step, or a
    ''' button stays disabled after a print.
    ''' </summary>
    Public Sub EnableButtons()
        Me.btnApply.Enabled = True
        Me.btnCancel.Enabled = True
        Me.btnHFDate.Enabled = True
        Me.btnHFDocumentTitle.Enabled = True
        Me.btnHFFontColour.Enabled = True
        Me.btnHFLoadStyleSheet.Enabled = True
        Me.btnHFLogo.Enabled = True
        Me.btnHFPageNo.Enabled = True
        Me.btnHFPageTotal.Enabled = True
        Me.btnHFPageXOfY.Enabled = True
        Me.btnHFSaveStyleSheet.Enabled = True
        Me.btnOK.Enabled = True
        Me.btnPrint.Enabled = True
        Me.btnPrintPreview.Enabled = True
        Me.btnStyleFontColour.Enabled = True
        Me.btnStyleLoadStyleSheet.Enabled = True
        Me.btnStyleSaveStyleSheet.Enabled = True
    End Sub

    Public Sub DeEnableButtons()
        Me.btnApply.Enabled = False
        Me.btnCancel.Enabled = False
        Me.btnHFDate.Enabled = False
        Me.btnHFDocumentTitle.Enabled = False
        Me.btnHFFontColour.Enabled = False
        Me.btnHFLoadStyleSheet.Enabled = False
        Me.btnHFLogo.Enabled = False
        Me.btnHFPageNo.Enabled = False
        Me.btnHFPageTotal.Enabled = False
        Me.btnHFPageXOfY.Enabled = False
        Me.btnHFSaveStyleSheet.Enabled = False
        Me.btnOK.Enabled = False
        Me.btnPrint.Enabled = False
        Me.btnPrintPreview.Enabled = False
        Me.btnStyleFontColour.Enabled = False
        Me.btnStyleLoadStyleSheet.Enabled = False
        Me.btnStyleSaveStyleSheet.Enabled = False
    End Sub

#End Region

#Region "Print Selection"

    ''' <summary>
    ''' Returns the document type that OFS_StylesSetUP also uses to choose the preview page layout.
    ''' </summary>
    Friend ReadOnly Property SelectedDocumentType() As modConsts.PrintDocumentType
        Get
            Return Me.m_docTypeSelected
        End Get
    End Property

    ''' <summary>
    ''' True when the user chose to print only the ticked sections; GetSelectedSections then returns
    ''' their tags.
    ''' </summary>
    Friend ReadOnly Property PrintReducedSelection() As Boolean
        Get
            Return Me.radContentSections.Checked
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing when the reduced-section option is off, so callers can tell "everything"
    ''' from a list; with it on, the list holds the Tag of each checked root node, in tree order.
    ''' </summary>
    Friend Function GetSelectedSections() As List(Of String)

        Dim lstSections As List(Of String)
        Dim tnTemp As TreeNode

        If Me.radContentSections.Checked Then
            lstSections = New List(Of String)
            For Each tnTemp In Me.tvSections.Nodes
                If tnTemp.Checked Then
                    ' The Tag, not the visible text, identifies the section, so node tags must be
                    ' set when the tree is filled.
                    lstSections.Add(CStr(tnTemp.Tag))
                End If
            Next
            Return lstSections
        End If

        Return Nothing

    End Function

    Friend ReadOnly Property PrintTradesReport() As Boolean
        Get
            Return Me.radTrades.Checked
        End Get
    End Property

    ''' <summary>
    ''' Reads the selected trade node's display text; it must only be read when a node is selected,
    ''' which Print and Preview check when trades are chosen.
    ''' </summary>
    Friend ReadOnly Property GetTradeToPrint() As String
        Get
            Return Me.tvTrades.SelectedNode.Text
        End Get
    End Property

#End Region

#Region "Tab Page - One Font Style"

    ''' <summary>
    ''' Must run after the preview page has loaded, because it calls the page's setUpPage script and
    ''' only then allows the style-update methods to touch the DOM.
    ''' </summary>
    Public Sub OFS_StylesSetUP()

        Dim objArgs(1) As Object

        ' The document type picks the page layout argument, and a schedule prints as "trades" when
        ' the trades option is chosen; for any other type objArgs(0) stays Nothing, and the second
        ' array slot is never set.
        Select Case Me.m_docTypeSelected
            Case modConsts.PrintDocumentType.Prelims
                objArgs(0) = "prelim"
            Case modConsts.PrintDocumentType.RefSpec
                objArgs(0) = "refSpec"
            Case modConsts.PrintDocumentType.ScheduleOfWork
                If Not Me.radTrades.Checked Then
                    objArgs(0) = "schedule"
                Else
                    objArgs(0) = "trades"
                End If
        End Select

        Me.wbPreview.Document.InvokeScript("setUpPage", objArgs)
        Me.m_boolPreviewReady = True
        ' The first full refresh runs only after the page has its layout, so every divStyle
        ' element exists when it is styled.
        Me.UpdateAllPreviewStyles()

    End Sub

    ''' <summary>
    ''' Called with a preview element name such as "divStyleTitle", which becomes "Title" once the
    ''' prefix is removed.
    ''' </summary>
    Public Sub OFS_StylesItemClicked(ByVal strItem As String)

        If Not Me.m_boolPreviewReady Then Exit Sub

        ' While the flag is set, UpdatePreviewStyle skips its scroll, so a refresh caused by the
        ' combo change leaves the preview where the user clicked.
        Me.m_boolSuppressPreviewScroll = True
        Me.comboStylesName.SelectedItem = strItem.Replace("divStyle", "")
        Me.UpdateAllPreviewStyles()
        Me.m_boolSuppressPreviewScroll = False

    End Sub

    ''' <summary>
    ''' Rebuilds the inline CSS of every divStyle element from its style element in the stylesheet;
    ''' elements with no matching style keep their current style.
    ''' </summary>
    Private Sub UpdateAllPreviewStyles()

        If Not Me.m_boolPreviewReady Then Exit Sub
        Dim pstTemp As SchedData.clsPrintStyleElement
        Dim strStyle As String = ""
        Dim strName As String
        Dim strTempColor As String
        Dim hteTemp As HtmlElement

        For Each hteTemp In Me.wbPreview.Document.GetElementsByTagName("div")
            If hteTemp.Name.StartsWith("divStyle") Then
                strName = hteTemp.Name.Replace("divStyle", "")
                pstTemp = Me.m_printStyleSheet.GetSelectedStyle(strName)
                If pstTemp IsNot Nothing Then
                    ' Example: a bold 12pt Arial style in pure red gives "font-family:Arial;
                    ' font-size:12pt; font-weight:bold; color: rgb(255,0,0);" before the highlight
                    ' part.
                    strStyle = "font-family:" & pstTemp.FontFamily.Name & "; "
                    strStyle = strStyle & "font-size:" & pstTemp.FontSize & "pt; "
                    If pstTemp.Bold Then
                        strStyle = strStyle & "font-weight:bold; "
                    End If
                    If pstTemp.Italic Then
                        strStyle = strStyle & "font-style:italic; "
                    End If
                    If pstTemp.Underline Then
                        strStyle = strStyle & "text-decoration: underline; "
                    End If
                    If pstTemp.Strikeout Then
                        ' When a later CSS declaration repeats a property, it overrides the
                        ' earlier one, so the strikeout branch has to repeat underline or the
                        ' underline would be lost.
                        strStyle = strStyle & IIf(pstTemp.Underline, "text-decoration: underline line-through; ", "text-decoration: line-through; ")
                    End If
                    'need to add back the font colour and borders for the currently selected style

                    'deal with font colour
                    strTempColor = "color: rgb(#R,#G,#B);"
                    ' FontColor.R is a Byte, which Replace turns into decimal text through
                    ' implicit conversion.
                    strTempColor = strTempColor.Replace("#R", pstTemp.FontColor.R)
                    strTempColor = strTempColor.Replace("#G", pstTemp.FontColor.G)
                    strTempColor = strTempColor.Replace("#B", pstTemp.FontColor.B)
                    strStyle = strStyle & strTempColor

                    ' In "Whole Document" mode every element is highlighted; otherwise only the
                    ' selected style is highlighted.
                    If Me.comboStylesName.SelectedItem <> "Whole Document" Then

                        If Me.m_selectedStyleElement IsNot Nothing Then

                            If Me.m_selectedStyleElement.Name = pstTemp.Name Then
                                strStyle = strStyle & "background-color: #cee7ff; border: solid 1px #cccccc;"
                            Else
                                ' Unselected elements get a white 1px border, so their box is the
                                ' same size as the highlighted one and the layout does not shift
                                ' when the selection moves.
                                strStyle = strStyle & "border: solid 1px #ffffff;"
                            End If

                        End If

                    Else

                        strStyle = strStyle & "background-color: #cee7ff; border: solid 1px #cccccc;"

                    End If

                    ' Assigning Style replaces the element's whole inline style, which is why
                    ' colour and borders are rebuilt each time and not left from before.
                    hteTemp.Style = strStyle
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Faster path for a single edit: it restyles only the selected style's div and always
    ''' highlights it, then scrolls the preview to that style's part of the page.
    ''' </summary>
    Private Sub UpdatePreviewStyle()

        If Not Me.m_boolPreviewReady Then Exit Sub

        If Me.m_selectedStyleElement IsNot Nothing Then

            Dim strStyle As String = ""

            strStyle = "font-family:" & m_selectedStyleElement.FontFamily.Name & "; "
            strStyle = strStyle & "font-size:" & m_selectedStyleElement.FontSize & "pt; "
            If m_selectedStyleElement.Bold Then
                strStyle = strStyle & "font-weight:bold; "
            End If
            If m_selectedStyleElement.Italic Then
                strStyle = strStyle & "font-style:italic; "
            End If
            If m_selectedStyleElement.Underline Then
                strStyle = strStyle & "text-decoration: underline; "
            End If
            If m_selectedStyleElement.Strikeout Then
                strStyle = strStyle & IIf(m_selectedStyleElement.Underline, "text-decoration: underline line-through; ", "text-decoration: line-through; ")
            End If
            'need to add back the font colour and borders for the currently selected style

            'deal with font colour
            Dim strTempColor As String = "color: rgb(#R,#G,#B);"
            strTempColor = strTempColor.Replace("#R", m_selectedStyleElement.FontColor.R)
            strTempColor = strTempColor.Replace("#G", m_selectedStyleElement.FontColor.G)
            strTempColor = strTempColor.Replace("#B", m_selectedStyleElement.FontColor.B)
            strStyle = strStyle & strTempColor

            strStyle = strStyle & "background-color: #cee7ff; border: solid 1px #cccccc;"


            For Each hteTemp As HtmlElement In Me.wbPreview.Document.GetElementsByTagName("div")
                ' Matches the exact name "divStyle" plus the style name, the reverse of the prefix
                ' removal in OFS_StylesItemClicked.
                If hteTemp.Name = "divStyle" & Me.m_selectedStyleElement.Name Then
                    hteTemp.Style = strStyle
                End If
            Next

            ' Skipped when the change came from clicking inside the preview, so the page does not
            ' jump away from the clicked element.
            If Not Me.m_boolSuppressPreviewScroll Then

                ' Title and Date belong to the front page (jumpFP), the two Contents styles to the
                ' contents (jumpTOC), and every other style to the main document (jumpMD).
                Select Case Me.m_selectedStyleElement.Name
                    Case "Title", "Date"
                        Dim htDiv As HtmlElement
                        htDiv = Me.wbPreview.Document.GetElementById("jumpFP")
                        ' The anchor may be absent in some page layouts, so both the element and
                        ' its DOM object are checked before scrolling.
                        If htDiv IsNot Nothing AndAlso htDiv.DomElement IsNot Nothing Then
                            htDiv.ScrollIntoView(True)
                        End If
                    Case "Contents Title", "Contents Body"
                        Dim htDiv As HtmlElement
                        htDiv = Me.wbPreview.Document.GetElementById("jumpTOC")
                        If htDiv IsNot Nothing AndAlso htDiv.DomElement IsNot Nothing Then
                            htDiv.ScrollIntoView(True)
                        End If
                    Case Else
                        Dim htDiv As HtmlElement
                        htDiv = Me.wbPreview.Document.GetElementById("jumpMD")
                        If htDiv IsNot Nothing AndAlso htDiv.DomElement IsNot Nothing Then
                            htDiv.ScrollIntoView(True)
                        End If
                End Select

            End If

        End If

    End Sub

    ''' <summary>
    ''' The link scrolls to the front-page anchor; the guards allow a click before the browser has a
    ''' loaded document.
    ''' </summary>
    Private Sub lnkStylesTitle_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkStylesTitle.LinkClicked

        If Me.wbPreview IsNot Nothing AndAlso Me.wbPreview.Document IsNot Nothing AndAlso Me.wbPreview.Document.DomDocument IsNot Nothing Then

            Dim htDiv As HtmlElement
            htDiv = Me.wbPreview.Document.GetElementById("jumpFP")
            If htDiv IsNot Nothing AndAlso htDiv.DomElement IsNot Nothing Then
                htDiv.ScrollIntoView(True)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same guarded scroll as lnkStylesTitle_LinkClicked, but to the contents anchor.
    ''' </summary>
    Private Sub lnkStylesTOC_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkStylesTOC.LinkClicked

        If Me.wbPreview IsNot Nothing AndAlso Me.wbPreview.Document IsNot Nothing AndAlso Me.wbPreview.Document.DomDocument IsNot Nothing Then

            Dim htDiv As HtmlElement
            htDiv = Me.wbPreview.Document.GetElementById("jumpTOC")
            If htDiv IsNot Nothing AndAlso htDiv.DomElement IsNot Nothing Then
                htDiv.ScrollIntoView(True)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same guarded scroll, but to the main-document anchor.
    ''' </summary>
    Private Sub lnkStylesDoc_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkStylesDoc.LinkClicked

        If Me.wbPreview IsNot Nothing AndAlso Me.wbPreview.Document IsNot Nothing AndAlso Me.wbPreview.Document.DomDocument IsNot Nothing Then

            Dim htDiv As HtmlElement
            htDiv = Me.wbPreview.Document.GetElementById("jumpMD")
            If htDiv IsNot Nothing AndAlso htDiv.DomElement IsNot Nothing Then
                htDiv.ScrollIntoView(True)
            End If
        End If

    End Sub

#End Region

    ''' <summary>
    ''' Clicking the tab page's own surface reloads the header and footer controls through
    ''' SetUpHFValues.
    ''' </summary>
    Private Sub tpHeaderFooters_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tpHeaderFooters.Click
        Me.SetUpHFValues()
    End Sub
End Class
