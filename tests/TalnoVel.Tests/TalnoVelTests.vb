Imports System.IO
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports Xunit
Imports TalnoVel

' One test for each job of the Cost Tracking program, behind its licence check: the program's
' main control and managers are created as frmMain creates them. WebBrowser shows nothing under
' Mono, so a job is followed through its OFS_ method into the model and the stylesheet output;
' the redraw of the page that ends most edits needs the browser's document and is left out
' (AfterRedraw).

Public Class StartTests

    ' A new user in the UK locale, with no licence settings: the first-licence wizard is offered,
    ' and when it ends with no licence the start is refused. The wizard saves its settings in the
    ' Licences folder shipped beside the program.
    <Fact>
    Public Sub Start_WithNoLicence_OffersTheWizardThenRefusesAndEnds()
        ' The culture is switched to en-GB for this test only and restored in Finally, so later
        ' tests keep the thread's own culture.
        Dim objCulture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-GB")
        Try
            Using d As New Dialogs
                Using frm As New frmMain
                    ' Building frmMain runs the start check; after the wizard ends with no
                    ' licence, the form is left flagged as closing.
                    Assert.True(CBool(Member(frm, "m_boolClosing")))
                End Using
                ' Each shown dialog is recorded as a string that begins with its form name, which
                ' is how the wizard is recognised.
                Assert.Contains(d.Shown, Function(s) s.StartsWith("frmLicenceWizard"))
            End Using
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = objCulture
        End Try
        ' CodeBase is a URI; LocalPath turns it into the assembly's file path, whose folder must
        ' hold Licences.
        Assert.True(Directory.Exists(Path.Combine(Path.GetDirectoryName(New Uri(GetType(frmMain).Assembly.CodeBase).LocalPath), "Licences")))
    End Sub

    <Fact>
    Public Sub NewSpreadsheet_WithNoProductLicence_IsRefused()
        Using p As New Program, d As New Dialogs
            ' NewSpreadSheet is called by name on the main form. Without a product licence the
            ' refusal message is shown and the create form never appears.
            Run(p.Main, "NewSpreadSheet")
            Assert.Contains(d.Shown, Function(s) s.Contains("It is not possible to create a new Cost Tracking document"))
            Assert.DoesNotContain(d.Shown, Function(s) s.StartsWith("frmCreateNewSpreadsheet"))
        End Using
    End Sub

End Class

Public Class NewSpreadsheetTests

    <Fact>
    Public Sub Blank_AndFromCsv_HoldPrelimsProvisionalSumsAndTheItems()
        Using p As New Program
            Dim strBlank As String = Path.Combine(p.Folder, "Blank.sdlx")
            ' A blank sheet is made with no source file and the Euros currency, and the value
            ' returned by the call is read as the success flag.
            Assert.True(CBool(Run(p.Main, "CreateBlankSpreadSheet", "Blank.sdlx", strBlank, Nothing, "Euros")))
            Dim objBlank As CostTrackingSpreadSheet = CostTrackingSpreadSheet.LoadFromDisk(strBlank)
            ' Even a blank sheet holds two fixed items, 00 and PS, ahead of any construction.
            Assert.Equal({"00", "PS"}, objBlank.Constructions.Select(Function(c) c.Index))
            Assert.Equal("€", objBlank.NBSCurrencyString)

            Dim strCsv As String = Path.Combine(p.Folder, "items.csv")
            ' The file has a header row, two good rows (a quoted title containing a comma, and a
            ' cost with a decimal part), and one row whose cost is abc, which cannot be read as a
            ' number.
            File.WriteAllText(strCsv, "Code,Title,Cost" & vbCrLf & "F10,Walls,2000" & vbCrLf & "H60,""Roof, tiles"",3000.5" & vbCrLf & "X,Bad,abc" & vbCrLf)
            Dim strFile As String = Path.Combine(p.Folder, "Csv.sdlx")
            Using d As New Dialogs
                ' The bad row does not stop the sheet from being made; it only raises the warning
                ' that not everything was imported.
                Assert.True(CBool(Run(p.Main, "CreateSpreadSheetBasedOnCSV", "Csv", strFile, strCsv, Nothing, "GPB")))
                Assert.Contains(d.Shown, Function(s) s.Contains("not possible to automatically import all"))
            End Using
            Dim objSheet As CostTrackingSpreadSheet = CostTrackingSpreadSheet.LoadFromDisk(strFile)
            ' The two good rows are numbered 1 and 2 after the fixed items, and the abc row is
            ' dropped.
            Assert.Equal({"00", "PS", "1", "2"}, objSheet.Constructions.Select(Function(c) c.Index))
            ' The quotes are removed but the comma is kept, the Code column becomes the visible
            ' key, and the decimal cost 3000.5 survives.
            Assert.Equal("Roof, tiles", objSheet.Constructions("2").Title)
            Assert.Equal("H60", objSheet.Constructions("2").VisibleKey)
            Assert.Equal(3000.5, objSheet.Constructions("2").AgreedCost)
        End Using
    End Sub

    <Fact>
    Public Sub FromScheduleAndSpecification_TakeTheirConstructionsAndWorksections()
        Using p As New Program
            ' This schedule has two headings, each holding one construction whose stream is empty.
            Dim strSdl As String = MakeSchedule(p.Folder)
            Dim strFile As String = Path.Combine(p.Folder, "Sched.sdlx")
            Assert.True(CBool(Run(p.Main, "CreateSpreadSheet", "Sched", strFile, NBSCTShared.QUAVOVEXFileType.QUAVOVEXScheduler, strSdl, Nothing, "GPB")))
            Dim objSheet As CostTrackingSpreadSheet = CostTrackingSpreadSheet.LoadFromDisk(strFile)
            ' Skip(2) passes over the fixed 00 and PS items. Walls and Pipes follow in outline
            ' order, and the sheet records the schedule it came from.
            Assert.Equal({"Walls", "Pipes"}, objSheet.Constructions.Skip(2).Select(Function(c) c.Title))
            Assert.Equal(strSdl, objSheet.OriginalSchedulerFileLocation)

            Dim strSpec As String = Path.Combine(p.Folder, "job.spec")
            ' There are two groups, one with IsSchedule 0 and one with 1. Each worksection's key
            ' is expected to join its group key: F with 10, and M with 60.
            File.WriteAllText(strSpec, "<Specification Title='Job'><StyleSheet/>" &
                "<Group Key='F' Title='Masonry' IsSchedule='0'><Worksection Key='10' Title='Brick walling'/></Group>" &
                "<Group Key='M' Title='Finishes' IsSchedule='1'><Worksection Key='60' Title='Painting'/></Group></Specification>")
            strFile = Path.Combine(p.Folder, "Spec.sdlx")
            ' The file type is worked out from the .spec file name rather than given directly.
            Assert.True(CBool(Run(p.Main, "CreateSpreadSheet", "Spec", strFile, NBSCTShared.GetFileTypeBasedOnFileName(strSpec), strSpec, Nothing, "USD")))
            objSheet = CostTrackingSpreadSheet.LoadFromDisk(strFile)
            ' Made from a specification, the sheet is flagged as a specifier sheet, and USD is
            ' shown as a dollar sign.
            Assert.True(objSheet.isSpecifierSpreadSheet)
            Assert.Equal({"F10", "M60"}, objSheet.Constructions.Skip(2).Select(Function(c) c.VisibleKey))
            Assert.Equal("$", objSheet.NBSCurrencyString)
        End Using
    End Sub

    <Fact>
    Public Sub FromAListOfItems_NumbersThemInTens()
        Using p As New Program, d As New Dialogs
            ' The items box holds Walls, an empty line and Roof. The empty line gives no item, and
            ' the two items are numbered in tens, 10 and 20.
            d.Fill(Of frmCreateNew)(Sub(f) f.txtItems.Text = "Walls" & vbCrLf & vbCrLf & "Roof")
            ' The toolbar button drives the whole path, dialog included, and the default currency
            ' comes out as the pound sign.
            CType(Member(p.Main, "tsb_CreateNew"), ToolStripButton).PerformClick()
            Assert.Equal({"00", "PS", "10", "20"}, p.Sheet.Constructions.Select(Function(c) c.Index))
            Assert.Equal("Roof", p.Sheet.Constructions("20").Title)
            Assert.Equal("£", p.Sheet.NBSCurrencyString)
        End Using
    End Sub

    ' From a file, with the path box cleared after Create was enabled: Create asks for a valid file.
    <Fact>
    Public Sub FromAFile_WithThePathCleared_AsksForAValidFile()
        Using d As New Dialogs, frm As New frmCreateNewSpreadsheet
            frm.Show()
            frm.rbBrowse.Checked = True
            frm.txtFileName.Text = "Job.sdlx"
            frm.txtBrowseSched.Text = "job.sdl"
            frm.txtBrowseSched.Text = ""
            frm.btnCreate.PerformClick()
            Assert.Contains(d.Shown, Function(s) s.Contains("Please select a valid Schedule file"))
            ' After the message the form is still shown; Create did not close it.
            Assert.True(frm.Visible)
        End Using
    End Sub

    ''' <summary>
    ''' The accessor's constructor is reached through Activator with NonPublic binding, and every
    ''' later call on it goes by name.
    ''' </summary>
    Private Shared Function MakeSchedule(ByVal strFolder As String) As String
        Dim strFile As String = Path.Combine(strFolder, "job.sdl")
        OpenMcdf.RootStorage.Create(strFile, OpenMcdf.Version.V3, OpenMcdf.StorageModeFlags.None).Dispose()
        ' Written through SchedData's own file accessor, as the Scheduler writes a schedule.
        Dim fa As Object = Activator.CreateInstance(GetType(SchedData.clsFileAccessor), Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic, Nothing, {strFile}, Nothing)
        ' Each step is a method name followed by its arguments: the storages first, then the
        ' outline, then one empty stream each for C1 and C3.
        For Each objStep As Object() In New Object()() {New Object() {"StoreCreate", "", "Schedules"}, New Object() {"StoreCreate", "Schedules", "default"},
                                      New Object() {"StoreCreate", "Schedules/default", "ConstructionStore"},
                                      New Object() {"StreamSave", "Schedules/default", "SchedulePropertiesXML",
                                       "<Root><Outline><Heading ID='H10' Title='Groundworks' Code='10'><Construction ID='C1' Title='Walls' Number='1'/></Heading>" &
                                       "<Heading ID='H20' Title='Plumbing' Code='20'><Construction ID='C3' Title='Pipes' Number='3'/></Heading></Outline></Root>"},
                                      New Object() {"StreamSave", "Schedules/default/ConstructionStore", "C1", "<Construction/>"},
                                      New Object() {"StreamSave", "Schedules/default/ConstructionStore", "C3", "<Construction/>"}}
            Run(fa, CStr(objStep(0)), objStep.Skip(1).ToArray())
            ' Every step is followed by CleanUp, the same order SampleFiles keeps.
            Run(fa, "CleanUp")
        Next
        ' fa is typed Object, so disposal goes through IDisposable.
        CType(fa, IDisposable).Dispose()
        Return strFile
    End Function

End Class

Public Class FileTests

    <Fact>
    Public Sub OpenRecentSaveSaveAsAndClose()
        Using p As New Program, d As New Dialogs
            Dim strFile As String = p.Open(SampleSheet())
            ' The window title pairs the file name with the application title, and the opened path
            ' heads the recent-files menu.
            Assert.Equal("Job.sdlx - " & TalnoVel.My.MySettings.Default.NBSCT_APPLICATION_TITLE, p.Titles.Last())
            Dim mnuRecent As ToolStripMenuItem = CType(Member(p.Main, "tsm_File_RecentFiles"), ToolStripMenuItem)
            Assert.Equal(strFile, mnuRecent.DropDownItems(0).Text)

            p.Sheet.Title = "Block A"
            ' SaveSpreadSheet writes back to the opened path, while the copy below goes to a new
            ' path through the manager.
            p.Main.SaveSpreadSheet()
            Assert.Equal("Block A", CostTrackingSpreadSheet.LoadFromDisk(strFile).Title)
            Dim strCopy As String = Path.Combine(p.Folder, "Copy.sdlx")
            p.Manager.SaveOpenSpreadSheetToDisk(strCopy)
            Assert.Equal("Block A", CostTrackingSpreadSheet.LoadFromDisk(strCopy).Title)

            ' The dirty flag is set directly so that closing has something to ask about. Answering
            ' No discards the changes and closes, and the title drops the file name.
            SetMember(p.Manager, "m_boolIsDirty", True)
            d.MessageAnswer = DialogResult.No
            Assert.True(p.Main.CloseSpreadSheet())
            Assert.Contains(d.Shown, Function(s) s.Contains("Do you want to save the changes?"))
            Assert.Equal(TalnoVel.My.MySettings.Default.NBSCT_APPLICATION_TITLE, p.Titles.Last())

            ' Clicking the recent entry reopens the same file.
            mnuRecent.DropDownItems(0).PerformClick()
            Assert.Equal(strFile, p.Manager.SpreadSheetLocation)
        End Using
    End Sub

    ' Exit, then Cancel at the save prompt: the sheet stays open, and a later Close returns to the start page.
    <Fact>
    Public Sub Exit_CancelledAtTheSavePrompt_ThenCloseReturnsToTheStartPage()
        Using p As New Program, d As New Dialogs
            p.Open(SampleSheet())
            SetMember(p.Manager, "m_boolIsDirty", True)
            ' Cancel at Exit's save prompt leaves the sheet open; the later No lets the close go
            ' through and returns the bare application title.
            d.MessageAnswer = DialogResult.Cancel
            Run(p.Main, "tsm_File_Exit_Click", Nothing, EventArgs.Empty)
            d.MessageAnswer = DialogResult.No
            Assert.True(p.Main.CloseSpreadSheet())
            Assert.Equal(TalnoVel.My.MySettings.Default.NBSCT_APPLICATION_TITLE, p.Titles.Last())
        End Using
    End Sub

    <Fact>
    Public Sub ExportToCsv_WritesTheItemsThatANewSheetCanBeMadeFrom()
        Using p As New Program
            p.Open(SampleSheet(1))
            Dim strCsv As String = Path.Combine(p.Folder, "Job.csv")
            ' The export carries a column for the Month 1 period and the provisional sums row at
            ' 500.00.
            p.Manager.ExportSpreadSheet(strCsv)
            Assert.Contains("""Month 1 cost to date""", File.ReadAllText(strCsv))
            Assert.Contains(",""Provisional Sums"",500.00,", File.ReadAllText(strCsv))
            Dim boolOk As Boolean
            ' Read back through csvReader, only the two construction items come out, F10 at 2000
            ' and H60 at 3000; the provisional sums row is not among them.
            Dim colItems As quavovexList(Of Construction) = csvReader.Read(strCsv, boolOk)
            Assert.True(boolOk)
            Assert.Equal({"F10", "H60"}, colItems.Select(Function(c) c.VisibleKey))
            Assert.Equal({2000.0, 3000.0}, colItems.Select(Function(c) c.AgreedCost))
        End Using
    End Sub

End Class

Public Class PrintAndMailTests

    <Fact>
    Public Sub Preview_PrintsTheItemsPeriodsAndInstructionItems()
        Using p As New Program
            Dim objSheet As CostTrackingSpreadSheet = SampleSheet(1)
            ' A variation of 400 and an additional payment of 800, with 200 to date in period 1,
            ' are added before the sheet is opened.
            objSheet.Variations.Add(New Variation With {.Key = "var00001", .Title = "Extra door", .AgreedCost = 400})
            objSheet.AdditionalPayments.Add(NewConstruction("pay00001", "Site fee", 800))
            objSheet.SetItemCostToDate(SchedulerPriceableItemType.AdditionalPayment, "pay00001", "1", 200)
            p.Open(objSheet)
            ' The print manager is built for the host form and taken through the wizard before the
            ' preview handler runs.
            Dim objPrint As New clsPrintManager(p.Host)
            objPrint.PrintWizard(p.Sheet)
            Run(objPrint, "m_PrintOptions_PreviewDocument", New clsPrintSettings)
            Dim objDoc As DataDynamics.ActiveReports.Document.Document = CType(Member(objPrint, "m_report"), DataDynamics.ActiveReports.Document.Document)
            Dim strText As String = String.Join("|", objDoc.Pages.Cast(Of DataDynamics.ActiveReports.Document.Page)().SelectMany(Function(pg) pg.Items).Select(Function(i) i.Text))
            ' 25% is the additional payment's progress: 200 of 800.
            For Each strExpected As String In {"Job", "Walls", "H60", "Month 1", "£1,000.00", "Extra door", "£400.00", "Site fee", "25%"}
                Assert.Contains(strExpected, strText)
            Next
            ' Each footer label stands on its figure's row.
            Dim lstItems = objDoc.Pages.Cast(Of DataDynamics.ActiveReports.Document.Page)().SelectMany(Function(pg) pg.Items).ToList()
            ' Each pair is a label's text and the name of its figure's field, and both must share
            ' one top edge.
            For Each strPair As String() In {({"Amount certified to date", "dtPPactd1"}), ({"Total for progress period", "dtPPtpp1"}), ({"Total", "dtPPft1"})}
                Assert.Equal(lstItems.Single(Function(i) i.Name = strPair(1)).Bounds.Top, lstItems.Single(Function(i) i.Text = strPair(0)).Bounds.Top)
            Next
            ' The instruction items and additional payments each head their period column.
            For Each strSection As String In {"Instruction items (1)", "Addional payments (1)"}
                ' A Month 1 label must stand level with each section heading.
                Assert.Contains(lstItems, Function(i) i.Text = "Month 1" AndAlso i.Bounds.Top = lstItems.Single(Function(h) h.Text = strSection).Bounds.Top)
            Next
            Assert.Contains(Application.OpenForms.Cast(Of Form)(), Function(f) TypeOf f Is frmPrintPreview)
            ' Forms opened by the preview, apart from the host, are closed so that they do not
            ' stay open after the test.
            For Each frm As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f IsNot p.Host).ToList()
                frm.Close()
            Next
        End Using
    End Sub

    <Fact>
    Public Sub SendTo_MailsTheCsvExportAsAnAttachment()
        Dim strOutbox As String = Path.Combine(Path.GetTempPath(), "outbox" & Guid.NewGuid().ToString("N"))
        ' MAPI_OUTBOX points the mail at a fresh folder. The message is expected there as one text
        ' file, with the attachment somewhere beneath it.
        Environment.SetEnvironmentVariable("MAPI_OUTBOX", strOutbox)
        Try
            Using p As New Program, d As New Dialogs
                p.Open(SampleSheet())
                ' CSV format is chosen on the Send To form, which is why the attachment is named
                ' Job.csv.
                d.Fill(Of frmSendTo)(Sub(f) f.radFormat_CSV.Checked = True)
                p.Main.SendSpreadsheet()
                Dim strMessage As String = File.ReadAllText(Directory.GetFiles(strOutbox, "*.txt").Single())
                Assert.Contains("Subject: Job.csv", strMessage)
                Assert.Single(Directory.GetFiles(strOutbox, "Job.csv", SearchOption.AllDirectories))
            End Using
        Finally
            ' The variable is cleared and the folder removed even if an assertion fails.
            Environment.SetEnvironmentVariable("MAPI_OUTBOX", Nothing)
            Directory.Delete(strOutbox, True)
        End Try
    End Sub

    <Fact>
    Public Sub CompareTenderSums_SetsEachTenderAgainstTheEstimate()
        Using p As New Program
            Dim objTender As CostTrackingSpreadSheet = SampleSheet()
            ' Against the estimate, Walls rises from 2000 to 2200 (+10%) and Roof falls from 3000
            ' to 2700 (-10%). The tender total is therefore 100 below 6500, about -1.5%, which is
            ' expected as -2.
            objTender.Constructions("1").AgreedCost = 2200
            objTender.Constructions("2").AgreedCost = 2700
            Dim lstFiles As New List(Of String) From {p.Open(SampleSheet(), "Estimate.sdlx"), p.Open(objTender, "Tender.sdlx")}
            ' The comparison reads the two saved files, with the estimate first.
            Dim xmlCompare As Xml.XmlDocument = frmCostTrackingCompare.BuildComparisonXML(lstFiles)
            Assert.Equal("-2", xmlCompare.SelectSingleNode("//Spreadsheet[@key='1']/@per").Value)
            Dim strCsv As String = Path.Combine(p.Folder, "compare.csv")
            frmCostTrackingCompare.ExportComparison(xmlCompare, TalnoVel.My.Resources.XSL_TenderComparisonsCSV, strCsv)
            ' Walls appears with its estimate, an empty column, the tender figure and a change of
            ' 10; the provisional sums are unchanged, at 0.
            Assert.Contains("F10,""Walls"",2000.00,,2200.00,10", File.ReadAllText(strCsv))
            Assert.Contains(",""Provisional Sums"",500.00,,500.00,0", File.ReadAllText(strCsv))
            Dim arReport As New arCompare(xmlCompare, New clsPrintSettings, True)
            arReport.Run()
            ' The report shows Roof's fall as (-10%).
            Assert.Contains(arReport.Document.Pages.Cast(Of DataDynamics.ActiveReports.Document.Page)().SelectMany(Function(pg) pg.Items), Function(i) i.Text.Contains("(-10%)"))
        End Using
    End Sub

End Class

Public Class EditTests

    <Fact>
    Public Sub InstructionItemsAndAdditionalPayments_AreAddedAndAmended()
        Using p As New Program, d As New Dialogs
            p.Open(SampleSheet(1))
            d.Fill(Of frmItemDetailsWithCost)(Sub(f)
                                                  f.txtTitle.Text = "Extra door"
                                                  f.txtAgreed.Text = "400"
                                              End Sub)
            ' The first variation gets the key var00001.
            p.Manager.OFS_AddVariation()
            ' On amendment only the agreed cost is filled in; the title entered before is kept.
            d.Fill(Of frmItemDetailsWithCost)(Sub(f) f.txtAgreed.Text = "450")
            p.Manager.OFS_AmendVariation("var00001")
            Assert.Equal("Extra door", p.Sheet.Variations("var00001").Title)
            Assert.Equal(450.0, p.Sheet.Variations("var00001").AgreedCost)

            d.Fill(Of frmNewAdditionalPayment)(Sub(f)
                                                   f.txtTitle.Text = "Bonus"
                                                   f.txtCost.Text = "250"
                                               End Sub)
            p.Manager.OFS_AddAdditionalPayment()
            ' The first payment is keyed pay00001, and its cost is amended from 250 to 300.
            d.Fill(Of frmNewAdditionalPayment)(Sub(f) f.txtCost.Text = "300")
            p.Manager.OFS_AmendAdditionalPayment("pay00001")
            Assert.Equal(300.0, p.Sheet.AdditionalPayments("pay00001").AgreedCost)
            ' The contract sum is the sample's 6500 plus the variation's 450 and the payment's
            ' 300.
            Assert.Equal(6500 + 450 + 300, p.Sheet.ReturnContractSum())
        End Using
    End Sub

    <Fact>
    Public Sub ProgressPeriods_AreAddedWithCostsCarriedRenamedAndRemoved()
        Using p As New Program, d As New Dialogs
            p.Open(SampleSheet(1))
            d.Fill(Of frmNewProgressPeriod)(Sub(f) f.txtPPTitle.Text = "Month 2")
            ' Adding Month 2 creates period 2, and item 1's cost to date of 1000 is carried into
            ' it.
            AfterRedraw(Sub() p.Manager.OFS_AddProgressPeriod())
            Assert.Equal("Month 2", p.Sheet.ProgressPeriods("2").Title)
            Assert.Equal(1000.0, p.Sheet.ReturnItemCostToDate("1", "2"))

            d.Fill(Of frmNewProgressPeriod)(Sub(f) f.txtPPTitle.Text = "June")
            ' Amending period 2 changes only its title.
            AfterRedraw(Sub() p.Manager.OFS_AmendPPTitle("2"))
            Assert.Equal("June", p.Sheet.ProgressPeriods("2").Title)

            ' Period 2 is the current period here, so removing it leaves only period 1.
            p.Manager.RemoveCurrentProgressPeriod()
            Assert.Equal({"1"}, p.Sheet.ProgressPeriods.Select(Function(pp) pp.Index))
        End Using
    End Sub

    <Fact>
    Public Sub ContractItems_AreAddedMovedRenamedAndDeleted()
        Using p As New Program, d As New Dialogs
            p.Open(SampleSheet())
            ' The new item's key, title and cost are set through the form's properties rather than
            ' its text boxes.
            d.Fill(Of frmNewContractItem)(Sub(f)
                                              f.VisibleKey = "L10"
                                              f.Title = "Windows"
                                              f.Cost = 700
                                          End Sub)
            AfterRedraw(Sub() p.Manager.OFS_AddContractItem())
            ' The added item takes the key 03.
            Assert.Equal("Windows", p.Sheet.Constructions("03").Title)

            AfterRedraw(Sub() p.Manager.OFS_MoveContractItemUp("03"))
            ' Each move is checked by the order of titles after the two fixed items.
            Assert.Equal({"Walls", "Windows", "Roof"}, p.Sheet.Constructions.Skip(2).Select(Function(c) c.Title))
            AfterRedraw(Sub() p.Manager.OFS_MoveContractItemDown("2"))
            Assert.Equal({"Walls", "Roof", "Windows"}, p.Sheet.Constructions.Skip(2).Select(Function(c) c.Title))

            d.Fill(Of frmNewContractItem)(Sub(f) f.Title = "Roof tiles")
            AfterRedraw(Sub() p.Manager.OFS_RenameConstructionItem("2"))
            Assert.Equal("Roof tiles", p.Sheet.Constructions("2").Title)

            ' After the delete, no item is found under 03.
            AfterRedraw(Sub() p.Manager.OFS_DeleteContractItem("03"))
            Assert.Null(p.Sheet.Constructions("03"))
        End Using
    End Sub

    ' Removing an item and renaming the sheet or a contract item are changes: closing asks to save them.
    <Fact>
    Public Sub RemoveAndRenames_AskToBeSavedOnClose()
        ' There are three separate edits. Each runs on a fresh program and sheet, and each must
        ' leave the sheet marked as changed.
        Dim lstEdits As New List(Of Action(Of Program, Dialogs)) From {
            Sub(p, d) p.Manager.RemoveItem(SchedulerPriceableItemType.Construction, "2"),
            Sub(p, d)
                d.Fill(Of frmNewTitle)(Sub(f) f.txtNewTitle.Text = "Block B")
                AfterRedraw(Sub() p.Manager.OFS_RenameTitle())
            End Sub,
            Sub(p, d)
                d.Fill(Of frmNewContractItem)(Sub(f) f.Title = "Roof tiles")
                AfterRedraw(Sub() p.Manager.OFS_RenameConstructionItem("2"))
            End Sub}
        For Each edit As Action(Of Program, Dialogs) In lstEdits
            Using p As New Program, d As New Dialogs
                p.Open(SampleSheet())
                edit(p, d)
                ' No at the save prompt lets the close complete; the prompt itself shows that the
                ' edit counted as a change.
                d.MessageAnswer = DialogResult.No
                Assert.True(p.Main.CloseSpreadSheet())
                Assert.Contains(d.Shown, Function(s) s.Contains("Do you want to save the changes?"))
            End Using
        Next
    End Sub

    ' A negative cost written in brackets passes the payment's number check and is taken.
    <Fact>
    Public Sub AdditionalPayment_WithACostInBrackets_IsAdded()
        Using p As New Program, d As New Dialogs
            p.Open(SampleSheet(1))
            d.Fill(Of frmNewAdditionalPayment)(Sub(f)
                                                   f.txtTitle.Text = "Omission"
                                                   f.txtCost.Text = "(250)"
                                                   ' OK is clicked inside the fill action, so the
                                                   ' form's own number check runs on the bracketed
                                                   ' text.
                                                   f.btnOK.PerformClick()
                                               End Sub)
            p.Manager.OFS_AddAdditionalPayment()
            ' The brackets are read as a minus sign, giving -250.
            Assert.Equal(-250.0, p.Sheet.AdditionalPayments("pay00001").AgreedCost)
        End Using
    End Sub

    <Fact>
    Public Sub RenameTheSheet()
        Using p As New Program, d As New Dialogs
            p.Open(SampleSheet())
            d.Fill(Of frmNewTitle)(Sub(f) f.txtNewTitle.Text = "Block B")
            AfterRedraw(Sub() p.Manager.OFS_RenameTitle())
            Assert.Equal("Block B", p.Sheet.Title)
        End Using
    End Sub

End Class

Public Class CalculationAndViewTests

    <Fact>
    Public Sub TenderProgressAndCostCalculations_AndTheirCells()
        Dim objSheet As CostTrackingSpreadSheet = SampleSheet(2)
        ' The tender sum is 6500. In period 2, 2500 is due and the certified total to date is also
        ' 2500, with item 1 at 100%.
        Assert.Equal(6500.0, objSheet.ReturnTenderSum())
        Assert.Equal(2500.0, objSheet.ReturnAmountToPayThisProgressPeriod("2"))
        Assert.Equal(2500.0, objSheet.ReturnCertifiedCostToDate())
        Assert.Equal(100.0, objSheet.ReturnItemPercentageComplete(SchedulerPriceableItemType.Construction, "1", "2"))

        ' "-" asks for all periods, and the table's cells carry ids built from the item and the
        ' period.
        Dim xmlTable As Xml.XmlDocument = MainTable(objSheet, "-")
        Assert.Equal("£2,500.00", xmlTable.SelectSingleNode("//*[@id='tdPPTotal_2']").InnerText.Trim())
        Assert.Equal("£5,000.00", xmlTable.SelectSingleNode("//*[@id='tdTotal_2']").InnerText.Trim())
        ' Cell 1_1 holds item 1's percentage for period 1, which is 50. Cell 1_2_cost holds its
        ' period 2 cost as plain figures without the currency sign.
        Assert.Equal("50", xmlTable.SelectSingleNode("//*[@id='1_1']/@value").Value)
        Assert.Equal("2,000.00", xmlTable.SelectSingleNode("//*[@id='1_2_cost']/@value").Value)
        ' The tender sum cell keeps the currency sign, and its text must match exactly without
        ' trimming.
        Assert.Equal("£6,500.00", MainTable(SampleSheet(), "-").SelectSingleNode("//*[@id='td_TenderSum']").InnerText)
    End Sub

    <Fact>
    Public Sub FilterByPeriod_AndQuickNavigation()
        ' Filtering to period 2 removes period 1's cells and keeps period 2's.
        Dim xmlTable As Xml.XmlDocument = MainTable(SampleSheet(2), "2")
        Assert.Null(xmlTable.SelectSingleNode("//*[@id='1_1']"))
        Assert.NotNull(xmlTable.SelectSingleNode("//*[@id='1_2']"))

        Using p As New Program
            p.Open(SampleSheet())
            ' The quick-navigation form's HTML links each item row by its id and shows the item's
            ' key and title.
            Dim strHtml As String = CStr(Member(Member(p.Manager, "m_frmQuickNav"), "m_strHtml"))
            Assert.Contains("OFS_NavigateMain('tr_con_2')", strHtml)
            Assert.Contains("H60 Roof", strHtml)
        End Using
    End Sub

End Class

Public Class ToolsAndHelpTests

    <Fact>
    Public Sub LaunchTheScheduler_WithTheLinkedSchedule()
        Using p As New Program
            Dim strLog As String = Path.Combine(p.Folder, "launched.txt")
            Dim strExe As String = Path.Combine(p.Folder, "Scheduler.exe")
            ' A shell script under the program's file name writes the arguments it receives to the
            ' log file.
            File.WriteAllText(strExe, "#!/bin/sh" & vbLf & "echo ""$@"" > '" & strLog & "'" & vbLf)
            Process.Start("chmod", "+x """ & strExe & """").WaitForExit()
            ' The Installation key's InstallPath is set to the folder where the script sits, and
            ' the key tree is deleted in Finally.
            Using key As RegistryKey = Registry.LocalMachine.CreateSubKey("Software\QUAVABEX Ltd.\QUAVOVEXScheduler\Installation")
                key.SetValue("InstallPath", p.Folder)
            End Using
            Try
                Run(p.Main, "LaunchExternalApp", NBSCTShared.QUAVOVEXExternalApps.QUAVOVEXScheduler, "job.sdl")
                ' WaitFor polls until the script has written its log.
                Assert.True(WaitFor(Function() File.Exists(strLog)))
            Finally
                Registry.LocalMachine.DeleteSubKeyTree("Software\QUAVABEX Ltd.\QUAVOVEXScheduler", False)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub Options_LoadAndSaveTheProxySettings()
        Using p As New Program, d As New Dialogs
            ' Proxy values are set beforehand so the form can show them, and they are reset in
            ' Finally.
            QuadeLix.clsRegistry.ProxyHostname = "proxy.test"
            QuadeLix.clsRegistry.ProxyPort = 3128
            Try
                ' The fill action checks the shown address and changes the port; btnSave is given
                ' as the button that ends the form.
                d.Fill(Of frmOptions)(Sub(f)
                                          Assert.Equal("proxy.test", CType(Member(f.UcProxySettings1, "txtAddress"), TextBox).Text)
                                          CType(Member(f.UcProxySettings1, "txtPort"), TextBox).Text = "8080"
                                      End Sub, Function(f) f.btnSave)
                Run(p.Main, "mnuOptions_Click", Nothing, EventArgs.Empty)
                Assert.Contains("frmOptions: Options", d.Shown)
                ' After the handler runs, the saved port is 8080.
                Assert.Equal(8080, QuadeLix.clsRegistry.ProxyPort)
            Finally
                QuadeLix.clsRegistry.ProxyHostname = ""
                QuadeLix.clsRegistry.ProxyPort = 0
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub AboutAndCheckForUpdates()
        Using server As New UpdateServerFixture, p As New Program, d As New Dialogs
            Run(p.Main, "tsm_Help_AboutCosting_Click", Nothing, EventArgs.Empty)
            ' Both About and the update check are reached through their menu handlers.
            Assert.Contains(d.Shown, Function(s) s.StartsWith("frmAbout: About Cost Tracking"))

            Run(p.Main, "mnuCheckForUpdates_Click", Nothing, EventArgs.Empty)
            ' The test waits for m_boolCheckUpdates to clear before reading the update object.
            Assert.True(WaitFor(Function() Not CBool(Member(p.Main, "m_boolCheckUpdates"))))
            Assert.Equal("http://127.0.0.1:1/c.htm", CType(Member(p.Main, "m_objOnlineUpdates"), QuadeLix.clsQUAVOVEXOnlineUpdates).InfoURL)
        End Using
    End Sub

End Class

Public Class ErrorPathTests

    <Fact>
    Public Sub OpeningAMissingFile_AsksToBrowseAndOpensNothing()
        Using p As New Program, d As New Dialogs
            ' No answers the offer to browse for the missing file, so nothing is opened and no
            ' title is recorded.
            d.MessageAnswer = DialogResult.No
            p.Main.OpenSpreadSheet(Path.Combine(p.Folder, "gone.sdlx"))
            Assert.Contains(d.Shown, Function(s) s.Contains("Unable to locate spreadsheet."))
            Assert.Empty(p.Titles)
        End Using
    End Sub

    <Fact>
    Public Sub NewSpreadsheet_FromAReadOnlySource_IsRefused()
        Using p As New Program, d As New Dialogs
            Dim strSpec As String = Path.Combine(p.Folder, "job.spec")
            File.WriteAllText(strSpec, "<Specification Title='Job'><StyleSheet/></Specification>")
            ' The source spec is made read-only; creation must then return False, show the
            ' read-only message and write no output file.
            File.SetAttributes(strSpec, FileAttributes.ReadOnly)
            Dim strFile As String = Path.Combine(p.Folder, "Spec.sdlx")
            Assert.False(CBool(Run(p.Main, "CreateSpreadSheet", "Spec", strFile, NBSCTShared.QUAVOVEXFileType.QUAVOVEXBuildingSpecification, strSpec, Nothing, "GPB")))
            Assert.Contains(d.Shown, Function(s) s.Contains("from the selected specification. The file is read-only."))
            Assert.False(File.Exists(strFile))
            ' The attribute is restored before the Using block ends.
            File.SetAttributes(strSpec, FileAttributes.Normal)
        End Using
    End Sub

End Class
