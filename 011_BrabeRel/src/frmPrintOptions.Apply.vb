' Copies the print options dialog's settings into the open specification and prepares printing.
' DoApply writes the style sheet, page margins and, for purchaser and manager permissions, the
' header and footer RTF back to the specification. Margins are stored in twips, shown in
' centimetres, and printer measurements read in inches are converted with INCHES_TOCM. Before
' printing, helpers check unsaved sections (m_colDirtySections), revision fields, incomplete
' sections and selection, and can save sections or build a confirmation message.
' SetPageLayoutControls must run before GetSpecMargins, because the margin check relies on the
' print and paper widths it stores.
Option Strict Off
Option Explicit On

Imports SpecData2.modWorksection
Imports SpecData2.modGroup
Imports MelreRix

Partial Public Class frmPrintOptions
    Inherits System.Windows.Forms.Form
#Region "Members"
    ''' <summary>
    ''' Centimetres per inch, used to convert the printer margins and widths that the title page
    ''' report gives in inches.
    ''' </summary>
    Private Const INCHES_TOCM As Single = 2.54

#End Region
#Region "WindowsFormDesignerLocal"

#End Region

    ''' <summary>
    ''' Converts the four margin spinners from centimetres to twips by multiplying by TWIPS_TOCM.
    ''' CInt rounds the result to a whole number of twips. If any step throws, a message box is
    ''' shown and margins already written stay changed.
    ''' </summary>
    Private Sub UpdatePageLayouts()
        Try
            'convert to twips and use internal variables
            m_objSpecification.PageLayout.TopMargin = CInt(nudTopMargin.Value * CDec(TWIPS_TOCM))
            ' The four margins are written one by one, so an exception partway through leaves
            ' earlier margins updated and later ones untouched.
            m_objSpecification.PageLayout.BottomMargin = CInt(nudBottomMargin.Value * CDec(TWIPS_TOCM))
            m_objSpecification.PageLayout.LeftMargin = CInt(nudLeftMargin.Value * CDec(TWIPS_TOCM))
            m_objSpecification.PageLayout.RightMargin = CInt(nudRightMargin.Value * CDec(TWIPS_TOCM))
        Catch ex As Exception
            Dim strMessage As String = "An error occurred while trying to update the page layouts"
            MsgBox(strMessage, MsgBoxStyle.Exclamation, GetProductName())
        End Try
    End Sub

    ''' <summary>
    ''' Stores the raw RTF, not the plain text, of all six header and footer boxes, after spacing
    ''' adjacent field tokens. Any exception is swallowed without a message, so a failure here goes
    ''' unnoticed by the user.
    ''' </summary>
    Private Sub UpdateHeaderFooter()
        Try
            m_objSpecification.PageLayout.HeaderLeft = FormatHeaderFooter(rtbHeadLeft.Rtf)
            m_objSpecification.PageLayout.HeaderCentre = FormatHeaderFooter(rtbHeadCentre.Rtf)
            m_objSpecification.PageLayout.HeaderRight = FormatHeaderFooter(rtbHeadRight.Rtf)
            m_objSpecification.PageLayout.FooterLeft = FormatHeaderFooter(rtbFootLeft.Rtf)
            m_objSpecification.PageLayout.FooterCentre = FormatHeaderFooter(rtbFootCentre.Rtf)
            m_objSpecification.PageLayout.FooterRight = FormatHeaderFooter(rtbFootRight.Rtf)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Puts a space between a closing bracket and an opening field token, so "[!A][!B]" becomes
    ''' "[!A] [!B]". An empty string is returned unchanged.
    ''' </summary>
    Private Function FormatHeaderFooter(ByVal strHeaderFooter As String) As String

        Dim strTmp As String = strHeaderFooter

        If strTmp <> "" Then
            strTmp = strTmp.Replace("][!", "] [!")
        End If

        Return strTmp

    End Function

    Private Sub ShowPrintErrorMsg()

    End Sub

    ''' <summary>
    ''' Every permission applies the header/footer settings, the style sheet and the page margins.
    ''' Only Purchaser and Manager also store the header and footer RTF through UpdateHeaderFooter.
    ''' DialogResult is set to None so the form stays open after applying, and the function always
    ''' returns True.
    ''' </summary>
    Private Function DoApply(Optional ByVal applyonly As Boolean = False) As Boolean
        Select Case UserPermission
            Case MelreRix.modPublicValues.UserPermissions.Purchaser
                DoHeaderFooterApply()
                UpdateStyleSheet()
                UpdatePageLayouts()
                UpdateHeaderFooter()
                Me.DialogResult = System.Windows.Forms.DialogResult.None

            Case MelreRix.modPublicValues.UserPermissions.Manager
                DoHeaderFooterApply()
                UpdateStyleSheet()
                UpdatePageLayouts()
                UpdateHeaderFooter()
                Me.DialogResult = System.Windows.Forms.DialogResult.None

            Case Else
                DoHeaderFooterApply()
                UpdateStyleSheet()
                UpdatePageLayouts()
                Me.DialogResult = System.Windows.Forms.DialogResult.None

        End Select

        Return True
    End Function

    ''' <summary>
    ''' Builds the prompt asking the user to save unsaved sections before printing. With 1 to 9
    ''' dirty sections it lists each one as group key, section key, a space and title, one per line.
    ''' With none, or 10 or more, it gives a generic message with no list.
    ''' </summary>
    Private Function CreateSaveMessageString(ByVal bPrintSelected As Boolean) As String

        Dim objSectionItem As clsItemDetails
        Dim strMessage As String
        If m_colDirtySections.Count > 0 AndAlso m_colDirtySections.Count < 10 Then

            strMessage = _
             "In order to add accurate revisions information to the printed document you need to save the following sections." & vbNewLine & vbNewLine
            ' When printing a selection, only dirty sections that are also selected are listed, so
            ' the header may be followed by no names at all.
            If bPrintSelected Then
                For Each objSectionItem In m_colDirtySections
                    If Not objSectionItem Is Nothing Then
                        If IsSelected(objSectionItem.GroupKey, objSectionItem.SectionKey, True) Then
                            strMessage = strMessage & _
                            objSectionItem.GroupKey & _
                            objSectionItem.SectionKey & _
                            " " & _
                            objSectionItem.SectionTitle & _
                            vbNewLine
                        End If
                    End If
                Next
            Else
                For Each objSectionItem In m_colDirtySections
                    If Not objSectionItem Is Nothing Then
                        strMessage = strMessage & _
                            objSectionItem.GroupKey & _
                            objSectionItem.SectionKey & _
                            " " & _
                            objSectionItem.SectionTitle & _
                            vbNewLine
                    End If
                Next
            End If

            strMessage = strMessage & vbNewLine & "To continue printing, these sections must be saved. Select Yes to automatically save and continue. Otherwise select No to cancel the printing process."

        Else
            strMessage = _
             "In order to add accurate revisions information to the printed document you need to save a number of sections." & _
             vbNewLine & vbNewLine & _
             "To continue printing, these sections must be saved. Select Yes to automatically save and continue. Otherwise select No to cancel the printing process."

        End If

        Return strMessage

    End Function
    ''' <summary>
    ''' Returns True when the section's group key and worksection key both match an entry in
    ''' m_colDirtySections. It returns False when that collection is Nothing or has no match.
    ''' </summary>
    Private Function SectionSaveRequired(ByVal objSection As SpecData2.Worksection) As Boolean

        Dim objSectionItem As clsItemDetails
        Dim blnSectionReqsSave As Boolean

        If Not m_colDirtySections Is Nothing Then
            For Each objSectionItem In m_colDirtySections
                If objSectionItem.GroupKey = objSection.Group.Key _
                    AndAlso objSectionItem.SectionKey = objSection.WorksectionKey Then
                    blnSectionReqsSave = True
                    Exit For
                End If
            Next
        End If


        Return blnSectionReqsSave

    End Function


    ''' <summary>
    ''' Returns True as soon as the style sheet shows revision details, revision history or clause
    ''' amendments, or any header/footer box contains a revision field. If nothing matches, the
    ''' function ends without a Return and so yields False.
    ''' </summary>
    Private Function RevisionsEnabled() As Boolean
        'determine whether any of the revision related fields are included within any of the headers or footers

        Dim bRevisionsEnabled As Boolean = False
        With m_objSpecification.StyleSheet
            If .ShowRevisionDetails Then
                Return True
            ElseIf .ShowRevisionHistory Then
                Return True
            ElseIf .ShowClauseAmendments Then
                Return True
            End If
        End With

        'search header/footer text for revisions information
        If RevisionFieldsAreInText(rtbHeadLeft.Text) Then
            Return True
        ElseIf RevisionFieldsAreInText(rtbHeadCentre.Text) Then
            Return True
        ElseIf RevisionFieldsAreInText(rtbHeadRight.Text) Then
            Return True
        ElseIf RevisionFieldsAreInText(rtbFootLeft.Text) Then
            Return True
        ElseIf RevisionFieldsAreInText(rtbFootCentre.Text) Then
            Return True
        ElseIf RevisionFieldsAreInText(rtbFootRight.Text) Then
            Return True
        End If

    End Function
    ''' <summary>
    ''' Matches any of the three section revision field tokens. Regex.Escape makes the brackets and
    ''' "!" literal, so "[!SectRevDate]" matches only that exact text. Nothing gives False.
    ''' </summary>
    Private Function RevisionFieldsAreInText(ByVal strText As String) As Boolean
        Dim bFound As Boolean = False
        Dim strPattern As String = String.Format("{0}|{1}|{2}", _
            System.Text.RegularExpressions.Regex.Escape("[!SectRevDate]"), _
            System.Text.RegularExpressions.Regex.Escape("[!SectRevNumber]"), _
            System.Text.RegularExpressions.Regex.Escape("[!SectRevPurpose]"))

        If Not strText Is Nothing Then
            bFound = System.Text.RegularExpressions.Regex.IsMatch(strText, _
                strPattern, _
                System.Text.RegularExpressions.RegexOptions.Multiline)
        End If

        Return bFound
    End Function

    ''' <summary>
    ''' Rebuilds m_colNonRevisedSections from scratch on each call. It adds every section that has
    ''' revisions (Count &gt; 0) and either has a valid revision or is in the dirty list. It returns
    ''' True when at least one section was added. With bPrintPartial, only selected sections are
    ''' considered.
    ''' </summary>
    Private Function SectionRevisionsRequired(ByVal bPrintPartial As Boolean) As Boolean
        Dim bRet As Boolean
        Dim objGroup As SpecData2.Group
        Dim objSection As SpecData2.Worksection
        Dim objSectionDetail As clsItemDetails

        bRet = False
        m_colNonRevisedSections = Nothing
        m_colNonRevisedSections = New Collection
        For Each objGroup In m_objSpecification.Groups
            For Each objSection In objGroup.Worksections
                If bPrintPartial Then
                    If IsSelected(objGroup.Key, objSection.WorksectionKey, True) Then
                        If objSection.Revisions.IsRevisionValid OrElse SectionSaveRequired(objSection) Then
                            If objSection.Revisions.Count > 0 Then
                                'section contains valid revisions information
                                bRet = True
                                objSectionDetail = New clsItemDetails
                                With objSectionDetail
                                    .SectionKey = objSection.WorksectionKey
                                    .GroupKey = objGroup.Key
                                    .SectionTitle = objSection.Title
                                End With 'objSectionDetail
                                m_colNonRevisedSections.Add(objSectionDetail)
                            End If
                        End If
                    End If
                Else
                    ' Or and And do not short-circuit, so SectionSaveRequired runs for every
                    ' section here, unlike the OrElse branch above.
                    If (objSection.Revisions.IsRevisionValid Or SectionSaveRequired(objSection)) And objSection.Revisions.Count > 0 Then
                        'section contains valid revisions information
                        bRet = True
                        objSectionDetail = New clsItemDetails
                        With objSectionDetail
                            .SectionKey = objSection.WorksectionKey
                            .GroupKey = objGroup.Key
                            .SectionTitle = objSection.Title
                        End With 'objSectionDetail
                        m_colNonRevisedSections.Add(objSectionDetail)
                    End If
                End If
            Next
        Next

        Return bRet
    End Function
    ''' <summary>
    ''' Asks the document view for the sections that will print, full or partial. It stops at the
    ''' first one that is both not marked complete and less than fully complete. A Nothing
    ''' collection counts as no incomplete sections.
    ''' </summary>
    Private Function DocumentContainsIncompleteClauses(ByVal printPartial As Boolean) As Boolean
        Dim blnContainsIncompleteSections As Boolean
        Dim sectionsToPrint As Collection = Me.UcDocumentView1.GetSectionsToPrint(printPartial)

        If Not sectionsToPrint Is Nothing Then
            For Each objSectionDetails As clsItemDetails In sectionsToPrint
                'check whether section is complete
                If Not objSectionDetails.IsComplete And objSectionDetails.FractionComplete < 1 Then
                    blnContainsIncompleteSections = True
                    Exit For
                End If
            Next
        End If

        Return blnContainsIncompleteSections
    End Function

    ''' <summary>
    ''' Saves each dirty section (only selected ones when printPartial) and removes it from
    ''' m_colDirtySections. With bDontSaveSection nothing is saved or removed, but matching items
    ''' are still flagged RequiresSave. m_bSectionsNeedSaving is set whenever the collection exists,
    ''' whatever was saved.
    ''' </summary>
    Private Sub SaveDirtySections(ByVal printPartial As Boolean, Optional ByVal bDontSaveSection As Boolean = False)
        Dim intItemPosition As Integer
        Dim objSection As SpecData2.Worksection

        intItemPosition = 0

        If Not m_colDirtySections Is Nothing Then
            If printPartial Then
                For Each objSectionItem As clsItemDetails In m_colDirtySections
                    intItemPosition = intItemPosition + 1
                    'need to save this one
                    If IsSelected(objSectionItem.GroupKey, objSectionItem.SectionKey, True) Then
                        ' DoEvents lets the form repaint and handle input between lookups and
                        ' saves, which can take noticeable time per section.
                        System.Windows.Forms.Application.DoEvents()
                        objSection = GetSection(objSectionItem)
                        If Not objSection Is Nothing Then
                            System.Windows.Forms.Application.DoEvents()
                            If Not bDontSaveSection Then
                                objSection.Save()
                                ' intItemPosition is the 1-based position of the current item in the
                                ' Collection. It drops by one after Remove so that it matches the
                                ' next item's new position.
                                m_colDirtySections.Remove(intItemPosition)
                                intItemPosition = intItemPosition - 1
                            End If
                            System.Windows.Forms.Application.DoEvents()
                            ' Set even after the item has been removed from the collection, so it
                            ' only affects this item object.
                            objSectionItem.RequiresSave = True
                        End If
                    End If
                Next
            Else
                ' Same as the partial branch but without the selection check. For example, with
                ' [A, B], A is removed at position 1 and the counter drops to 0. B, now first, is
                ' then handled at position 1.
                For Each objSectionItem As clsItemDetails In m_colDirtySections
                    intItemPosition = intItemPosition + 1
                    System.Windows.Forms.Application.DoEvents()
                    objSection = GetSection(objSectionItem)
                    If Not objSection Is Nothing Then
                        System.Windows.Forms.Application.DoEvents()
                        If Not bDontSaveSection Then
                            objSection.Save()
                            m_colDirtySections.Remove(intItemPosition)
                            intItemPosition = intItemPosition - 1
                        End If
                        System.Windows.Forms.Application.DoEvents()
                        objSectionItem.RequiresSave = True
                    End If
                Next
            End If
            m_bSectionsNeedSaving = True
        End If
    End Sub

    ''' <summary>
    ''' Resolves a dirty-list item to its worksection by looking up group key then section key in
    ''' the specification. A Nothing item or a failed lookup (the exception is swallowed) returns
    ''' Nothing, which callers treat as "skip".
    ''' </summary>
    Private Function GetSection(ByVal objSectionItem As clsItemDetails) As SpecData2.Worksection
        Dim strGroupKey As String
        Dim strSectionKey As String
        Dim objSection As SpecData2.Worksection

        strGroupKey = ""
        strSectionKey = ""
        objSection = Nothing
        Try
            If Not objSectionItem Is Nothing Then
                strGroupKey = objSectionItem.GroupKey
                strSectionKey = objSectionItem.SectionKey
                objSection = m_objSpecification.Groups(strGroupKey).Worksections(strSectionKey)
            End If
        Catch ex As Exception
            'may be no section found for that item / group
        End Try

        Return objSection
    End Function

    ''' <summary>
    ''' Loads the current style into the font, style, colour, underline and strikeout controls.
    ''' During initialisation only, it also loads the cash column settings, and the indent spinner
    ''' is refreshed on every call. Stored values in twips are divided by TWIPS_TOCM for display in
    ''' centimetres.
    ''' </summary>
    Private Sub SetStyleControls()
        Dim intRed As Integer
        Dim intGreen As Integer
        Dim intBlue As Integer
        Dim sng As Single
        If Not m_currentStyle.Font Is Nothing Then

            If m_currentStyle.Type = m_StyleElements.All Then
                ' The "-" entry is added only for the All style type, so the Text assignment below
                ' has a matching list item to show.
                If m_currentStyle.Font.ToString = "-" Then
                    cboFontFamily.Items.Add("-")
                End If
            End If
            cboFontFamily.Text = m_currentStyle.Font.ToString
            cboFontSize.Text = m_currentStyle.FontSize
            ' Font style combo indexes: 0 regular, 1 bold, 2 italic, 3 bold and italic. Bold plus
            ' italic must be tested first or it would fall into the bold branch.
            If m_currentStyle.Bold And m_currentStyle.Italic Then
                cboFontStyle.SelectedIndex = 3
            ElseIf m_currentStyle.Bold Then
                cboFontStyle.SelectedIndex = 1
            ElseIf m_currentStyle.Italic Then
                cboFontStyle.SelectedIndex = 2
            Else
                cboFontStyle.SelectedIndex = 0
            End If
            ' The stored colour code is split into red, green and blue through the ByRef arguments
            ' to colour the picker button.
            ColorCodeToRGB(m_currentStyle.Color, intRed, intGreen, intBlue)
            cmdColorPick.BackColor = System.Drawing.Color.FromArgb(intRed, intGreen, intBlue)
            chkUnderline.Checked = m_currentStyle.Underline
            chkStrikeout.Checked = m_currentStyle.Strikeout
        End If

        Dim objStyleSheet As SpecData2.StyleSheet
        objStyleSheet = m_objSpecification.StyleSheet
        If m_bInitialising Then

            'cash column controls
            numCashCol.Value = objStyleSheet.CashColumnCount
            sng = objStyleSheet.CashColumnWidth / TWIPS_TOCM
            ' An out-of-range width is clamped to the spinner minimum and written back to the
            ' style sheet in twips, so control and data stay consistent.
            If sng > CSng(numCCWidth.Maximum) Or sng < CSng(numCCWidth.Minimum) Then
                numCCWidth.Value = numCCWidth.Minimum
                objStyleSheet.CashColumnWidth = CInt(numCCWidth.Minimum * CDec(TWIPS_TOCM))
            Else
                numCCWidth.Value = CDec(sng)
            End If
            If numCashCol.Value <> 0 Then
                txtCol1.Text = objStyleSheet.CashColumnTitle1
                txtCol2.Text = objStyleSheet.CashColumnTitle2
                txtCol3.Text = objStyleSheet.CashColumnTitle3
                txtCol4.Text = objStyleSheet.CashColumnTitle4
            End If

            If numCashCol.Value > 0 Then
                lblCCVisible.Visible = False
            End If
        End If
        objStyleSheet = Nothing
        ' Same clamp-and-write-back rule for the indent, applied on every call rather than only
        ' during initialisation.
        sng = m_objSpecification.PageLayout.Indent / TWIPS_TOCM
        If sng > CSng(numIndent.Maximum) Or sng < CSng(numIndent.Minimum) Then
            numIndent.Value = numIndent.Minimum
            m_objSpecification.PageLayout.Indent = CInt(numIndent.Minimum * CDec(TWIPS_TOCM))
        Else
            numIndent.Value = CDec(sng)
        End If
    End Sub

    ''' <summary>
    ''' Outside initialisation, editing a cash column control switches the style combo to index 16,
    ''' unless it is already selected.
    ''' </summary>
    Private Sub SelectCashColumnStyle()
        If Not m_bInitialising AndAlso cboStyle.SelectedIndex <> 16 Then
            cboStyle.SelectedIndex = 16
        End If
    End Sub
    ''' <summary>
    ''' Reads the printer's margins and the report's print and paper widths through the title page
    ''' report, in centimetres, then fills the margin spinners. The paper width is reduced by 0.2 cm
    ''' before use. GetSpecMargins must follow these assignments because it compares against
    ''' m_sngPrintWidth and m_sngPaperWidth.
    ''' </summary>
    Private Sub SetPageLayoutControls()
        Try
            Dim rpt As arTitlePage = New arTitlePage(m_objSpecification, Nothing, Nothing)

            ' When no printer is installed, a fresh report is run and its document printed before
            ' the measurements are read.
            If Not rpt.IsPrintersInstalled Then
                rpt = New arTitlePage(m_objSpecification, Nothing, Nothing)
                rpt.Run()
                rpt.Document.Print()
            End If


            rpt = New arTitlePage(m_objSpecification, Nothing, Nothing)
            'get the printer margins
            m_sngPrinterLeftMargin = rpt.PrinterLeftMargin * INCHES_TOCM
            m_sngPrinterRightMargin = rpt.PrinterRightMargin * INCHES_TOCM
            m_sngPrinterTopMargin = rpt.PrinterTopMargin * INCHES_TOCM
            m_sngPrinterBottomMargin = rpt.PrinterBottomMargin * INCHES_TOCM

            m_sngPrintWidth = rpt.ReportPrintWidth * INCHES_TOCM
            m_sngPaperWidth = (rpt.ReportPaperWidth * INCHES_TOCM) - (0.2)

            GetSpecMargins()

            ' In production mode the specification margins just loaded are replaced by fixed
            ' centimetre values; they reach the specification only when UpdatePageLayouts runs.
            If IsProduction Then
                nudTopMargin.Value = 1.8D
                nudBottomMargin.Value = 1.8D
                nudLeftMargin.Value = 4.4D
                nudRightMargin.Value = 1.8D
            End If
        Catch ex As Exception
            Dim strMessage As String = "An error occurred while trying to read the Documents page layouts"
            MsgBox(strMessage, MsgBoxStyle.Exclamation, GetProductName())

            ' Besides the message box, the failure is written to the trace log with the exception
            ' message and method name.
            If Not ex Is Nothing Then
                WriteTraceMessage(MelreRix.modTraceLog.TraceLevel.Normal, "An error occurred while trying to read the Documents page layouts." & Chr(13) & Chr(10) & _
                                      "Error message: " & ex.Message & ".", _
                                      "BrabeRel.frmPrintOptions.SetPageLayoutControls()")
            End If
        End Try

    End Sub
    ''' <summary>
    ''' Shows the specification's margins in centimetres. Top and bottom are shown as stored. Left
    ''' and right are reduced when left + right + print width exceeds the usable paper width. For
    ''' example, paper 20.8, print 16, left 3 and right 2.5 sum to 21.5. Left becomes 20.8 - 18.5 =
    ''' 2.3 and right 20.8 - 19 = 1.8.
    ''' </summary>
    Private Sub GetSpecMargins()
        'convert to current measurement and display revised variables in textboxes
        nudTopMargin.Text = m_objSpecification.PageLayout.TopMargin / TWIPS_TOCM
        nudBottomMargin.Text = m_objSpecification.PageLayout.BottomMargin / TWIPS_TOCM

        'check left, right and paper width. if left margin + print width + right margin > paper width
        'then adjust to acceptable dimensions 
        Dim sngLeftMargin As Single = m_objSpecification.PageLayout.LeftMargin / TWIPS_TOCM
        Dim sngRightMargin As Single = m_objSpecification.PageLayout.RightMargin / TWIPS_TOCM
        ' Both adjustments use the original left and right values, so each side is shrunk by the
        ' whole overflow, not by half of it.
        If (sngLeftMargin + sngRightMargin + m_sngPrintWidth) > m_sngPaperWidth Then
            'adjust the left margin according to available space
            nudLeftMargin.Value = New Decimal(m_sngPaperWidth - (m_sngPrintWidth + sngRightMargin))
        Else
            nudLeftMargin.Value = CDec(sngLeftMargin)
        End If
        If (sngLeftMargin + sngRightMargin + m_sngPrintWidth) > m_sngPaperWidth Then
            'adjust the right margin according to available space
            nudRightMargin.Value = New Decimal(m_sngPaperWidth - (m_sngPrintWidth + sngLeftMargin))
        Else
            nudRightMargin.Value = CDec(sngRightMargin)
        End If
    End Sub


End Class
