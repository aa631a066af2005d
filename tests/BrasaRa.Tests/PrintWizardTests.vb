Imports System.IO
Imports SchedData
Imports BrasaRa
Imports Xunit

''' <summary>
''' Each test drives ShowPrintWizard through InWizard, saves what it sees into locals inside the
''' handlers, and asserts on them once the wizard has closed.
''' </summary>
Public Class PrintWizardTests

    ''' <summary>Opens the wizard on the document, hands it to onWizard, answers other windows with No/OK.</summary>
    Private Shared Sub InWizard(ByVal pm As PublishManager, ByVal docType As PrintDocumentType, ByVal onWizard As Action(Of frmPrintOptions), Optional ByVal onOther As Action(Of Form) = Nothing)
        ' The options form is closed as soon as onWizard returns, so windows it opens, such as a
        ' preview or file dialog, come to onOther first. Without onOther they are answered with
        ' ClickButton's No and OK.
        WithForms(Sub() pm.ShowPrintWizard(docType),
            Sub(f)
                If TypeOf f Is frmPrintOptions Then
                    onWizard(DirectCast(f, frmPrintOptions))
                    f.Close()
                ElseIf onOther IsNot Nothing Then
                    onOther(f)
                Else
                    ClickButton(f, "No", "OK")
                End If
            End Sub)
    End Sub

    <Fact>
    Public Sub Wizard_ForASchedule_ListsHeadingsAndTrades()
        Dim sections As String() = Nothing, tags As String() = Nothing, trades As String() = Nothing
        Dim bTradesOffered As Boolean
        Using pm As New PublishManager(MakeSchedule(), Nothing)
            InWizard(pm, PrintDocumentType.ScheduleOfWork,
                Sub(w)
                    ' Text is what the user sees and Tag is the heading key used for selection.
                    ' Both are captured so the test shows they stay in the same order.
                    sections = w.tvSections.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text).ToArray()
                    tags = w.tvSections.Nodes.Cast(Of TreeNode)().Select(Function(n) CStr(n.Tag)).ToArray()
                    trades = w.tvTrades.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text).ToArray()
                    ' For a schedule the Trades choice must be both visible and enabled; the
                    ' prelims test below expects it hidden.
                    bTradesOffered = w.radTrades.Visible AndAlso w.radTrades.Enabled
                End Sub)
        End Using
        Assert.Equal({"10 Groundworks", "20 Plumbing"}, sections)
        Assert.Equal({"H10", "H20"}, tags)
        Assert.Equal({"Bricklayer", "Plumber"}, trades)
        Assert.True(bTradesOffered)
    End Sub

    <Fact>
    Public Sub Wizard_ForPrelims_ChecksTheChosenSectionsAndOffersNoTrades()
        Dim checkedKeys As String() = Nothing
        Dim bTradesOffered As Boolean = True
        Using pm As New PublishManager(MakePrelims(), Nothing)
            InWizard(pm, PrintDocumentType.Prelims,
                Sub(w)
                    ' GetSelectedSections is read with section content chosen. A10 is the only key
                    ' expected back from the prelims document.
                    w.radContentSections.Checked = True
                    checkedKeys = w.GetSelectedSections().ToArray()
                    bTradesOffered = w.radTrades.Visible
                End Sub)
        End Using
        Assert.Equal({"A10"}, checkedKeys)
        Assert.False(bTradesOffered)
    End Sub

    <Fact>
    Public Sub Preview_RunsTheScheduleReportIntoTheViewer()
        Dim strText As String = Nothing
        Using pm As New PublishManager(MakeSchedule(), Nothing)
            InWizard(pm, PrintDocumentType.ScheduleOfWork, Sub(w) w.btnPrintPreview.PerformClick(),
                Sub(f)
                    If TypeOf f Is frmPreview Then
                        strText = DirectCast(f, frmPreview).Viewer1.Document.Text
                        f.Close()
                    End If
                End Sub)
        End Using
        ' Headings, numbered constructions and work-item properties written as name, colon, value
        ' must all reach the viewer's text.
        Assert.Contains("10 Groundworks", strText)
        Assert.Contains("2 Pipes", strText)
        Assert.Contains("Size: 15mm", strText)
    End Sub

    <Fact>
    Public Sub Preview_FillsThePageFieldsOfTheFooter()
        Dim doc As clsScheduleDocument = MakeSchedule()
        ' The footer is set as RTF with both page fields before the manager is built, so the
        ' preview has to replace PAGENO and PAGETOTAL.
        doc.GetNamedPrintStyleSheet("ScheduleOfWork").FooterCentre = "{\rtf1\ansi Page PAGENO of PAGETOTAL\par}"
        Dim strText As String = Nothing
        Using pm As New PublishManager(doc, Nothing)
            InWizard(pm, PrintDocumentType.ScheduleOfWork, Sub(w) w.btnPrintPreview.PerformClick(),
                Sub(f)
                    If TypeOf f Is frmPreview Then
                        Dim report = DirectCast(f, frmPreview).Viewer1.Document
                        ' The last page is read because only there are the page number and the
                        ' total the same.
                        strText = report.Pages(report.Pages.Count - 1).Text
                        f.Close()
                    End If
                End Sub)
        End Using
        ' The back-reference \1 needs the same digits twice, so "Page 3 of 3 " matches while "Page
        ' 2 of 3 " does not. The trailing space also stops "Page 3 of 30" from matching.
        Assert.Matches("Page +(\d+) +of +\1 ", strText)
    End Sub

    <Fact>
    Public Sub Preview_OfATrade_KeepsOnlyItsConstructions()
        Dim strText As String = Nothing
        Using pm As New PublishManager(MakeSchedule(), Nothing)
            InWizard(pm, PrintDocumentType.ScheduleOfWork,
                Sub(w)
                    w.radTrades.Checked = True
                    ' Nodes(1) is the second trade, Plumber in the listing test. The preview must
                    ' then hold its construction Pipes and drop Walls.
                    w.tvTrades.SelectedNode = w.tvTrades.Nodes(1)
                    w.btnPrintPreview.PerformClick()
                End Sub,
                Sub(f)
                    If TypeOf f Is frmPreview Then
                        strText = DirectCast(f, frmPreview).Viewer1.Document.Text
                        f.Close()
                    End If
                End Sub)
        End Using
        Assert.Contains("2 Pipes", strText)
        Assert.DoesNotContain("1 Walls", strText)
    End Sub

    <Fact>
    Public Sub Preview_OfPrelims_PrintsTheChosenClauses()
        Dim strText As String = Nothing
        Using pm As New PublishManager(MakePrelims(), Nothing)
            InWizard(pm, PrintDocumentType.Prelims, Sub(w) w.btnPrintPreview.PerformClick(),
                Sub(f)
                    If TypeOf f Is frmPreview Then
                        strText = DirectCast(f, frmPreview).Viewer1.Document.Text
                        f.Close()
                    End If
                End Sub)
        End Using
        Assert.Contains("Project particulars", strText)
        Assert.Contains("The site", strText)
    End Sub

    <Fact>
    Public Sub Print_PaintsEveryPageOfTheReport()
        Dim report As DataDynamics.ActiveReports.Document.Document = Nothing
        Using pm As New PublishManager(MakeSchedule(), Nothing)
            InWizard(pm, PrintDocumentType.ScheduleOfWork,
                Sub(w)
                    w.btnPrint.PerformClick()
                    ' m_report is private, so it is read by reflection while the manager is still
                    ' alive, right after Print has run.
                    report = DirectCast(PrivateField(pm, "m_report"), DataDynamics.ActiveReports.Document.Document)
                End Sub)
        End Using
        Assert.True(report.Pages.Count > 0)
        ' PagesPrinted equal to the page count shows that each page of the report went to the
        ' printer.
        Assert.Equal(report.Pages.Count, report.Printer.PagesPrinted)
    End Sub

    <Fact>
    Public Sub IncompleteInserts_AreWarnedOfAndNoStopsThePreview()
        Dim strWarning As String = ""
        Dim bPreviewed As Boolean
        Using pm As New PublishManager(MakeSchedule(True), Nothing)
            InWizard(pm, PrintDocumentType.ScheduleOfWork, Sub(w) w.btnPrintPreview.PerformClick(),
                Sub(f)
                    If TypeOf f Is frmPreview Then bPreviewed = True
                    If MessageText(f) <> "" Then strWarning = MessageText(f)
                    ' Every window after the wizard is answered No first, so the incomplete-insert
                    ' question is declined and no preview may open.
                    ClickButton(f, "No", "OK")
                End Sub)
        End Using
        Assert.Contains("""Insert name"" is used once", strWarning)
        Assert.False(bPreviewed)
    End Sub

    <Fact>
    Public Sub IncompletePrelims_AreWarnedOfAndYesGoesOnToThePreview()
        Dim strWarning As String = ""
        Dim bPreviewed As Boolean
        Using pm As New PublishManager(MakePrelims(True), Nothing)
            InWizard(pm, PrintDocumentType.Prelims, Sub(w) w.btnPrintPreview.PerformClick(),
                Sub(f)
                    If TypeOf f Is frmPreview Then
                        bPreviewed = True
                        f.Close()
                    ElseIf MessageText(f) <> "" Then
                        strWarning = MessageText(f)
                        ' Answering Yes here goes on to the preview, the opposite of the schedule
                        ' test above.
                        ClickButton(f, "Yes")
                    End If
                End Sub)
        End Using
        Assert.Contains("""Insert details"" is used once", strWarning)
        Assert.True(bPreviewed)
    End Sub

    <Fact>
    Public Sub IncompleteInserts_WarnOfTheDefaultValueText()
        Dim doc As clsScheduleDocument = MakeSchedule()
        ' Sets the first property of the first work item in the second heading's first
        ' construction to "???". The warning must count that text as unfinished too.
        doc.GetHeadings()(1).GetConstructions(True)(0).WorkItems(0).Props(0).Value = "???"
        Dim strWarning As String = ""
        Using pm As New PublishManager(doc, Nothing)
            InWizard(pm, PrintDocumentType.ScheduleOfWork, Sub(w) w.btnPrintPreview.PerformClick(),
                Sub(f)
                    If MessageText(f) <> "" Then strWarning = MessageText(f)
                    ClickButton(f, "No", "OK")
                End Sub)
        End Using
        Assert.Contains("""???"" is used once", strWarning)
    End Sub

    ''' <summary>Previews the document in the wizard and returns the report the viewer shows.</summary>
    Private Shared Function PreviewOf(ByVal doc As iQUAVOVEXDocument, ByVal docType As PrintDocumentType) As DataDynamics.ActiveReports.Document.Document
        Dim report As DataDynamics.ActiveReports.Document.Document = Nothing
        Using pm As New PublishManager(doc, Nothing)
            InWizard(pm, docType, Sub(w) w.btnPrintPreview.PerformClick(),
                Sub(f)
                    If TypeOf f Is frmPreview Then
                        report = DirectCast(f, frmPreview).Viewer1.Document
                        f.Close()
                    End If
                End Sub)
        End Using
        Return report
    End Function

    <Fact>
    Public Sub Preview_OfASheetWithoutACashColumnStyle_StillDrawsTheSummary()
        For Each doc As iQUAVOVEXDocument In New iQUAVOVEXDocument() {MakePrelims(), MakeSchedule()}
            Dim strName As String = If(TypeOf doc Is clsPrelimDocument, "Prelims", "ScheduleOfWork")
            ' The sheet goes out to XML, its Cash Column style element is removed, and a new sheet
            ' is built from what remains. SelectSingleNode gives Nothing when no match is found,
            ' so both sheets must contain that style.
            Dim xmlSheet As Xml.XmlDocument = doc.GetNamedPrintStyleSheet(strName).GetStyleSheetForSaving()
            Dim xnCash As Xml.XmlNode = xmlSheet.SelectSingleNode("//StyleElement[@id='Cash Column']")
            xnCash.ParentNode.RemoveChild(xnCash)
            Dim sheet As New clsPrintStyleSheet(xmlSheet, strName)
            ' CashColumnTotal 1 and a new page per section are set on the rebuilt sheet, and the
            ' summary text must still appear without the Cash Column style.
            sheet.CashColumnTotal = 1
            sheet.StartSectionOnNewPage = True
            doc.ReplaceNamedPrintStyleSheet(strName, sheet)
            Dim report = PreviewOf(doc, If(TypeOf doc Is clsPrelimDocument, PrintDocumentType.Prelims, PrintDocumentType.ScheduleOfWork))
            Assert.Contains("For and on behalf of", report.Text)
        Next
    End Sub

    <Fact>
    Public Sub Preview_OfATitlePageWithoutHeadersAndFooters_HidesOnlyItsFooter()
        For Each doc As iQUAVOVEXDocument In New iQUAVOVEXDocument() {MakeSchedule(), MakePrelims()}
            Dim bPrelims As Boolean = TypeOf doc Is clsPrelimDocument
            With doc.GetNamedPrintStyleSheet(If(bPrelims, "Prelims", "ScheduleOfWork"))
                ' Title page 1 is the default page, shown without headers and footers, while the
                ' contents page keeps them. So page 0 must lack the footer text and page 1 must
                ' show it.
                .DisplayTitlePage = 1
                .DisplayTitlePageHeadersFooters = False
                .DisplayTOC = True
                .DisplayTOCHeadersFooters = True
                .FooterCentre = "{\rtf1\ansi Footer text\par}"
            End With
            Dim report = PreviewOf(doc, If(bPrelims, PrintDocumentType.Prelims, PrintDocumentType.ScheduleOfWork))
            Assert.DoesNotContain("Footer text", report.Pages(0).Text)
            Assert.Contains("Footer text", report.Pages(1).Text)
        Next
    End Sub

    <Fact>
    Public Sub Apply_PutsTheEditedStyleSheetIntoTheDocument()
        Dim doc As clsScheduleDocument = MakeSchedule()
        Dim intOffset As Integer
        Using pm As New PublishManager(doc, Nothing)
            InWizard(pm, PrintDocumentType.ScheduleOfWork,
                Sub(w)
                    ' The offset is read before the wizard closes, so the value comes from Apply
                    ' alone.
                    w.txtLayoutPageNumberStart.Text = "5"
                    w.btnApply.PerformClick()
                    intOffset = doc.GetNamedPrintStyleSheet("ScheduleOfWork").PageNumberOffset
                End Sub)
        End Using
        Assert.Equal(5, intOffset)
    End Sub

    <Fact>
    Public Sub StyleSheetFile_SavedThenLoadedIntoAnotherDocument()
        Dim strFile As String = NewPath(".nbspxml")
        Using pm As New PublishManager(MakeSchedule(), Nothing)
            InWizard(pm, PrintDocumentType.ScheduleOfWork,
                Sub(w)
                    w.txtLayoutPageNumberStart.Text = "7"
                    w.TabControl1.SelectedTab = w.tpStyles
                    w.btnStyleSaveStyleSheet.PerformClick()
                End Sub,
                Sub(f)
                    ' The save dialog gets strFile, and any confirmation after it is answered OK.
                    If IsFileDialog(f) Then ChooseFile(f, strFile) Else ClickButton(f, "OK")
                End Sub)
        End Using
        Dim saved As New Xml.XmlDocument
        saved.Load(strFile)
        ' The saved file's root PrintSettings holds a StyleSheet whose id is the sheet name.
        Assert.NotNull(saved.SelectSingleNode("/PrintSettings/StyleSheet[@id='ScheduleOfWork']"))

        Dim strShown As String = Nothing
        Dim other As clsScheduleDocument = MakeSchedule()
        Using pm As New PublishManager(other, Nothing)
            InWizard(pm, PrintDocumentType.ScheduleOfWork,
                Sub(w)
                    w.TabControl1.SelectedTab = w.tpStyles
                    w.btnStyleLoadStyleSheet.PerformClick()
                    ' After loading, the layout box must show the loaded offset at once, not only
                    ' the sheet.
                    strShown = w.txtLayoutPageNumberStart.Text
                End Sub,
                Sub(f)
                    If IsFileDialog(f) Then ChooseFile(f, strFile) Else ClickButton(f, "OK")
                End Sub)
            ' Checked inside Using, before any Apply, so loading alone must have put the offset of
            ' 7 into the second document's sheet.
            Assert.Equal(7, other.GetNamedPrintStyleSheet("ScheduleOfWork").PageNumberOffset)
        End Using
        Assert.Equal("7", strShown)
    End Sub

End Class
