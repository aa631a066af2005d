Imports Xunit
Imports BrabeRel

''' <summary>
''' Each test builds the form over a freshly opened test specification and shows it without running
''' it modally, so the test keeps control. It then works the form's controls by name through
''' Modal.Find and closes the form inside a Using block.
''' </summary>
Public Class PrintOptionsTests
    ''' <summary>
    ''' NewForm passes Nothing as the first argument and always asks for the ShowPrintOptions
    ''' operation.
    ''' </summary>
    Private Shared Function NewForm(ByVal objSpec As SpecData2.Specification) As frmPrintOptions
        Return New frmPrintOptions(Nothing, objSpec, modPublicMethods.enuOperationType.ShowPrintOptions)
    End Function

    <Fact>
    Public Sub Open_ListsTheSpecificationsSections()
        Using frm As frmPrintOptions = NewForm(SpecFile.Open())
            frm.Show()
            Dim lv As ListView = Modal.Find(Of ListView)(frm, "lvSections")
            ' Each item's text is joined with its subitems' texts, so a section title is found
            ' whichever column holds it.
            Dim colText As List(Of String) = lv.Items.Cast(Of ListViewItem).Select(Function(i) i.Text & " " & String.Join(" ", i.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text))).ToList()
            ' The test specification is expected to give exactly two sections here.
            Assert.Equal(2, lv.Items.Count)
            Assert.Contains(colText, Function(s) s.Contains("Tender and contract documents"))
            frm.Close()
        End Using
    End Sub

    <Fact>
    Public Sub Open_CashColumnWidthOutOfRange_TakesTheMinimumInTwips()
        Dim objSpec As SpecData2.Specification = SpecFile.Open()
        ' A width of 0 lies outside numCCWidth's range, so the form must clamp the control to its
        ' minimum of 1 and store that back in the style sheet. At 1440 twips per inch and 2.54 cm
        ' per inch, 1 cm is 566.9 twips, rounded to 567.
        objSpec.StyleSheet.CashColumnWidth = 0
        Using frm As frmPrintOptions = NewForm(objSpec)
            frm.Show()
            Assert.Equal(1D, Modal.Find(Of NumericUpDown)(frm, "numCCWidth").Value)
            frm.Close()
        End Using
        ' The control's minimum of 1 cm, in twips.
        Assert.Equal(567.0F, objSpec.StyleSheet.CashColumnWidth)
    End Sub

    ''' <summary>Answers the dialogs of a print run: the A4 warning goes on, every other
    ''' question is refused, and a preview window is closed.</summary>
    Friend Shared Sub Refuse(ByVal f As Form)
        ' The program's own message box is told apart by its text. One that mentions A4 gets
        ' btnYesOK, so the run goes on, and any other gets btnNoCancel.
        If f.GetType().Name = "frmQUAVOVEXMsgBox" Then
            Modal.Find(Of Button)(f, If(Modal.AllText(f).Contains("A4"), "btnYesOK", "btnNoCancel")).PerformClick()
        ElseIf f.GetType().Name = "MessageBoxForm" Then
            ' No is tried first on Mono's message box. A box without a No button is still visible
            ' afterwards, so OK is clicked next.
            Modal.Click(f, "No")
            If f.Visible Then Modal.Click(f, "OK")
        ElseIf TypeOf f Is frmPreview Then
            f.Close()
        End If
    End Sub

    ''' <summary>
    ''' Each case breaks one condition for printing. It expects that condition's message among the
    ''' dialogs seen, and expects no window whose title starts with Preview.
    ''' </summary>
    <Theory>
    <InlineData("no sections", "You must select some sections")>
    <InlineData("missing cover", "could not be found")>
    <InlineData("footer size", "footers are too large")>
    <InlineData("incomplete clauses", "contain incomplete clauses")>
    Public Sub ChecksBeforePrinting_StopThePreview(ByVal strCase As String, ByVal strMessage As String)
        Using frm As frmPrintOptions = NewForm(SpecFile.Open())
            frm.Show()
            Select Case strCase
                Case "no sections"
                    ' With Partial chosen and every section unticked, nothing is left to print.
                    Modal.Find(Of RadioButton)(frm, "radPartial").Checked = True
                    For Each item As ListViewItem In Modal.Find(Of ListView)(frm, "lvSections").Items
                        item.Checked = False
                    Next
                Case "missing cover"
                    Modal.Find(Of RadioButton)(frm, "radCustomTitle").Checked = True
                    Modal.Find(Of TextBox)(frm, "txtCustomCoverPath").Text = "/nowhere/cover.rtf"
                Case "footer size"
                    ' Eight lines joined by line feeds make the left footer too tall for the page.
                    Modal.Find(Of RichTextBox)(frm, "rtbFootLeft").Text = String.Join(vbLf, Enumerable.Repeat("Footer line", 8))
                Case "incomplete clauses"
                    Modal.Find(Of CheckBox)(frm, "chkShowWarning").Checked = True
            End Select
            Dim objModal As New Modal()
            objModal.Run(Sub() Modal.Find(Of Button)(frm, "cmdOpPreview").PerformClick(), AddressOf Refuse)
            Assert.Contains(objModal.Seen, Function(s) s.Contains(strMessage))
            ' Seen entries begin with the form's title, so this means no form titled Preview was
            ' ever answered.
            Assert.DoesNotContain(objModal.Seen, Function(s) s.StartsWith("Preview"))
            frm.Close()
        End Using
    End Sub

    <Fact>
    Public Sub HeaderFooterField_IsAppliedToThePageLayout()
        Dim objSpec As SpecData2.Specification = SpecFile.Open()
        Using frm As frmPrintOptions = NewForm(objSpec)
            frm.Show()
            ' cmdPageNo and then Apply must leave the [!PageNo] field in the page layout's left
            ' header. This is checked after the form has closed.
            Modal.Find(Of Button)(frm, "cmdPageNo").PerformClick()
            Modal.Find(Of Button)(frm, "cmdApply").PerformClick()
            frm.Close()
        End Using
        Assert.Contains("[!PageNo]", objSpec.PageLayout.HeaderLeft)
    End Sub

    <Fact>
    Public Sub StyleSheet_SavedAsThenLoaded_RestoresTheSettings()
        Dim objSpec As SpecData2.Specification = SpecFile.Open()
        Dim strSheet As String = IO.Path.Combine(IO.Path.GetDirectoryName(objSpec.FileName), "office" & MelreRix.modPublicValues.GetFileExtCSSSpec)
        Dim objModal As New Modal()
        ' The permission is global, so its value is kept here and put back once the form is
        ' closed.
        Dim enuPermission As MelreRix.modPublicValues.UserPermissions = MelreRix.modPublicValues.UserPermission
        ' Only editors of the common (office) settings may load and save style sheets.
        MelreRix.modPublicValues.UserPermission = MelreRix.modPublicValues.UserPermissions.CommonEditor
        Using frm As frmPrintOptions = NewForm(objSpec)
            frm.Show()
            ' Control.OnClick is protected, so it is invoked by reflection to raise the label's
            ' Click as a user's click would.
            GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).
                Invoke(Modal.Find(Of Label)(frm, "lblStyles"), New Object() {EventArgs.Empty})
            Dim chkContents As CheckBox = Modal.Find(Of CheckBox)(frm, "chkContents")
            chkContents.Checked = False
            objModal.Run(Sub() Modal.Find(Of Button)(frm, "cmdSaveAs").PerformClick(), Sub(f) Modal.ChooseFile(f, strSheet))
            Assert.Contains("ShowTableOfContent=""0""", IO.File.ReadAllText(strSheet))
            ' The box is ticked again so that loading the saved sheet can be seen to untick it.
            ' During the load, a message box gets Yes and every other dialog gets the file.
            chkContents.Checked = True
            objModal.Run(Sub() Modal.Find(Of Button)(frm, "cmdLoad").PerformClick(),
                         Sub(f) If f.GetType().Name = "MessageBoxForm" Then Modal.Click(f, "Yes") Else Modal.ChooseFile(f, strSheet))
            Assert.False(chkContents.Checked)
            frm.Close()
        End Using
        MelreRix.modPublicValues.UserPermission = enuPermission
    End Sub

    <Fact>
    Public Sub TenderSummary_EditedSectionItemTakesItsCost()
        Dim objSpec As SpecData2.Specification = SpecFile.Open()
        Using frm As frmPrintOptions = NewForm(objSpec)
            frm.Show()
            Modal.Find(Of CheckBox)(frm, "chkTSEnabled").Checked = True
            ' lvSections sits inside UcDocumentView2, so it is found within that control. The
            ' first section is selected so that Add appends an item for it at the end of
            ' lvTSItems.
            Dim lvSections As ListView = Modal.Find(Of ListView)(Modal.Find(Of Control)(frm, "UcDocumentView2"), "lvSections")
            lvSections.Items(0).Selected = True
            Modal.Find(Of Button)(frm, "cmdTSAdd").PerformClick()
            Dim lv As ListView = Modal.Find(Of ListView)(frm, "lvTSItems")
            lv.Items(lv.Items.Count - 1).Selected = True
            Dim objModal As New Modal()
            objModal.Run(Sub() Modal.Find(Of Button)(frm, "cmdTSEditItem").PerformClick(),
                         Sub(f)
                             ' Only the edit form is answered; other forms are left to Modal's
                             ' time limit.
                             If Not TypeOf f Is frmEditTenderSummaryItem Then Return
                             Modal.Find(Of TextBox)(f, "txtCost").Text = "1500"
                             Modal.Find(Of Button)(f, "cmdOK").PerformClick()
                         End Sub)
            Dim objItem As clsTenderItem = CType(lv.Items(lv.Items.Count - 1).Tag, clsTenderItem)
            Assert.Equal(1500.0, objItem.Cost)
            ' The list shows the cost with a group separator, while the XML written by Apply holds
            ' the plain number.
            Assert.Contains("1,500", lv.Items(lv.Items.Count - 1).SubItems("tsCost").Text)
            Modal.Find(Of Button)(frm, "cmdApply").PerformClick()
            Assert.Contains("<Cost>1500</Cost>", objSpec.StyleSheet.TenderSummaryXML)
            frm.Close()
        End Using
    End Sub

    <Fact>
    Public Sub PreviewButton_ShowsThePagesInThePreviewWindow()
        Using frm As frmPrintOptions = NewForm(SpecFile.Open())
            frm.Show()
            Dim objModal As New Modal()
            objModal.Run(Sub() Modal.Find(Of Button)(frm, "cmdOpPreview").PerformClick(), AddressOf Refuse)
            ' The preview's texts, read before Refuse closes it, must hold text from both sections
            ' of the test specification.
            Assert.Contains(objModal.Seen, Function(s) s.Contains("The project") AndAlso s.Contains("Tendering"))
            frm.Close()
        End Using
    End Sub

    <Fact>
    Public Sub PrintButton_PrintsWithoutError()
        Using frm As frmPrintOptions = NewForm(SpecFile.Open())
            frm.Show()
            Dim objModal As New Modal()
            objModal.Run(Sub() Modal.Find(Of Button)(frm, "cmdOp").PerformClick(), AddressOf Refuse)
            ' A failed print reports "Error printing document" and closes the dialog.
            Assert.DoesNotContain(objModal.Seen, Function(s) s.Contains("Error printing"))
            Assert.True(frm.Visible)
            frm.Close()
        End Using
    End Sub
End Class
