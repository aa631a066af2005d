' Part of the print/export options form: it sets the dialog up for a print or export run, fills
' the style, font and size lists, and applies font changes to text in the header/footer rich text
' boxes. InitializeCustom stores the workspace, specification and selected-section collections in
' form fields, which IsSelected and the section list ticks read back. DoSetup populates the
' controls and makes rtbHeadLeft the header/footer box that DoFontUpdate edits. Font toolbar
' events call DoFontUpdate, coordinated through the shared flags m_boolSuppressHFReselect and
' m_boolSuppressHFFontUpdate. The remaining helpers map section progress to image indexes, convert
' old field tokens, find combo items and split colour codes.
Imports BrabeRel.clsPublisher
Imports MelreRix

Partial Public Class frmPrintOptions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Handler for the header/footer size drop-down. It raises the reselect-suppression flag and
    ''' resizes the text only when m_boolSuppressHFFontUpdate is already True; DoFontUpdate clears
    ''' both flags again when it finishes.
    ''' </summary>
    Private Sub tscbFontSizeHeader_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tscbFontSizeHeader.SelectedIndexChanged

        'Choose font size
        m_boolSuppressHFReselect = True
        If m_boolSuppressHFFontUpdate Then
            DoFontUpdate(FontAction.FontSize)
        End If
    End Sub


    ''' <summary>
    ''' Applies one FontAction (style toggle, face, size or colour) to the current header/footer
    ''' box. With no selection it changes only the caret font, which then applies to typed or pasted
    ''' text. With a selection it splits the range into runs of uniform font and rebuilds each run's
    ''' Font on its own, because SelectionFont gives no single font across mixed formatting. It then
    ''' reselects the original range.
    ''' </summary>
    Private Sub DoFontUpdate(ByVal action As FontAction)
        Dim i As Integer, j As Integer, k As Integer
        Dim fntStyle As System.Drawing.FontStyle = System.Drawing.FontStyle.Regular 'default
        Dim current As Boolean
        Dim intStart As Integer
        Dim intLength As Integer
        Dim intEnd As Integer
        Dim FntSize As Single
        Dim fntOldStyle As System.Drawing.FontStyle
        Dim strCurrentFont As String
        Dim indexes() As Integer
        Dim indexcount As Integer


        ' Raised for the whole update; it is cleared again after the Try block and in the Catch.
        m_boolSuppressHFReselect = True
        If m_rtbCurrentHeaderFooter IsNot Nothing Then

            intStart = m_rtbCurrentHeaderFooter.SelectionStart        'Start indicates the offset from the first character for the current selection.
            intLength = m_rtbCurrentHeaderFooter.SelectionLength      'Length property is the increasing range of characters you select
            ' intEnd is one past the last selected character, e.g. start 10 and length 5 give 15.
            intEnd = intStart + intLength

            ' indexes holds run boundaries, with slot 0 at the selection start. indexcount is the
            ' next free slot. Two slots exist now, and each boundary found grows the array by one,
            ' so a slot is always left for intEnd.
            ReDim indexes(1)
            indexcount = 1

            Try
                Dim f As System.Drawing.Font

                ' Empty selection: only the caret font is changed, and the method returns from
                ' this branch.
                If m_rtbCurrentHeaderFooter.SelectedText.Length = 0 Then
                    'If the user has selected nothing, then the styling will apply to the rtb's selection font and any input from the keyboard or paste
                    Select Case action
                        Case FontAction.Bold
                            current = m_rtbCurrentHeaderFooter.SelectionFont.Bold
                        Case FontAction.Italic
                            current = m_rtbCurrentHeaderFooter.SelectionFont.Italic
                        Case FontAction.Strikeout
                            current = m_rtbCurrentHeaderFooter.SelectionFont.Strikeout
                        Case FontAction.Underline
                            current = m_rtbCurrentHeaderFooter.SelectionFont.Underline
                        Case Else
                            'no need for current when other styles...
                    End Select
                    ' fntStyle starts at Regular so that, when a style is switched off, only the
                    ' other three styles that are set get ORed back in.
                    fntStyle = System.Drawing.FontStyle.Regular
                    Select Case action
                        Case FontAction.Bold ' To toggle, we check if font is currently bold, if so we turn it off...
                            ' Turning on keeps the existing style and ORs the new flag in. Turning
                            ' off rebuilds the style from the other flags, e.g. Bold|Italic with
                            ' Bold toggled gives Italic.
                            If Not current Then
                                f = New System.Drawing.Font(m_rtbCurrentHeaderFooter.SelectionFont, m_rtbCurrentHeaderFooter.SelectionFont.Style Or System.Drawing.FontStyle.Bold)
                            Else
                                If m_rtbCurrentHeaderFooter.SelectionFont.Italic Then fntStyle = fntStyle Or System.Drawing.FontStyle.Italic
                                If m_rtbCurrentHeaderFooter.SelectionFont.Underline Then fntStyle = fntStyle Or System.Drawing.FontStyle.Underline
                                If m_rtbCurrentHeaderFooter.SelectionFont.Strikeout Then fntStyle = fntStyle Or System.Drawing.FontStyle.Strikeout
                                f = New System.Drawing.Font(m_rtbCurrentHeaderFooter.SelectionFont, fntStyle)
                            End If

                        Case FontAction.Italic ' To toggle, we check if font is currently italic, if so we turn it off...
                            If Not current Then
                                f = New System.Drawing.Font(m_rtbCurrentHeaderFooter.SelectionFont, m_rtbCurrentHeaderFooter.SelectionFont.Style Or System.Drawing.FontStyle.Italic)
                            Else
                                If m_rtbCurrentHeaderFooter.SelectionFont.Bold Then fntStyle = fntStyle Or System.Drawing.FontStyle.Bold
                                If m_rtbCurrentHeaderFooter.SelectionFont.Underline Then fntStyle = fntStyle Or System.Drawing.FontStyle.Underline
                                If m_rtbCurrentHeaderFooter.SelectionFont.Strikeout Then fntStyle = fntStyle Or System.Drawing.FontStyle.Strikeout
                                f = New System.Drawing.Font(m_rtbCurrentHeaderFooter.SelectionFont, fntStyle)
                            End If

                        Case FontAction.Underline ' To toggle, we check if font is currently underlined, if so we turn it off...
                            If Not current Then
                                f = New System.Drawing.Font(m_rtbCurrentHeaderFooter.SelectionFont, m_rtbCurrentHeaderFooter.SelectionFont.Style Or System.Drawing.FontStyle.Underline)
                            Else
                                If m_rtbCurrentHeaderFooter.SelectionFont.Italic Then fntStyle = fntStyle Or System.Drawing.FontStyle.Italic
                                If m_rtbCurrentHeaderFooter.SelectionFont.Bold Then fntStyle = fntStyle Or System.Drawing.FontStyle.Bold
                                If m_rtbCurrentHeaderFooter.SelectionFont.Strikeout Then fntStyle = fntStyle Or System.Drawing.FontStyle.Strikeout
                                f = New System.Drawing.Font(m_rtbCurrentHeaderFooter.SelectionFont, fntStyle)
                            End If

                        Case FontAction.Strikeout ' To toggle, we check if font is currently strikeout, if so we turn it off...
                            If Not current Then
                                f = New System.Drawing.Font(m_rtbCurrentHeaderFooter.SelectionFont, m_rtbCurrentHeaderFooter.SelectionFont.Style Or System.Drawing.FontStyle.Strikeout)
                            Else
                                If m_rtbCurrentHeaderFooter.SelectionFont.Italic Then fntStyle = fntStyle Or System.Drawing.FontStyle.Italic
                                If m_rtbCurrentHeaderFooter.SelectionFont.Bold Then fntStyle = fntStyle Or System.Drawing.FontStyle.Bold
                                If m_rtbCurrentHeaderFooter.SelectionFont.Underline Then fntStyle = fntStyle Or System.Drawing.FontStyle.Underline
                                f = New System.Drawing.Font(m_rtbCurrentHeaderFooter.SelectionFont, fntStyle)
                            End If

                        Case FontAction.FontFace
                            With m_rtbCurrentHeaderFooter.SelectionFont
                                ' The face comes from the header font list, while size, style and
                                ' unit are kept from the caret font.
                                f = New System.Drawing.Font(tscbFontHeader.SelectedItem.ToString, .Size, .Style, .Unit)
                            End With
                        Case FontAction.FontSize
                            With m_rtbCurrentHeaderFooter.SelectionFont
                                ' The size items are the Integers 6 to 25 added by
                                ' PopulateStyleControls, so CStr gives text such as "12" for
                                ' Single.Parse.
                                f = New System.Drawing.Font(.FontFamily, Single.Parse(CStr(tscbFontSizeHeader.SelectedItem)), .Style, .Unit)
                            End With
                        Case FontAction.Colour
                            ' Colour is set directly on SelectionColor, and f is not assigned on
                            ' this path.
                            m_rtbCurrentHeaderFooter.SelectionColor = tscbFontColourHeader.BackColor
                    End Select
                    m_rtbCurrentHeaderFooter.SelectionFont = f
                    f = Nothing
                    ' Exit Sub returns before the flag reset at the end of the method, so on this
                    ' path both flags keep the values they had.
                    Exit Sub
                End If

                ' Collapse to a caret at the start so the scan below can read the font at each
                ' position in turn.
                m_rtbCurrentHeaderFooter.Select(intStart, 0)
                indexes(0) = intStart
                ' At each position, the font at the previous caret is compared with the font at i.
                ' A change of name, size or style records i-1 as a boundary. Example: start 10,
                ' end 15, with the font changing between 12 and 13, gives indexes 10, 12, 15 and
                ' indexcount 2.
                For i = intStart To intEnd
                    strCurrentFont = m_rtbCurrentHeaderFooter.SelectionFont.Name.ToString
                    'strCurrentFontActualName sometimes doesn't get the items styled, but font name have enough information about style
                    ' it is mainly because PVImport function from WebSpec missing in QUAVOVEX 3.0 to work with next-gen-quavovex style names.
                    ' plus ActualFontName convertion using GDI+, X-monospace names don't get converted well.
                    FntSize = m_rtbCurrentHeaderFooter.SelectionFont.Size
                    fntOldStyle = m_rtbCurrentHeaderFooter.SelectionFont.Style
                    m_rtbCurrentHeaderFooter.Select(i, 0)
                    If m_rtbCurrentHeaderFooter.SelectionFont.Name.ToString <> strCurrentFont Or m_rtbCurrentHeaderFooter.SelectionFont.Size <> FntSize Or fntOldStyle <> m_rtbCurrentHeaderFooter.SelectionFont.Style Then
                        ' The i > 0 guard keeps a change at position 0 from recording -1.
                        If i > 0 Then
                            ReDim Preserve indexes(indexcount + 1)
                            indexes(indexcount) = i - 1
                            indexcount = indexcount + 1
                        End If
                    End If
                Next
                ' Close the last run at the selection end.
                indexes(indexcount) = intEnd

                ' Each pair of neighbouring boundaries is one run, with j its start and k its
                ' length, so the example yields runs (10, 2) and (12, 3).
                For i = 0 To indexcount - 1
                    j = indexes(i)
                    k = indexes(i + 1) - j
                    ' The toggle state is read once, before any run is selected, so it comes from
                    ' the caret the scan left at intEnd. The same on/off choice is then applied to
                    ' every run.
                    If i = 0 Then       ' first group
                        Select Case action
                            Case FontAction.Bold
                                current = m_rtbCurrentHeaderFooter.SelectionFont.Bold
                            Case FontAction.Italic
                                current = m_rtbCurrentHeaderFooter.SelectionFont.Italic
                            Case FontAction.Strikeout
                                current = m_rtbCurrentHeaderFooter.SelectionFont.Strikeout
                            Case FontAction.Underline
                                current = m_rtbCurrentHeaderFooter.SelectionFont.Underline
                            Case Else
                                'no need for current when choosing other styles...
                        End Select
                    End If
                    ' Zero-length runs, from equal neighbouring boundaries, are skipped.
                    If k > 0 Then
                        m_rtbCurrentHeaderFooter.Select(j, k)
                        fntStyle = System.Drawing.FontStyle.Regular
                        Select Case action
                            Case FontAction.Bold ' To toggle, we check if font is currently bold, if so we turn it off...
                                If Not current Then
                                    f = New System.Drawing.Font(m_rtbCurrentHeaderFooter.SelectionFont, m_rtbCurrentHeaderFooter.SelectionFont.Style Or System.Drawing.FontStyle.Bold)
                                Else
                                    If m_rtbCurrentHeaderFooter.SelectionFont.Italic Then fntStyle = fntStyle Or System.Drawing.FontStyle.Italic
                                    If m_rtbCurrentHeaderFooter.SelectionFont.Underline Then fntStyle = fntStyle Or System.Drawing.FontStyle.Underline
                                    If m_rtbCurrentHeaderFooter.SelectionFont.Strikeout Then fntStyle = fntStyle Or System.Drawing.FontStyle.Strikeout
                                    f = New System.Drawing.Font(m_rtbCurrentHeaderFooter.SelectionFont, fntStyle)
                                End If

                            Case FontAction.Italic ' To toggle, we check if font is currently italic, if so we turn it off...
                                If Not current Then
                                    f = New System.Drawing.Font(m_rtbCurrentHeaderFooter.SelectionFont, m_rtbCurrentHeaderFooter.SelectionFont.Style Or System.Drawing.FontStyle.Italic)
                                Else
                                    If m_rtbCurrentHeaderFooter.SelectionFont.Bold Then fntStyle = fntStyle Or System.Drawing.FontStyle.Bold
                                    If m_rtbCurrentHeaderFooter.SelectionFont.Underline Then fntStyle = fntStyle Or System.Drawing.FontStyle.Underline
                                    If m_rtbCurrentHeaderFooter.SelectionFont.Strikeout Then fntStyle = fntStyle Or System.Drawing.FontStyle.Strikeout
                                    f = New System.Drawing.Font(m_rtbCurrentHeaderFooter.SelectionFont, fntStyle)
                                End If

                            Case FontAction.Underline ' To toggle, we check if font is currently underlined, if so we turn it off...
                                If Not current Then
                                    f = New System.Drawing.Font(m_rtbCurrentHeaderFooter.SelectionFont, m_rtbCurrentHeaderFooter.SelectionFont.Style Or System.Drawing.FontStyle.Underline)
                                Else
                                    If m_rtbCurrentHeaderFooter.SelectionFont.Italic Then fntStyle = fntStyle Or System.Drawing.FontStyle.Italic
                                    If m_rtbCurrentHeaderFooter.SelectionFont.Bold Then fntStyle = fntStyle Or System.Drawing.FontStyle.Bold
                                    If m_rtbCurrentHeaderFooter.SelectionFont.Strikeout Then fntStyle = fntStyle Or System.Drawing.FontStyle.Strikeout
                                    f = New System.Drawing.Font(m_rtbCurrentHeaderFooter.SelectionFont, fntStyle)
                                End If

                            Case FontAction.Strikeout ' To toggle, we check if font is currently strikeout, if so we turn it off...
                                If Not current Then
                                    f = New System.Drawing.Font(m_rtbCurrentHeaderFooter.SelectionFont, m_rtbCurrentHeaderFooter.SelectionFont.Style Or System.Drawing.FontStyle.Strikeout)
                                Else
                                    If m_rtbCurrentHeaderFooter.SelectionFont.Italic Then fntStyle = fntStyle Or System.Drawing.FontStyle.Italic
                                    If m_rtbCurrentHeaderFooter.SelectionFont.Bold Then fntStyle = fntStyle Or System.Drawing.FontStyle.Bold
                                    If m_rtbCurrentHeaderFooter.SelectionFont.Underline Then fntStyle = fntStyle Or System.Drawing.FontStyle.Underline
                                    f = New System.Drawing.Font(m_rtbCurrentHeaderFooter.SelectionFont, fntStyle)
                                End If

                            Case FontAction.FontFace
                                With m_rtbCurrentHeaderFooter.SelectionFont
                                    f = New System.Drawing.Font(tscbFontHeader.SelectedItem.ToString, .Size, .Style, .Unit)
                                End With
                            Case FontAction.FontSize
                                With m_rtbCurrentHeaderFooter.SelectionFont
                                    f = New System.Drawing.Font(.FontFamily, Single.Parse(CStr(tscbFontSizeHeader.SelectedItem)), .Style, .Unit)
                                End With
                            Case FontAction.Colour
                                m_rtbCurrentHeaderFooter.SelectionColor = tscbFontColourHeader.BackColor
                        End Select
                        m_rtbCurrentHeaderFooter.SelectionFont = f
                        f = Nothing
                    End If
                Next

                ' Restore the original selection after the runs have been reselected one by one.
                m_rtbCurrentHeaderFooter.Select(intStart, intLength)

            Catch ex As Exception
                ' Any failure during the update clears both flags here, and the reset after End
                ' Try runs as well.
                m_boolSuppressHFReselect = False
                m_boolSuppressHFFontUpdate = False
            End Try
        End If

        m_boolSuppressHFReselect = False
        m_boolSuppressHFFontUpdate = False
    End Sub


    ''' <summary>
    ''' Prepares the dialog for a print or export run. It sets captions and info text from enOpType,
    ''' stores the workspace, specification and selection collections in form fields, and applies
    ''' permission-based visibility. It then chooses partial or entire printing, ticks sections
    ''' already selected, and sets up the schedules button and label. The optional collections may
    ''' be Nothing.
    ''' </summary>
    Private Sub InitializeCustom(ByVal objWorkspace As SpecData2.Workspace, ByVal objSpecification As SpecData2.Specification, ByVal enOpType As enuOperationType, Optional ByVal enExportType As ExportType = ExportType.PDF, Optional ByVal colSelectedSections As Collection = Nothing, Optional ByVal colDirtySections As Collection = Nothing, Optional ByVal isSpecListView As Boolean = False, Optional ByVal colSelectedSchedules As Collection = Nothing, Optional ByVal bSpecContainsSchedules As Boolean = False)

        Select Case enOpType
            Case enuOperationType.ShowExportOptions
                Me.Text = "Export"
                cmdOp.Text = "Export"
                cmdOpPreview.Text = "Preview"
                ' The export format is kept in m_enuExportType through a cast to enuOperationType.
                m_enuExportType = CType(enExportType, enuOperationType)
                ' Export reuses the print information text with the word "print" replaced by
                ' "export".
                Me.lbInformation.Rtf = INFO_ENTIRE.Replace("print", "export")
            Case enuOperationType.ShowPrintOptions
                Me.Text = "Print"
                cmdOp.Text = "Print"
                cmdOpPreview.Text = "Preview"
                Me.lbInformation.Rtf = INFO_ENTIRE
        End Select

        m_clsDocumentPublisher = New clsPublisher(objWorkspace, objSpecification, UcDocumentView1)
        m_enuOpType = enOpType
        m_objWorkspace = objWorkspace
        m_objSpecification = objSpecification
        ' This must be stored before the list-view loop below, because IsSelected reads it there.
        m_colSelectedSections = colSelectedSections
        m_colSelectedSchedules = colSelectedSchedules
        m_colDirtySections = colDirtySections
        ' DoSecurityGreyOuts sets cmdSaveAs visibility, but ShowBottomPanelContent(False) below
        ' then hides it for every permission.
        DoSecurityGreyOuts()

        pnlSpecification.Visible = False
        lblContentLayout.Text = "Layout"

        ShowBottomPanelContent(False)

        ' ShowSectionalPrintOptions forces the partial mode regardless of the isSpecListView
        ' argument.
        If ShowSectionalPrintOptions Then
            isSpecListView = True
        End If
        ' The chosen mode is also written to StyleSheet.PrintPartial on the specification.
        If isSpecListView Then
            radPartial.Checked = True
            radEntire.Font = New System.Drawing.Font(radEntire.Font, FontStyle.Regular)
            m_objSpecification.StyleSheet.PrintPartial = True
        Else
            radEntire.Checked = True
            m_objSpecification.StyleSheet.PrintPartial = False
        End If

        If UcDocumentView1.lvSections.Items Is Nothing Then
            radPartial.Enabled = False
        Else
            ' Tick each section row whose tag's group and section keys appear in
            ' m_colSelectedSections. Rows without a clsItemDetails tag are left as they are.
            For Each lvItem As ListViewItem In UcDocumentView1.lvSections.Items
                If Not (lvItem Is Nothing) Then
                    Dim objClsItemDetails As clsItemDetails = CType(lvItem.Tag, clsItemDetails)
                    If Not (objClsItemDetails Is Nothing) Then
                        If IsSelected(objClsItemDetails.GroupKey, objClsItemDetails.SectionKey) Then lvItem.Checked = True
                    End If
                End If
            Next
        End If

        ' Correct the labels to overlay on top of the correct view (might not be visible at the moment)
        lblPartial.Left = Me.UcDocumentView1.Location.X + 1
        lblPartial.Top = Me.UcDocumentView1.Location.Y + 1
        ' Each overlay label is inset by 1 pixel on every side of the view it covers, hence the -2
        ' on width and height.
        lblPartial.Width = Me.UcDocumentView1.Width - 2
        lblPartial.Height = Me.UcDocumentView1.Height - 2

        lblReports.Left = Me.lvReports.Location.X + 1
        lblReports.Top = Me.lvReports.Location.Y + 1
        lblReports.Width = Me.lvReports.Width - 2
        lblReports.Height = Me.lvReports.Height - 2

        ' In QUAVOVEX Manager we show the revisions panel
        ' This panel will also be displayed for the editor in document publisher because they want 
        ' a way to turn the revision option off (since the print messages are the same).

        pnlRevisions.Visible = True
        ' The margins panel is placed 10 pixels below the revisions panel.
        pnlMargins.Top = pnlRevisions.Bottom + 10

        ' If the spec contains schedules then show the schedules selection button
        ' and change the security greyout settings
        If bSpecContainsSchedules = True Then
            Me.cmdSchedules.Enabled = True
            Me.cmdSchedules.Text = "Select schedules..."
            Me.cmdSchedules.BackColor = Color.White
            Me.lblSchedInfo.Visible = True
        Else
            Me.cmdSchedules.Enabled = False
            Me.cmdSchedules.Text = "No schedules"
            Me.cmdSchedules.BackColor = Color.LightGray
            Me.lblSchedInfo.Visible = False
        End If

        ' Set the showing of schedules in the TOC/Appendix to false
        ' These flags are set only in the schedule selection dialog
        ' (frmSchedulePrintOptions) and defaults should not be
        ' remembered on the print options dialog.
        m_bShowSchedulesOnTOC = False
        m_bShowSchedulesAppendix = False

        ' Display the number of schedules selected in the schedules info label
        If bSpecContainsSchedules = True Then
            If Not m_colSelectedSchedules Is Nothing Then
                ' The label text depends on the count. 0 gives "No schedules selected" and clears
                ' both show flags, 1 gives the singular form, and anything else gives the number,
                ' e.g. 3 gives "3 schedules selected". A Nothing collection gets the "none" text
                ' without touching the flags.
                Select Case m_colSelectedSchedules.Count
                    Case 0
                        Me.lblSchedInfo.Text = "No schedules selected"

                        ' Just to be safe, set the showing flags to false
                        ' if no schedules are selected
                        m_bShowSchedulesOnTOC = False
                        m_bShowSchedulesAppendix = False
                    Case 1
                        Me.lblSchedInfo.Text = "1 schedule selected"
                    Case Else
                        Me.lblSchedInfo.Text = CStr(m_colSelectedSchedules.Count) & " schedules selected"
                End Select
            Else
                Me.lblSchedInfo.Text = "No schedules selected"
            End If
        End If

        ' Default report type
        ReportType = ReportTypes.Specification

        ' Publish2000 only
        If ApplicationType = ProductType.Publish2000 OrElse IsNextGenQUAVOVEXActive() Then Me.cmdSchedules.Visible = True Else Me.cmdSchedules.Visible = False

        ' Express hides the help icon and the perspective link.
        If ApplicationType = ProductType.Express Then
            Me.pbxHelp.Visible = False
            Me.llPerspectiveInformation.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Maps a worksection's progress to an image index: 26 when signed off, otherwise 8 to 16 for
    ''' nine completion steps.
    ''' </summary>
    Private Function GetImage(ByVal worksection As SpecData2.Worksection) As Integer

        Dim dblFraction As Double
        Dim intMainImage As Integer

        dblFraction = worksection.FractionComplete

        ' Check if this section is signed off
        If worksection.IsSignedOff = True Then
            GetImage = 26
            Exit Function
        End If

        ' Math.Round uses banker's rounding by default, so 0.3125 (2.5 eighths) rounds to 2, while
        ' 0.4375 (3.5 eighths) rounds to 4.
        intMainImage = CInt(Math.Round(dblFraction * 8))

        ' ensure that if section is not 100% complete the
        ' main image is never 8 th iteration

        If intMainImage = 8 And dblFraction < 1 Then
            ' Example: 0.95 complete gives 7.6, which rounds to 8, the full-completion step.
            ' Because the fraction is below 1, it is pulled back to 7 (image 15).
            intMainImage = 7
        End If

        Select Case intMainImage
            Case 0
                GetImage = 8
            Case 1
                GetImage = 9
            Case 2
                GetImage = 10
            Case 3
                GetImage = 11
            Case 4
                GetImage = 12
            Case 5
                GetImage = 13
            Case 6
                GetImage = 14
            Case 7
                GetImage = 15
            Case 8
                GetImage = 16
            Case Else
                ' Values outside 0 to 8, from a fraction below 0 or above 1, fall back to the same
                ' image as step 0.
                GetImage = 8
        End Select

    End Function

    ''' <summary>
    ''' Checks the group node at groupindex only when every child is checked, so a group with no
    ''' children counts as complete. Blue is set on completion but is not reset here when the group
    ''' is incomplete.
    ''' </summary>
    Private Sub CheckForCompleteGroup(ByVal groupindex As Integer)

        Dim itmNode As TreeNode
        Dim blnComplete As Boolean

        blnComplete = True
        For Each itmNode In chktreeWorksections.Nodes(groupindex).Nodes
            If itmNode.Checked = False Then
                blnComplete = False
                Exit For
            End If
        Next
        chktreeWorksections.Nodes(groupindex).Checked = blnComplete
        If blnComplete Then chktreeWorksections.Nodes(groupindex).ForeColor = Color.Blue

    End Sub

    ''' <summary>
    ''' Save and load buttons follow show only for editor and manager permissions. For any other
    ''' permission they stay hidden even when show is True.
    ''' </summary>
    Private Sub ShowBottomPanelContent(ByVal show As Boolean)

        ' Some content should not be shown on the document publisher
        ' Let's pre-empt the setting of labels etc.

        Select Case UserPermission
            Case UserPermissions.CommonEditor
                cmdSaveAs.Visible = show
                cmdLoad.Visible = show
            Case UserPermissions.CommonManager
                cmdSaveAs.Visible = show
                cmdLoad.Visible = show
            Case Else
                cmdSaveAs.Visible = False
                cmdLoad.Visible = False
        End Select

        ' When shown, the defaults panel is tinted and raised over its sibling controls; when
        ' hidden, it is white and sent behind them.
        If show Then
            pnlDefaults.BackColor = Color.FromArgb(230, 247, 255)
            pnlDefaults.BringToFront()
        Else
            pnlDefaults.BackColor = Color.White
            pnlDefaults.SendToBack()
        End If

    End Sub

    ''' <summary>
    ''' Tests whether a group/section key pair is selected. By default it searches the collection
    ''' stored by InitializeCustom. With bIsSelectedInOptionsDialog it looks instead for a ticked
    ''' row in the section list view. Both keys must match, and a Nothing collection or no match
    ''' gives False.
    ''' </summary>
    Private Function IsSelected(ByVal strGroupKey As String, ByVal strSectionKey As String, Optional ByVal bIsSelectedInOptionsDialog As Boolean = False) As Boolean

        If Not bIsSelectedInOptionsDialog Then
            If Not m_colSelectedSections Is Nothing Then
                For Each SelectClsItemDetails As clsItemDetails In m_colSelectedSections
                    If Not (SelectClsItemDetails Is Nothing) Then
                        If (SelectClsItemDetails.GroupKey = strGroupKey) And (SelectClsItemDetails.SectionKey = strSectionKey) Then
                            Return True
                        End If
                    End If
                Next
            End If
        ElseIf bIsSelectedInOptionsDialog Then
            'since bIsSelectedInOptionsDialog = True, we have to look into the listview items for guid and tick status
            For Each lvItem As ListViewItem In UcDocumentView1.lvSections.Items
                If Not (lvItem Is Nothing) Then
                    Dim objClsItemDetails As clsItemDetails = CType(lvItem.Tag, clsItemDetails)
                    If objClsItemDetails IsNot Nothing Then
                        If (objClsItemDetails.GroupKey = strGroupKey) And (objClsItemDetails.SectionKey = strSectionKey) Then
                            If lvItem.Checked Then
                                Return True
                            End If
                        End If
                    End If
                End If
            Next
        End If
        Return False

    End Function

    ''' <summary>
    ''' Maps the user permission to the editor/manager-only options; Unknown leaves the controls as
    ''' they are.
    ''' </summary>
    Private Sub DoSecurityGreyOuts()

        Select Case UserPermission
            Case UserPermissions.CommonEditor
                ShowCommonManagerEditorPrintOptions(True)
            Case UserPermissions.CommonManager
                ShowCommonManagerEditorPrintOptions(True)
            Case UserPermissions.DocumentPublisher
                ShowCommonManagerEditorPrintOptions(False)
            Case UserPermissions.ReadOnly
                ShowCommonManagerEditorPrintOptions(False)
            Case UserPermissions.NoPermission
                ShowCommonManagerEditorPrintOptions(False)
            Case UserPermissions.Unknown
                ' Nothing to change
        End Select

    End Sub

    ''' <summary>
    ''' The flag m_bShowHeaderFooterAndStylesTab is set together with the visibility of these
    ''' controls.
    ''' </summary>
    Private Sub ShowCommonManagerEditorPrintOptions(ByVal Enabled As Boolean)

        cmdSaveAs.Visible = Enabled
        lblStyles.Visible = Enabled
        lblHandF.Visible = Enabled
        m_bShowHeaderFooterAndStylesTab = Enabled

    End Sub

    ''' <summary>
    ''' Fills the options controls in a fixed order. PopulateStyleControls reads m_objSpecification,
    ''' which InitializeCustom assigns.
    ''' </summary>
    Private Sub DoSetup()

        PopulateStyleCollection()
        SetPageLayoutControls()
        PopulateStyleControls()
        SetHeaderFooterControls()
        PopulateTenderSummary()
        ' Index 0 exists only because PopulateStyleControls has just filled cboStyle.
        cboStyle.SelectedIndex = 0
        rtbHeadLeft.Focus()
        ' Makes the left header box the default target of DoFontUpdate, which does nothing while
        ' m_rtbCurrentHeaderFooter is Nothing.
        m_rtbCurrentHeaderFooter = rtbHeadLeft

    End Sub

    ''' <summary>
    ''' Fills the style list (19 entries, ending with "All"), the font family and size lists for
    ''' both the style panel and the header/footer toolbar, and the style names. It also sets the
    ''' group and partial radio buttons from the specification's style sheet.
    ''' </summary>
    Private Sub PopulateStyleControls()

        Dim i As Integer
        Dim objInstalledFonts As New System.Drawing.Text.InstalledFontCollection

        cboStyle.Items.Clear()
        Dim objFamily As System.Drawing.FontFamily
        With cboStyle.Items
            .Add("Document title")
            .Add("Date")
            .Add("Contents title")
            .Add("Contents titlebar")
            .Add("Contents group")
            .Add("Contents section")
            .Add("Cover page code")
            .Add("Cover page title")
            .Add("Section title")
            .Add("Section revision")
            .Add("Heading")
            .Add("Clause number")
            .Add("Clause title")
            .Add("Clause body")
            .Add("Clause insert")
            .Add("Clause revision")
            .Add("Cash columns")
            .Add("Financial summary")
            .Add("All")
        End With

        cboFontFamily.Items.Clear()
        ' Each installed family name goes to both the style panel combo and the header toolbar
        ' combo.
        For Each objFamily In objInstalledFonts.Families
            cboFontFamily.Items.Add(objFamily.Name)
            tscbFontHeader.Items.Add(objFamily.Name)
        Next

        cboFontSize.Items.Clear()
        ' Sizes run from 6 to 25 inclusive, giving 20 Integer items. DoFontUpdate and
        ' GetDropDownItemFromNumber rely on these being whole numbers.
        For i = 6 To 25
            cboFontSize.Items.Add(i)
            tscbFontSizeHeader.Items.Add(i)
        Next

        cboFontStyle.Items.Clear()
        cboFontStyle.Items.Add("Regular")
        cboFontStyle.Items.Add("Bold")
        cboFontStyle.Items.Add("Italic")
        cboFontStyle.Items.Add("Bold Italic")

        If m_objSpecification.StyleSheet.DivideIntoGroups Then
            radRunGroups.Checked = True
        Else
            radRunAll.Checked = True
        End If

        If m_objSpecification.StyleSheet.PrintPartial Then
            radPrintPartial.Checked = True
        Else
            radPrintAll.Checked = True
        End If

    End Sub

    ''' <summary>
    ''' Rewrites older &amp;[...] field tokens in a header/footer box to the [!...] form, e.g.
    ''' "&amp;[WSCode]" becomes "[!SectionCode]".
    ''' </summary>
    Private Sub ConvertOldFields(ByVal rtbSource As System.Windows.Forms.RichTextBox)

        FindAndReplaceRTFSubString(rtbSource, "&[PageNo]", "[!PageNo]")
        FindAndReplaceRTFSubString(rtbSource, "&[WSCode]", "[!SectionCode]")
        FindAndReplaceRTFSubString(rtbSource, "&[WSTitle]", "[!SectionTitle]")
        FindAndReplaceRTFSubString(rtbSource, "&[WSStatus]", "[!SectionStatus]")
        FindAndReplaceRTFSubString(rtbSource, "&[Project]", "[!Project]")
        FindAndReplaceRTFSubString(rtbSource, "&[Date]", "[!Date]")
        FindAndReplaceRTFSubString(rtbSource, "&[Time]", "[!Time]")

    End Sub

    ''' <summary>
    ''' Replaces every occurrence. Find selects the first match in the whole text, the match is
    ''' overwritten, and the search repeats until Find returns -1. The new text must not contain the
    ''' old text, or the loop would never end; the [!...] tokens never contain "&amp;[".
    ''' </summary>
    Private Sub FindAndReplaceRTFSubString(ByVal rtfSource As System.Windows.Forms.RichTextBox, ByVal strOldField As String, ByVal strNewField As String)

        Dim blnDone As Boolean = False

        Do
            If rtfSource.Find(strOldField) <> -1 Then
                rtfSource.SelectedText = strNewField
            Else
                blnDone = True
            End If
        Loop Until blnDone

    End Sub

    ''' <summary>
    ''' Returns the first item whose ToString equals the text, or Nothing when no item matches.
    ''' </summary>
    Private Function GetDropDownItemFromText(ByVal strItemText As String, ByVal cboControl As System.Windows.Forms.ComboBox) As Object

        For Each objItem As Object In cboControl.Items
            If objItem.ToString = strItemText Then
                Return objItem
            End If
        Next
        Return Nothing

    End Function

    ''' <summary>
    ''' Finds the item whose text converts to the same Integer as the number. CInt rounds half to
    ''' even, so 10.5 matches 10 and 11.5 matches 12. Every item's text must convert to a number, or
    ''' CInt throws.
    ''' </summary>
    Private Function GetDropDownItemFromNumber(ByVal dblItemNumber As Double, ByVal cboControl As System.Windows.Forms.ComboBox) As Object

        Dim intItem As Integer = CInt(dblItemNumber)

        For Each objItem As Object In cboControl.Items
            If CInt(objItem.ToString) = intItem Then
                Return objItem
            End If
        Next
        ' With no match, 6 is returned as a boxed Integer, the lowest entry PopulateStyleControls
        ' puts in the size lists.
        Return 6

    End Function

    ''' <summary>
    ''' Splits a packed colour code into bytes: the lowest byte is red, the next green, the next
    ''' blue. Example: 16744512 (hex FF8040) gives red 64, green 128 and blue 255. The result is
    ''' always True.
    ''' </summary>
    Public Function ColorCodeToRGB(ByVal lColorCode As Long, ByRef iRed As Integer, ByRef iGreen As Integer, ByRef iBlue As Integer) As Boolean

        Dim lColor As Long = lColorCode

        iRed = CInt(lColor Mod 256)
        lColor = lColor \ 256
        iGreen = CInt(lColor Mod 256)
        lColor = lColor \ 256
        iBlue = CInt(lColor Mod 256)

        ColorCodeToRGB = True

    End Function

End Class
