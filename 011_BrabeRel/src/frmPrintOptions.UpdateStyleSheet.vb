' Copies the print options chosen on this form into the specification's stylesheet and page
' layout. It works through a fixed mapping from entries of m_colStyles to named stylesheet
' elements, then applies cash column settings, indent, cover and contents options, separator
' rules, partial printing, start page numbering, subtitle, revision options and tender summary
' XML, in that order. Everything runs in one Try block, so a failure part way through leaves the
' earlier assignments in place and skips the rest. The user then sees only a generic message.
#Region " Imports "
Imports SpecData2
Imports BrabeRel.clsPublicProcedures
Imports MelreRix.modPublicValues
Imports System.Xml
Imports System.Security.Permissions
#End Region

Partial Public Class frmPrintOptions
    Inherits System.Windows.Forms.Form

#Region " Procedures "


    ''' <summary>
    ''' Updates the Stylesheet fonts to those contained within the styles collection.
    ''' dispite the style font being default this will allow the user to effect the
    ''' change to all those stylesheet elements simply by editing the default styles.
    ''' </summary>
    Private Sub UpdateStyleSheet()
        'update style sheet based on default values
        Dim objStyle As clsStyle
        ' Every assignment below sits inside this single Try, so an out-of-range style index or a
        ' bad number conversion stops the update at that point rather than skipping just the
        ' failing setting.
        Try

            ' Each block reads one entry of m_colStyles by a fixed index and copies the same seven
            ' attributes onto one stylesheet element, so adding or reordering entries in
            ' m_colStyles changes which element receives which style.
            objStyle = m_colStyles(1)
            With objStyle
                m_objSpecification.StyleSheet.SpecificationTitle.Font = .Font

                ' FontSize is scaled by 20 on every element, so a style FontSize of 12 is stored
                ' as 240 and 10.5 as 210; any code reading these values back must divide by 20.
                m_objSpecification.StyleSheet.SpecificationTitle.FontSize = .FontSize * 20
                m_objSpecification.StyleSheet.SpecificationTitle.Bold = .Bold
                m_objSpecification.StyleSheet.SpecificationTitle.Italic = .Italic
                m_objSpecification.StyleSheet.SpecificationTitle.Color = .Color
                m_objSpecification.StyleSheet.SpecificationTitle.Underline = .Underline
                m_objSpecification.StyleSheet.SpecificationTitle.Strikeout = .Strikeout
            End With

            ' Index 2 feeds ProjectDate; the mapping follows index order for entries 1 to 8 only.
            objStyle = m_colStyles(2)
            With objStyle
                m_objSpecification.StyleSheet.ProjectDate.Font = .Font

                m_objSpecification.StyleSheet.ProjectDate.FontSize = .FontSize * 20
                m_objSpecification.StyleSheet.ProjectDate.Bold = .Bold
                m_objSpecification.StyleSheet.ProjectDate.Italic = .Italic
                m_objSpecification.StyleSheet.ProjectDate.Color = .Color
                m_objSpecification.StyleSheet.ProjectDate.Underline = .Underline
                m_objSpecification.StyleSheet.ProjectDate.Strikeout = .Strikeout
            End With

            objStyle = m_colStyles(3)
            With objStyle
                m_objSpecification.StyleSheet.TOCtitleStyle.Font = .Font

                m_objSpecification.StyleSheet.TOCtitleStyle.FontSize = .FontSize * 20
                m_objSpecification.StyleSheet.TOCtitleStyle.Bold = .Bold
                m_objSpecification.StyleSheet.TOCtitleStyle.Italic = .Italic
                m_objSpecification.StyleSheet.TOCtitleStyle.Color = .Color
                m_objSpecification.StyleSheet.TOCtitleStyle.Underline = .Underline
                m_objSpecification.StyleSheet.TOCtitleStyle.Strikeout = .Strikeout
            End With

            objStyle = m_colStyles(4)
            With objStyle
                m_objSpecification.StyleSheet.TOCtitleBarStyle.Font = .Font

                m_objSpecification.StyleSheet.TOCtitleBarStyle.FontSize = .FontSize * 20
                m_objSpecification.StyleSheet.TOCtitleBarStyle.Bold = .Bold
                m_objSpecification.StyleSheet.TOCtitleBarStyle.Italic = .Italic
                m_objSpecification.StyleSheet.TOCtitleBarStyle.Color = .Color
                m_objSpecification.StyleSheet.TOCtitleBarStyle.Underline = .Underline
                m_objSpecification.StyleSheet.TOCtitleBarStyle.Strikeout = .Strikeout
            End With

            objStyle = m_colStyles(5)
            With objStyle
                m_objSpecification.StyleSheet.TOCgroupStyle.Font = .Font

                m_objSpecification.StyleSheet.TOCgroupStyle.FontSize = .FontSize * 20
                m_objSpecification.StyleSheet.TOCgroupStyle.Bold = .Bold
                m_objSpecification.StyleSheet.TOCgroupStyle.Italic = .Italic
                m_objSpecification.StyleSheet.TOCgroupStyle.Color = .Color
                m_objSpecification.StyleSheet.TOCgroupStyle.Underline = .Underline
                m_objSpecification.StyleSheet.TOCgroupStyle.Strikeout = .Strikeout
            End With

            objStyle = m_colStyles(6)
            With objStyle
                m_objSpecification.StyleSheet.TOCworksectionStyle.Font = .Font

                m_objSpecification.StyleSheet.TOCworksectionStyle.FontSize = .FontSize * 20
                m_objSpecification.StyleSheet.TOCworksectionStyle.Bold = .Bold
                m_objSpecification.StyleSheet.TOCworksectionStyle.Italic = .Italic
                m_objSpecification.StyleSheet.TOCworksectionStyle.Color = .Color
                m_objSpecification.StyleSheet.TOCworksectionStyle.Underline = .Underline
                m_objSpecification.StyleSheet.TOCworksectionStyle.Strikeout = .Strikeout
            End With

            objStyle = m_colStyles(7)
            With objStyle
                m_objSpecification.StyleSheet.GroupCode.Font = .Font

                m_objSpecification.StyleSheet.GroupCode.FontSize = .FontSize * 20
                m_objSpecification.StyleSheet.GroupCode.Bold = .Bold
                m_objSpecification.StyleSheet.GroupCode.Italic = .Italic
                m_objSpecification.StyleSheet.GroupCode.Color = .Color
                m_objSpecification.StyleSheet.GroupCode.Underline = .Underline
                m_objSpecification.StyleSheet.GroupCode.Strikeout = .Strikeout
            End With

            objStyle = m_colStyles(8)
            With objStyle
                m_objSpecification.StyleSheet.GroupTitle.Font = .Font

                m_objSpecification.StyleSheet.GroupTitle.FontSize = .FontSize * 20
                m_objSpecification.StyleSheet.GroupTitle.Bold = .Bold
                m_objSpecification.StyleSheet.GroupTitle.Italic = .Italic
                m_objSpecification.StyleSheet.GroupTitle.Color = .Color
                m_objSpecification.StyleSheet.GroupTitle.Underline = .Underline
                m_objSpecification.StyleSheet.GroupTitle.Strikeout = .Strikeout
            End With

            ' Index 10, not 9, goes to SectionRevisionStyle, and index 9 is handled in the next
            ' block, so the numeric order of m_colStyles does not match the order of the
            ' stylesheet elements here.
            objStyle = m_colStyles(10)
            With objStyle
                m_objSpecification.StyleSheet.SectionRevisionStyle.Font = .Font

                m_objSpecification.StyleSheet.SectionRevisionStyle.FontSize = .FontSize * 20
                m_objSpecification.StyleSheet.SectionRevisionStyle.Bold = .Bold
                m_objSpecification.StyleSheet.SectionRevisionStyle.Italic = .Italic
                m_objSpecification.StyleSheet.SectionRevisionStyle.Color = .Color
                m_objSpecification.StyleSheet.SectionRevisionStyle.Underline = .Underline
                m_objSpecification.StyleSheet.SectionRevisionStyle.Strikeout = .Strikeout
            End With

            ' Index 9 maps to WorksectionTitle; keep this pairing if the blocks are rearranged,
            ' since the index is what selects the style.
            objStyle = m_colStyles(9)
            With objStyle
                m_objSpecification.StyleSheet.WorksectionTitle.Font = .Font

                m_objSpecification.StyleSheet.WorksectionTitle.FontSize = .FontSize * 20
                m_objSpecification.StyleSheet.WorksectionTitle.Bold = .Bold
                m_objSpecification.StyleSheet.WorksectionTitle.Italic = .Italic
                m_objSpecification.StyleSheet.WorksectionTitle.Color = .Color
                m_objSpecification.StyleSheet.WorksectionTitle.Underline = .Underline
                m_objSpecification.StyleSheet.WorksectionTitle.Strikeout = .Strikeout
            End With

            ' From index 11 onward the mapping is sequential again, ending at index 18.
            objStyle = m_colStyles(11)
            With objStyle
                m_objSpecification.StyleSheet.WorksectionHeading.Font = .Font

                m_objSpecification.StyleSheet.WorksectionHeading.FontSize = .FontSize * 20
                m_objSpecification.StyleSheet.WorksectionHeading.Bold = .Bold
                m_objSpecification.StyleSheet.WorksectionHeading.Italic = .Italic
                m_objSpecification.StyleSheet.WorksectionHeading.Color = .Color
                m_objSpecification.StyleSheet.WorksectionHeading.Underline = .Underline
                m_objSpecification.StyleSheet.WorksectionHeading.Strikeout = .Strikeout
            End With

            objStyle = m_colStyles(12)
            With objStyle
                m_objSpecification.StyleSheet.ClauseNumber.Font = .Font

                m_objSpecification.StyleSheet.ClauseNumber.FontSize = .FontSize * 20
                m_objSpecification.StyleSheet.ClauseNumber.Bold = .Bold
                m_objSpecification.StyleSheet.ClauseNumber.Italic = .Italic
                m_objSpecification.StyleSheet.ClauseNumber.Color = .Color
                m_objSpecification.StyleSheet.ClauseNumber.Underline = .Underline
                m_objSpecification.StyleSheet.ClauseNumber.Strikeout = .Strikeout
            End With

            objStyle = m_colStyles(13)
            With objStyle
                m_objSpecification.StyleSheet.ClauseTitle.Font = .Font

                m_objSpecification.StyleSheet.ClauseTitle.FontSize = .FontSize * 20
                m_objSpecification.StyleSheet.ClauseTitle.Bold = .Bold
                m_objSpecification.StyleSheet.ClauseTitle.Italic = .Italic
                m_objSpecification.StyleSheet.ClauseTitle.Color = .Color
                m_objSpecification.StyleSheet.ClauseTitle.Underline = .Underline
                m_objSpecification.StyleSheet.ClauseTitle.Strikeout = .Strikeout
            End With

            objStyle = m_colStyles(14)
            With objStyle
                m_objSpecification.StyleSheet.ClauseBody.Font = .Font

                m_objSpecification.StyleSheet.ClauseBody.FontSize = .FontSize * 20
                m_objSpecification.StyleSheet.ClauseBody.Bold = .Bold
                m_objSpecification.StyleSheet.ClauseBody.Italic = .Italic
                m_objSpecification.StyleSheet.ClauseBody.Color = .Color
                m_objSpecification.StyleSheet.ClauseBody.Underline = .Underline
                m_objSpecification.StyleSheet.ClauseBody.Strikeout = .Strikeout
            End With

            ' ------------------------------------------------
            ' ClauseInsert
            ' ------------------------------------------------
            objStyle = m_colStyles(15)
            ' ClauseInsert takes index 15 and follows the same seven-attribute copy as the other
            ' elements.
            With objStyle
                m_objSpecification.StyleSheet.ClauseInsert.Font = .Font

                m_objSpecification.StyleSheet.ClauseInsert.FontSize = .FontSize * 20
                m_objSpecification.StyleSheet.ClauseInsert.Bold = .Bold
                m_objSpecification.StyleSheet.ClauseInsert.Italic = .Italic
                m_objSpecification.StyleSheet.ClauseInsert.Color = .Color
                m_objSpecification.StyleSheet.ClauseInsert.Underline = .Underline
                m_objSpecification.StyleSheet.ClauseInsert.Strikeout = .Strikeout
            End With

            objStyle = m_colStyles(16)
            With objStyle
                m_objSpecification.StyleSheet.ClauseRevisionStyle.Font = .Font

                m_objSpecification.StyleSheet.ClauseRevisionStyle.FontSize = .FontSize * 20
                m_objSpecification.StyleSheet.ClauseRevisionStyle.Bold = .Bold
                m_objSpecification.StyleSheet.ClauseRevisionStyle.Italic = .Italic
                m_objSpecification.StyleSheet.ClauseRevisionStyle.Color = .Color
                m_objSpecification.StyleSheet.ClauseRevisionStyle.Underline = .Underline
                m_objSpecification.StyleSheet.ClauseRevisionStyle.Strikeout = .Strikeout
            End With

            ' CashColumnStyle gets its font attributes here from index 17, while its count, width
            ' and titles come from separate controls a few lines further down.
            objStyle = m_colStyles(17)
            With objStyle
                m_objSpecification.StyleSheet.CashColumnStyle.Font = .Font

                m_objSpecification.StyleSheet.CashColumnStyle.FontSize = .FontSize * 20
                m_objSpecification.StyleSheet.CashColumnStyle.Bold = .Bold
                m_objSpecification.StyleSheet.CashColumnStyle.Italic = .Italic
                m_objSpecification.StyleSheet.CashColumnStyle.Color = .Color
                m_objSpecification.StyleSheet.CashColumnStyle.Underline = .Underline
                m_objSpecification.StyleSheet.CashColumnStyle.Strikeout = .Strikeout
            End With

            ' Index 18 is the last entry read from m_colStyles; any further entries in the
            ' collection are not applied by this method.
            objStyle = m_colStyles(18)
            With objStyle
                m_objSpecification.StyleSheet.TenderSummaryStyle.Font = .Font

                m_objSpecification.StyleSheet.TenderSummaryStyle.FontSize = .FontSize * 20
                m_objSpecification.StyleSheet.TenderSummaryStyle.Bold = .Bold
                m_objSpecification.StyleSheet.TenderSummaryStyle.Italic = .Italic
                m_objSpecification.StyleSheet.TenderSummaryStyle.Color = .Color
                m_objSpecification.StyleSheet.TenderSummaryStyle.Underline = .Underline
                m_objSpecification.StyleSheet.TenderSummaryStyle.Strikeout = .Strikeout
            End With

            ' Cash column settings come straight from the form controls, independent of the style
            ' entries above.
            With m_objSpecification.StyleSheet
                .CashColumnCount = numCashCol.Value
                ' The width entered on the form is multiplied by TWIPS_TOCM before storing, so the
                ' stylesheet holds the converted value rather than the number shown in the
                ' control.
                .CashColumnWidth = numCCWidth.Value * TWIPS_TOCM
                .CashColumnTitle1 = txtCol1.Text
                .CashColumnTitle2 = txtCol2.Text
                .CashColumnTitle3 = txtCol3.Text
                .CashColumnTitle4 = txtCol4.Text
            End With

            ' The indent is written to PageLayout rather than StyleSheet, using the same
            ' TWIPS_TOCM scaling as the cash column width.
            m_objSpecification.PageLayout.Indent = numIndent.Value * TWIPS_TOCM

            With m_objSpecification.StyleSheet
                ' ShowCover and ShowCoverCustom are taken from two separate radio buttons and
                ' stored as independent flags.
                .ShowCover = radAutomaticTitle.Checked
                .ShowCoverCustom = radCustomTitle.Checked
                ' The custom cover path is stored whatever cover option is selected, so an old
                ' path can remain even when the automatic title is chosen.
                .CoverSheetPath = txtCustomCoverPath.Text
                .ShowTableOfContent = chkContents.Checked
                .ShowHeaderFooterOnSeparatorPage = chkShowHeaderOnSeperatorPg.Checked
                .ShowHeaderFooterOnTOC = chkShowHeaderOnTOC.Checked
                .ShowHeaderFooterOnTitlePage = chkShowHeaderOnTitlePg.Checked
                .ShowSectionSeparatorPage = chkSectionSeperator.Checked
                .ShowGroupSeparatorPage = chkGroupSeperator.Checked
                ' Because = binds tighter than And, this reads as SectionChecked And (GroupChecked
                ' = True); HasGroupSeperator is True only when both separator boxes are ticked.
                ' For example, section ticked and group unticked gives False.
                If chkSectionSeperator.Checked And chkGroupSeperator.Checked = True Then
                    .HasGroupSeperator = True
                Else
                    .HasGroupSeperator = False
                End If
                ' The checkbox value is assigned first so that the rule on the next lines can
                ' override it; swapping the order would let the checkbox undo the forced value.
                .IsStartWSNewPage = chkWSNewPage.Checked
                ' If either separator page is enabled, each worksection is forced to start on a
                ' new page regardless of chkWSNewPage. For example, group separator on and the
                ' checkbox off still yields IsStartWSNewPage = True.
                If .ShowSectionSeparatorPage Or .ShowGroupSeparatorPage = True Then
                    .IsStartWSNewPage = True
                End If
                .ShowIncompleteWarning = chkShowWarning.Checked
                ' The header and footer separator line flags come from form fields set elsewhere
                ' on the form, not from controls read here.
                .ShowHeaderSeparatorLine = m_boolHeaderSeperatorLine
                .ShowFooterSeparatorLine = m_boolFooterSeperatorLine
            End With

            ' PrintPartial mirrors the radPrintPartial button; any other print-range choice leaves
            ' it False.
            If radPrintPartial.Checked = True Then
                m_objSpecification.StyleSheet.PrintPartial = True
            Else
                m_objSpecification.StyleSheet.PrintPartial = False
            End If

            'RunGroups setting
            m_objSpecification.StyleSheet.DivideIntoGroups = radRunGroups.Checked
            ' DivideIntoGroups is set just above from the same radio, and this branch decides
            ' which start page field is refreshed.
            If radRunGroups.Checked = True Then
                ' Only StartPageWS is updated in this branch; StartPageCont keeps whatever value
                ' it already held. CInt on non-numeric text throws, which jumps to the Catch and
                ' skips the subtitle, revision and tender summary settings.
                m_objSpecification.StyleSheet.StartPageWS = CInt(txtRunGroups.Text)
            Else
                ' The mirror case: only StartPageCont changes and StartPageWS keeps its previous
                ' value. An empty or non-numeric txtRunAll likewise ends the update here through
                ' the Catch.
                m_objSpecification.StyleSheet.StartPageCont = CInt(txtRunAll.Text)
            End If


            'DocSubtitle setting
            With m_objSpecification.StyleSheet
                .ShowDocumentSubtitle = chkDocSubtitle.Checked
                ' An empty subtitle box is stored as a single space, so DocumentSubtitle never
                ' receives an empty string from this method.
                If txtDocSubtitle.Text = "" Then
                    .DocumentSubtitle = " "
                Else
                    .DocumentSubtitle = txtDocSubtitle.Text
                End If
                ' The revision display options are copied directly from their checkboxes with no
                ' dependency between them, unlike the separator rules above.
                .ShowRevisionDetails = chkRevisionDetails.Checked
                .ShowRevisionHistory = chkRevisionHistory.Checked
                .ShowClauseAmendments = chkClauseAmendments.Checked
                .HighlightRevisedClauses = chkClauseRevisionDetails.Checked
            End With

            ' Add the Tender Summary DataTable to the Stylesheet as XML
            m_objSpecification.StyleSheet.TenderSummaryXML = GenerateTenderSummaryXML().OuterXml

        Catch Oex As Exception

            ' The caught exception's details are discarded; only this fixed text is shown, so the
            ' failing setting has to be found by other means.
            Dim strMessage As String = "An error occurred while trying to update the Documents stylesheet."

            ' The message box title comes from GetProductName for the DocumentPublisher product
            ' type. The method then returns normally, so callers cannot tell that the stylesheet
            ' was only partly updated.
            MsgBox(strMessage, MsgBoxStyle.Exclamation, GetProductName(modPublicValues.ProductType.DocumentPublisher))

        End Try
    End Sub
#End Region

End Class
