' Drives the print and export options dialog. It handles the choice between printing everything,
' printing a partial selection or printing a single report, and keeps worksection tree parents and
' children in step. It builds the include and exclude context menu, inserts placeholder tokens
' into the header or footer box being edited, and prompts when dependent options for the title,
' contents and separator pages conflict. Handlers share form-level flags declared elsewhere in the
' class (m_bAllowGroupCheck, m_bAllowCheck, m_blnIsInitialised, m_bInitialising,
' m_bWBStylesIsLoaded) to stop re-entrant cascades and startup-time prompts. A styles preview in a
' WebBrowser is enabled through OFS_StylesSetUP, after which UpdateCashColumns rewrites its
' cash-column elements.
#Region "Imports"

Imports System.Windows.Forms.HtmlDocument
Imports System.Windows.Forms.HtmlElement
Imports MelreRix

#End Region

Partial Public Class frmPrintOptions
    Inherits System.Windows.Forms.Form

#Region "Enumerations"


#End Region

#Region "Windows API Functions"

#End Region

#Region "Member Variables"

#End Region

#Region "Events"
    ''' <summary>
    ''' Shared handler for the three scope radio buttons. It runs for the button being checked and
    ''' for the one being unchecked, so the checked one is made bold and the Else branch returns the
    ''' other to regular weight.
    ''' </summary>
    Private Sub radioButtons_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radReport.CheckedChanged, radEntire.CheckedChanged, radPartial.CheckedChanged
        Dim strControlName As String

        ' sender.Font and sender.Name are late-bound calls on Object, which compile only with
        ' Option Strict Off; only the Checked test goes through a typed cast.
        If (DirectCast(sender, RadioButton).Checked = True) Then
            sender.Font = New Font("Tahoma", 8, FontStyle.Bold)
            strControlName = sender.Name.ToString

            ' The control name decides the report type, the matching radio in the second group
            ' (radPrintAll or radPrintPartial), the information text and which hint labels stay
            ' visible.
            Select Case strControlName
                Case "radEntire"
                    ReportType = modPublicValues.ReportTypes.PrintAll
                    Me.radPrintAll.Checked = True

                    Select Case m_enuOpType
                        Case enuOperationType.ShowPrintOptions
                            lbInformation.Rtf = INFO_ENTIRE

                        Case enuOperationType.ShowExportOptions
                            ' Export mode reuses the print RTF and swaps each lowercase "print"
                            ' for "export"; Replace is case-sensitive, so a capitalised "Print" is
                            ' left as it is.
                            lbInformation.Rtf = INFO_ENTIRE.Replace("print", "export")

                    End Select


                    ' Each hint label is hidden while its own option is chosen, so only the
                    ' alternatives stay clickable (lblPartial_Click and lblReports_Click check the
                    ' matching radio).
                    lblPartial.Visible = True
                    lblReports.Visible = True

                Case "radPartial"
                    ReportType = modPublicValues.ReportTypes.PrintAll
                    Me.radPrintPartial.Checked = True
                    Select Case m_enuOpType
                        Case enuOperationType.ShowPrintOptions
                            lbInformation.Rtf = INFO_PARTIAL
                        Case enuOperationType.ShowExportOptions
                            lbInformation.Rtf = INFO_PARTIAL.Replace("print", "export")
                    End Select

                    lblPartial.Visible = False
                    lblReports.Visible = True

                Case "radReport"
                    ' Report type follows the position of the first selected row in lvReports,
                    ' with indexes 0 to 4 mapping in order to the five report types. For example,
                    ' selecting the third row (index 2) gives TankDimensionsReport. With no
                    ' selection, or an index above 4, ReportType keeps its previous value.
                    If Me.lvReports.SelectedItems.Count > 0 Then
                        Select Case Me.lvReports.Items.IndexOf(Me.lvReports.SelectedItems(0))
                            Case 0
                                ReportType = modPublicValues.ReportTypes.ComparisionReport

                            Case 1
                                ReportType = modPublicValues.ReportTypes.PipeGradientReport

                            Case 2
                                ReportType = modPublicValues.ReportTypes.TankDimensionsReport

                            Case 3
                                ReportType = modPublicValues.ReportTypes.CableDuctSizeReport

                            Case 4
                                ReportType = modPublicValues.ReportTypes.BillOfQuantitiesReport

                        End Select
                    End If

                    Me.radPrintAll.Checked = True

                    Select Case m_enuOpType
                        Case enuOperationType.ShowPrintOptions
                            lbInformation.Rtf = INFO_REPORTS

                        Case enuOperationType.ShowExportOptions
                            lbInformation.Rtf = INFO_REPORTS.Replace("print", "export")

                    End Select
                    lblPartial.Visible = True
                    lblReports.Visible = False


            End Select


        Else
            'other radio button unchecked
            sender.Font = New Font("Tahoma", 8, FontStyle.Regular)
        End If
    End Sub

    ''' <summary>
    ''' Keeps parent and child checkboxes consistent. Checking or unchecking a root node applies the
    ''' same state to all its children, while a child change asks CheckForCompleteGroup to update
    ''' its parent, passed by its index among the root nodes.
    ''' </summary>
    Private Sub chktreeWorksections_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles chktreeWorksections.AfterCheck
        Dim N As TreeNode

        If e.Node.Parent Is Nothing Then
            ' m_bAllowGroupCheck is false while a child change is being passed upward, so a parent
            ' changed by CheckForCompleteGroup does not cascade back down over its children.
            If m_bAllowGroupCheck = True Then
                If e.Node.Checked = True Then
                    'check all the Children
                    For Each N In e.Node.Nodes
                        ' Cleared before each child change because setting Checked raises the
                        ' child's AfterCheck synchronously, and that nested call resets the flag
                        ' to True on exit. Without clearing it again here, the next child would
                        ' trigger CheckForCompleteGroup.
                        m_bAllowCheck = False
                        N.Checked = True
                    Next
                Else
                    'uncheck all the children
                    For Each N In e.Node.Nodes
                        m_bAllowCheck = False
                        N.Checked = False
                    Next
                End If
            End If
        Else
            'Its a child item
            If m_bAllowCheck = True Then
                ' Blocks the cascade-down branch while CheckForCompleteGroup may change the
                ' parent's Checked state.
                m_bAllowGroupCheck = False
                Call CheckForCompleteGroup(chktreeWorksections.Nodes.IndexOf(e.Node.Parent))
            End If
        End If

        ' Both flags are restored at the end of every call, nested ones included, so each guard
        ' covers only the single change in progress.
        m_bAllowGroupCheck = True
        m_bAllowCheck = True
    End Sub

    ''' <summary>
    ''' Clicking in the worksection list switches the scope to partial printing.
    ''' </summary>
    Private Sub lvWorksections_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If Me.radPartial.Checked = False Then
            Me.radPartial.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Clicking in the report list selects the single-report option, whose CheckedChanged handler
    ''' then derives ReportType from the selected row.
    ''' </summary>
    Private Sub lvReports_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvReports.MouseUp
        If Me.radReport.Checked = False Then
            Me.radReport.Checked = True
        End If
    End Sub

    '/// OnPopup of Context Menu
    Private Sub ctxmnuWorksections_Popup(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ctxmnuWorksections.Opening
        ' The menu is rebuilt on every opening from the current selection, and it stays empty when
        ' nothing is selected.
        ctxmnuWorksections.Items.Clear()
        Dim str As String = ""

        If Me.UcDocumentView1.lvSections.SelectedItems.Count = 0 Then Return
        ' Only the first selected item's checked state decides between Include and Exclude, even
        ' when a multiple selection mixes checked and unchecked items.
        If Me.UcDocumentView1.lvSections.SelectedItems(0).Checked = True Then
            If Me.UcDocumentView1.lvSections.SelectedItems.Count = 1 Then
                ' Tag is late-bound and is expected to expose WorksectionKey and GroupKey. The
                ' section and group entries share one click handler, which tells them apart by
                ' their text.
                ctxmnuWorksections.Items.Add("Exclude section " & Me.UcDocumentView1.lvSections.SelectedItems(0).Tag.WorksectionKey, _
                                   Nothing, New System.EventHandler(AddressOf OnContextMenuExclude))
                ctxmnuWorksections.Items.Add("Exclude group " & Me.UcDocumentView1.lvSections.SelectedItems(0).Tag.GroupKey, _
                                   Nothing, New System.EventHandler(AddressOf OnContextMenuExclude))
            ElseIf Me.UcDocumentView1.lvSections.SelectedItems.Count > 1 Then
                ctxmnuWorksections.Items.Add("Exclude sections", _
                                   Nothing, New System.EventHandler(AddressOf OnContextMenuExclude))
            End If

        Else
            'is unChecked

            If Me.UcDocumentView1.lvSections.SelectedItems.Count = 1 Then
                ctxmnuWorksections.Items.Add("Include section " & Me.UcDocumentView1.lvSections.SelectedItems(0).Tag.WorksectionKey, _
                                   Nothing, New System.EventHandler(AddressOf OnContextMenuInclude))
                ctxmnuWorksections.Items.Add("Include group " & Me.UcDocumentView1.lvSections.SelectedItems(0).Tag.GroupKey, _
                                   Nothing, New System.EventHandler(AddressOf OnContextMenuInclude))
            ElseIf Me.UcDocumentView1.lvSections.SelectedItems.Count > 1 Then
                ctxmnuWorksections.Items.Add("Include sections", _
                                   Nothing, New System.EventHandler(AddressOf OnContextMenuInclude))
            End If
        End If

    End Sub

    ''' <summary>
    ''' Picks the action from the menu item's text. "Include group" checks every list item whose
    ''' Tag.GroupKey matches the first selected item's, while any other text checks only the
    ''' selected items.
    ''' </summary>
    Private Sub OnContextMenuInclude(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim oMI As ToolStripItem = DirectCast(sender, ToolStripItem)

        If oMI.Text.StartsWith("Include group") Then

            For Each item As ListViewItem In Me.UcDocumentView1.lvSections.Items
                If (item.Tag.GroupKey = Me.UcDocumentView1.lvSections.SelectedItems(0).Tag.GroupKey) Then
                    item.Checked = True
                End If
            Next

        Else
            For Each item As ListViewItem In Me.UcDocumentView1.lvSections.SelectedItems
                item.Checked = True
            Next
        End If
    End Sub

    Private Sub OnContextMenuExclude(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub lblPartial_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblPartial.Click
        Me.radPartial.Checked = True
    End Sub

    Private Sub lblReports_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblReports.Click
        Me.radReport.Checked = True
    End Sub

    ''' <summary>
    ''' Each placeholder button inserts its token at the caret of the header or footer box held in
    ''' m_rtbCurrentHeaderFooter, replacing any selected text. Focus then returns to that box so
    ''' typing can continue, and nothing happens while no box is held.
    ''' </summary>
    Private Sub cmdDocumentSubtitle_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDocumentSubtitle.Click

        If m_rtbCurrentHeaderFooter IsNot Nothing Then
            m_rtbCurrentHeaderFooter.SelectedText = "[!DocumentSubtitle]"
            m_rtbCurrentHeaderFooter.Focus()
        End If

    End Sub

    Private Sub cmdSectionRevisionDate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSectionRevisionDate.Click

        If m_rtbCurrentHeaderFooter IsNot Nothing Then
            m_rtbCurrentHeaderFooter.SelectedText = "[!SectRevDate]"
            m_rtbCurrentHeaderFooter.Focus()
        End If

    End Sub

    Private Sub cmdSectionRevisionNumber_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSectionRevisionNumber.Click
        If m_rtbCurrentHeaderFooter IsNot Nothing Then
            m_rtbCurrentHeaderFooter.SelectedText = "[!SectRevNumber]"
            m_rtbCurrentHeaderFooter.Focus()
        End If
    End Sub

    Private Sub cmdSectionRevisionPurpose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSectionRevisionPurpose.Click
        If m_rtbCurrentHeaderFooter IsNot Nothing Then
            m_rtbCurrentHeaderFooter.SelectedText = "[!SectRevPurpose]"
            m_rtbCurrentHeaderFooter.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Choosing a cover sheet file also selects the custom title option, so the chosen path takes
    ''' effect without a further click.
    ''' </summary>
    Private Sub cmdBrowseForCoverSheetFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBrowseForCoverSheetFile.Click
        With Me.OpenFileDialog
            .Filter = "Rich Text File (*.rtf)|*.rtf"
            .Title = "Select RTF Cover Sheet File"
            If (.ShowDialog = Windows.Forms.DialogResult.OK) Then
                Me.txtCustomCoverPath.Text = .FileName
                Me.radCustomTitle.Checked = True
            End If
        End With
    End Sub

    ''' <summary>
    ''' Opens the schedule dialog seeded with the current selection and placement flags, and copies
    ''' the results back only when it closes with OK.
    ''' </summary>
    Private Sub cmdSchedules_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSchedules.Click
        Dim bIsExport As Boolean = False
        If (m_enuOpType = enuOperationType.ShowExportOptions) Then bIsExport = True

        Dim frmSchedules As New frmPrintScheduleOptions(Me.m_objSpecification, bIsExport, m_colSelectedSchedules)
        frmSchedules.radAppendix.Checked = m_bShowSchedulesAppendix
        frmSchedules.radTOC.Checked = m_bShowSchedulesOnTOC
        ' None is checked only when neither the appendix nor the TOC placement is set.
        frmSchedules.radNone.Checked = Not (m_bShowSchedulesAppendix Or m_bShowSchedulesOnTOC)

        If frmSchedules.ShowDialog = Windows.Forms.DialogResult.OK Then
            m_bShowSchedulesOnTOC = frmSchedules.radTOC.Checked
            m_bShowSchedulesAppendix = frmSchedules.radAppendix.Checked

            ' A new collection replaces the old one and then receives the Tag of each checked row,
            ' cast to clsItemDetails.
            m_colSelectedSchedules = Nothing
            m_colSelectedSchedules = New Collection

            For Each oLVI As ListViewItem In frmSchedules.lvSchedules.CheckedItems
                Dim it As clsItemDetails = CType(oLVI.Tag, clsItemDetails)
                m_colSelectedSchedules.Add(it)
            Next

            If m_colSelectedSchedules Is Nothing Then
                lblSchedInfo.Text = "No schedules selected"
            Else
                Select Case m_colSelectedSchedules.Count
                    ' With no schedules chosen, both placement flags are cleared as well.
                    Case 0
                        lblSchedInfo.Text = "No schedules selected"
                        m_bShowSchedulesOnTOC = False
                        m_bShowSchedulesAppendix = False
                    Case 1
                        lblSchedInfo.Text = "1 schedule selected"
                    Case Else
                        ' For example, three checked rows give "3 schedules selected".
                        lblSchedInfo.Text = m_colSelectedSchedules.Count & " schedules selected"
                End Select
            End If


        End If
    End Sub

    ''' <summary>
    ''' Prompts are raised only once m_blnIsInitialised is set, so checkbox changes made before that
    ''' point show no dialog.
    ''' </summary>
    Private Sub chkRevisionHistory_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkRevisionHistory.CheckedChanged
        If m_blnIsInitialised Then
            ' Turning revision history on while the section separator is off offers to enable the
            ' separator pages.
            If Me.chkRevisionHistory.Checked = True And Me.chkSectionSeperator.Checked = False Then
                SetSeparatorPage("RevHistory")
            End If
        End If
    End Sub

    Private Sub chkClauseAmendments_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkClauseAmendments.CheckedChanged
        If m_blnIsInitialised Then
            If Me.chkClauseAmendments.Checked = True And Me.chkSectionSeperator.Checked = False Then
                SetSeparatorPage("AmendedClauses")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Turning the section separator off lists any separator-page options still checked and warns
    ''' that they will not appear. It only informs, changes no option and, unlike the enabling
    ''' prompts, is not gated by m_blnIsInitialised.
    ''' </summary>
    Private Sub chkSectionSeperator_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSectionSeperator.CheckedChanged
        Dim sMsg As String = "You have selected to show the following information on the separator page:" & vbNewLine & vbNewLine
        If Me.chkSectionSeperator.Checked = False Then
            If Me.chkRevisionHistory.Checked = True Or Me.chkClauseAmendments.Checked = True Or Me.chkShowHeaderOnSeperatorPg.Checked = True Then
                If Me.chkRevisionHistory.Checked = True Then sMsg += "Section revision details." & vbCrLf
                If Me.chkClauseAmendments.Checked = True Then sMsg += "Details of amended clauses." & vbCrLf
                If Me.chkShowHeaderOnSeperatorPg.Checked = True Then sMsg += "The header and footer." & vbCrLf
                MessageBox.Show(sMsg & vbNewLine & "By not selecting the separator page, these information will not appear on your separator page.", _
                                 GetProductName(ProductType.SpecView), MessageBoxButtons.OK, _
                                 MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Group separator form of the same warning, where only the header and footer option is listed.
    ''' </summary>
    Private Sub chkGroupSeperator_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkGroupSeperator.CheckedChanged
        Dim sMsg As String = "You have selected to show the following information on the separator page:" & vbNewLine & vbNewLine
        If Me.chkGroupSeperator.Checked = False Then
            If Me.chkShowHeaderOnSeperatorPg.Checked = True Then
                If Me.chkShowHeaderOnSeperatorPg.Checked = True Then sMsg += "The header and footer." & vbCrLf
                MessageBox.Show(sMsg & vbNewLine & "By not selecting the separator page, these information will not appear on your separator page.", _
                                 GetProductName(ProductType.SpecView), MessageBoxButtons.OK, _
                                 MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Informational only, and the returned result is not used.
    ''' </summary>
    Private Sub chkContents_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkContents.CheckedChanged
        If Me.chkContents.Checked = False And Me.chkShowHeaderOnTOC.Checked = True Then
            Dim R As DialogResult = MessageBox.Show("The header and footer are displayed on the contents page." & vbNewLine & vbNewLine & _
                          "By not selecting the contents page, the header and footer will not appear on your contents page.", _
                          GetProductName(ProductType.SpecView), MessageBoxButtons.OK, _
                     MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        End If
    End Sub

    Private Sub chkShowHeaderOnSeperatorPg_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkShowHeaderOnSeperatorPg.CheckStateChanged
        If m_blnIsInitialised Then
            ' Prompts when either separator is off; answering Yes in SetSeparatorPage turns both
            ' on.
            If Me.chkShowHeaderOnSeperatorPg.Checked = True And (Me.chkSectionSeperator.Checked = False Or Me.chkGroupSeperator.Checked = False) Then
                SetSeparatorPage("Header")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Enabling a title-page detail while the automatic title page is not selected offers to switch
    ''' to it.
    ''' </summary>
    Private Sub chkDocSubtitle_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkDocSubtitle.CheckedChanged
        If m_blnIsInitialised Then
            If Me.chkDocSubtitle.Checked = True AndAlso radAutomaticTitle.Checked = False Then SetTitlePage("DocSubtitle")
        End If
    End Sub

    Private Sub chkRevisionDetails_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkRevisionDetails.CheckedChanged
        If m_blnIsInitialised Then
            If Me.chkRevisionDetails.Checked = True AndAlso radAutomaticTitle.Checked = False Then SetTitlePage("RevDetails")
        End If
    End Sub

    ''' <summary>
    ''' Maps a keyword to its message, and an unknown keyword leaves the message empty while the
    ''' question is still asked. Yes selects the automatic title page, which raises
    ''' radAutomaticTitle_CheckedChanged.
    ''' </summary>
    Private Sub SetTitlePage(ByVal sender As String)
        Dim sMsg As String = ""
        Select Case sender
            Case "Header"
                sMsg = "The Header and Footer are displayed on the title page."
            Case "DocSubtitle"
                sMsg = "Document subtitle is displayed on the title page."
            Case "RevDetails"
                sMsg = "Section revision details are displayed on the title page."
        End Select

        Dim R As DialogResult
        R = MessageBox.Show(sMsg & vbNewLine & vbNewLine & "Would you like to show the default title page?", _
                        GetProductName(ProductType.SpecView), MessageBoxButtons.YesNo, _
                        MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
        If R = Windows.Forms.DialogResult.Yes Then Me.radAutomaticTitle.Checked = True
    End Sub

    ''' <summary>
    ''' Same pattern as SetTitlePage for separator pages. Yes checks both separator checkboxes, and
    ''' their handlers warn only when a box is unchecked, so no further dialog follows.
    ''' </summary>
    Private Sub SetSeparatorPage(ByVal sender As String)
        Dim sMsg As String = ""
        Select Case sender
            Case "Header"
                sMsg = "The Header and Footer are displayed on the separator page."
            Case "AmendedClauses"
                sMsg = "Details of amended clauses are displayed on the separator page."
            Case "RevHistory"
                sMsg = "Section revision history is displayed on the separator page."
        End Select

        Dim R As DialogResult
        R = MessageBox.Show(sMsg & vbNewLine & vbNewLine & "Would you like to show the separator page?", _
                        GetProductName(ProductType.SpecView), MessageBoxButtons.YesNo, _
                        MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
        If R = Windows.Forms.DialogResult.Yes Then
            Me.chkSectionSeperator.Checked = True
            Me.chkGroupSeperator.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Yes checks chkContents, and its handler acts only on unchecking, so no second prompt
    ''' appears.
    ''' </summary>
    Private Sub SetContentsPage()
        Dim R As DialogResult
        R = MessageBox.Show("The Header and Footer are displayed on the contents page." & vbNewLine & vbNewLine & "Would you like to show the contents page?", _
                        GetProductName(ProductType.SpecView), MessageBoxButtons.YesNo, _
                        MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
        If R = Windows.Forms.DialogResult.Yes Then Me.chkContents.Checked = True
    End Sub

    Private Sub chkShowHeaderOnTOC_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkShowHeaderOnTOC.CheckedChanged
        If m_blnIsInitialised Then
            If Me.chkShowHeaderOnTOC.Checked = True And Me.chkContents.Checked = False Then
                SetContentsPage()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Warns when the automatic title page is left while title-page details are still checked,
    ''' listing each checked detail on its own line.
    ''' </summary>
    Private Sub ShowNoTitlePageWarning()
        Dim sMsg As String = "You have selected to show the following information on the title page:" & vbNewLine & vbNewLine

        If Me.radAutomaticTitle.Checked = False Then
            If Me.chkDocSubtitle.Checked = True Or Me.chkRevisionDetails.Checked = True Or Me.chkShowHeaderOnTitlePg.Checked = True Then
                If Me.chkDocSubtitle.Checked = True Then sMsg += "Document subtitle." & vbCrLf
                If Me.chkRevisionDetails.Checked = True Then sMsg += "Section revision details." & vbCrLf
                If Me.chkShowHeaderOnTitlePg.Checked = True Then sMsg += "The header and footer." & vbCrLf
                MessageBox.Show(sMsg & vbNewLine & "By not selecting the title page, these details will not appear on your title page.", _
                                GetProductName(ProductType.SpecView), MessageBoxButtons.OK, _
                           MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            End If
        End If
    End Sub

#Region "Cash Column Events"
    ''' <summary>
    ''' Keeps width times column count at or below 10; with 4 columns, a width of 3 is cut to 10 / 4
    ''' = 2.5. Setting Value raises this handler again, and the check then passes.
    ''' </summary>
    Private Sub numCCWidth_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles numCCWidth.ValueChanged
        If numCCWidth.Value * numCashCol.Value > 10 Then
            numCCWidth.Value = 10 / numCashCol.Value
        End If
    End Sub

    ''' <summary>
    ''' Every caption box change redraws the preview columns.
    ''' </summary>
    Private Sub txtCol1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCol1.TextChanged
        UpdateCashColumns()
    End Sub

    Private Sub txtCol2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCol2.TextChanged
        UpdateCashColumns()
    End Sub

    Private Sub txtCol3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCol3.TextChanged
        UpdateCashColumns()
    End Sub

    Private Sub txtCol4_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCol4.TextChanged
        UpdateCashColumns()
    End Sub
#End Region
#Region "Styles & Formating Events"

    ''' <summary>
    ''' Delegates entirely to DoHeaderFooterApply.
    ''' </summary>
    Private Sub cmdApplyHandFStyles_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        DoHeaderFooterApply()
    End Sub

#End Region
    ''' <summary>
    ''' A click in the document publisher selects partial printing, except while the form is still
    ''' initialising.
    ''' </summary>
    Private Sub m_clsDocumentPublisher_ItemClicked() Handles m_clsDocumentPublisher.ItemClicked
        If Not m_bInitialising Then Me.radPartial.Checked = True
    End Sub

    ''' <summary>
    ''' Only leaving the automatic title page triggers the warning, and never during initialisation.
    ''' </summary>
    Private Sub radAutomaticTitle_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radAutomaticTitle.CheckedChanged
        If Not m_bInitialising Then
            If Me.radAutomaticTitle.Checked = False Then ShowNoTitlePageWarning()
        End If
    End Sub

    ''' <summary>
    ''' While this form is active, an open progress bar window is kept topmost and in front. On
    ''' deactivation it is pushed behind, and DoEvents lets the z-order change take effect at once.
    ''' </summary>
    Private Sub frmPrintOptions_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Activated
        If MelreRix.frmProgressBar.CurrentProgressBar IsNot Nothing Then
            frmProgressBar.CurrentProgressBar.TopMost = True
            frmProgressBar.CurrentProgressBar.BringToFront()
        End If
        Application.DoEvents()
    End Sub

    Private Sub frmPrintOptions_Deactivate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Deactivate
        If MelreRix.frmProgressBar.CurrentProgressBar IsNot Nothing Then
            frmProgressBar.CurrentProgressBar.TopMost = False
            frmProgressBar.CurrentProgressBar.SendToBack()
        End If
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Clearing the new-page option also clears the section separator, which in turn raises the
    ''' separator warning.
    ''' </summary>
    Private Sub chkWSNewPage_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkWSNewPage.CheckedChanged
        If Me.chkWSNewPage.Checked = False Then
            Me.chkSectionSeperator.Checked = False
        End If
    End Sub

#End Region

#Region "Functions"
    ''' <summary>
    ''' Measures each non-empty footer with its own font on this form's Graphics. A footer is too
    ''' large when its measured height exceeds 48 or height times width exceeds 9216; for example,
    ''' 200 by 40 gives 8000 and passes, while 200 by 50 fails on height. The result is True unless
    ''' the user cancels the warning.
    ''' </summary>
    Private Function FootersAreValidSize() As Boolean
        With Me.CreateGraphics
            Dim sizF As SizeF
            Dim strMsg As String = ""
            FootersAreValidSize = True
            Dim bFooterTooBig As Boolean
            If Not String.IsNullOrEmpty(rtbFootLeft.Text) Then
                sizF = .MeasureString(rtbFootLeft.Text, rtbFootLeft.Font)
                If sizF.Height > 48 OrElse sizF.Height * sizF.Width > 9216 Then
                    strMsg &= "• Left footer" & vbNewLine
                    bFooterTooBig = True
                End If
            End If

            If Not String.IsNullOrEmpty(Me.rtbFootCentre.Text) Then
                sizF = .MeasureString(rtbFootCentre.Text, rtbFootCentre.Font)
                If sizF.Height > 48 OrElse sizF.Height * sizF.Width > 9216 Then
                    strMsg &= "• Centre footer" & vbNewLine
                    bFooterTooBig = True
                End If
            End If

            If Not String.IsNullOrEmpty(rtbFootRight.Text) Then
                sizF = .MeasureString(rtbFootRight.Text, rtbFootRight.Font)
                If sizF.Height > 48 OrElse sizF.Height * sizF.Width > 9216 Then
                    strMsg &= "• Right footer" & vbNewLine
                    bFooterTooBig = True
                End If
            End If

            If bFooterTooBig Then
                Dim strMsg1 As String = ""
                Dim strMsg2 As String = ""
                ' The trailing newline is removed so the list ends cleanly inside the message.
                strMsg = strMsg.TrimEnd()
                strMsg1 = "The following footers are too large and might be snipped in the printed output: " & vbNewLine & vbNewLine & strMsg
                strMsg2 = "You can reduce the size of these footers by removing carriage returns or by choosing a smaller font."
                If QUAVOVEXMsgBox(strMsg1, _
                              vbExclamation + vbOKCancel, _
                              GetProductName(ProductType.SpecView), strMsg2, Nothing, False, False, False, "", "", "", False) = DialogResult.Cancel Then
                    FootersAreValidSize = False
                End If

            End If
            ' The Graphics from CreateGraphics is released explicitly here, because a With block
            ' does not dispose its object.
            .Dispose()
        End With
    End Function

    ''' <summary>
    ''' Sets m_bIsQuavovexPerspective, switches to manual positioning and centres the form on
    ''' screen. The form is made topmost only when the caller reports a topmost viewer.
    ''' </summary>
    Public Sub SetIsQuavovexPerspective(ByVal bViewerIsTopMost As Boolean)
        Me.m_bIsQuavovexPerspective = True
        Me.StartPosition = FormStartPosition.Manual
        If bViewerIsTopMost Then
            Me.TopMost = True
        End If
        Me.CenterToScreen()
    End Sub


    Private Sub llPerspectiveInformation_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llPerspectiveInformation.LinkClicked
        ' Opens the help file at the print options page.
        Help.ShowHelp(Me, HelpFileLocation, GetHelpPage(HelpPage.PrintOptions))
    End Sub

#Region "Web Browser Interaction"
    ''' <summary>
    ''' Setting m_bWBStylesIsLoaded lets UpdateCashColumns touch the preview DOM from this point on;
    ''' the preview styles are then refreshed once.
    ''' </summary>
    Public Sub OFS_StylesSetUP()
        Dim o(1) As Object

        m_bWBStylesIsLoaded = True
        UpdateAllPreviewStyles()

    End Sub

    '-----------------------------------------------------------------
    Public Sub OFS_StylesItemClicked(ByVal strItem As String)
        ' Looks up the clicked element by id and selects in cboStyle the title stored in its
        ' sTitle attribute. m_bDisablePreviewScroll stays true across the SelectedItem change, so
        ' code run by that change sees it set; a missing element leaves the selection unchanged.
        m_bDisablePreviewScroll = True
        Dim hNode As System.Windows.Forms.HtmlElement
        Dim strTitle As String

        hNode = wbStyles.Document.GetElementById(strItem)
        If hNode IsNot Nothing Then
            If hNode.DomElement IsNot Nothing Then
                strTitle = hNode.GetAttribute("sTitle")
                cboStyle.SelectedItem = strTitle
            End If
        End If
        m_bDisablePreviewScroll = False
    End Sub

#End Region

#End Region

#Region "Form"

#End Region

#Region "Validation"

#End Region

#Region "Error Handling"
    ''' <summary>
    ''' Redraws the preview cash columns and returns at once until the preview page has loaded.
    ''' Elements cc4 down to cc1 are shown or hidden against numCashCol and limited to numCCWidth
    ''' centimetres. Captions are then written in reverse order, so txtCol1 always fills the
    ''' highest-numbered visible column.
    ''' </summary>
    Private Sub UpdateCashColumns()
        If Not m_bWBStylesIsLoaded Then Return
        Dim strDivCC1Text As String
        Dim strDivCC2Text As String
        Dim strDivCC3Text As String
        Dim strDivCC4Text As String
        Dim intDiv As Integer = 4
        Dim divCash As HtmlElement

        Do Until intDiv < 1
            divCash = wbStyles.Document.GetElementById("cc" & intDiv.ToString)
            ' Columns numbered above the chosen count get display:none; for example, with 2
            ' columns, cc4 and cc3 are hidden while cc2 and cc1 are shown.
            If Decimal.Compare(intDiv, numCashCol.Value) > 0 Then
                divCash.Style = "vertical-align:text-top; border-left:black solid 1px; display:none; " _
                            & " min-width:10px; max-width:" & numCCWidth.Value & "cm;"
            Else
                divCash.Style = "vertical-align:text-top; border-left:black solid 1px; " _
                & "min-width:10px; max-width:" & numCCWidth.Value & "cm;"
                ' cc1 also gets a right border, closing the outer edge of the column block.
                If intDiv = 1 Then
                    divCash.Style = " vertical-align:text-top; border-left:black solid 1px; border-right:black solid 1px; " _
                                & "min-width:10px; max-width:" & numCCWidth.Value & "cm;"
                End If
            End If
            intDiv -= 1
        Loop

        strDivCC1Text = " "
        strDivCC2Text = " "
        strDivCC3Text = " "
        strDivCC4Text = " "

        ' With 3 columns, txtCol3 goes to divCC1, txtCol2 to divCC2 and txtCol1 to divCC3, while
        ' divCC4 keeps a single space.
        Select Case numCashCol.Value
            Case 1
                strDivCC1Text = txtCol1.Text

            Case 2
                strDivCC1Text = txtCol2.Text
                strDivCC2Text = txtCol1.Text

            Case 3
                strDivCC1Text = txtCol3.Text
                strDivCC2Text = txtCol2.Text
                strDivCC3Text = txtCol1.Text

            Case 4
                strDivCC1Text = txtCol4.Text
                strDivCC2Text = txtCol3.Text
                strDivCC3Text = txtCol2.Text
                strDivCC4Text = txtCol1.Text

        End Select

        ' An empty caption box also falls back to a single space, the same value unused columns
        ' start with.
        If strDivCC1Text = "" Then strDivCC1Text = " "
        If strDivCC2Text = "" Then strDivCC2Text = " "
        If strDivCC3Text = "" Then strDivCC3Text = " "
        If strDivCC4Text = "" Then strDivCC4Text = " "

        divCash = wbStyles.Document.GetElementById("divCC1")
        divCash.InnerText = strDivCC1Text
        divCash = wbStyles.Document.GetElementById("divCC2")
        divCash.InnerText = strDivCC2Text
        divCash = wbStyles.Document.GetElementById("divCC3")
        divCash.InnerText = strDivCC3Text
        divCash = wbStyles.Document.GetElementById("divCC4")
        divCash.InnerText = strDivCC4Text

    End Sub

#End Region

End Class
