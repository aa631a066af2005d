Imports System.IO
Imports SchedData
Imports BrasaRa
Imports Xunit

''' <summary>The print options' own handlers, on the form shown without a modal loop.</summary>
Public Class PrintOptionsFormTests

    ''' <summary>
    ''' The ByRef sheet is the same object passed to SetUpPrintOptions, so a test can read it to see
    ''' what the form's handlers wrote.
    ''' </summary>
    Private Shared Function OpenOptions(ByRef sheet As clsPrintStyleSheet) As frmPrintOptions
        Dim doc As clsScheduleDocument = MakeSchedule()
        sheet = DirectCast(doc.GetNamedPrintStyleSheet("ScheduleOfWork").Clone(), clsPrintStyleSheet)
        ' Display names map to heading tags H10 and H20, the same pairs the wizard shows for
        ' MakeSchedule in PrintWizardTests.
        Dim sections As New Dictionary(Of String, String) From {{"10 Groundworks", "H10"}, {"20 Plumbing", "H20"}}
        Dim w As New frmPrintOptions(PrintDocumentType.ScheduleOfWork)
        w.SetUpPrintOptions(sections, sheet, doc.Trades, False)
        ' Show rather than ShowDialog leaves the form modeless, so the test can set controls and
        ' read the sheet straight after each change.
        w.Show()
        Return w
    End Function

    <Fact>
    Public Sub LayoutHandlers_WriteIntoTheStyleSheet()
        OnUiThread(
            Sub()
            Dim sheet As clsPrintStyleSheet = Nothing
            Using w As frmPrintOptions = OpenOptions(sheet)
                ' The title-page radios set DisplayTitlePage: None gives 0, Default 1 and Custom
                ' 2. Only Custom enables the path box and its Browse button.
                w.radTitlePageNone.Checked = True
                Assert.Equal(0, sheet.DisplayTitlePage)
                w.radTitlePageCustom.Checked = True
                Assert.Equal(2, sheet.DisplayTitlePage)
                Assert.True(w.txtCustomTitlePage.Enabled AndAlso w.btnBrowseCustomTitlePage.Enabled)
                ' Typing in the path box writes TitlePageLocation at once, with no OK or Apply.
                w.txtCustomTitlePage.Text = "/tmp/cover.rtf"
                Assert.Equal("/tmp/cover.rtf", sheet.TitlePageLocation)
                w.radTitlePageDefault.Checked = True
                Assert.Equal(1, sheet.DisplayTitlePage)
                Assert.False(w.txtCustomTitlePage.Enabled)

                ' Setting each box to the opposite of the sheet's value forces a change, so the
                ' handler runs whatever the starting state.
                w.chkLayoutDisplayTOC.Checked = Not sheet.DisplayTOC
                Assert.Equal(w.chkLayoutDisplayTOC.Checked, sheet.DisplayTOC)
                w.chkLayoutCrossRefRS.Checked = Not sheet.RefSpecCrossRefs
                Assert.Equal(w.chkLayoutCrossRefRS.Checked, sheet.RefSpecCrossRefs)

                ' The date goes into the picker first, and the checkbox is flipped twice so it
                ' ends checked whatever it started as. The sheet must then hold the date already
                ' in the picker, and the picker must be enabled.
                w.dtpIssueDate.Value = New Date(2020, 3, 4)
                w.chkLayoutSpecifyIssueDate.Checked = Not sheet.SpecifyIssueDate
                w.chkLayoutSpecifyIssueDate.Checked = True
                Assert.True(sheet.SpecifyIssueDate)
                Assert.Equal(New Date(2020, 3, 4), sheet.IssueDate)
                Assert.True(w.dtpIssueDate.Enabled)

                ' A non-numeric entry such as "x" leaves PageNumberOffset at 12, the last text
                ' that parsed.
                w.txtLayoutPageNumberStart.Text = "12"
                w.txtLayoutPageNumberStart.Text = "x"
                Assert.Equal(12, sheet.PageNumberOffset)

                ' The boxes are numbered from 01 but GetCashColumnTitle counts from zero, so box
                ' 04 is index 3.
                w.txtCashColumn01.Text = "Net"
                w.txtCashColumn04.Text = "Gross"
                Assert.Equal("Net", sheet.GetCashColumnTitle(0))
                Assert.Equal("Gross", sheet.GetCashColumnTitle(3))
            End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub BrowseCustomTitlePage_PutsTheChosenFileInTheBox()
        OnUiThread(
            Sub()
            Dim sheet As clsPrintStyleSheet = Nothing
            Dim strCover As String = NewPath(".rtf")
            File.WriteAllText(strCover, "{\rtf1 Cover}")
            Using w As frmPrintOptions = OpenOptions(sheet)
                w.TabControl1.SelectedTab = w.tpLayout
                w.radTitlePageCustom.Checked = True
                ' Only the file dialog is answered, and it is given the cover file written above.
                WithForms(Sub() w.btnBrowseCustomTitlePage.PerformClick(), Sub(f) If IsFileDialog(f) Then ChooseFile(f, strCover))
                Assert.Equal(strCover, w.txtCustomTitlePage.Text)
                Assert.Equal(strCover, sheet.TitlePageLocation)
            End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub HeaderAndFooterBoxes_WriteTheirRtfIntoTheStyleSheet()
        OnUiThread(
            Sub()
            Dim sheet As clsPrintStyleSheet = Nothing
            Using w As frmPrintOptions = OpenOptions(sheet)
                ' The boxes are rich text and the sheet stores their RTF markup. So the typed text
                ' is only contained in each property, and FooterLeft starts with an RTF header.
                w.rtbHeaderLeft.Text = "HL"
                w.rtbHeaderCentre.Text = "HC"
                w.rtbHeaderRight.Text = "HR"
                w.rtbFooterLeft.Text = "FL"
                Assert.Contains("HL", sheet.HeaderLeft)
                Assert.Contains("HC", sheet.HeaderCentre)
                Assert.Contains("HR", sheet.HeaderRight)
                Assert.Contains("FL", sheet.FooterLeft)
                Assert.StartsWith("{\rtf", sheet.FooterLeft)
            End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub QuickFields_GoIntoTheClickedBox_FooterCentreIncluded()
        OnUiThread(
            Sub()
            Dim sheet As clsPrintStyleSheet = Nothing
            Using w As frmPrintOptions = OpenOptions(sheet)
                w.TabControl1.SelectedTab = w.tpHeaderFooters
                ' headerFooter_MouseClick is not public, so reflection invokes it with the
                ' footer-centre box as sender. That click makes the box the target of the
                ' quick-field buttons and puts its name in comboHFName.
                Dim click = GetType(frmPrintOptions).GetMethod("headerFooter_MouseClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                click.Invoke(w, New Object() {w.rtbFooterCentre, New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0)})
                Assert.Equal("Footer Centre", w.comboHFName.SelectedItem)
                ' Emptying the box first makes the expected text exactly what the button inserts.
                w.rtbFooterCentre.Text = ""
                w.btnHFPageXOfY.PerformClick()
                Assert.Equal("Page PAGENO of PAGETOTAL", w.rtbFooterCentre.Text)
                Assert.Contains("PAGENO", sheet.FooterCentre)
            End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub Logo_TooLargeForAFooter_IsRefused()
        OnUiThread(
            Sub()
            Dim sheet As clsPrintStyleSheet = Nothing
            Dim strLogo As String = NewPath(".png")
            ' The 300 x 150 image is narrower than the 400 pixel limit but 50 pixels too tall, so
            ' its height alone must cause the refusal.
            Using bmp As New Bitmap(300, 150)
                bmp.Save(strLogo, Imaging.ImageFormat.Png)
            End Using
            Dim strWarning As String = ""
            Using w As frmPrintOptions = OpenOptions(sheet)
                w.TabControl1.SelectedTab = w.tpHeaderFooters
                ' Known text in the box lets the test show that the refused logo left it
                ' unchanged.
                w.rtbFooterLeft.Text = "Left"
                Dim click = GetType(frmPrintOptions).GetMethod("headerFooter_MouseClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                click.Invoke(w, New Object() {w.rtbFooterLeft, New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0)})
                WithForms(Sub() w.btnHFLogo.PerformClick(),
                    Sub(f)
                        If IsFileDialog(f) Then
                            ChooseFile(f, strLogo)
                        ElseIf MessageText(f) <> "" Then
                            strWarning = MessageText(f)
                            ClickButton(f, "OK")
                        End If
                    End Sub)
                Assert.Equal("Left", w.rtbFooterLeft.Text)
            End Using
            Assert.Contains("no larger than 400 x 100 pixels", strWarning)
            End Sub)
    End Sub

    <Fact>
    Public Sub StyleFontFlags_ChangeTheSelectedStyle()
        OnUiThread(
            Sub()
            Dim sheet As clsPrintStyleSheet = Nothing
            Using w As frmPrintOptions = OpenOptions(sheet)
                ' Choosing Section in the combo makes it the style the font-flag boxes edit. Each
                ' flag is set to the opposite of its current value so the handler has to write.
                w.comboStylesName.SelectedItem = "Section"
                w.chkStyleFontUnderline.Checked = Not sheet.GetSelectedStyle("Section").Underline
                Assert.Equal(w.chkStyleFontUnderline.Checked, sheet.GetSelectedStyle("Section").Underline)
                w.chkStyleFontStrikeout.Checked = Not sheet.GetSelectedStyle("Section").Strikeout
                Assert.Equal(w.chkStyleFontStrikeout.Checked, sheet.GetSelectedStyle("Section").Strikeout)
            End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub ContentChoices_EnableTheirListsAndHelp()
        OnUiThread(
            Sub()
            Dim sheet As clsPrintStyleSheet = Nothing
            Using w As frmPrintOptions = OpenOptions(sheet)
                ' Each content choice enables only its own tree and puts matching help text in
                ' rtbInfo. Sections enables tvSections; Trades turns that off and enables
                ' tvTrades; full trades turns tvTrades off again.
                w.radContentSections.Checked = True
                Assert.True(w.tvSections.Enabled)
                Assert.Contains("Selection of sections", w.rtbInfo.Text)
                w.radTrades.Checked = True
                Assert.False(w.tvSections.Enabled)
                Assert.True(w.tvTrades.Enabled)
                Assert.Contains("Trades report", w.rtbInfo.Text)
                w.radContentFullTrades.Checked = True
                Assert.False(w.tvTrades.Enabled)
                w.radContentWhole.Checked = True
                Assert.Contains("Entire schedule of work", w.rtbInfo.Text)
            End Using
            End Sub)
    End Sub

End Class
