' Builds the form's list of clsStyle entries from the open specification's stylesheet, then copies
' the stylesheet's print settings into the form's check boxes, radio buttons and text boxes.
' PopulateStyleCollection reads each style element in a fixed order. For each one it scales the
' stored font size down by 20, copies the font name and the bold, italic, colour, underline and
' strikeout values, and appends the entry to m_colStyles. A last entry of type All holds one font
' name when the earlier entries agree on it, or "-" when they differ. The method needs m_colStyles
' to exist and m_objSpecification to have a StyleSheet before it runs. Any exception while reading
' stops the remaining steps and shows a single warning instead.
Option Strict Off
Option Explicit On

Imports SpecData2
Imports MelreRix.frmStyleAll_StyleElements
Imports MelreRix
Imports MelreRix.modPublicValues
Partial Public Class frmPrintOptions
    Inherits System.Windows.Forms.Form

#Region "Variables for this form only"

#End Region

    '*****************************************************************
    'Long Name:	    Populate Style Collection
    'Short Name:    PopulateStyleCollection
    'Inputs:        None
    'Returns:       None
    'Date Created:	30 July 2002
    'Purpose:       Updates the collection of Styles
    'Amended:       None
    '*****************************************************************
    Private Sub PopulateStyleCollection()
        Dim objStyle As clsStyle
        Dim objLastFont As clsStyle
        Dim strFont As String
        Dim strLastFont As String

        'Check if collection has already been populated, if so then re-declare 
        'and re-populate collection
        If m_colStyles.Count > 0 Then
            ' A fresh collection replaces a filled one, so calling this again does not stack a
            ' second set of entries on top of the first; an empty collection is simply reused as
            ' it is.
            m_colStyles = New Collection
        End If
        ' Only the Count check above sits outside this block; every stylesheet read and control
        ' update below is covered by the Catch at the end.
        Try
            'Specification Title Style
            objStyle = New clsStyle
            With objStyle
                .Type = m_StyleElements.SpecificationTitle
                .Font = m_objSpecification.StyleSheet.SpecificationTitle.Font
                ' The stored size is divided by 20 and rounded to a whole number, so 240 gives 12.
                ' Math.Round sends a .5 midpoint to the even neighbour, so 250 (12.5) gives 12 and
                ' 270 (13.5) gives 14. Option Strict Off lets the Double result go into FontSize
                ' without an explicit conversion.
                .FontSize = Math.Round(m_objSpecification.StyleSheet.SpecificationTitle.FontSize / 20)
                .Bold = m_objSpecification.StyleSheet.SpecificationTitle.Bold
                .Italic = m_objSpecification.StyleSheet.SpecificationTitle.Italic
                .Color = m_objSpecification.StyleSheet.SpecificationTitle.Color
                .Underline = m_objSpecification.StyleSheet.SpecificationTitle.Underline
                .Strikeout = m_objSpecification.StyleSheet.SpecificationTitle.Strikeout
            End With
            m_colStyles.Add(objStyle)
            
            'Specification Date Style
            objStyle = New clsStyle
            With objStyle
                .Type = m_StyleElements.SpecificationDate
                ' The SpecificationDate entry takes its values from the stylesheet's ProjectDate
                ' element, not from an element of the same name.
                .Font = m_objSpecification.StyleSheet.ProjectDate.Font
                .FontSize = Math.Round(m_objSpecification.StyleSheet.ProjectDate.FontSize / 20)
                .Bold = m_objSpecification.StyleSheet.ProjectDate.Bold
                .Italic = m_objSpecification.StyleSheet.ProjectDate.Italic
                .Color = m_objSpecification.StyleSheet.ProjectDate.Color
                .Underline = m_objSpecification.StyleSheet.ProjectDate.Underline
                .Strikeout = m_objSpecification.StyleSheet.ProjectDate.Strikeout
            End With
            m_colStyles.Add(objStyle)
            
            'Table Of Contents Title
            objStyle = New clsStyle
            With objStyle
                .Type = m_StyleElements.ContentsTitle
                .Font = m_objSpecification.StyleSheet.TOCtitleStyle.Font
                .FontSize = Math.Round(m_objSpecification.StyleSheet.TOCtitleStyle.FontSize / 20)
                .Bold = m_objSpecification.StyleSheet.TOCtitleStyle.Bold
                .Italic = m_objSpecification.StyleSheet.TOCtitleStyle.Italic
                .Color = m_objSpecification.StyleSheet.TOCtitleStyle.Color
                .Underline = m_objSpecification.StyleSheet.TOCtitleStyle.Underline
                .Strikeout = m_objSpecification.StyleSheet.TOCtitleStyle.Strikeout
            End With
            m_colStyles.Add(objStyle)
            
            'Table of Contents Title Bar
            objStyle = New clsStyle
            With objStyle
                .Type = m_StyleElements.ContentsTitleBar
                .Font = m_objSpecification.StyleSheet.TOCtitleBarStyle.Font
                .FontSize = Math.Round(m_objSpecification.StyleSheet.TOCtitleBarStyle.FontSize / 20)
                .Bold = m_objSpecification.StyleSheet.TOCtitleBarStyle.Bold
                .Italic = m_objSpecification.StyleSheet.TOCtitleBarStyle.Italic
                .Color = m_objSpecification.StyleSheet.TOCtitleBarStyle.Color
                .Underline = m_objSpecification.StyleSheet.TOCtitleBarStyle.Underline
                .Strikeout = m_objSpecification.StyleSheet.TOCtitleBarStyle.Strikeout
            End With
            m_colStyles.Add(objStyle)
            
            'Table of Contents Group Style
            objStyle = New clsStyle
            With objStyle
                .Type = m_StyleElements.ContentsGroup
                .Font = m_objSpecification.StyleSheet.TOCgroupStyle.Font
                .FontSize = Math.Round(m_objSpecification.StyleSheet.TOCgroupStyle.FontSize / 20)
                .Bold = m_objSpecification.StyleSheet.TOCgroupStyle.Bold
                .Italic = m_objSpecification.StyleSheet.TOCgroupStyle.Italic
                .Color = m_objSpecification.StyleSheet.TOCgroupStyle.Color
                .Underline = m_objSpecification.StyleSheet.TOCgroupStyle.Underline
                .Strikeout = m_objSpecification.StyleSheet.TOCgroupStyle.Strikeout
            End With
            m_colStyles.Add(objStyle)
            
            'Table of Contents  Worksection Style
            objStyle = New clsStyle
            With objStyle
                .Type = m_StyleElements.ContentsWorksection
                .Font = m_objSpecification.StyleSheet.TOCworksectionStyle.Font
                .FontSize = Math.Round(m_objSpecification.StyleSheet.TOCworksectionStyle.FontSize / 20)
                .Bold = m_objSpecification.StyleSheet.TOCworksectionStyle.Bold
                .Italic = m_objSpecification.StyleSheet.TOCworksectionStyle.Italic
                .Color = m_objSpecification.StyleSheet.TOCworksectionStyle.Color
                .Underline = m_objSpecification.StyleSheet.TOCworksectionStyle.Underline
                .Strikeout = m_objSpecification.StyleSheet.TOCworksectionStyle.Strikeout
            End With
            m_colStyles.Add(objStyle)
            
            'Group Code  Style
            objStyle = New clsStyle
            With objStyle
                .Type = m_StyleElements.GroupId
                .Font = m_objSpecification.StyleSheet.GroupCode.Font
                .FontSize = Math.Round(m_objSpecification.StyleSheet.GroupCode.FontSize / 20)
                .Bold = m_objSpecification.StyleSheet.GroupCode.Bold
                .Italic = m_objSpecification.StyleSheet.GroupCode.Italic
                .Color = m_objSpecification.StyleSheet.GroupCode.Color
                .Underline = m_objSpecification.StyleSheet.GroupCode.Underline
                .Strikeout = m_objSpecification.StyleSheet.GroupCode.Strikeout
            End With
            m_colStyles.Add(objStyle)
            
            'Group Title  Style
            objStyle = New clsStyle
            With objStyle
                .Type = m_StyleElements.GroupTitle
                .Font = m_objSpecification.StyleSheet.GroupTitle.Font
                .FontSize = Math.Round(m_objSpecification.StyleSheet.GroupTitle.FontSize / 20)
                .Bold = m_objSpecification.StyleSheet.GroupTitle.Bold
                .Italic = m_objSpecification.StyleSheet.GroupTitle.Italic
                .Color = m_objSpecification.StyleSheet.GroupTitle.Color
                .Underline = m_objSpecification.StyleSheet.GroupTitle.Underline
                .Strikeout = m_objSpecification.StyleSheet.GroupTitle.Strikeout
            End With
            m_colStyles.Add(objStyle)
            
            'Worksection Title  Style
            objStyle = New clsStyle
            With objStyle
                .Type = m_StyleElements.WorksectionTitle
                .Font = m_objSpecification.StyleSheet.WorksectionTitle.Font
                .FontSize = Math.Round(m_objSpecification.StyleSheet.WorksectionTitle.FontSize / 20)
                .Bold = m_objSpecification.StyleSheet.WorksectionTitle.Bold
                .Italic = m_objSpecification.StyleSheet.WorksectionTitle.Italic
                .Color = m_objSpecification.StyleSheet.WorksectionTitle.Color
                .Underline = m_objSpecification.StyleSheet.WorksectionTitle.Underline
                .Strikeout = m_objSpecification.StyleSheet.WorksectionTitle.Strikeout
            End With
            m_colStyles.Add(objStyle)
            
            'Worksection special Control Clause Style
            objStyle = New clsStyle
            With objStyle
                ' Despite the control clause label above, this entry is typed SectionRevision and
                ' read from SectionRevisionStyle, so a lookup by type finds it under
                ' SectionRevision.
                .Type = m_StyleElements.SectionRevision
                .Font = m_objSpecification.StyleSheet.SectionRevisionStyle.Font
                .FontSize = Math.Round(m_objSpecification.StyleSheet.SectionRevisionStyle.FontSize / 20)
                .Bold = m_objSpecification.StyleSheet.SectionRevisionStyle.Bold
                .Italic = m_objSpecification.StyleSheet.SectionRevisionStyle.Italic
                .Color = m_objSpecification.StyleSheet.SectionRevisionStyle.Color
                .Underline = m_objSpecification.StyleSheet.SectionRevisionStyle.Underline
                .Strikeout = m_objSpecification.StyleSheet.SectionRevisionStyle.Strikeout
            End With
            m_colStyles.Add(objStyle)
            
            'Worksection Heading  Style
            objStyle = New clsStyle
            With objStyle
                .Type = m_StyleElements.WorksectionHeading
                .Font = m_objSpecification.StyleSheet.WorksectionHeading.Font
                .FontSize = Math.Round(m_objSpecification.StyleSheet.WorksectionHeading.FontSize / 20)
                .Bold = m_objSpecification.StyleSheet.WorksectionHeading.Bold
                .Italic = m_objSpecification.StyleSheet.WorksectionHeading.Italic
                .Color = m_objSpecification.StyleSheet.WorksectionHeading.Color
                .Underline = m_objSpecification.StyleSheet.WorksectionHeading.Underline
                .Strikeout = m_objSpecification.StyleSheet.WorksectionHeading.Strikeout
            End With
            m_colStyles.Add(objStyle)
            
            'Clause Number  Style
            objStyle = New clsStyle
            With objStyle
                .Type = m_StyleElements.ClauseNumber
                .Font = m_objSpecification.StyleSheet.ClauseNumber.Font
                ' From here on, the size goes through ToString and CInt before the division. A
                ' value that cannot be parsed as a number throws and ends in the Catch, and this
                ' entry and all later entries are then missing from the collection. CInt also
                ' rounds a midpoint to even, so 250 still gives 12 and 270 gives 14.
                .FontSize = CInt(CInt(m_objSpecification.StyleSheet.ClauseNumber.FontSize.ToString) / 20)
                .Bold = m_objSpecification.StyleSheet.ClauseNumber.Bold
                .Italic = m_objSpecification.StyleSheet.ClauseNumber.Italic
                .Color = m_objSpecification.StyleSheet.ClauseNumber.Color
                .Underline = m_objSpecification.StyleSheet.ClauseNumber.Underline
                .Strikeout = m_objSpecification.StyleSheet.ClauseNumber.Strikeout
            End With
            m_colStyles.Add(objStyle)
            
            'Clause Title  Style
            objStyle = New clsStyle
            With objStyle
                .Type = m_StyleElements.ClauseTitle
                .Font = m_objSpecification.StyleSheet.ClauseTitle.Font
                .FontSize = CInt(CInt(m_objSpecification.StyleSheet.ClauseTitle.FontSize.ToString) / 20)
                .Bold = m_objSpecification.StyleSheet.ClauseTitle.Bold
                .Italic = m_objSpecification.StyleSheet.ClauseTitle.Italic
                .Color = m_objSpecification.StyleSheet.ClauseTitle.Color
                .Underline = m_objSpecification.StyleSheet.ClauseTitle.Underline
                .Strikeout = m_objSpecification.StyleSheet.ClauseTitle.Strikeout
            End With
            m_colStyles.Add(objStyle)
            
            'Clause Body  Style
            objStyle = New clsStyle
            With objStyle
                .Type = m_StyleElements.ClauseBody
                .Font = m_objSpecification.StyleSheet.ClauseBody.Font
                .FontSize = CInt(CInt(m_objSpecification.StyleSheet.ClauseBody.FontSize.ToString) / 20)
                .Bold = m_objSpecification.StyleSheet.ClauseBody.Bold
                .Italic = m_objSpecification.StyleSheet.ClauseBody.Italic
                .Color = m_objSpecification.StyleSheet.ClauseBody.Color
                .Underline = m_objSpecification.StyleSheet.ClauseBody.Underline
                .Strikeout = m_objSpecification.StyleSheet.ClauseBody.Strikeout
            End With
            m_colStyles.Add(objStyle)
            
            'Insert Text  Style
            objStyle = New clsStyle
            With objStyle
                .Type = m_StyleElements.ClauseInsert
                .Font = m_objSpecification.StyleSheet.ClauseInsert.Font
                .FontSize = CInt(CInt(m_objSpecification.StyleSheet.ClauseInsert.FontSize.ToString) / 20)
                .Bold = m_objSpecification.StyleSheet.ClauseInsert.Bold
                .Italic = m_objSpecification.StyleSheet.ClauseInsert.Italic
                .Color = m_objSpecification.StyleSheet.ClauseInsert.Color
                .Underline = m_objSpecification.StyleSheet.ClauseInsert.Underline
                .Strikeout = m_objSpecification.StyleSheet.ClauseInsert.Strikeout
            End With
            m_colStyles.Add(objStyle)
            
            'Clause Revision text Style
            objStyle = New clsStyle
            With objStyle
                ' The ClauseRevision entry is filled from ClauseRevisionStyle, which is a separate
                ' element from the SectionRevisionStyle used for the worksection entry earlier.
                .Type = m_StyleElements.ClauseRevision
                .Font = m_objSpecification.StyleSheet.ClauseRevisionStyle.Font
                .FontSize = CInt(CInt(m_objSpecification.StyleSheet.ClauseRevisionStyle.FontSize.ToString) / 20)
                .Bold = m_objSpecification.StyleSheet.ClauseRevisionStyle.Bold
                .Italic = m_objSpecification.StyleSheet.ClauseRevisionStyle.Italic
                .Color = m_objSpecification.StyleSheet.ClauseRevisionStyle.Color
                .Underline = m_objSpecification.StyleSheet.ClauseRevisionStyle.Underline
                .Strikeout = m_objSpecification.StyleSheet.ClauseRevisionStyle.Strikeout
            End With
            m_colStyles.Add(objStyle)

            'Cash Column
            objStyle = New clsStyle
            With objStyle
                .Type = m_StyleElements.CashColumn
                .Font = m_objSpecification.StyleSheet.CashColumnStyle.Font
                .FontSize = CInt(CInt(m_objSpecification.StyleSheet.CashColumnStyle.FontSize.ToString) / 20)
                .Bold = m_objSpecification.StyleSheet.CashColumnStyle.Bold
                .Italic = m_objSpecification.StyleSheet.CashColumnStyle.Italic
                .Color = m_objSpecification.StyleSheet.CashColumnStyle.Color
                .Underline = m_objSpecification.StyleSheet.CashColumnStyle.Underline
                .Strikeout = m_objSpecification.StyleSheet.CashColumnStyle.Strikeout
            End With
            m_colStyles.Add(objStyle)

            'Financial Summary
            objStyle = New clsStyle
            With objStyle
                ' The FinancialSummary entry is filled from the stylesheet's TenderSummaryStyle
                ' element.
                .Type = m_StyleElements.FinancialSummary
                .Font = m_objSpecification.StyleSheet.TenderSummaryStyle.Font
                .FontSize = CInt(CInt(m_objSpecification.StyleSheet.TenderSummaryStyle.FontSize.ToString) / 20)
                .Bold = m_objSpecification.StyleSheet.TenderSummaryStyle.Bold
                .Italic = m_objSpecification.StyleSheet.TenderSummaryStyle.Italic
                .Color = m_objSpecification.StyleSheet.TenderSummaryStyle.Color
                .Underline = m_objSpecification.StyleSheet.TenderSummaryStyle.Underline
                .Strikeout = m_objSpecification.StyleSheet.TenderSummaryStyle.Strikeout
            End With
            m_colStyles.Add(objStyle)


            ' The All entry is built only after the eighteen element entries have been added, so
            ' the font scan below covers exactly those entries and never compares against itself.
            objStyle = New clsStyle
            With objStyle
                ' Only Type and Font are set on this entry; its size and flags keep whatever a new
                ' clsStyle starts with.
                .Type = m_StyleElements.All

                objLastFont = Nothing
                strFont = ""
                strLastFont = ""
                ' objLastFont is reused as the loop variable, and strLastFont carries the previous
                ' entry's font from one pass to the next.
                For Each objLastFont In m_colStyles
                    strFont = objLastFont.Font
                    ' A font of Nothing skips the comparison for its own entry and also for the
                    ' entry after it, because strLastFont then holds Nothing. So Arial, Nothing,
                    ' Times does not produce "-" at Times.
                    If Not strLastFont Is Nothing And Not strFont Is Nothing Then
                        ' An empty previous font skips the comparison. A blank font on the first
                        ' entry therefore never counts as a difference, but a blank after a named
                        ' font does, because "" differs from that name.
                        If strLastFont <> "" Then
                            If strLastFont <> strFont Then
                                ' The first mismatch settles the result. For example, with Arial,
                                ' Arial, Times the third pass compares Arial with Times, sets "-"
                                ' and leaves the loop at once.
                                strFont = "-"
                                Exit For
                            End If
                        End If
                    End If
                    ' Updated only when no mismatch was found, so strLastFont is always the font
                    ' of the entry just checked.
                    strLastFont = objLastFont.Font
                Next objLastFont

                ' If the loop runs to the end, strFont holds the last entry's font, which is the
                ' shared font when all the compared entries agree.
                .Font = strFont

            End With
            ' Added last, after the scan, so the All entry sits at the end of the collection
            ' behind the eighteen element entries.
            m_colStyles.Add(objStyle)

            'Display current information
            With m_objSpecification.StyleSheet
                ' The three cover options come from two flags: automatic follows ShowCover, custom
                ' follows ShowCoverCustom, and no cover is chosen only when both flags are false.
                radAutomaticTitle.Checked = .ShowCover
                radCustomTitle.Checked = .ShowCoverCustom
                radNoCover.Checked = (Not (.ShowCover Or .ShowCoverCustom))
                txtCustomCoverPath.Text = .CoverSheetPath

                chkContents.Checked = .ShowTableOfContent

                chkShowHeaderOnSeperatorPg.Checked = .ShowHeaderFooterOnSeparatorPage

                chkShowHeaderOnTOC.Checked = .ShowHeaderFooterOnTOC


                chkShowHeaderOnTitlePg.Checked = .ShowHeaderFooterOnTitlePage

                ' When HasGroupSeperator is set, both separator boxes are ticked whatever the
                ' individual separator-page flags say; otherwise each box follows its own flag.
                If .HasGroupSeperator Then
                    chkSectionSeperator.Checked = True
                    chkGroupSeperator.Checked = True
                Else
                    chkSectionSeperator.Checked = .ShowSectionSeparatorPage
                    chkGroupSeperator.Checked = .ShowGroupSeparatorPage
                End If

                chkWSNewPage.Checked = .IsStartWSNewPage
                chkShowWarning.Checked = .ShowIncompleteWarning

                ' The header and footer separator line settings go into form fields rather than
                ' onto controls, so other code in the form reads them from these fields.
                m_boolHeaderSeperatorLine = .ShowHeaderSeparatorLine
                m_boolFooterSeperatorLine = .ShowFooterSeparatorLine
            End With

            ' PrintPartial is called as a method here, unlike the property reads around it; only
            ' radPrintPartial is set, and no partner radio button is touched.
            If m_objSpecification.StyleSheet.PrintPartial() Then
                radPrintPartial.Checked = True
            Else
                radPrintPartial.Checked = False
            End If

            ' Both radio buttons are set explicitly in each branch, so exactly one of
            ' run-in-groups or run-all appears checked after loading.
            If m_objSpecification.StyleSheet.DivideIntoGroups Then
                radRunGroups.Checked = True
                radRunAll.Checked = False
            Else
                radRunGroups.Checked = False
                radRunAll.Checked = True
            End If

            ' The continuous start page goes to the run-all box and the worksection start page to
            ' the run-groups box. Option Strict Off lets a non-string value be turned into text
            ' without an explicit conversion.
            txtRunAll.Text = m_objSpecification.StyleSheet.StartPageCont
            txtRunGroups.Text = m_objSpecification.StyleSheet.StartPageWS

            'continue to read stylesheet for questionnaire
            With m_objSpecification.StyleSheet
                ' These questionnaire settings are read last, so an exception earlier in the block
                ' leaves these controls as they were.
                chkDocSubtitle.Checked = .ShowDocumentSubtitle
                txtDocSubtitle.Text = .DocumentSubtitle
                chkRevisionDetails.Checked = .ShowRevisionDetails
                chkRevisionHistory.Checked = .ShowRevisionHistory
                chkClauseAmendments.Checked = .ShowClauseAmendments
                ' The clause revision details box reflects HighlightRevisedClauses rather than
                ' ShowRevisionDetails, which drives the separate revision details box above.
                chkClauseRevisionDetails.Checked = .HighlightRevisedClauses
            End With
        Catch ex As Exception
            ' Whatever failed, the user sees the same fixed text and the exception details are not
            ' shown. Controls already set keep their new values, and m_colStyles keeps the entries
            ' added before the failure.
            Dim strError As String

            strError = "An error occurred while trying to read the Documents stylesheet"
            ' The message box is titled with the product name returned for PRODUCT_QUAVOVEX and
            ' uses the exclamation icon; the method then returns normally, so the caller is not
            ' told the load failed.
            MsgBox(strError, vbExclamation, GetProductName(ProductType.PRODUCT_QUAVOVEX))
        End Try
    End Sub

End Class
