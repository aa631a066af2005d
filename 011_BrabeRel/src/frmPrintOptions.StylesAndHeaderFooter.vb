Imports MelreRix

Partial Public Class frmPrintOptions
    Inherits System.Windows.Forms.Form

#Region "ToolStrip Invokable Code"

    Private Sub pnlStyles_Paint(ByVal sender As Object, _
                                ByVal e As PaintEventArgs) Handles pnlStyles.Paint
        ' paint the graphic that forms the
        ' line around the lhs, top and rhs of the
        ' frame so that the text can be displayed
        ' over the top of the graphic like this:
        '                  ___________
        '      ___________/text in label
        '     |
        '     |
        '     |______________________________
        Dim g As Graphics = pnlStyles.CreateGraphics
        Dim p As New Pen(Color.FromArgb(0, 0, 0))
        ' Panel and label are both measured from their shared parent, so subtracting the panel's
        ' Left gives the label's x inside the panel. The top line is drawn in two pieces that
        ' leave a gap where the label sits.
        Dim StartXLeft As Integer = lblStyles.Left - pnlStyles.Left
        ' Minus 1 starts the right-hand piece on the label's last pixel column, so no gap is left
        ' beside the label.
        Dim StartXRight As Integer = lblStyles.Right - pnlStyles.Left - 1
        ' The 575 and 407 are fixed to the panel size. If the panel is resized, the border will
        ' not follow.
        g.DrawLine(p, 0, 0, 0, 407)
        g.DrawLine(p, 575, 0, 575, 407)
        g.DrawLine(p, StartXRight, 0, 575, 0)
        g.DrawLine(p, 0, 0, StartXLeft, 0)
        p.Dispose()
        g.Dispose()
    End Sub

    Private Sub pnlHeaderFooter_Paint(ByVal sender As Object, _
                                      ByVal e As PaintEventArgs) Handles pnlHeaderFooter.Paint
        ' paint the graphic that forms the
        ' line around the lhs, top and rhs of the
        ' frame so that the text can be displayed
        ' over the top of the graphic like this:
        '                  ___________
        '      ___________/text in label
        '     |
        '     |
        '     |______________________________
        Dim g As Graphics = pnlHeaderFooter.CreateGraphics
        Dim p As New Pen(Color.FromArgb(0, 0, 0))
        Dim StartXLeft As Integer = lblHandF.Left - pnlHeaderFooter.Left
        Dim StartXRight As Integer = lblHandF.Right - pnlHeaderFooter.Left - 1
        g.DrawLine(p, 0, 0, 0, 407)
        g.DrawLine(p, 575, 0, 575, 407)
        g.DrawLine(p, StartXRight, 0, 575, 0)
        g.DrawLine(p, 0, 0, StartXLeft, 0)
        p.Dispose()
        g.Dispose()
    End Sub

    Private Sub pnlSMReports_Paint(ByVal sender As Object, _
                                   ByVal e As PaintEventArgs) Handles pnlSMReports.Paint
        ' paint the graphic that forms the
        ' line around the lhs, top and rhs of the
        ' frame so that the text can be displayed
        ' over the top of the graphic like this:
        '                  ___________
        '      ___________/text in label
        '     |
        '     |
        '     |______________________________
        Dim g As Graphics = pnlSMReports.CreateGraphics
        Dim p As New Pen(Color.FromArgb(0, 0, 0))
        Dim StartXLeft As Integer = lblSMReports.Left - pnlSMReports.Left
        Dim StartXRight As Integer = lblSMReports.Right - pnlSMReports.Left - 1
        g.DrawLine(p, 0, 0, 0, 407)
        g.DrawLine(p, 575, 0, 575, 407)
        g.DrawLine(p, StartXRight, 0, 575, 0)
        g.DrawLine(p, 0, 0, StartXLeft, 0)
        p.Dispose()
        g.Dispose()
    End Sub

    Private Sub pnlDefaults_Paint(ByVal sender As Object, _
                                  ByVal e As PaintEventArgs) Handles pnlDefaults.Paint
        ' paint the graphic that forms the
        ' line around the lhs, bottom and rhs of the
        ' frame
        Dim g As Graphics = pnlDefaults.CreateGraphics
        Dim p As New Pen(Color.FromArgb(0, 0, 0))

        ' This frame has no label, so it is closed along the bottom (y 39) instead of the top.
        g.DrawLine(p, 0, 0, 0, 40)
        g.DrawLine(p, 575, 0, 575, 40)
        g.DrawLine(p, 0, 39, 575, 39)
        p.Dispose()
        g.Dispose()
    End Sub

    Private Sub pnlTenderSummary_Paint(ByVal sender As Object, _
                                       ByVal e As PaintEventArgs) Handles pnlTenderSummary.Paint
        ' paint the graphic that forms the
        ' line around the lhs, top and rhs of the
        ' frame so that the text can be displayed
        ' over the top of the graphic like this:
        '                  ___________
        '      ___________/text in label
        '     |
        '     |
        '     |______________________________
        Dim g As Graphics = pnlTenderSummary.CreateGraphics
        Dim p As New Pen(Color.FromArgb(0, 0, 0))
        Dim StartXLeft As Integer = lblTenderSummary.Left - pnlTenderSummary.Left
        Dim StartXRight As Integer = lblTenderSummary.Right - pnlTenderSummary.Left - 1
        g.DrawLine(p, 0, 0, 0, 407)
        g.DrawLine(p, 575, 0, 575, 407)
        g.DrawLine(p, StartXRight, 0, 575, 0)
        g.DrawLine(p, 0, 0, StartXLeft, 0)
        p.Dispose()
        g.Dispose()
    End Sub

#End Region

#Region "Invokable Code"

    Private Sub cmdSaveAsDefault_Click(ByVal sender As System.Object, _
                                       ByVal e As System.EventArgs)
        ' This routine save all the settings
        ' on the print options screen as new
        ' defaults in the office print settings file.
        Dim msgResult As MsgBoxResult      ' response variable
        Dim strMsg As String      ' prompting message

        strMsg = "Do you want to change the default settings for printing?" & vbNewLine _
                 & "This change will affect all new documents created with this product."

        msgResult = MsgBox(strMsg, MsgBoxStyle.YesNo, GetProductName(ProductType.State))
        If msgResult = MsgBoxResult.Yes Then
            ' Push the on-screen settings into the stylesheet first, so the saved file holds what
            ' the user sees.
            DoApply(False)
            ' The office file is only overwritten, never created. If it is missing, the applied
            ' settings stay in the document but nothing is written.
            If IO.File.Exists(OfficePrintSettingsFile) Then
                ' save the font settings
                m_objSpecification.StyleSheet.SaveAs(OfficePrintSettingsFile)
            Else
                MsgBox("Your office print settings have been moved, deleted, or are currently unavailable", MsgBoxStyle.OkOnly, GetProductName(ProductType.State))
            End If
        End If
    End Sub

    Private Sub cmdResetToDefault_Click(ByVal sender As System.Object, _
                                        ByVal e As System.EventArgs)
        ' this reloads the default style sheet
        Dim msgResult As MsgBoxResult      ' response variable
        Dim strMsg As String      ' prompting message
        strMsg = "This will reset your styles back to their default values" & vbNewLine & _
                 "Would you like to continue?"
        msgResult = MsgBox(strMsg, MsgBoxStyle.YesNo, GetProductName(ProductType.State))
        If msgResult = MsgBoxResult.Yes Then
            If IO.File.Exists(OfficePrintSettingsFile) Then
                ' Reload the stylesheet, then DoSetup so every control reflects the reloaded
                ' values. Without it the screen would show stale settings.
                m_objSpecification.StyleSheet.LoadXmlFromFile(OfficePrintSettingsFile)
                DoSetup()

            Else
                MsgBox("Your office print settings have been moved, deleted, or are currently unavailable", MsgBoxStyle.OkOnly, GetProductName(ProductType.State))
            End If
        End If
    End Sub

    Private Sub cmdLoad_Click(ByVal sender As System.Object, _
                              ByVal e As System.EventArgs) Handles cmdLoad.Click
        ' allows the user to choose a different 
        ' style sheet from the file system. Upon
        ' choosing OK the styles will be
        ' reset to those held
        ' in the chosen stylesheet
        Dim msgResult As MsgBoxResult              ' response variable
        Dim strMsg As String      ' prompting message
        Try
            With OpenFileDialog
                .Filter = "Print Settings (*" & GetFileExtCSSSpec & ")|*" & GetFileExtCSSSpec & ""
                .Title = "Select Office Print Settings"
                .InitialDirectory = OfficePrintSettingsFile
                If .ShowDialog = Windows.Forms.DialogResult.OK Then
                    strMsg = "This will reset your styles to those held in the chosen stylesheet" & vbNewLine & _
                             "Would you like to continue?"
                    msgResult = MsgBox(strMsg, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, GetProductName(ProductType.State))
                    If msgResult = MsgBoxResult.Yes Then
                        ' The file is validated before loading, so an unrecognised file leaves the
                        ' current styles untouched.
                        If PrintStyleSheetIsValid(.FileName) Then
                            m_objSpecification.StyleSheet.LoadXmlFromFile(.FileName)
                            DoSetup()
                        Else
                            MessageBox.Show("This is not a valid stylesheet.", _
                                            GetProductName(ProductType.State), _
                                            MessageBoxButtons.OK, _
                                            MessageBoxIcon.Information, _
                                            MessageBoxDefaultButton.Button1)
                        End If
                    End If
                End If
            End With
        Catch ex As Exception
            ' Any exception from the dialog, the validation, the load or DoSetup ends up here and
            ' is reported as an invalid stylesheet with the exception text.
            MessageBox.Show("This is not a valid stylesheet." & vbNewLine & ex.Message, _
                            GetProductName(ProductType.State), _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Information, _
                            MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub cmdSaveAs_Click(ByVal sender As System.Object, _
                                ByVal e As System.EventArgs) Handles cmdSaveAs.Click
        ' allows the user to save their settings
        ' in a new stylesheet file or to overwrite
        ' an existing style sheet file.
        With SaveFileDialog
            Dim msgResult As MsgBoxResult      ' response variable
            Dim strMsg As String      ' prompting message
            .Filter = "Print Settings (*" & GetFileExtCSSSpec & ")|*" & GetFileExtCSSSpec & ""
            .Title = "Select Office Print Settings"
            .InitialDirectory = OfficePrintSettingsFile
            .FileName = "new stylesheet"

            If (.ShowDialog() = Windows.Forms.DialogResult.OK) Then
                Dim stylesheet As String = .FileName
                If IO.File.Exists(stylesheet) Then
                    Dim FI As New IO.FileInfo(stylesheet)
                    ' A read-only target stops the save before DoApply, so neither the document
                    ' nor the file changes.
                    If (FI.Attributes And IO.FileAttributes.ReadOnly) Then
                        MsgBox("The file '" & stylesheet & "' is read only." & vbNewLine & vbNewLine & "If you wish to save to this location then you must first make this writeable.", MsgBoxStyle.OkOnly, GetProductName(ProductType.State))
                        Exit Sub
                    End If
                End If
                ' Only the office settings file needs a confirmation, because it affects every new
                ' document. Any other path is saved straight away.
                If stylesheet = OfficePrintSettingsFile Then
                    strMsg = "Do you want to change the default settings for printing?" & vbNewLine _
                                 & "This change will affect all new documents created with this product."
                    msgResult = MsgBox(strMsg, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, GetProductName(ProductType.State))
                    If msgResult = MsgBoxResult.Yes Then
                        DoApply(False)
                        ' save the font settings
                        m_objSpecification.StyleSheet.SaveAs(stylesheet)
                    End If
                Else
                    DoApply(False)
                    ' save the font settings
                    m_objSpecification.StyleSheet.SaveAs(stylesheet)
                End If
            End If


        End With
    End Sub

    Private Sub txtRunAll_Leave(ByVal sender As Object, _
                                ByVal e As System.EventArgs) Handles txtRunAll.Leave
        ' Empty text is not numeric, so leaving the box blank also raises the message. Focus is
        ' put back with the text selected so the user can retype it.
        If Not IsNumeric(txtRunAll.Text) Then
            MessageBox.Show("Please enter a number", _
                            "Print Options", _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Exclamation, _
                            MessageBoxDefaultButton.Button1)
            txtRunAll.SelectAll()
            txtRunAll.Focus()
        End If
    End Sub

    Private Sub txtRunGroups_Leave(ByVal sender As Object, _
                                   ByVal e As System.EventArgs) Handles txtRunGroups.Leave
        If Not IsNumeric(txtRunGroups.Text) Then
            MessageBox.Show("Please enter a number", _
                            "Print Options", _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Exclamation, _
                            MessageBoxDefaultButton.Button1)
            txtRunGroups.SelectAll()
            txtRunGroups.Focus()
        End If
    End Sub

    Private Sub radRunAll_CheckedChanged(ByVal sender As System.Object, _
                                         ByVal e As System.EventArgs) Handles radRunAll.CheckedChanged
        ' CheckedChanged fires on both radio buttons when one is unchecked, so only the one
        ' becoming checked acts.
        If radRunAll.Checked Then
            txtRunAll.Enabled = True
            txtRunGroups.Enabled = False
        End If
    End Sub

    Private Sub radRunGroups_CheckedChanged(ByVal sender As System.Object, _
                                            ByVal e As System.EventArgs) Handles radRunGroups.CheckedChanged
        If radRunGroups.Checked Then
            txtRunGroups.Enabled = True
            txtRunAll.Enabled = False
            ' Choosing groups always ticks the new-page option. Going back to All leaves it as the
            ' user set it.
            chkWSNewPage.Checked = True
        End If
    End Sub

    Private Sub cboStyle_SelectedIndexChanged(ByVal sender As System.Object, _
                                              ByVal e As System.EventArgs) Handles cboStyle.SelectedIndexChanged
        ' Clear the highlight from the previously selected style's preview block before
        ' m_currentStyle is replaced. Once it is replaced, the old element id can no longer be
        ' built.
        If Not m_currentStyle Is Nothing AndAlso m_bWBStylesIsLoaded Then
            Dim oStyle As clsStyle
            Dim oElement As HtmlElement
            Dim strElementID As String = ""
            Dim strStyleText As String
            strStyleText = [Enum].GetName(m_currentStyle.Type.GetType, m_currentStyle.Type)
            ' The preview element id is "divStyle" plus the enum member name of the style type, so
            ' preview ids must keep matching the enum names.
            oElement = wbStyles.Document.GetElementById("divStyle" & strStyleText)
            If Not oElement Is Nothing Then
                If Not oElement.DomElement Is Nothing Then
                    oElement.SetAttribute("className", "")
                End If
            End If
        End If

        ' Combo index 0 maps to collection item 1, so the combo entries must stay in the same
        ' order as m_colStyles or the wrong style is edited.
        m_currentStyle = m_colStyles(cboStyle.SelectedIndex + 1)

        If m_currentStyle.Type = m_StyleElements.All Then
            Dim oTempStyle As clsStyle = Nothing
            Dim strTempFont As String = ""
            Dim strFont As String = ""
            ' For the All entry, find whether every style that has a font shares one. Fonts Arial,
            ' Arial, Arial give "Arial". Arial, Arial, Times give "-", and the loop stops at the
            ' first mismatch. Styles whose Font is Nothing are skipped. If none has a font, the
            ' result stays "".
            For Each oTempStyle In m_colStyles
                If Not oTempStyle.Font Is Nothing Then
                    strTempFont = oTempStyle.Font
                    ' An empty strFont means nothing has been collected yet, so the first font (or
                    ' one that follows an empty font) is taken without comparing.
                    If Not strFont Is Nothing AndAlso strFont <> "" AndAlso strFont <> strTempFont Then
                        strTempFont = "-"
                        Exit For
                    Else
                        strFont = oTempStyle.Font
                    End If
                End If
            Next
            ' This writes the shared font, or the "-" marker, into the All style itself.
            ' cboFontFamily_SelectedIndexChanged relies on "-" to tell that the fonts are mixed.
            m_currentStyle.Font = strTempFont
            ' All only edits the font family, so every other style control and its label is
            ' hidden.
            cboFontSize.Visible = False
            cboFontStyle.Visible = False
            cmdColorPick.Visible = False
            chkUnderline.Visible = False
            chkStrikeout.Visible = False
            Label2.Visible = False
            Label14.Visible = False
            lblColor.Visible = False
            Label25.Visible = False
            Label24.Visible = False

        ElseIf m_currentStyle.Type = m_StyleElements.SectionRevision Then
            ' SectionRevision and FinancialSummary only expose a colour, so only the colour button
            ' and its label stay visible.
            cboFontSize.Visible = False
            cboFontStyle.Visible = False
            cmdColorPick.Visible = True
            chkUnderline.Visible = False
            chkStrikeout.Visible = False
            Label2.Visible = False
            Label14.Visible = False
            lblColor.Visible = True
            Label25.Visible = False
            Label24.Visible = False

        ElseIf m_currentStyle.Type = m_StyleElements.FinancialSummary Then
            cboFontSize.Visible = False
            cboFontStyle.Visible = False
            cmdColorPick.Visible = True
            chkUnderline.Visible = False
            chkStrikeout.Visible = False
            Label2.Visible = False
            Label14.Visible = False
            lblColor.Visible = True
            Label25.Visible = False
            Label24.Visible = False
        Else
            cboFontSize.Visible = True
            cboFontStyle.Visible = True
            cmdColorPick.Visible = True
            chkUnderline.Visible = True
            chkStrikeout.Visible = True
            Label2.Visible = True
            Label14.Visible = True
            lblColor.Visible = True
            Label25.Visible = True
            Label24.Visible = True
        End If

        ' The controls are loaded from the new style before m_bInitialising is cleared below.
        SetStyleControls()

        ' display the newly selected styles settings
        m_bInitialising = False
        SetReportStyles()

        If Not m_currentStyle Is Nothing AndAlso m_bWBStylesIsLoaded Then
            Dim oStyle As clsStyle
            Dim oElement As HtmlElement
            Dim strElementID As String = ""
            Dim strStyleText As String
            strStyleText = [Enum].GetName(m_currentStyle.Type.GetType, m_currentStyle.Type)
            oElement = wbStyles.Document.GetElementById("divStyle" & strStyleText)
            If Not oElement Is Nothing Then
                If Not oElement.DomElement Is Nothing Then
                    ' Mark the newly selected style's block in the preview. The scroll is skipped
                    ' when m_bDisablePreviewScroll is set. Passing True aligns the element to the
                    ' top of the view.
                    oElement.SetAttribute("className", "highlight2")
                    If Not m_bDisablePreviewScroll Then
                        oElement.ScrollIntoView(True)
                    End If
                End If
            End If
        End If

    End Sub

    Private Sub cmdColorPick_Click(ByVal sender As Object, _
                                   ByVal e As System.EventArgs) Handles cmdColorPick.Click
        ' allow the user to select a colour from
        ' the operating systems colour dialog
        ' and reflect the selected on the button
        ' and within the current settings.
        Dim colorPick As System.Windows.Forms.ColorDialog = _
            New System.Windows.Forms.ColorDialog
        With colorPick
            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
            cmdColorPick.BackColor = .Color
            ' VB's RGB packs the channels low byte first, as R + G*256 + B*65536, so pure red
            ' (255,0,0) is stored as 255 and pure blue (0,0,255) as 16711680. This is not the ARGB
            ' order of Color.ToArgb.
            m_currentStyle.Color = RGB(colorPick.Color.R, colorPick.Color.G, colorPick.Color.B)
            UpdateSingleStyle()
            End If
        End With
    End Sub

    Private Sub cboFontStyle_SelectedIndexChanged(ByVal sender As System.Object, _
                                                  ByVal e As System.EventArgs) Handles cboFontStyle.SelectedIndexChanged
        ' Trap selecte font style and set settings
        ' accordingly
        Select Case cboFontStyle.SelectedIndex
            ' The item order in cboFontStyle must be normal, bold, italic, bold italic. Any other
            ' index, including -1, leaves Bold and Italic as they were but still refreshes the
            ' preview.
            Case 0
                ' normal
                m_currentStyle.Bold = False
                m_currentStyle.Italic = False
            Case 1
                ' bold
                m_currentStyle.Bold = True
                m_currentStyle.Italic = False
            Case 2
                ' italic
                m_currentStyle.Bold = False
                m_currentStyle.Italic = True
            Case 3
                ' bold & italic
                m_currentStyle.Bold = True
                m_currentStyle.Italic = True
        End Select
        UpdateSingleStyle()
    End Sub

    Private Sub cboFontFamily_SelectedIndexChanged(ByVal sender As System.Object, _
                                                   ByVal e As System.EventArgs) Handles cboFontFamily.SelectedIndexChanged
        ' Update selected font
        If m_currentStyle.Font Is Nothing OrElse m_currentStyle.Font.ToString <> "-" Then
            ' While fonts are mixed ("-"), the All style keeps its marker rather than taking the
            ' combo text.
            m_currentStyle.Font = cboFontFamily.Text
        End If

        ' For All, the chosen family is copied to every style that already has a non-empty font.
        ' Styles without a font stay without one. Picking "-" changes nothing.
        If m_currentStyle.Type = m_StyleElements.All Then
            CheckAllValidStyle()
            Dim oStyle As clsStyle
            For Each oStyle In m_colStyles
                If Not oStyle.Font Is Nothing AndAlso oStyle.Font <> "" Then
                    If Not cboFontFamily.Text = "-" Then
                        oStyle.Font = cboFontFamily.Text
                    End If
                End If
            Next
            UpdateAllPreviewStyles()

        Else
            ' A single style cannot keep the mixed marker, so the combo falls back to its first
            ' entry. That raises this event again with a real font.
            If m_currentStyle.Font = "-" Then cboFontFamily.SelectedIndex = 0
            UpdateSingleStyle()
        End If


    End Sub


    Private Sub cboFontSize_SelectedIndexChanged(ByVal sender As System.Object, _
                                                 ByVal e As System.EventArgs) Handles cboFontSize.SelectedIndexChanged
        If cboFontSize.Text <> "" Then
            ' Empty text is skipped so a cleared box leaves the size unchanged. CInt rounds half
            ' to even, so "10.5" gives 10 and "11.5" gives 12.
            m_currentStyle.FontSize = CInt(cboFontSize.Text)
            UpdateSingleStyle()
        End If
    End Sub

    Private Sub cmdApply_Click(ByVal sender As Object, _
                               ByVal e As System.EventArgs) Handles cmdApply.Click
        Me.Cursor = Cursors.WaitCursor
        ' The selection is captured only in selection mode and only after a header or footer box
        ' has been used. Otherwise the previously stored start and length remain.
        If Not m_rtbCurrentHeaderFooter Is Nothing AndAlso m_enuHeaderFooterStyle = m_HeaderFooterStyleElements.Selection Then
            m_intHandFSelectionStart = m_rtbCurrentHeaderFooter.SelectionStart
            m_intHandFSelectionLength = m_rtbCurrentHeaderFooter.SelectionLength
        End If
        ' True is passed here, while both save paths pass False before writing the stylesheet.
        DoApply(True)
        SetReportStyles()
        Me.Cursor = Cursors.Default
    End Sub

#Region "Header and Footer"

    Private Sub rtbCentre_MouseDown(ByVal sender As Object, _
                                    ByVal e As System.Windows.Forms.MouseEventArgs) _
        Handles rtbFootCentre.MouseDown, rtbFootLeft.MouseDown, rtbFootRight.MouseDown, rtbHeadCentre.MouseDown, rtbHeadLeft.MouseDown, rtbHeadRight.MouseDown
        ' Suppress UI control while selecting text
        ' otherwise setting a lable such as the heading can sometimes display oddly. Only go look at control
        ' once user has selected text data.
        m_boolStillSelecting = True '(if user is holding down mouse, do not try to update control until user releases)
    End Sub

    Private Sub rtbCentre_MouseUp(ByVal sender As Object, _
                                  ByVal e As System.Windows.Forms.MouseEventArgs) _
        Handles rtbFootCentre.MouseUp, rtbFootLeft.MouseUp, rtbFootRight.MouseUp, rtbHeadCentre.MouseUp, rtbHeadLeft.MouseUp, rtbHeadRight.MouseUp
        m_boolStillSelecting = False 'user has let go of mouse. Any selected text will not change now.
        SetHeaderFooterStyleControls() ' update UI to look for any new selection.
    End Sub

    Private Sub rtb_SelectionChanged(ByVal sender As Object, _
                                     ByVal e As System.EventArgs) _
        Handles rtbFootCentre.SelectionChanged, rtbFootLeft.SelectionChanged, rtbFootRight.SelectionChanged, rtbHeadCentre.SelectionChanged, rtbHeadLeft.SelectionChanged, rtbHeadRight.SelectionChanged
        If Not m_boolSuppressHFReselect Then
            ' Skipped while m_boolSuppressHFReselect is set, so a selection change caused by a
            ' formatting button does not refresh the toolbar over the change just made.
            m_rtbCurrentHeaderFooter = sender ' indicate which rich text edit is being used

            ' Only one of the six boxes may hold a selection. Otherwise the toolbar could show
            ' formatting taken from a box the user is not editing.
            If m_rtbCurrentHeaderFooter IsNot rtbHeadLeft Then
                rtbHeadLeft.SelectionLength = 0 'clear the text selection in other edit boxes
                'to prevent spurious active formating of buttons.
            End If
            If m_rtbCurrentHeaderFooter IsNot rtbHeadCentre Then
                rtbHeadCentre.SelectionLength = 0
            End If
            If m_rtbCurrentHeaderFooter IsNot rtbHeadRight Then
                rtbHeadRight.SelectionLength = 0
            End If
            If m_rtbCurrentHeaderFooter IsNot rtbFootLeft Then
                rtbFootLeft.SelectionLength = 0
            End If
            If m_rtbCurrentHeaderFooter IsNot rtbFootCentre Then
                rtbFootCentre.SelectionLength = 0
            End If
            If m_rtbCurrentHeaderFooter IsNot rtbFootRight Then
                rtbFootRight.SelectionLength = 0
            End If
            SetHeaderFooterStyleControls() ' update UI with the new position in text.
        End If
    End Sub

    Private Sub rtb_Enter(ByVal sender As Object, _
                          ByVal e As System.EventArgs) _
        Handles rtbFootCentre.Enter, rtbFootLeft.Enter, rtbFootRight.Enter, rtbHeadCentre.Enter, rtbHeadLeft.Enter, rtbHeadRight.Enter
        ' Entering a box by tab or click makes it current even when its selection does not change.
        m_rtbCurrentHeaderFooter = sender ' indicate which rich text edit is being used

        If m_rtbCurrentHeaderFooter IsNot rtbHeadLeft Then
            rtbHeadLeft.SelectionLength = 0 'clear the text selection in other edit boxes
            'to prevent spurious active formating of buttons.
        End If
        If m_rtbCurrentHeaderFooter IsNot rtbHeadCentre Then
            rtbHeadCentre.SelectionLength = 0
        End If
        If m_rtbCurrentHeaderFooter IsNot rtbHeadRight Then
            rtbHeadRight.SelectionLength = 0
        End If
        If m_rtbCurrentHeaderFooter IsNot rtbFootLeft Then
            rtbFootLeft.SelectionLength = 0
        End If
        If m_rtbCurrentHeaderFooter IsNot rtbFootCentre Then
            rtbFootCentre.SelectionLength = 0
        End If
        If m_rtbCurrentHeaderFooter IsNot rtbFootRight Then
            rtbFootRight.SelectionLength = 0
        End If
        SetHeaderFooterStyleControls()
    End Sub

    Private Sub cmdPageNo_Click(ByVal sender As System.Object, _
                                ByVal e As System.EventArgs) Handles cmdPageNo.Click
        ' replace current selection in the selected
        ' header or footer style with a place holder
        ' value for the current page number
        If Not m_rtbCurrentHeaderFooter Is Nothing Then
            ' SelectedText replaces the selection, or inserts at the caret when nothing is
            ' selected. Nothing happens until a header or footer box has been entered. Focus
            ' returns so typing carries on in the same box.
            m_rtbCurrentHeaderFooter.SelectedText = "[!PageNo]"
            m_rtbCurrentHeaderFooter.Focus()
        End If
    End Sub

    Private Sub cmdPageXofY_Click(ByVal sender As Object, _
                                  ByVal e As System.EventArgs) Handles cmdPageXofY.Click
        ' replace current selection in the selected
        ' header or footer style with a place holder
        ' value for the current page number of the
        ' total number of pages
        If Not m_rtbCurrentHeaderFooter Is Nothing Then
            m_rtbCurrentHeaderFooter.SelectedText = "[!PageXofY]"
            m_rtbCurrentHeaderFooter.Focus()
        End If
    End Sub

    Private Sub cmdPageTotal_Click(ByVal sender As Object, _
                                   ByVal e As System.EventArgs) Handles cmdPageTotal.Click
        ' replace current selection in the selected
        ' header or footer style with a place holder
        ' value for the total number of pages
        If Not m_rtbCurrentHeaderFooter Is Nothing Then
            m_rtbCurrentHeaderFooter.SelectedText = "[!PageTotal]"
            m_rtbCurrentHeaderFooter.Focus()
        End If
    End Sub

    Private Sub cmdWSStatus_Click(ByVal sender As Object, _
                                  ByVal e As System.EventArgs) Handles cmdWSStatus.Click
        ' replace current selection in the selected
        ' header or footer style with a place holder
        ' value for the current work scope status
        If Not m_rtbCurrentHeaderFooter Is Nothing Then
            m_rtbCurrentHeaderFooter.SelectedText = "[!SectionStatus]"
            m_rtbCurrentHeaderFooter.Focus()
        End If
    End Sub

    Private Sub cmdWSCode_Click(ByVal sender As Object, _
                                ByVal e As System.EventArgs) Handles cmdWSCode.Click
        ' replace current selection in the selected
        ' header or footer style with a place holder
        ' value for the current work scope code
        If Not m_rtbCurrentHeaderFooter Is Nothing Then
            m_rtbCurrentHeaderFooter.SelectedText = "[!SectionCode]"
            m_rtbCurrentHeaderFooter.Focus()
        End If
    End Sub

    Private Sub cmdWSTitle_Click(ByVal sender As Object, _
                                 ByVal e As System.EventArgs) Handles cmdWSTitle.Click
        ' replace current selection in the selected
        ' header or footer style with a place holder
        ' value for the current work scope title
        If Not m_rtbCurrentHeaderFooter Is Nothing Then
            m_rtbCurrentHeaderFooter.SelectedText = "[!SectionTitle]"
            m_rtbCurrentHeaderFooter.Focus()
        End If
    End Sub

    Private Sub cmdProject_Click(ByVal sender As Object, _
                                 ByVal e As System.EventArgs) Handles cmdProject.Click
        ' replace current selection in the selected
        ' header or footer style with a place holder
        ' value for the scheme number
        If Not m_rtbCurrentHeaderFooter Is Nothing Then
            m_rtbCurrentHeaderFooter.SelectedText = "[!Project]"
            m_rtbCurrentHeaderFooter.Focus()
        End If
    End Sub

    Private Sub cmdDate_Click(ByVal sender As Object, _
                              ByVal e As System.EventArgs) Handles cmdDate.Click
        ' replace current selection in the selected
        ' header or footer style with a place holder
        ' value for the current date
        If Not m_rtbCurrentHeaderFooter Is Nothing Then
            m_rtbCurrentHeaderFooter.SelectedText = "[!Date]"
            m_rtbCurrentHeaderFooter.Focus()
        End If
    End Sub

    Private Sub cmdTime_Click(ByVal sender As Object, _
                              ByVal e As System.EventArgs) Handles cmdTime.Click
        ' replace current selection in the selected
        ' header or footer style with a place holder
        ' value for time of day
        If Not m_rtbCurrentHeaderFooter Is Nothing Then
            m_rtbCurrentHeaderFooter.SelectedText = "[!Time]"
            m_rtbCurrentHeaderFooter.Focus()
        End If
    End Sub

    Private Sub cmdLogo_Click(ByVal sender As Object, _
                              ByVal e As System.EventArgs) Handles cmdLogo.Click
        ' allow the user to select a file to
        ' the operating systems file dialog.
        ' Upon a valid image being chosen,
        ' a place holder is placed in the 
        ' selected style that reflects the
        ' chosen image
        With OpenFileDialog
            .Filter = "All Pictures (*.bmp;*.jpg;*.gif;*.png;*.tiff) |*.bmp;*.jpg;*.gif;*.png;*.tiff|Windows Bitmap (*.bmp)|*.bmp|JPEG File Interchange Format (*.jpg)|*.jpg|Graphics Interchange Format (*.gif)|*.gif|Portable Network Graphics (*.png)|*.png|Tag Image File Format (*.tiff)|*.tiff"
            .Title = "Select Logo File"
            .InitialDirectory = DefaultSpecLocation
            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                ' The size check must come before the paste, because a logo over MAX_LOGO_WIDTH by
                ' MAX_LOGO_HEIGHT makes the paste fail.
                Using MyImage As Image = Image.FromFile(.FileName)
                ' Check the logo is not too large to be used as a header/footer image. If we allow a logo larger than this
                ' to be copied and pasted then it will cause the program to fail when the logo image is copied.
                If MyImage.Width > MAX_LOGO_WIDTH OrElse MyImage.Height > MAX_LOGO_HEIGHT Then
                    Dim data As String
                    data = String.Format("The selected logo file is too large to be used as a header or footer." & vbNewLine & _
                                         "Logos can be no larger than {0} x {1} pixels. The selected logo is {2} x {3} pixels.", _
                                         MAX_LOGO_WIDTH.ToString, MAX_LOGO_HEIGHT.ToString, _
                                         MyImage.Width.ToString, MyImage.Height.ToString)

                    MessageBox.Show(Me, data, GetProductName(ProductType.State), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                ElseIf Not m_rtbCurrentHeaderFooter Is Nothing Then
                    ' The logo reaches the box by the clipboard, so whatever the user had copied
                    ' is replaced.
                    Clipboard.SetDataObject(MyImage, True)
                    m_rtbCurrentHeaderFooter.Paste()
                    m_rtbCurrentHeaderFooter.Focus()
                End If
                End Using
            End If
        End With
    End Sub

    Private Sub UpdateSelectedHeaderFooterBoxes(ByVal bAsHeader As Boolean)
        If bAsHeader Then
            pnlHFHeaders.Visible = True
            pnlHFFooters.Visible = False
            rtbHeadLeft.Focus()                                 ' ensure user cannot start typing into a control on other panel!
            tsUGSeperator.Checked = m_boolHeaderSeperatorLine   ' sync p/view state to check box selection
        Else
            pnlHFHeaders.Visible = False
            pnlHFFooters.Visible = True
            rtbFootLeft.Focus()
            tsUGSeperator.Checked = m_boolFooterSeperatorLine
        End If

        ' required to also reselect contents so that button status updates to reflect current setting.
        rtbHeadLeft.SelectAll()
        ' Each box keeps a fixed alignment of left, centre or right over its whole content,
        ' including anything pasted in.
        rtbHeadLeft.SelectionAlignment = HorizontalAlignment.Left
        rtbHeadCentre.SelectAll()
        rtbHeadCentre.SelectionAlignment = HorizontalAlignment.Center
        rtbHeadRight.SelectAll()
        rtbHeadRight.SelectionAlignment = HorizontalAlignment.Right

        rtbFootLeft.SelectAll()
        rtbFootLeft.SelectionAlignment = HorizontalAlignment.Left
        rtbFootCentre.SelectAll()
        rtbFootCentre.SelectionAlignment = HorizontalAlignment.Center
        rtbFootRight.SelectAll()
        rtbFootRight.SelectionAlignment = HorizontalAlignment.Right

        ' After SelectAll, a zero length leaves the caret at position 0 with no selection in every
        ' box.
        rtbHeadLeft.SelectionLength = 0  ' otherwise first box always comes up with the 
        rtbHeadCentre.SelectionLength = 0        ' formating settings of the last selection
        rtbHeadRight.SelectionLength = 0
        rtbFootLeft.SelectionLength = 0
        rtbFootCentre.SelectionLength = 0
        rtbFootRight.SelectionLength = 0
    End Sub

    Private Sub cboSelectedHeader_SelectedIndexChanged(ByVal sender As System.Object,
                                ByVal e As System.EventArgs) Handles cboSelectedHeader.SelectedIndexChanged
        ' Any item other than exactly "Headers" is treated as footers.
        If cboSelectedHeader.SelectedItem = "Headers" Then
            UpdateSelectedHeaderFooterBoxes(True)
        Else
            UpdateSelectedHeaderFooterBoxes(False)
        End If
    End Sub


    Private Sub tsUGSeperator_Click(ByVal sender As System.Object, _
                                     ByVal e As System.EventArgs) Handles tsUGSeperator.Click
        ' The same combo text decides whether the check state is stored for headers or for
        ' footers.
        If cboSelectedHeader.SelectedItem = "Headers" Then
            m_boolHeaderSeperatorLine = tsUGSeperator.Checked 'store user setting
        Else
            m_boolFooterSeperatorLine = tsUGSeperator.Checked
        End If

    End Sub

    Private Sub ToolStripComboBox1_Click(ByVal sender As System.Object, _
                                          ByVal e As System.EventArgs) _
        Handles tscbFontColourHeader.Click
        If m_rtbCurrentHeaderFooter IsNot Nothing Then
            Dim colorPick As ColorDialog = New ColorDialog 'Create a color dialog control
            tscbFontColourHeader.DroppedDown = False ' hide any list that the control may have displayed. (control will soon have focus and 
            ' show your shadow list again!)

            m_rtbCurrentHeaderFooter.Focus()                    ' give text area focus back (but also drop the list!)

            ' The button colour changes only on OK. The colour update runs either way.
            If colorPick.ShowDialog = Windows.Forms.DialogResult.OK Then      'Show dialog
                tscbFontColourHeader.BackColor = colorPick.Color
            End If
            ' This is set before DoFontUpdate, so the selection changes it causes do not reselect
            ' fonts and reopen the list.
            m_boolSuppressHFReselect = True                     ' prevent font reselection that would cause the original program to drop the list again that
            'the dialog just showed.
            DoFontUpdate(FontAction.Colour)
        End If
    End Sub

    Private Sub tsbUGBold_Click(ByVal sender As System.Object, _
                                 ByVal e As System.EventArgs) Handles tsbUGBold.Click
        ' This is set before the update for the same reason as the colour button, so the reformat
        ' does not trigger a toolbar refresh.
        m_boolSuppressHFReselect = True
        DoFontUpdate(FontAction.Bold)
    End Sub

    Private Sub tsbUGUnderline_Click(ByVal sender As System.Object, _
                                      ByVal e As System.EventArgs) Handles tsbUGUnderline.Click
        m_boolSuppressHFReselect = True
        DoFontUpdate(FontAction.Underline)
    End Sub

    Private Sub tsbUGItalic_Click(ByVal sender As System.Object, _
                                   ByVal e As System.EventArgs) Handles tsbUGItalic.Click
        m_boolSuppressHFReselect = True
        DoFontUpdate(FontAction.Italic)
    End Sub

    Private Sub tsbUGStrikethrough_Click(ByVal sender As System.Object, _
                                          ByVal e As System.EventArgs) Handles tsbUGStrikethrough.Click
        m_boolSuppressHFReselect = True
        DoFontUpdate(FontAction.Strikeout)
    End Sub

    Private Sub tscbFontHeader_Click(ByVal sender As System.Object, _
                                      ByVal e As System.EventArgs) Handles tscbFontHeader.Click
        ' Clicking the combo is what allows its next index change to apply a font. Index changes
        ' made in code before any click exit early.
        m_boolSuppressHFFontUpdate = True
    End Sub


    Private Sub tscbFontHeader_SelectedIndexChanged(ByVal sender As System.Object, _
                                                     ByVal e As System.EventArgs) Handles tscbFontHeader.SelectedIndexChanged
        m_boolSuppressHFReselect = True
        ' The reselect flag is set even when this exits early.
        If (Not m_boolSuppressHFFontUpdate) Then Exit Sub
        DoFontUpdate(FontAction.FontFace)
    End Sub

    Private Sub tscbFontSizeHeader_Click(ByVal sender As System.Object, _
                                          ByVal e As System.EventArgs) Handles tscbFontSizeHeader.Click
        ' This shares the flag with the font-face combo, so clicking either one enables a
        ' font-face update.
        m_boolSuppressHFFontUpdate = True
    End Sub

#End Region

#End Region

End Class
