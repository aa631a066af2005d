' Loads a specification's six header and footer strings into rich text boxes and keeps the
' formatting toolbar in step with whichever box is current. It also clamps the four page margins
' against printer and paper limits, shows one cash column box per counted column, maps the current
' style element to a report style and opens tab-specific help on F1. The handlers share form
' fields: m_objSpecification, m_rtbCurrentHeaderFooter, m_currentStyle, m_enuPrintTab and the
' printer and paper sizes. Each margin ValueChanged handler sets its own guard flag before writing
' a clamped Value back, so the nested event it raises skips validation.
Imports System.ComponentModel
Imports System.Text
Imports System.Security.Permissions
Imports System.IO
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports MelreRix
Imports SpecData2

Partial Public Class frmPrintOptions
  Inherits System.Windows.Forms.Form

#Region " Enumerations "

  ''' <summary>
  ''' Each of the six slots is handled the same way. A slot that is Nothing leaves its box
  ''' untouched. Otherwise the stored string is loaded as RTF and ConvertOldFields runs on it. If
  ''' the box rejects the string as RTF, the same string is shown as plain text and ConvertOldFields
  ''' is not run for that box.
  ''' </summary>
  Private Sub SetHeaderFooterControls()
    'This is called when the specification loads
    'This will read the headers/footers and convert them into richTextBoxes.
    'The richtextbox object makes it easier to format specific words or numbers

    Dim strHeaderLeft As String = ""
    Dim strHeaderCentre As String = ""
    Dim strHeaderRight As String = ""
    Dim strFooterLeft As String = ""
    Dim strFooterCentre As String = ""
    Dim strFooterRight As String = ""

    ' The centre and right boxes get their alignment before the slot checks, so they keep it even
    ' when their slot is Nothing and the load below is skipped.
    rtbHeadCentre.SelectAll()
    rtbHeadCentre.SelectionAlignment = HorizontalAlignment.Center

    rtbHeadRight.SelectAll()
    rtbHeadRight.SelectionAlignment = HorizontalAlignment.Right

    Try
      If m_objSpecification.PageLayout.HeaderLeft IsNot Nothing Then
        Try
          rtbHeadLeft.SelectAll()
          rtbHeadLeft.SelectionAlignment = HorizontalAlignment.Left
          strHeaderLeft = m_objSpecification.PageLayout.HeaderLeft.ToString
          ' Assigning Rtf throws ArgumentException when the string is not valid RTF. For example,
          ' a stored value of plain "Draft" fails here, the catch writes "Draft" into Text, and
          ' ConvertOldFields is skipped.
          rtbHeadLeft.Rtf = strHeaderLeft
          ConvertOldFields(rtbHeadLeft)
        Catch ex As ArgumentException
          rtbHeadLeft.Text = strHeaderLeft
        End Try
      End If

      If m_objSpecification.PageLayout.HeaderCentre IsNot Nothing Then
        Try
          rtbHeadCentre.SelectAll()
          rtbHeadCentre.SelectionAlignment = HorizontalAlignment.Center
          strHeaderCentre = m_objSpecification.PageLayout.HeaderCentre.ToString
          rtbHeadCentre.Rtf = strHeaderCentre
          ConvertOldFields(rtbHeadCentre)
        Catch ex As ArgumentException
          rtbHeadCentre.Text = strHeaderCentre
        End Try
      End If

      If m_objSpecification.PageLayout.HeaderRight IsNot Nothing Then
        Try
          rtbHeadRight.SelectAll()
          rtbHeadRight.SelectionAlignment = HorizontalAlignment.Right
          strHeaderRight = m_objSpecification.PageLayout.HeaderRight.ToString
          rtbHeadRight.Rtf = strHeaderRight
          ConvertOldFields(rtbHeadRight)
        Catch ex As ArgumentException
          rtbHeadRight.Text = strHeaderRight
        End Try
      End If

      If m_objSpecification.PageLayout.FooterLeft IsNot Nothing Then
        Try
          rtbFootLeft.SelectAll()
          rtbFootLeft.SelectionAlignment = HorizontalAlignment.Left
          strFooterLeft = m_objSpecification.PageLayout.FooterLeft.ToString
          rtbFootLeft.Rtf = strFooterLeft
          ConvertOldFields(rtbFootLeft)
        Catch ex As ArgumentException
          rtbFootLeft.Text = strFooterLeft
        End Try
      End If

      If m_objSpecification.PageLayout.FooterCentre IsNot Nothing Then
        Try
          rtbFootCentre.SelectAll()
          rtbFootCentre.SelectionAlignment = HorizontalAlignment.Center
          strFooterCentre = m_objSpecification.PageLayout.FooterCentre.ToString
          rtbFootCentre.Rtf = strFooterCentre
          ConvertOldFields(rtbFootCentre)
        Catch ex As ArgumentException
          rtbFootCentre.Text = strFooterCentre
        End Try
      End If

      If m_objSpecification.PageLayout.FooterRight IsNot Nothing Then
        Try
          rtbFootRight.SelectAll()
          rtbFootRight.SelectionAlignment = HorizontalAlignment.Right
          strFooterRight = m_objSpecification.PageLayout.FooterRight.ToString
          rtbFootRight.Rtf = strFooterRight
          ConvertOldFields(rtbFootRight)
        Catch ex As ArgumentException
          rtbFootRight.Text = strFooterRight
        End Try
      End If

      ' Index 0 is selected so the selector always has a current item after loading, whatever was
      ' chosen before.
      Me.cboSelectedHeader.SelectedIndex = 0

      ' The focus is given to the selector only when the form was opened on tab three.
      If Me.m_enuPrintTab = modPublicMethods.enuPrintTab.TabThree Then Me.cboSelectedHeader.Focus()

      If Me.cboSelectedHeader.SelectedItem = "Headers" Then
        Me.pnlHFHeaders.Visible = True
        Me.pnlHFFooters.Visible = False
      Else
        Me.pnlHFHeaders.Visible = True
        Me.pnlHFFooters.Visible = False
      End If

    Catch ex As Exception
      ' Any other exception ends the whole load, for example PageLayout being Nothing. Slots after
      ' the failing one are not loaded and only this message is shown.
      Dim strMsg As String
      strMsg = "An error occurred while trying to read the Documents headers and footers"
      MsgBox(strMsg, MsgBoxStyle.Exclamation, modPublicValues.GetProductName())
    End Try
  End Sub

  ''' <summary>
  ''' The header or footer string is edited in place through ByRef, removing five field tokens and
  ''' leaving all other text as it was. String.Replace is case-sensitive, so only exact spellings
  ''' are removed. For example, "Rev [!SectRevNumber] for [!ReportType]" becomes "Rev  for ". This
  ''' also removes the token that cmdReportType_Click inserts.
  ''' </summary>
  Private Sub DowngradeHeaderAndFooter(ByRef headerfooterString As String)
    'Set the header/footer to the version that Novus Edit 9.5 can understand
    headerfooterString = headerfooterString.Replace("[!DocumentSubtitle]", "")
    headerfooterString = headerfooterString.Replace("[!ReportType]", "")
    headerfooterString = headerfooterString.Replace("[!SectRevDate]", "")
    headerfooterString = headerfooterString.Replace("[!SectRevNumber]", "")
    headerfooterString = headerfooterString.Replace("[!SectRevPurpose]", "")
  End Sub

  Private Sub DoHeaderFooterApply()

  End Sub

  ''' <summary>
  ''' This works in two directions. If the current box holds nothing but spaces, the toolbar
  ''' settings are pushed into the box's font and colour. Otherwise the font and colour of the box's
  ''' selection are read back into the toolbar.
  ''' </summary>
  Private Sub SetHeaderFooterStyleControls()
    'Apply the toolbar style to an empty header/footer, otherwise show the style of the current selection in the toolbar.

    Dim objNewFont As Font
    Dim objFontStyle As FontStyle

    Try

      ' Nothing is restyled or read back while m_boolStillSelecting is set.
      If m_boolStillSelecting Then Exit Sub

      If m_rtbCurrentHeaderFooter IsNot Nothing Then
        ' Only spaces are stripped before the test, so a box holding just spaces counts as empty,
        ' but one holding a tab or line break does not.
        If m_rtbCurrentHeaderFooter.Text.Replace(" ", "") = "" Then
          objFontStyle = System.Drawing.FontStyle.Regular
          ' The toolbar buttons are combined as flags. For example, Bold and Italic checked give
          ' Regular Or Bold Or Italic, which equals Bold Or Italic.
          If Me.tsbUGBold.Checked Then objFontStyle = objFontStyle Or System.Drawing.FontStyle.Bold
          If Me.tsbUGItalic.Checked Then objFontStyle = objFontStyle Or System.Drawing.FontStyle.Italic
          If Me.tsbUGUnderline.Checked Then objFontStyle = objFontStyle Or System.Drawing.FontStyle.Underline
          If Me.tsbUGStrikethrough.Checked Then objFontStyle = objFontStyle Or System.Drawing.FontStyle.Strikeout

          ' The font size is parsed from the size combo while the box's existing GraphicsUnit is
          ' kept. A size that does not parse throws and ends up in the Catch below.
          objNewFont = New System.Drawing.Font(tscbFontHeader.SelectedItem.ToString, Single.Parse(tscbFontSizeHeader.SelectedItem), objFontStyle, m_rtbCurrentHeaderFooter.Font.Unit)
          m_rtbCurrentHeaderFooter.Font = objNewFont
          m_rtbCurrentHeaderFooter.ForeColor = Me.tscbFontColourHeader.BackColor
        Else

          ' SelectionFont is Nothing when the selection mixes fonts. The resulting exception lands
          ' in the Catch, whose own Nothing check then leaves the toolbar unchanged.
          With m_rtbCurrentHeaderFooter.SelectionFont
            Me.tscbFontHeader.SelectedItem = .FontFamily.Name
            Dim sizeInt As Integer
            ' Assigning a Single to an Integer in VB rounds half to even. For example, 10.5
            ' becomes 10 and 11.5 becomes 12 before the size combo is matched.
            sizeInt = .Size
            Me.tscbFontSizeHeader.SelectedItem = sizeInt
            Me.tscbFontColourHeader.BackColor = m_rtbCurrentHeaderFooter.SelectionColor
            Me.tsbUGBold.Checked = .Bold
            Me.tsbUGUnderline.Checked = .Underline
            Me.tsbUGItalic.Checked = .Italic
            Me.tsbUGStrikethrough.Checked = .Strikeout
          End With
        End If
      End If
    Catch ex As Exception
      ' The read-back is repeated here so that a failure in the empty-box branch, such as an
      ' unparseable size, still leaves the toolbar showing the selection's real format.
      If m_rtbCurrentHeaderFooter IsNot Nothing AndAlso m_rtbCurrentHeaderFooter.SelectionFont IsNot Nothing Then
        With m_rtbCurrentHeaderFooter.SelectionFont
          Me.tscbFontHeader.SelectedItem = .FontFamily.Name
          Dim sizeInt As Integer
          sizeInt = .Size
          Me.tscbFontSizeHeader.SelectedItem = sizeInt
          Me.tscbFontColourHeader.BackColor = m_rtbCurrentHeaderFooter.SelectionColor
          Me.tsbUGBold.Checked = .Bold
          Me.tsbUGUnderline.Checked = .Underline
          Me.tsbUGItalic.Checked = .Italic
          Me.tsbUGStrikethrough.Checked = .Strikeout
        End With
      End If
    End Try
  End Sub

  ''' <summary>
  ''' The Font constructor serves as the check. CType of non-numeric size text throws
  ''' InvalidCastException, which leads to the message and resets the family combo to its first
  ''' entry.
  ''' </summary>
  Private Sub CheckAllValidStyle()
    'if  NO style was selected, the All is selected in the cmbComboBox. 
    'If  we are here, then the user tried to choose just one of the elements for a single selection.
    Try
      ' The style combo index is cast straight to FontStyle flags. Index 0 is Regular, 1 is Bold,
      ' 2 is Italic and 3 is Bold Or Italic.
      Dim objFont As System.Drawing.Font = New Font(m_currentStyle.Font.ToString, CType(cboFontSize.Text, Single), CType(cboFontStyle.SelectedIndex, FontStyle), GraphicsUnit.Point)

    Catch ex As Exception
      Dim msg As String = "An error occurred trying to select 'All'." & vbNewLine & vbNewLine & ex.Message
      MsgBox(msg, MsgBoxStyle.Information, modPublicValues.GetProductName())
      cboFontFamily.SelectedIndex = 0
    End Try

  End Sub

  ''' <summary>
  ''' The workspace decides whether the file is a library file, and the file is opened by the
  ''' matching workspace call. On any exception the user sees a message and the function returns
  ''' Nothing, so callers must check the result before using it.
  ''' </summary>
  Private Function OpenSpecification(ByVal strFileName As String) As Specification
    'Opens a new specification which is also used for an imported style spec and an imported cash column spec.

    Dim strOutFixFileName As String = ""
    Try
      If m_objWorkspace.IsFileQUAVOVEXLibrary(strFileName) Then
        Return m_objWorkspace.OpenQUAVOVEXLibrary(strFileName, strOutFixFileName)
      Else
        Return m_objWorkspace.OpenSpecification(strFileName, True, False, False)
      End If
    Catch ex As Exception
      Dim strMsg As String
      strMsg = "An error occurred while trying to open your Specification"
      MsgBox(strMsg, MsgBoxStyle.Exclamation, modPublicValues.GetProductName())
      Exit Function
    End Try
  End Function

  Public ReadOnly Property HaveRevisionsBeenMade() As Boolean
    Get
      'Have the revisions been updated ?
      Return m_bHaveRevisionsBeenMade
    End Get
  End Property

  ''' <summary>
  ''' The embedded preview text is turned into bytes with Encoding.Default, so the exact bytes
  ''' depend on the platform's default encoding. The browser control then reads the page from this
  ''' stream.
  ''' </summary>
  Private Sub SetPreviewReport()
    Dim memStream As New MemoryStream(System.Text.Encoding.Default.GetBytes(My.Resources.stylesPreview))
    Me.wbStyles.DocumentStream = memStream
  End Sub
  ''' <summary>
  ''' Each style element type maps to one ReportStyles value. A type not listed in the Select Case
  ''' leaves m_enuStyleName at its previous value.
  ''' </summary>
  Private Sub SetReportStyles()
    'Set report styles

    Select Case m_currentStyle.Type
      Case m_StyleElements.SpecificationTitle
        m_enuStyleName = ReportStyles.SpecificationTitle
      Case m_StyleElements.SpecificationDate
        m_enuStyleName = ReportStyles.SpecificationDate
      Case m_StyleElements.ContentsTitle
        m_enuStyleName = ReportStyles.TOCTitle
      Case m_StyleElements.ContentsTitleBar
        m_enuStyleName = ReportStyles.TOCTitleBar
      Case m_StyleElements.ContentsGroup
        m_enuStyleName = ReportStyles.TOCGroup
      Case m_StyleElements.ContentsWorksection
        m_enuStyleName = ReportStyles.TOCWorksection
      Case m_StyleElements.GroupId
        m_enuStyleName = ReportStyles.GroupId
      Case m_StyleElements.GroupTitle
        m_enuStyleName = ReportStyles.GroupTitle
      Case m_StyleElements.WorksectionTitle
        m_enuStyleName = ReportStyles.WorksectionTitle
      Case m_StyleElements.WorksectionHeading
        m_enuStyleName = ReportStyles.WorksectionHeading
      Case m_StyleElements.ClauseNumber
        m_enuStyleName = ReportStyles.ClauseNumber
      Case m_StyleElements.ClauseTitle
        m_enuStyleName = ReportStyles.ClauseTitle
      Case m_StyleElements.ClauseBody
        m_enuStyleName = ReportStyles.ClauseBody
      Case m_StyleElements.ClauseInsert
        m_enuStyleName = ReportStyles.ClauseInsert
      Case m_StyleElements.CashColumn
        m_enuStyleName = ReportStyles.CashColumn
    End Select

  End Sub

  ''' <summary>
  ''' The order is: column box visibility first, then the width handler is run with the same sender
  ''' and arguments, then the cash columns are rebuilt.
  ''' </summary>
  Private Sub numCashCol_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numCashCol.ValueChanged

    EnableCashColumnTextBox()

    numCCWidth_ValueChanged(sender, e)

    Call UpdateCashColumns()


  End Sub

  ''' <summary>
  ''' Boxes 1 to N stay visible and enabled, and boxes above N are hidden. For example, with a value
  ''' of 2, boxes 4 and 3 are hidden, boxes 2 and 1 are shown, and lblCCVisible is hidden. Only a
  ''' value of 0 shows lblCCVisible.
  ''' </summary>
  Private Sub EnableCashColumnTextBox()
    If Me.numCashCol.Value < 4 Then
      Me.txtCol4.Enabled = False
      Me.txtCol4.Visible = False
      Me.lblCol4.Visible = False
      Me.lblCCVisible.Visible = False
    Else
      Me.txtCol4.Enabled = True
      Me.txtCol4.Visible = True
      Me.lblCol4.Visible = True
    End If

    If Me.numCashCol.Value < 3 Then
      Me.txtCol3.Enabled = False
      Me.txtCol3.Visible = False
      Me.lblCol3.Visible = False
      Me.lblCCVisible.Visible = False
    Else
      Me.txtCol3.Enabled = True
      Me.txtCol3.Visible = True
      Me.lblCol3.Visible = True
    End If

    If Me.numCashCol.Value < 2 Then
      Me.txtCol2.Enabled = False
      Me.txtCol2.Visible = False
      Me.lblCol2.Visible = False
      Me.lblCCVisible.Visible = False
    Else
      Me.txtCol2.Enabled = True
      Me.txtCol2.Visible = True
      Me.lblCol2.Visible = True
    End If

    If Me.numCashCol.Value < 1 Then
      Me.txtCol1.Enabled = False
      Me.txtCol1.Visible = False
      Me.lblCol1.Visible = False
      Me.lblCCVisible.Visible = False
    Else
      Me.txtCol1.Enabled = True
      Me.txtCol1.Visible = True
      Me.lblCol1.Visible = True
    End If

    ' At 0 every check above has hidden the label, so it is turned back on here.
    If Me.numCashCol.Value = 0 Then
      Me.lblCCVisible.Visible = True
    End If

  End Sub

  '  Lets Validate The value for Margin 

  Private Sub nudLeftMargin_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudLeftMargin.Leave
    ' The typed Text is parsed into Value. Convert.ToDecimal throws on non-numeric text, and the
    ' control throws if Value falls outside its Minimum or Maximum. Either way the message is
    ' shown, Text is restored from the last good Value and focus returns to the control. A
    ' successful change raises ValueChanged, which applies the printer and paper limits.
    Try
      'If user press key then validate the entry otherwise clip of entry with the use of value in nudDistance.Value 
      Me.nudLeftMargin.Value = Convert.ToDecimal(Me.nudLeftMargin.Text)
    Catch ex As Exception
      MessageBox.Show(ex.Message, modPublicValues.GetProductName(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
      Me.nudLeftMargin.Text = Me.nudLeftMargin.Value.ToString()
      Me.nudLeftMargin.Focus() ' Here i set focus agian because after showing messagebox focus changes  
    End Try
  End Sub

  ''' <summary>
  ''' The left margin may not be less than the printer's left margin, and left plus right plus print
  ''' width may not exceed the paper width. For example, with paper width 8.5, print width 6.5 and
  ''' right margin 1, entering 1.5 gives 9, which is more than 8.5, so left is set to 8.5 - (1 +
  ''' 6.5) = 1.
  ''' </summary>
  Private Sub nudLeftMargin_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudLeftMargin.ValueChanged
    If Not m_blnLeftValueChanged Then
      If Convert.ToSingle(nudLeftMargin.Value) < m_sngPrinterLeftMargin Then
        'if docuement margin value is less that the minimum then show error msg
        ShowPrintErrorMsg()

        ' Set value to Minimum value so that error does not appear again and again.
        m_blnLeftValueChanged = True
        ' Setting Value raises ValueChanged again at once. The flag set just above makes that
        ' nested call skip the checks.
        nudLeftMargin.Value = CDec(m_sngPrinterLeftMargin)
      ElseIf (Convert.ToSingle(nudLeftMargin.Value + nudRightMargin.Value) + m_sngPrintWidth) > m_sngPaperWidth Then
        ShowPrintErrorMsg()
        m_blnLeftValueChanged = True
        nudLeftMargin.Value = CDec(m_sngPaperWidth - (Convert.ToSingle(nudRightMargin.Value) + m_sngPrintWidth))
      End If
    End If
    ' The flag is cleared after the nested event so that the next change the user makes is checked
    ' again.
    m_blnLeftValueChanged = False
  End Sub

  '  Lets Validate The value for Margin 

  Private Sub nudRightMargin_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudRightMargin.Leave
    Try
      'If user press key then validate the entry otherwise clip of entry with the use of value in nudDistance.Value 
      Me.nudRightMargin.Value = Convert.ToDecimal(Me.nudRightMargin.Text)
    Catch ex As Exception
      MessageBox.Show(ex.Message, modPublicValues.GetProductName(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
      Me.nudRightMargin.Text = Me.nudRightMargin.Value.ToString()
      Me.nudRightMargin.Focus() ' Here i set focus agian because after showing messagebox focus changes  
    End Try
  End Sub

  ''' <summary>
  ''' This mirrors the left margin handler with the two sides swapped: it enforces the printer's
  ''' right margin, then the same total width rule, clamping the right margin to what the paper
  ''' leaves over.
  ''' </summary>
  Private Sub nudRightMargin_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudRightMargin.ValueChanged
    If Not m_blnRightValueChanged Then
      If (Convert.ToSingle(nudRightMargin.Value) < m_sngPrinterRightMargin) Then
        ShowPrintErrorMsg()

        ' Set value to Minimum value so that error does not appear again and again.
        m_blnRightValueChanged = True
        nudRightMargin.Value = CDec(m_sngPrinterRightMargin)

      ElseIf (Convert.ToSingle(nudLeftMargin.Value + nudRightMargin.Value) + m_sngPrintWidth) > m_sngPaperWidth Then
        ShowPrintErrorMsg()
        m_blnRightValueChanged = True
        nudRightMargin.Value = CDec(m_sngPaperWidth - (Convert.ToSingle(nudLeftMargin.Value) + m_sngPrintWidth))
      End If
    End If
    m_blnRightValueChanged = False
  End Sub

  '  Lets Validate The value for Margin 

  Private Sub nudTopMargin_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudTopMargin.Leave
    Try
      'If user press key then validate the entry otherwise clip of entry with the use of value in nudDistance.Value 
      Me.nudTopMargin.Value = Convert.ToDecimal(Me.nudTopMargin.Text)
    Catch ex As Exception
      MessageBox.Show(ex.Message, modPublicValues.GetProductName(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
      Me.nudTopMargin.Text = Me.nudTopMargin.Value.ToString()
      Me.nudTopMargin.Focus() ' Here i set focus agian because after showing messagebox focus changes  
    End Try
  End Sub

  ''' <summary>
  ''' The top margin must be at least the printer's top margin and no more than a fixed limit of 5.
  ''' A value past either bound is clamped to that bound behind the guard flag.
  ''' </summary>
  Private Sub nudTopMargin_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudTopMargin.ValueChanged
    If Not m_blnTopValueChanged Then
      If Convert.ToSingle(nudTopMargin.Value) < m_sngPrinterTopMargin Then
        ShowPrintErrorMsg()

        ' Set value to Minimum value so that error does not appear again and again.
        m_blnTopValueChanged = True
        nudTopMargin.Value = CDec(m_sngPrinterTopMargin)
      ElseIf (nudTopMargin.Value > 5) Then
        ShowPrintErrorMsg()

        ' Set value to Maximum value so that error does not appear again and again.
        m_blnTopValueChanged = True
        nudTopMargin.Value = 5
      End If
    End If
    m_blnTopValueChanged = False
  End Sub

  '  Lets Validate The value for Margin 

  Private Sub nudBottomMargin_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudBottomMargin.Leave
    Try
      'If user press key then validate the entry otherwise clip of entry with the use of value in nudDistance.Value 
      Me.nudBottomMargin.Value = Convert.ToDecimal(Me.nudBottomMargin.Text)
    Catch ex As Exception
      MessageBox.Show(ex.Message, modPublicValues.GetProductName(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
      Me.nudBottomMargin.Text = Me.nudBottomMargin.Value.ToString()
      Me.nudBottomMargin.Focus() ' Here i set focus agian because after showing messagebox focus changes  
    End Try
  End Sub

  ''' <summary>
  ''' The same rules as the top margin apply here, using the printer's bottom margin and the same
  ''' fixed limit of 5.
  ''' </summary>
  Private Sub nudBottomMargin_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudBottomMargin.ValueChanged
    If Not m_blnBottomValueChanged Then
      If Convert.ToSingle(nudBottomMargin.Value) < m_sngPrinterBottomMargin Then
        ShowPrintErrorMsg()

        ' Set value to Minimum value so that error does not appear again and again.
        m_blnBottomValueChanged = True
        nudBottomMargin.Value = CDec(m_sngPrinterBottomMargin)
      ElseIf (nudBottomMargin.Value > 5) Then
        ShowPrintErrorMsg()

        ' Set value to Maximum value so that error does not appear again and again.
        m_blnBottomValueChanged = True
        nudBottomMargin.Value = 5
      End If
    End If
    m_blnBottomValueChanged = False
  End Sub

#End Region

#Region " Context menu click events "

  'The following labels act as links and will navigate to the combo style selection
  Private Sub lnkLabelFront_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkLabelFront.LinkClicked
    ' Each link jumps the style combo to a fixed index: 0, 2, 6 or 8. Changing the index raises
    ' the combo's SelectedIndexChanged, which loads that style.
    cboStyle.SelectedIndex = 0
  End Sub
  Private Sub lnkLabelTOC_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkLabelTOC.LinkClicked
    cboStyle.SelectedIndex = 2
  End Sub
  Private Sub lnkLabelGroup_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkLabelGroup.LinkClicked
    cboStyle.SelectedIndex = 6
  End Sub
  Private Sub lnkLabelMain_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkLabelMain.LinkClicked
    cboStyle.SelectedIndex = 8
  End Sub

#End Region

#Region " Style "

  ''' <summary>
  ''' The check state is copied into m_currentStyle, and UpdateSingleStyle then applies the change.
  ''' The strikeout handler below works the same way.
  ''' </summary>
  Private Sub chkUnderline_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUnderline.CheckedChanged
    If chkUnderline.Checked Then
      m_currentStyle.Underline = True
    Else
      m_currentStyle.Underline = False
    End If
    UpdateSingleStyle()
  End Sub

  Private Sub chkStrikeout_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkStrikeout.CheckedChanged
    If chkStrikeout.Checked Then
      m_currentStyle.Strikeout = True
    Else
      m_currentStyle.Strikeout = False
    End If
    UpdateSingleStyle()
  End Sub

#End Region

  ''' <summary>
  ''' F1 is swallowed with no help when the application type is ProductDPO. Every other product gets
  ''' the help page for the current tab.
  ''' </summary>
  Private Sub frmPrintOptions_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
    If e.KeyCode = Keys.F1 AndAlso modPublicValues.ApplicationType = modPublicValues.ProductType.ProductDPO Then
      e.SuppressKeyPress = True
      Exit Sub
    ElseIf e.KeyCode = Keys.F1 Then
      Call ShowHelp()
    End If
  End Sub

  ''' <summary>
  ''' The help page is chosen from m_enuPrintTab. A tab value outside the four cases opens nothing,
  ''' and a failure to launch is reported in a message rather than thrown.
  ''' </summary>
  Private Sub ShowHelp()
    Try
      Select Case m_enuPrintTab
        Case modPublicMethods.enuPrintTab.TabOne
          System.Windows.Forms.Help.ShowHelp(Me, modPublicValues.HelpFileLocation, modPublicValues.GetHelpPage(HelpPage.PrintOptionOne))
        Case modPublicMethods.enuPrintTab.TabTwo
          System.Windows.Forms.Help.ShowHelp(Me, modPublicValues.HelpFileLocation, modPublicValues.GetHelpPage(HelpPage.PrintOptionTwo))
        Case modPublicMethods.enuPrintTab.TabThree
          System.Windows.Forms.Help.ShowHelp(Me, modPublicValues.HelpFileLocation, modPublicValues.GetHelpPage(HelpPage.PrintOptionThree))
        Case modPublicMethods.enuPrintTab.TabFour
          System.Windows.Forms.Help.ShowHelp(Me, modPublicValues.HelpFileLocation, modPublicValues.GetHelpPage(HelpPage.PrintOptionFour))
      End Select
    Catch ex As Exception
      MsgBox($"It was not possible to launch the help.{vbNewLine}{vbNewLine}{ex.Message}", MsgBoxStyle.Information, modPublicValues.GetProductName())
    End Try
  End Sub

  ''' <summary>
  ''' Positions 0 to 4 map in order to Combined, Editable, Fixed PDF, Fixed and Revision reports.
  ''' Any other index, or no selection, leaves the global ReportType unchanged.
  ''' </summary>
  Private Sub lvReports_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvReports.SelectedIndexChanged
    'Ok, when the use is on the third tab the options for the report types are displayed in a list.
    'Attempt to validate a correctly selected item
    If lvReports.SelectedItems.Count > 0 AndAlso lvReports.SelectedItems(0) IsNot Nothing Then
      Select Case lvReports.SelectedIndex
        Case 0
          modPublicValues.ReportType = modPublicValues.ReportTypes.CombinedPrint
        Case 1
          modPublicValues.ReportType = modPublicValues.ReportTypes.EditablePrint
        Case 2
          modPublicValues.ReportType = modPublicValues.ReportTypes.FixedPrintPDF
        Case 3
          modPublicValues.ReportType = modPublicValues.ReportTypes.FixedPrint
        Case 4
          modPublicValues.ReportType = modPublicValues.ReportTypes.RevisionReport
      End Select
    End If
  End Sub

  ''' <summary>
  ''' The token replaces the selection, or goes in at the caret, in the header or footer box that
  ''' was current last. Focus then returns there so typing can continue. Nothing happens if no box
  ''' has been made current yet.
  ''' </summary>
  Private Sub cmdReportType_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReportType.Click
    If m_rtbCurrentHeaderFooter Is Nothing = False Then
      m_rtbCurrentHeaderFooter.SelectedText = "[!ReportType]"
      m_rtbCurrentHeaderFooter.Focus()
    End If

  End Sub
End Class
