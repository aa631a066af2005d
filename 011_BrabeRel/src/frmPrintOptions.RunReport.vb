' Validates the print wizard's settings, builds a print options object and passes it to the
' document publisher to preview, print or export. RunReport runs its checks in a fixed order:
' paper size, section selection, cover sheet, report selection, footer size, incomplete clauses,
' broken tender-summary items, then revision state. A failed check sets the form's DialogResult to
' None so the modal wizard stays open. When the user chooses to print without revision
' information, the header and footer RTF is stripped of section-revision tokens before publishing
' and put back afterwards. The other handlers switch tab panels, apply or cancel the dialog, and
' draw the content layout panel's border.
Option Strict Off
Option Explicit On

Imports System.Drawing.Printing
Imports BrabeRel.modPublicMethods
Imports MelreRix.modPublicValues
Imports MelreRix
Imports Microsoft.Win32
Imports BrabeRel.modConstants
Imports SpecData2
Imports SpecData2.SpecNamespace


Partial Public Class frmPrintOptions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs every pre-print check and then publishes. Most checks only clear bContinue, but the
    ''' incomplete-clause, broken-item and revision prompts leave the method at once with Return or
    ''' Exit Sub. The Finally block still runs on those early exits. Any exception is handled by the
    ''' outer Catch, which cleans up the publisher and closes the form.
    ''' </summary>
    Private Sub RunReport(ByVal operation As enuOperationType, ByVal showProgressBar As Boolean, Optional ByVal progressBarCaption As String = vbNullString)

        ' This is the running result of the validation chain. Each later check runs only while it
        ' is still True, and the publish block needs it to be True.
        Dim bContinue As Boolean = True
        ' This flag is set when the user agrees to print without revision information. It clears
        ' the three revision options and triggers the temporary stripping of revision tokens from
        ' the headers and footers.
        Dim bNeedToNotIncludeRevInfo As Boolean = False
        ' Saved RTF of each header and footer box, added in the same order as rtbAllHeaderFooters.
        ' The restore step after publishing matches them up by index.
        Dim colHeadFooterRTFText As New List(Of String)
        ' The six boxes are listed in a fixed order that the save loop and the restore loop both
        ' rely on.
        Dim rtbAllHeaderFooters() As RichTextBox = New RichTextBox() {rtbHeadLeft, rtbHeadCentre, rtbHeadRight, rtbFootLeft, rtbFootCentre, rtbFootRight}
        Dim bNoShowA4Warning As Boolean
        Dim oPrintSettings As PrinterSettings

        Try

            Me.Cursor = Cursors.WaitCursor

            Try

                ' A new PrinterSettings object describes the system's default printer, so the
                ' paper-size test below checks that printer.
                oPrintSettings = New PrinterSettings

                'check for A4 on default printer
                ReadRegistry(Registry.CurrentUser, REGLOC_DONTSHOWMEAGAIN, REGNAME_A4WARNING, bNoShowA4Warning)

                ' The normal cursor is shown while the warning dialog may be open. The wait cursor
                ' is set again once the check is finished.
                Me.Cursor = Cursors.Default

                If Not bNoShowA4Warning Then

                    ' The warning is only raised when the default page size is not A4.
                    If oPrintSettings.DefaultPageSettings.PaperSize.Kind <> PaperKind.A4 Then

                        ' The don't-show-again flag is passed into the dialog and tested again
                        ' just after it returns. If the flag is then True, the choice is saved to
                        ' the registry so the warning is skipped on later runs.
                        If QUAVOVEXMsgBox("Your default printer " & oPrintSettings.PrinterName & " is not set to print A4." & vbNewLine, _
                                MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNo, _
                                GetProductName(ProductType.Specification), _
                                "Should you wish to change this setting open the Printers and Faxes window from your Control Panel." & vbNewLine & vbNewLine & _
                                "Would you still like to continue with the current paper settings?", Nothing, True, _
                                bNoShowA4Warning, False, "", "", "", False) _
                                = DialogResult.No Then

                            ' Answering No cancels the run and keeps the wizard open so the user
                            ' can change printers.
                            oPrintSettings = Nothing
                            Me.DialogResult = Windows.Forms.DialogResult.None
                            bContinue = False

                        End If

                    End If

                    ' The flag is only written when it is True, so a user who has not ticked the
                    ' option never gets a False value stored.
                    If bNoShowA4Warning Then
                        WriteRegistry(Registry.CurrentUser, REGLOC_DONTSHOWMEAGAIN, REGNAME_A4WARNING, bNoShowA4Warning)
                    End If

                End If

                Me.Cursor = Cursors.WaitCursor

                oPrintSettings = Nothing

            Catch ex As Exception

            End Try

            ' Partial printing needs at least one checked section. The check is skipped when the
            ' tender summary is enabled.
            If Me.radPartial.Checked Then
                'If we are printing partial, then check the correct number of sections has been selected

                If Not Me.chkTSEnabled.Checked Then
                    ' If CheckedItems is Nothing, it is treated the same as an empty selection.
                    If Not UcDocumentView1.lvSections.CheckedItems Is Nothing Then
                        If UcDocumentView1.lvSections.CheckedItems.Count < 1 Then
                            MsgBox("You must select some sections to print before previewing.", MsgBoxStyle.Information, GetProductName(ProductType.Specification))
                            Me.DialogResult = Windows.Forms.DialogResult.None
                            bContinue = False
                        End If
                    Else
                        MsgBox("You must select some sections to print before previewing.", MsgBoxStyle.Information, GetProductName(ProductType.Specification))
                        Me.DialogResult = Windows.Forms.DialogResult.None
                        bContinue = False
                    End If
                End If

            End If

            If bContinue Then
                ' VerifyCustomCoverSheet may prompt the user and open a file picker. A False
                ' result stops the run and keeps the wizard open.
                If Not VerifyCustomCoverSheet() Then
                    Me.DialogResult = Windows.Forms.DialogResult.None
                    bContinue = False

                End If
            End If

            ' In report mode a report must be selected in lvReports. The wording of the message
            ' depends on whether the operation is one of the three export kinds.
            If ((bContinue) And Me.radReport.Checked) Then
                'If "printing a report", "exporting a report", or "previewing an export of a report" then check that report has been selected.
                If Me.lvReports.SelectedItems.Count = 0 Then
                    Me.Cursor = Cursors.Default
                    If operation = enuOperationType.Export Or _
                            operation = enuOperationType.ExportPreview Or _
                            operation = enuOperationType.ShowExportOptions Then
                        MessageBox.Show("If exporting a report, please select a report type.", GetProductName(ProductType.Specification), MessageBoxButtons.OK, MessageBoxIcon.Information)

                    Else
                        MessageBox.Show("If printing a report, please select a report type.", GetProductName(ProductType.Specification), MessageBoxButtons.OK, MessageBoxIcon.Information)

                    End If
                    Me.DialogResult = Windows.Forms.DialogResult.None
                    bContinue = False
                End If

            End If

            If bContinue Then
                ' The result of FootersAreValidSize becomes bContinue directly, so an oversized
                ' footer stops the run.
                bContinue = Me.FootersAreValidSize()
            End If

            Dim bContainsIncompleteClauses As Boolean = False

            If bContinue Then
                ' The document is only scanned if every earlier check passed. The argument limits
                ' the scan to the partial selection when partial printing is chosen.
                bContainsIncompleteClauses = Me.DocumentContainsIncompleteClauses(Me.radPartial.Checked)
            End If

            ' DoApply(False) is evaluated before the combined test. Because VB's And evaluates
            ' both operands, it runs even when an earlier check failed. Publishing needs both
            ' values to be True.
            If (Me.DoApply(False) And bContinue) Then

                If m_objSpecification IsNot Nothing Then


                    ' This is the default heading for the revision warning. Later branches append
                    ' one line per non-revised section, or replace the heading with a summary
                    ' sentence.
                    Dim strMessageIncRev As String = "Accurate revision information can not be included in this printed document as the following sections have been edited since the last revision was created." & vbNewLine & vbNewLine


                    ' The incomplete-clause prompt is only shown if the style sheet enables it.
                    ' Its default button is No, and choosing No leaves without publishing.
                    If m_objSpecification.StyleSheet.ShowIncompleteWarning Then
                        Dim incompleteClauseMessageString As String
                        If bContainsIncompleteClauses Then

                            If Me.radPrintPartial.Checked Then
                                incompleteClauseMessageString = "Some of the selected sections contain incomplete clauses."
                            Else
                                incompleteClauseMessageString = "Some sections contain incomplete clauses"
                            End If

                            If MessageBox.Show(incompleteClauseMessageString & vbNewLine & "Do you want to continue?", GetProductName(ProductType.Specification), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.No Then
                                Return
                            End If

                        End If
                    End If


                    ' A tender item of QUAVOVEX type whose QUAVOVEXListViewItem is Nothing no
                    ' longer matches a section in the specification.
                    If m_bTenderSummaryContainsBrokenQUAVOVEXItems AndAlso Me.chkTSEnabled.Checked Then
                        Dim NotExistsMessageString As String
                        Dim strContinueMessage As String

                        NotExistsMessageString = "The following sections within the financial summary no longer exist within the specification." & vbNewLine & vbNewLine

                        ' Builds one "Code Title" line for each QUAVOVEX-type tender item that no
                        ' longer has a matching list view item.
                        Dim lstListViewItems As List(Of String) = New List(Of String)
                        For Each itm As ListViewItem In lvTSItems.Items
                            Dim tenItm As clsTenderItem = CType(itm.Tag, clsTenderItem)
                            If tenItm.Type = clsTenderItem.enTenderItemType.QUAVOVEX Then
                                If tenItm.QUAVOVEXListViewItem Is Nothing Then
                                    lstListViewItems.Add(tenItm.Code & " " & tenItm.Title)
                                End If
                            End If
                        Next

                        ' Up to ten missing items are listed by name. For example, three items
                        ' give the heading plus three lines. Eleven or more replace the heading
                        ' with one general sentence.
                        If lstListViewItems.Count <= 10 Then
                            For Each lvItem As String In lstListViewItems
                                NotExistsMessageString = NotExistsMessageString & lvItem & vbNewLine
                            Next
                        Else
                            NotExistsMessageString = "The financial summary contains sections that no longer exist within the specification" & vbNewLine
                        End If

                        strContinueMessage = vbNewLine & "Do you wish to continue?"

                        Dim dlgResult As frmQUAVOVEXMsgBox

                        ' The buttons are labelled Continue and Cancel. The last argument is True
                        ' only when the application type is ePro.
                        dlgResult = New frmQUAVOVEXMsgBox(NotExistsMessageString & strContinueMessage, _
                                                     MsgBoxStyle.YesNo, _
                                                     GetProductName(ProductType.Specification), _
                                                     "", _
                                                     Nothing, _
                                                     False, False, _
                                                     "", "Continue", "Cancel", True, _
                                                     ApplicationType = ProductType.ePro)

                        dlgResult.ShowDialog()

                        ' Only a Cancel result stops the run. Any other result carries on to the
                        ' revision checks.
                        If dlgResult.QUAVOVEXDialogResult = DialogResult.Cancel Then
                            Return

                        End If


                    End If
                    ' In ePro, revisions cannot be updated from here. If revisions are enabled and
                    ' required, the user can only continue without revision information or cancel.
                    If modPublicValues.ApplicationType = ProductType.ePro Then

                        ' The section list read after this test is m_colNonRevisedSections. If it
                        ' is Nothing, no prompt is shown and revision information stays included.
                        If RevisionsEnabled() AndAlso SectionRevisionsRequired(Me.radPrintPartial.Checked) Then
                            Dim sectionItem As clsItemDetails
                            If Not m_colNonRevisedSections Is Nothing Then
                                ' Ten or fewer sections are listed one per line as group key,
                                ' section key and title. More than ten replace the whole message
                                ' with a single summary sentence.
                                If m_colNonRevisedSections.Count <= 10 Then
                                    For Each sectionItem In m_colNonRevisedSections
                                        strMessageIncRev = strMessageIncRev & sectionItem.GroupKey & sectionItem.SectionKey & " " & sectionItem.SectionTitle & vbNewLine
                                    Next
                                Else
                                    strMessageIncRev = "Accurate revision information can not be included in this printed document as multiple sections have been edited since the last revision was created." & vbNewLine
                                End If

                                ' The secondary text names the product that opens files with this
                                ' specification's extension.
                                Dim strUseNoRevInfoMessage As String = _
                                    String.Format("Revision information can be updated by opening this document in {0}." & vbNewLine & vbNewLine, GetProductNameThatOpensDocumentsWithExtension(System.IO.Path.GetExtension(m_objSpecification.FileName)))
                                strUseNoRevInfoMessage &= "Click 'Continue' to print without displaying revision information or click 'Cancel' to return to the print wizard."
                                Dim dlgResult As frmQUAVOVEXMsgBox
                                dlgResult = New frmQUAVOVEXMsgBox(strMessageIncRev, _
                                                             MsgBoxStyle.YesNo, _
                                                             GetProductName(ProductType.Specification), _
                                                             strUseNoRevInfoMessage, _
                                                             Nothing, _
                                                             False, False, _
                                                             "", "Continue", "Cancel", True, _
                                                             ApplicationType = ProductType.ePro)

                                dlgResult.ShowDialog()

                                ' Any result other than Cancel means printing continues without
                                ' revision information.
                                Select Case dlgResult.QUAVOVEXDialogResult
                                    Case Windows.Forms.DialogResult.Cancel
                                        Return
                                    Case Else
                                        bNeedToNotIncludeRevInfo = True
                                End Select
                            End If
                        End If

                    Else 'BACON ONLY

                        'If we are running on StandAlone, Network Workspace,Network,professional then...

                        If modPublicValues.UserPermission = UserPermissions.perManager _
                                    Or modPublicValues.UserPermission = UserPermissions.perEditor Then

                            'if revisions are enabled and any sections need a revision, ask the user if they wish to update the rev info before printing.
                            If RevisionsEnabled() Then


                                ' Managers and editors can update revisions from here. The loop
                                ' repeats while sections still need a revision stamp and the list
                                ' is not Nothing. Each pass appends the current section lines to
                                ' strMessageIncRev.
                                Do While SectionRevisionsRequired(Me.radPrintPartial.Checked) And Not m_colNonRevisedSections Is Nothing
                                    Dim sectionItem As clsItemDetails
                                    For Each sectionItem In m_colNonRevisedSections
                                        strMessageIncRev = strMessageIncRev & sectionItem.GroupKey & sectionItem.SectionKey & " " & sectionItem.SectionTitle & vbNewLine
                                    Next

                                    Dim dlgResult As frmQUAVOVEXMsgBoxRevision
                                    Dim intResult As DialogResult = Nothing

                                    ' Per the prompt text, Yes means Update, No means Continue
                                    ' without revision information, and Cancel returns to the
                                    ' wizard.
                                    dlgResult = New frmQUAVOVEXMsgBoxRevision(strMessageIncRev, _
                                                                         MsgBoxStyle.YesNoCancel, _
                                                                         GetProductName(ProductType.Specification), _
                                                                         "Click 'Update' to update the revision information, click 'Continue' to print without displaying revision information and click 'Cancel' to return to the print wizard.", _
                                                                         Nothing, _
                                                                         False, False, _
                                                                         "", "Update", "Continue", True, _
                                                                         ApplicationType = ProductType.ePro)
                                    dlgResult.ShowDialog()
                                    intResult = dlgResult.QUAVOVEXDialogResult

                                    If intResult = Windows.Forms.DialogResult.Yes Then

                                        Dim strMessage As String
                                        ' Dirty sections must be saved before revisions can be
                                        ' published. Declining the save prompt leaves RunReport
                                        ' entirely.
                                        strMessage = Me.CreateSaveMessageString(Me.radPrintPartial.Checked)

                                        If (MsgBox(strMessage, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, GetProductName(ProductType.Specification)) = MsgBoxResult.Yes) Then
                                            Me.SaveDirtySections(Me.radPrintPartial.Checked, False)
                                            ' DoEvents lets the UI repaint after the save and
                                            ' before the revisions dialog opens.
                                            System.Windows.Forms.Application.DoEvents()
                                        Else
                                            Exit Sub
                                        End If

                                        'Show the rev dialog, passing in the sections that need a rev, if Revisions have been made then clickone the update revision
                                        'button on the ribbon bar will ask the user to save if the spec has not been saved.

                                        Dim frmRevs As New frmRevisionsPublish(m_objSpecification, m_colNonRevisedSections, (Me.Left), (Me.Top))

                                        ' The revisions dialog is modal. Whether it made revisions
                                        ' is stored in m_bHaveRevisionsBeenMade.
                                        frmRevs.ShowDialog()

                                        m_bHaveRevisionsBeenMade = frmRevs.HaveRevisionsBeenMade

                                        ' If some revisions are still incomplete, the message
                                        ' heading is reset and the loop checks again. Otherwise
                                        ' the loop ends and printing keeps the revision
                                        ' information.
                                        If frmRevs.HasIncompleteRevisions Then
                                            strMessageIncRev = "Sections selected for printing have been edited since they were last given a revision stamp." & _
                                                            vbNewLine & vbNewLine
                                        Else
                                            Exit Do
                                        End If

                                    ElseIf intResult = Windows.Forms.DialogResult.No Then
                                        bNeedToNotIncludeRevInfo = True
                                        Exit Do
                                    ElseIf intResult = Windows.Forms.DialogResult.Cancel Then
                                        Exit Sub
                                    Else
                                        ' Any other dialog result leaves the loop with revision
                                        ' information still included.
                                        Exit Do
                                    End If
                                Loop
                            End If


                        Else
                            ' Users without Manager or Editor permission cannot update stamps.
                            ' They are only offered the choice to continue without revision
                            ' information or to cancel.
                            If RevisionsEnabled() Then


                                If SectionRevisionsRequired(Me.radPrintPartial.Checked) Then


                                    strMessageIncRev = "Accurate revision information can not be included in this printed document as the following sections have been edited since the last revision was created." & _
                                        vbNewLine & vbNewLine

                                    ' Sections are only listed when fewer than ten are affected.
                                    ' With ten or more, only the heading is shown.
                                    If Not m_colNonRevisedSections Is Nothing AndAlso m_colNonRevisedSections.Count < 10 Then

                                        Dim sectionItem As clsItemDetails
                                        For Each sectionItem In m_colNonRevisedSections
                                            strMessageIncRev = strMessageIncRev & sectionItem.GroupKey & sectionItem.SectionKey & " " & sectionItem.SectionTitle & vbNewLine
                                        Next
                                    End If

                                    Dim dlgResult As frmQUAVOVEXMsgBox
                                    Dim intResult As DialogResult

                                    dlgResult = New frmQUAVOVEXMsgBox(strMessageIncRev, _
                                                                 MsgBoxStyle.OkCancel, _
                                                                 GetProductName(ProductType.Specification), _
                                                                 "Updating revision stamp is required for including revision information. Only users with Manager or Editor status can update the revision stamp." & vbNewLine & _
                                                                 "Click 'Continue' to print without displaying revision information and click 'Cancel' to return to the print wizard.", _
                                                                 Nothing, _
                                                                 False, False, _
                                                                 "", "Continue", "Cancel", True, _
                                                                 ApplicationType = ProductType.ePro)
                                    dlgResult.ShowDialog()
                                    intResult = dlgResult.QUAVOVEXDialogResult

                                    ' Yes prints without revision information and Cancel leaves
                                    ' the method. Any other result keeps the flag False and goes
                                    ' on to print.
                                    If intResult = Windows.Forms.DialogResult.Yes Then
                                        bNeedToNotIncludeRevInfo = True
                                    ElseIf intResult = Windows.Forms.DialogResult.Cancel Then
                                        bNeedToNotIncludeRevInfo = False
                                        Return
                                    End If
                                End If
                            End If


                        End If
                    End If


                    'Get the selected report type

                    Dim enuReportType As SpecData2.smReportType = SpecData2.smReportType.smReportNone
                    ' The report list index is mapped to a report type: 0 to 4 give the five
                    ' report kinds. Any other index, including -1 when nothing is selected, gives
                    ' smReportNone.
                    If radReport.Checked Then
                        Select Case lvReports.SelectedIndex
                            Case 0
                                enuReportType = SpecData2.smReportType.smReportIndex
                            Case 1
                                enuReportType = SpecData2.smReportType.smReportEStat
                            Case 2
                                enuReportType = SpecData2.smReportType.smReportLFMLReport
                            Case 3
                                enuReportType = SpecData2.smReportType.smReportComplete
                            Case 4
                                enuReportType = SpecData2.smReportType.smReportQASheet
                            Case Else
                                enuReportType = SpecData2.smReportType.smReportNone
                        End Select
                    End If

                    Dim bIsProfessional As Boolean = False
                    ' The last four characters of the lowercased file name are compared with
                    ' "prlm". For example, "job.prlm" gives "prlm" and sets bIsProfessional, while
                    ' "job.spec" gives "spec" and does not.
                    Dim strFileExt As String = m_objSpecification.FileName.ToLower
                    If strFileExt <> "" Then
                        strFileExt = strFileExt.Substring(strFileExt.Length - 4)
                        If strFileExt = "prlm" Then
                            bIsProfessional = True
                        End If
                    End If

                    Dim intStartPage As Integer = 0
                    If Me.radRunAll.Checked Then
                        ' The page text minus one gives a zero-based start page. With Option
                        ' Strict Off the text is converted to a number, so "1" becomes 0.
                        intStartPage = CInt(Me.txtRunAll.Text - 1)
                    Else
                        intStartPage = CInt(Me.txtRunGroups.Text - 1)

                    End If


                    Dim bShowThisIssue As Boolean = chkRevisionDetails.Checked

                    Dim bHistory As Boolean = chkRevisionHistory.Checked
                    Dim bClauseAmendments As Boolean = chkClauseAmendments.Checked

                    ' All three revision options are turned off. The three section-revision tokens
                    ' are removed from every header and footer after their original RTF is saved,
                    ' and UpdateHeaderFooter applies the edited text.
                    If bNeedToNotIncludeRevInfo Then
                        bShowThisIssue = False
                        bHistory = False
                        bClauseAmendments = False


                        For Each rtb As RichTextBox In rtbAllHeaderFooters
                            colHeadFooterRTFText.Add(rtb.Rtf)
                            rtb.Rtf = rtb.Rtf.Replace("[!SectRevDate]", "")
                            rtb.Rtf = rtb.Rtf.Replace("[!SectRevNumber]", "")
                            rtb.Rtf = rtb.Rtf.Replace("[!SectRevPurpose]", "")

                        Next
                        UpdateHeaderFooter()

                    End If


                    Me.Cursor = Cursors.WaitCursor
                    ' DoEvents lets the wait cursor appear before the publisher takes over the UI
                    ' thread.
                    System.Windows.Forms.Application.DoEvents()


                    ' The constructor arguments are positional. Their order must match
                    ' clsPrintOptions exactly, including the literal True and False values and the
                    ' tender summary XML at the end.
                    Dim printOptions As New clsPrintOptions(True, _
                                                            True, _
                                                            False, _
                                                            Me.chkGroupSeperator.Checked, _
                                                            Me.chkSectionSeperator.Checked, _
                                                            enuReportType, _
                                                            Me.chkDocSubtitle.Checked, _
                                                            Me.txtDocSubtitle.Text, _
                                                            Me.radAutomaticTitle.Checked, _
                                                            bShowThisIssue, _
                                                            Me.radPrintPartial.Checked, _
                                                            Me.chkContents.Checked, _
                                                            Me.chkWSNewPage.Checked, _
                                                            bClauseAmendments, _
                                                            Me.radCustomTitle.Checked, _
                                                            Me.txtCustomCoverPath.Text, _
                                                            Me.chkShowHeaderOnTitlePg.Checked, _
                                                            Me.chkShowHeaderOnTOC.Checked, _
                                                            Me.chkShowHeaderOnSeperatorPg.Checked, True, _
                                                             m_objSpecification.Title, _
                                                             bIsProfessional, _
                                                             CInt(numCashCol.Text), _
                                                             intStartPage, _
                                                             Me.radRunGroups.Checked, _
                                                             CSng(numCCWidth.Text), _
                                                             m_objSpecification.PageLayout.TopMargin, _
                                                             m_objSpecification.PageLayout.LeftMargin, _
                                                             m_objSpecification.PageLayout.BottomMargin, _
                                                             m_objSpecification.PageLayout.RightMargin, _
                                                             m_bShowSchedulesOnTOC, _
                                                             m_bShowSchedulesAppendix, _
                                                             m_enuExportType, _
                                                             bHistory, _
                                                             m_objSpecification.PageLayout.Indent, _
                                                             Me.chkClauseRevisionDetails.Checked, _
                                                             Me.chkTSEnabled.Checked, _
                                                             Me.GenerateTenderSummaryXML() _
)

                    ' In ePro, the product name linked to the file's extension selects which
                    ' product the output emulates. Any other name leaves PerspectiveEmulateProduct
                    ' unchanged.
                    If ApplicationType = ProductType.ePro Then
                        Select Case GetProductNameThatOpensDocumentsWithExtension(System.IO.Path.GetExtension(m_objSpecification.FileName))
                            Case "QUAVOVEX Building"
                                printOptions.PerspectiveEmulateProduct = ProductType.Building
                            Case "QUAVOVEX Landscape"
                                printOptions.PerspectiveEmulateProduct = ProductType.Landscape
                            Case "QUAVOVEX Engineering Services"
                                printOptions.PerspectiveEmulateProduct = ProductType.comServices
                        End Select
                    End If
                    'Select whether to preview/print/export
                    Select Case operation
                        Case enuOperationType.PrintPreview
                            ' Print and ShowPrintOptions both call Print. ShowExportOptions calls
                            ' Export, which also receives the workspace.
                            m_clsDocumentPublisher.PrintPreview(printOptions, m_colSelectedSchedules)
                        Case enuOperationType.Print
                            m_clsDocumentPublisher.Print(printOptions, m_colSelectedSchedules)
                        Case enuOperationType.ShowPrintOptions
                            m_clsDocumentPublisher.Print(printOptions, m_colSelectedSchedules)
                        Case enuOperationType.ShowExportOptions
                            'Show the active reports printer dialog
                            m_clsDocumentPublisher.Export(m_objWorkspace, printOptions, m_colSelectedSchedules, Nothing)
                    End Select

                    Me.Cursor = Cursors.Default
                    System.Windows.Forms.Application.DoEvents()

                    ' The saved RTF is put back by index into the same six boxes, and the header
                    ' and footer display is refreshed.
                    If bNeedToNotIncludeRevInfo Then
                        Dim i As Integer = 0
                        For Each rtb As RichTextBox In rtbAllHeaderFooters
                            rtb.Rtf = colHeadFooterRTFText.Item(i)
                            i += 1
                        Next
                        UpdateHeaderFooter()
                    End If

                End If
            End If

        Catch ex As Exception
            ' The publisher is cleaned up first. The error is then shown, traced, and the wizard
            ' is closed.
            m_clsDocumentPublisher.CleanupOnError()
            MessageBox.Show("Error printing document. Error message: " & ex.Message)
            WriteTraceMessage(modTraceLog.TraceLevel.ErrorLevel, "Error printing document. Error message: " & ex.Message, "frmPrintOptions.RunReport()")
            Me.Close()
        Finally
            ' This block runs on every exit path, including the early Return and Exit Sub cases,
            ' so the flag and the cursor are always reset.
            m_boolTSNotesDSA = False
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Returns True at once when no custom cover sheet is chosen. Otherwise it returns True only
    ''' when the path names an existing .rtf file. For each problem it asks whether to locate a
    ''' file, and a No answer returns False. A Yes opens the file picker. The chosen path is written
    ''' to the text box and to the style sheet's CoverSheetPath, and then the outer loop checks it
    ''' again. Cancelling the picker returns False.
    ''' </summary>
    Private Function VerifyCustomCoverSheet() As Boolean

        Dim fileInfo As System.IO.FileInfo

        Do

            ' The inner Do never repeats. It exists so that Exit Do can jump to the file picker
            ' from any of the three checks.
            Do

                If Me.radCustomTitle.Checked Then 'If printing a custom cover sheet

                    'If no address then ask user if they wish to locate file
                    If Me.txtCustomCoverPath.Text = "" Then
                        Me.Cursor = Cursors.Default
                        If (MsgBox("If printing a custom cover sheet, you must specify a custom cover sheet .rtf file." & _
                                   vbNewLine & vbNewLine & _
                                   "Do you wish to locate one now?", _
                                   MsgBoxStyle.YesNo Or MsgBoxStyle.Information, GetProductName(ProductType.Specification))) = MsgBoxResult.Yes Then
                            Exit Do
                        Else
                            Return False
                        End If
                    End If
                    'If address but file does not exist

                    fileInfo = New System.IO.FileInfo(Me.txtCustomCoverPath.Text)

                    ' This check runs only when the path is not empty, because the empty case has
                    ' already returned or jumped to the picker.
                    If Not fileInfo.Exists Then
                        Me.Cursor = Cursors.Default
                        If (MsgBox("Sorry. The custom cover sheet file " & txtCustomCoverPath.Text & " could not be found." & _
                                   vbNewLine & vbNewLine & _
                                   "Do you wish to try and locate it?", _
                                   MsgBoxStyle.YesNo Or MsgBoxStyle.Information, GetProductName(ProductType.Specification))) = MsgBoxResult.Yes Then
                            Exit Do
                        Else
                            Return False
                        End If

                    End If

                    ' The extension is compared in lower case, so "Cover.RTF" is accepted.
                    If fileInfo.Extension.ToLower <> ".rtf" Then
                        Me.Cursor = Cursors.Default
                        If (MsgBox("Sorry. A .rtf file must be specified for the custom cover sheet." & vbNewLine & vbNewLine & _
                                   "Do you want to locate a cover sheet .rtf file?", _
                                   MsgBoxStyle.YesNo Or MsgBoxStyle.Information, GetProductName(ProductType.Specification))) = MsgBoxResult.Yes Then
                            Exit Do
                        Else
                            Return False
                        End If
                    End If

                Else
                    'Not printing a custom cover sheet so return true
                    Return True
                End If

                Return True

            Loop


            With OpenFileDialog
                .Filter = "Rich Text File (*.rtf)|*.rtf"
                .Title = "Select RTF Cover Sheet File"
                If .ShowDialog() <> System.Windows.Forms.DialogResult.OK Then
                    Return False

                Else 'User selected file so set textbox to point to it and then check it again
                    ' The style sheet is updated at once, before the new path is checked again.
                    txtCustomCoverPath.Text = .FileName
                    Me.m_objSpecification.StyleSheet.CoverSheetPath = txtCustomCoverPath.Text

                End If

            End With

        Loop

    End Function

    ''' <summary>
    ''' Shared click handler for the five tab labels. Each label's Tag holds the panel it shows. The
    ''' clicked label takes the active colour and the others the inactive colour, and its panel is
    ''' brought to the front. The panel name then sets m_enuPrintTab and whether the bottom panel
    ''' content is shown. A panel name not listed leaves both unchanged.
    ''' </summary>
    Private Sub lblTab_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblStyles.Click, lblHandF.Click, lblContentLayout.Click, lblSMReports.Click, lblTenderSummary.Click

        Dim lblLabel As Label
        Dim pnlPanel As Panel

        Me.Cursor = Cursors.WaitCursor

        'Set all tab labels to the inactive colour
        For Each lblLabel In pnlTabLabels.Controls
            If lblLabel IsNot sender Then
                lblLabel.BackColor = m_inactiveColor
            End If
        Next

        'Set the clicked on tab to the active colour and bring the panel to the front
        sender.BackColor = m_activeColor
        ' With Option Strict Off, sender and its Tag are late-bound, so Tag must be the Panel for
        ' this label.
        sender.tag.BringToFront()

        'Set the tab variable
        pnlPanel = sender.tag

        With pnlPanel
            ' The report and tender summary tabs hide the bottom panel content. The content
            ' layout, styles and header-footer tabs show it.
            Select Case .Name
                Case "pnlSMReports"
                    m_enuPrintTab = enuPrintTab.TabOne
                    Me.ShowBottomPanelContent(False)
                Case "pnlContentLayout"
                    m_enuPrintTab = enuPrintTab.TabTwo
                    Me.ShowBottomPanelContent(True)
                Case "pnlStyles"
                    m_enuPrintTab = enuPrintTab.TabThree
                    Me.ShowBottomPanelContent(True)
                Case "pnlHeaderFooter"
                    m_enuPrintTab = enuPrintTab.TabFour
                    ShowBottomPanelContent(True)
                Case "pnlTenderSummary"
                    m_enuPrintTab = enuPrintTab.TabFive
                    Me.ShowBottomPanelContent(False)
            End Select
        End With

        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Records whether sectional print options apply from the scope radios and applies the settings
    ''' with DoApply(True). Setting DialogResult to OK then closes the modal form.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        If radEntire.Checked Then
            ShowSectionalPrintOptions = False
        ElseIf radPartial.Checked = True Then
            ShowSectionalPrintOptions = True
        End If

        Me.DoApply(True)

        Me.DialogResult = Windows.Forms.DialogResult.OK

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

        ' Setting DialogResult closes the modal form without applying anything.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel

    End Sub

    ''' <summary>
    ''' Draws a one-pixel black border on the content layout panel: the left and right sides at
    ''' fixed x positions 0 and 575, and a top edge with a gap under the tab label so the tab looks
    ''' joined to the panel.
    ''' </summary>
    Private Sub pnlContentLayout_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlContentLayout.Paint

        Dim grfPanel As Graphics = Me.pnlContentLayout.CreateGraphics
        Dim pnBlack As New Pen(System.Drawing.Color.FromArgb((CInt(Byte.MinValue)), CInt(Byte.MinValue), CInt(Byte.MinValue)))
        Dim sngNotCoveredX1 As Integer
        Dim sngNotCoveredX2 As Integer

        ' The gap is the label's horizontal span, measured from the panel's left edge. For
        ' example, with the label at Left 120 and Right 220 and the panel at Left 10, the gap runs
        ' from x 110 to x 209.
        sngNotCoveredX1 = Me.lblContentLayout.Left - Me.pnlContentLayout.Left
        sngNotCoveredX2 = (Me.lblContentLayout.Right - Me.pnlContentLayout.Left) - 1


        grfPanel.DrawLine(pnBlack, 0, 0, 0, 407) 'left
        grfPanel.DrawLine(pnBlack, 575, 0, 575, 407) 'right
        grfPanel.DrawLine(pnBlack, sngNotCoveredX2, 0, 575, 0) 'top right
        grfPanel.DrawLine(pnBlack, 0, 0, sngNotCoveredX1, 0) 'top left
        ' The pen and the Graphics object are created in this handler, so they are disposed here
        ' after drawing.
        pnBlack.Dispose()
        grfPanel.Dispose()


    End Sub


End Class
