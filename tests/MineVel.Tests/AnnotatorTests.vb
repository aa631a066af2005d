Imports System.IO
Imports System.Windows.Forms
Imports MineVel
Imports Xunit

''' <summary>
''' The Annotator's jobs, driven through ucAnnotationControl as the Annotator program hosts it.
''' </summary>
<Collection("WinForms")>
Public Class AnnotatorTests
    Implements IDisposable

    ''' <summary>
    ''' Settings are reset before each test so that a value one test changes, such as the
    ''' always-on-top flag or tanDate, can't leak into the next; Dispose resets them again
    ''' afterwards.
    ''' </summary>
    Public Sub New()
        ResetSettings()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ResetSettings()
    End Sub

    <Fact>
    Public Sub StartsOnTheStartPageWithNothingOpen()
        ' This is the baseline the other tests move away from: the start page is visible, Close is
        ' disabled and the tree is empty because no file has been opened.
        Using h As New Host
            Assert.True(h.Control.wbStartUp.Visible)
            Assert.False(h.Control.mnuFileClose.Enabled)
            Assert.Empty(h.Tree.Nodes)
        End Using
    End Sub

    <Fact>
    Public Sub OpensASpecificationAsItsTree()
        Dim strFile As String = Write("Office.spec", SPEC)
        Using h As New Host
            h.Control.OpenFile(strFile)
            ' One open is expected to record exactly one title, and that title holds only the file
            ' name, without its folder.
            Assert.Equal({"Office.spec"}, h.Titles)
            ' Paths are node FullPaths in depth-first order, joined with the tree's backslash
            ' separator. The fixture gives seven nodes: two groups, each with one section, where
            ' A10 has one clause and F10 has two.
            Assert.Equal({"A Preliminaries", "A Preliminaries\A10 Project particulars", "A Preliminaries\A10 Project particulars\110 The project",
                          "F Masonry", "F Masonry\F10 Brick walling", "F Masonry\F10 Brick walling\110 Clay facing brickwork",
                          "F Masonry\F10 Brick walling\130 Concrete blockwork"}, h.Paths())
            Assert.False(h.Control.wbStartUp.Visible)
            ' Clause 130 is the excluded one in this fixture, and the hide-excluded and
            ' UpdateAnnotations tests rely on that same clause.
            Assert.Equal(ImageIndexes.Exclude, CType(h.Node("F Masonry\F10 Brick walling\130 Concrete blockwork").ImageIndex, ImageIndexes))
        End Using
    End Sub

    <Fact>
    Public Sub OpensACostTrackingSheetGroupedByHeading()
        Dim strFile As String = Write("Office.sdlx", COST_SHEET)
        Using h As New Host
            h.Control.OpenFile(strFile)
            ' Items are numbered 1 to 3 across the whole sheet rather than from 1 under each
            ' heading, so item 3 sits under the second heading.
            Assert.Equal({"Groundworks", "Groundworks\1 Walls", "Groundworks\2 Drains", "Plumbing", "Plumbing\3 Pipes"}, h.Paths())
        End Using
    End Sub

    <Fact>
    Public Sub OpensAScheduleAsItsHeadingsAndConstructions()
        ' The extension is matched in any case.
        Dim strUpper As String = Path.Combine(NewFolder(), "WORKS.SDL")
        ' The same schedule is copied under an upper-case name, and both files are then opened
        ' with one host. Because Paths is compared as a whole list, each open must replace the
        ' tree rather than add to it.
        File.Copy(MakeSchedule(), strUpper)
        Using h As New Host, d As New Dialogs
            For Each strFile As String In {strUpper, MakeSchedule()}
                h.Control.OpenFile(strFile)
                Assert.Equal({"10 Groundworks", "10 Groundworks\1 Walls", "10 Groundworks\2 Drains"}, h.Paths())
            Next
        End Using
    End Sub

    <Fact>
    Public Sub OpensAJobFileAsItsClassification()
        Using h As New Host, d As New Dialogs
            h.Control.OpenFile(MakeJob())
            ' Opening a job must not show any dialog, which shows that the file's database version
            ' is accepted as it stands.
            Assert.Empty(d.Shown)
            Assert.Contains("24 Structures\67 Walls\09 Masonry walls\Facing brickwork (24-67-09/310)", h.Paths())
        End Using
    End Sub

    <Fact>
    Public Sub AJobOfANewerDatabaseAsksForANewerAnnotator()
        Dim strJob As String = MakeJob()
        Using conn As New System.Data.SQLite.SQLiteConnection("Data Source=" & strJob)
            conn.Open()
            ' The job's database is edited in place to carry a higher DatabaseVersion than the one
            ' it was made with, so that opening it hits the version check.
            Using cmd As New System.Data.SQLite.SQLiteCommand("UPDATE Document SET DatabaseVersion = '1.10' WHERE ID = 1", conn)
                cmd.ExecuteNonQuery()
            End Using
        End Using
        Dim lstTexts As New List(Of String)
        Try
            Using h As New Host, d As New Dialogs
                d.AnswerNamed("MessageBoxForm", Sub(f)
                                                    ' The message form keeps its text in a private
                                                    ' field, so the text is read by reflection before
                                                    ' the form is dismissed with OK.
                                                    lstTexts.Add(CStr(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)))
                                                    f.DialogResult = DialogResult.OK
                                                End Sub)
                h.Control.OpenFile(strJob)
            End Using
        Finally
            ' SuppressVersionError is process-wide state, so it is cleared in Finally; this keeps
            ' later tests from inheriting it even when the open throws.
            GlobalOptions.SuppressVersionError = False
        End Try
        Assert.Contains(lstTexts, Function(t) t.Contains("Upgrade to the latest version of QUAVOVEX Annotator"))
    End Sub

    <Fact>
    Public Sub AJobWithCreateGuidanceGivesItsManufacturerTabBackToTheNextFile()
        Const TOOLS As String = "SOFTWARE\QUAVABEX Ltd.\QUAVOVEX Tools"
        ' This writes under LocalMachine, so the test needs write access to that hive. The value
        ' switches the control into its create-guidance mode for jobs.
        Using reg = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(TOOLS & "\QUAVOVEX Annotator")
            reg.SetValue("QUAVOVEXCreateGuidanceURL", "http://guidance.example/")
        End Using
        Try
            Using h As New Host, d As New Dialogs
                h.Control.OpenFile(MakeJob())
                ' While a job is open in this mode, the manufacturer tab is taken out of tcMain.
                Assert.DoesNotContain(h.Control.tpManuf, h.Control.tcMain.TabPages.Cast(Of TabPage)())
                h.Control.OpenFile(Write("Office.spec", SPEC))
                ' Opening a specification next and clicking the toolbar button must select the tab
                ' again, which proves it was put back.
                h.Control.tsbManuf.PerformClick()
                Assert.Same(h.Control.tpManuf, h.Control.tcMain.SelectedTab)
            End Using
        Finally
            ' The whole tools key is removed, and False stops the call from throwing if the key is
            ' already gone.
            Microsoft.Win32.Registry.LocalMachine.DeleteSubKeyTree(TOOLS, False)
        End Try
    End Sub

    <Fact>
    Public Sub ClosingReturnsToTheStartPage()
        Using h As New Host
            h.Control.OpenFile(Write("Office.spec", SPEC))
            h.Control.mnuFileClose.PerformClick()
            Assert.Empty(h.Tree.Nodes)
            Assert.True(h.Control.wbStartUp.Visible)
            ' Closing pushes an empty title after the file's own title.
            Assert.Equal("", h.Titles.Last())
        End Using
    End Sub

    <Fact>
    Public Sub ResetTanRebuildsTheCachedTree()
        Dim strFile As String = Write("Office.spec", SPEC)
        ' The cache path is the file's folder plus docinfo, with the file name's dot replaced by a
        ' dash and .tan appended.
        Dim strTan As String = Path.Combine(Path.GetDirectoryName(strFile), "docinfo", "Office-spec.tan")
        ' The spec is dated 10 minutes ago and the reset date one hour ago. The cache written on
        ' the first open is therefore later than both, which is what lets it be reused.
        File.SetLastWriteTime(strFile, Date.Now.AddMinutes(-10))
        Global.MineVel.My.MySettings.Default.tanDate = Date.Now.AddHours(-1)
        Using h As New Host, d As New Dialogs
            h.Control.OpenFile(strFile)
            Assert.True(File.Exists(strTan))
            ' A later cache file is used as it stands, until the reset date passes it.
            File.WriteAllText(strTan, File.ReadAllText(strTan).Replace("The project", "Cached title"), Text.Encoding.Unicode)
            ' Dating the cache one minute ago keeps it later than the spec (−10 min) and tanDate
            ' (−1 h), so the next open reads it.
            File.SetLastWriteTime(strTan, Date.Now.AddMinutes(-1))
            h.Control.OpenFile(strFile)
            Assert.Contains("A Preliminaries\A10 Project particulars\110 Cached title", h.Paths())
            h.Control.ResetTanFileDate()
            h.Control.OpenFile(strFile)
            ' After ResetTanFileDate the reopen rebuilds from the spec without any prompt, and the
            ' original title returns.
            Assert.Empty(d.Shown)
            Assert.Contains("A Preliminaries\A10 Project particulars\110 The project", h.Paths())
        End Using
    End Sub

    <Fact>
    Public Sub CopyPutsTheClauseOnTheClipboardAndRaisesAnnotationSelected()
        Using h As New Host
            h.Control.OpenFile(Write("Office.spec", SPEC))
            h.Tree.SelectedNode = h.Node("F Masonry\F10 Brick walling\110 Clay facing brickwork")
            h.Control.btnCopy.PerformClick()
            ' The copied text is group plus section, a slash, the clause number, then the title.
            ' HiddenNumber joins the same three parts with underscores.
            Assert.Equal("F10/110 Clay facing brickwork", Clipboard.GetText())
            ' Selected gathers the AnnotationSelected events, and Assert.Single shows that one
            ' click raises exactly one.
            Dim ann As Annotation = Assert.Single(h.Selected)
            Assert.Equal({"F", "10", "110", "F_10_110", "Clay facing brickwork"}, {ann.Group, ann.SectionKey, ann.Number, ann.HiddenNumber, ann.QUAVOVEXTitle})
            ' Ctrl+C on the tree copies too.
            h.Tree.SelectedNode = h.Node("A Preliminaries\A10 Project particulars\110 The project")
            ' OnKeyDown is protected, so it is invoked by reflection to deliver Ctrl+C without
            ' needing focus or a message loop.
            GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
                Invoke(h.Tree, {New KeyEventArgs(Keys.Control Or Keys.C)})
            Assert.Equal("A10/110 The project", Clipboard.GetText())
        End Using
    End Sub

    <Fact>
    Public Sub CopyWithoutClipboardOnlyRaisesTheEvent()
        Using h As New Host
            h.Control.OpenFile(Write("Office.spec", SPEC))
            ' SetCopyButton with False turns clipboard copying off and relabels the button. The
            ' clipboard is preset beforehand so that any write to it would show.
            h.Control.SetCopyButton(False, "Annotate")
            Clipboard.SetText("unchanged")
            h.Tree.SelectedNode = h.Node("A Preliminaries\A10 Project particulars\110 The project")
            h.Control.btnCopy.PerformClick()
            Assert.Equal("unchanged", Clipboard.GetText())
            Assert.Equal("A_10_110", Assert.Single(h.Selected).HiddenNumber)
            Assert.Equal("Annotate", h.Control.btnCopy.Text)
        End Using
    End Sub

    <Fact>
    Public Sub AlwaysOnTopTogglesTheWindowAndTheSetting()
        Using h As New Host
            ' Each click flips both the host form's TopMost and the control's own topMost field,
            ' and the two must stay in step.
            h.Control.mnuToolsAlwaysOnTop.PerformClick()
            Assert.True(h.Form.TopMost)
            Assert.True(h.Control.topMost)
            h.Control.mnuToolsAlwaysOnTop.PerformClick()
            Assert.False(h.Form.TopMost)
            Assert.False(h.Control.topMost)
        End Using
    End Sub

    <Fact>
    Public Sub HideExcludedClausesRebuildsTheTreeWithoutThem()
        Using h As New Host
            h.Control.OpenFile(Write("Office.spec", SPEC))
            h.Control.mnuToolsHideExcluded.PerformClick()
            Assert.DoesNotContain("F Masonry\F10 Brick walling\130 Concrete blockwork", h.Paths())
            Assert.Contains("F Masonry\F10 Brick walling\110 Clay facing brickwork", h.Paths())
            ' A schedule's tree is built again as well.
            h.Control.OpenFile(MakeSchedule())
            ' With a schedule open, a second click still rebuilds the tree, and the schedule's
            ' paths come out as before.
            h.Control.mnuToolsHideExcluded.PerformClick()
            Assert.Equal({"10 Groundworks", "10 Groundworks\1 Walls", "10 Groundworks\2 Drains"}, h.Paths())
        End Using
    End Sub

    <Fact>
    Public Sub FindBarCountsMovesAndHighlights()
        Using h As New Host
            h.Control.OpenFile(Write("Office.spec", SPEC))
            h.Control.mnuToolsFind.PerformClick()
            Assert.True(h.Control.pnlFindToolBar.Visible)
            h.Control.tsCFQuery.Text = "brick"
            ' The count is taken from node text and is case-insensitive: "F10 Brick walling" and
            ' "110 Clay facing brickwork" match, while "130 Concrete blockwork" does not. That
            ' gives 2.
            Assert.Equal("2 Matches", h.Control.tsCFCount.Text)
            h.Control.tsCFNext.PerformClick()
            Dim first As TreeNode = h.Tree.SelectedNode
            Assert.Contains("brick", first.FullPath.ToLower())
            h.Control.tsCFNext.PerformClick()
            ' Next moves from the first match to the second, and Previous returns to the same node
            ' object.
            Assert.NotSame(first, h.Tree.SelectedNode)
            h.Control.tsCFPrevious.PerformClick()
            Assert.Same(first, h.Tree.SelectedNode)
            h.Control.tsCFHighlightAll.Checked = True
            Assert.Equal(Drawing.Color.Yellow, h.Node("F Masonry\F10 Brick walling").BackColor)
            ' Highlight All paints matches yellow and leaves other nodes at Color.Empty, the
            ' default back colour.
            Assert.Equal(Drawing.Color.Empty, h.Node("A Preliminaries").BackColor)
        End Using
    End Sub

    <Fact>
    Public Sub GuidanceTabStaysBehindTheLicenceCheck()
        Using h As New Host
            h.Control.OpenFile(Write("Office.spec", SPEC))
            h.Tree.SelectedNode = h.Node("F Masonry\F10 Brick walling\110 Clay facing brickwork")
            h.Control.tcMain.SelectedTab = h.Control.tpGuidance
            ' The licence flag is private and is read by reflection. It is False here, yet
            ' selecting the guidance tab still checks its toolbar button.
            Assert.Equal(False, GetType(ucAnnotationControl).GetField("m_bValidLicence", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(h.Control))
            Assert.True(h.Control.tsbGuidance.Checked)
        End Using
    End Sub

    <Fact>
    Public Sub ManufacturerTabShowsTheClausesProductPage()
        Using h As New Host
            h.Control.OpenFile(Write("Office.spec", SPEC))
            h.Tree.SelectedNode = h.Node("F Masonry\F10 Brick walling\110 Clay facing brickwork")
            h.Control.tcMain.SelectedTab = h.Control.tpManuf
            ' The URL puts the selected clause's group, section and number into the g, ws and c
            ' query values, appended to the base address in modAnnot.
            Assert.Equal(modAnnot.g_strQUAVOVEXPlusURL & "/QUAVOVEXPlusManufacturerCollection.aspx?g=F&ws=10&c=110&ll=QUAVOVEXBuildingFull",
                         GetType(ucAnnotationControl).GetField("m_strManuf_URL", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(h.Control))
            Assert.True(h.Control.tsbManuf.Checked)
        End Using
    End Sub

    <Fact>
    Public Sub ContextMenuCollapsesAndExpandsAll()
        Using h As New Host
            h.Control.OpenFile(Write("Office.spec", SPEC))
            ' ClickTreeMenu finds the tree's context-menu item by its name. After collapsing,
            ' every root must be shut.
            h.ClickTreeMenu("tsmi_CollapseAllNodes")
            Assert.All(h.Tree.Nodes.Cast(Of TreeNode)(), Sub(n) Assert.False(n.IsExpanded))
            h.ClickTreeMenu("tsmi_ExpandAllNodes")
            Assert.True(h.Node("F Masonry\F10 Brick walling").IsExpanded)
        End Using
    End Sub

    <Fact>
    Public Sub ViewItemInDocumentSaysSoWhenNoProductIsInstalled()
        Using h As New Host, d As New Dialogs
            h.Control.OpenFile(Write("Office.spec", SPEC))
            h.Tree.SelectedNode = h.Node("F Masonry\F10 Brick walling\110 Clay facing brickwork")
            h.ClickTreeMenu("tsmi_ViewInParentDoc")
            ' With no product installed, the menu item shows exactly one message instead of
            ' starting anything.
            Assert.Single(d.Shown)
            ' With the Viewer installed, a schedule's item starts it with \an and the path.
            Dim strSchedule As String = MakeSchedule()
            h.Control.OpenFile(strSchedule)
            h.Tree.SelectedNode = h.Node("10 Groundworks\1 Walls")
            ' ViewerArguments returns the arguments the viewer would have received, each in
            ' brackets: the \an switch followed by the schedule's full path.
            Assert.Equal("[\an][" & strSchedule & "]", ViewerArguments(Sub() h.ClickTreeMenu("tsmi_ViewInParentDoc")))
        End Using
    End Sub

    <Fact>
    Public Sub ExportWritesTheTreeAsXmlAndAsText()
        Dim strXml As String = Path.Combine(NewFolder(), "tree.xml")
        Dim strText As String = Path.ChangeExtension(strXml, ".txt")
        Using h As New Host, d As New Dialogs
            h.Control.OpenFile(Write("Office.spec", SPEC))
            d.Answer(Of frmExport)(Sub(f)
                                       f.txtPath.Text = strXml
                                       f.btnExport.PerformClick()
                                   End Sub)
            ' The export form is answered with a path and its Export button; the toolbar click
            ' then opens it.
            h.Control.tsbExport.PerformClick()
            Dim xmlOut As New Xml.XmlDocument
            xmlOut.Load(strXml)
            ' The XML holds one TreeNode element for each of the seven tree nodes, at any depth
            ' under TreeNodes.
            Assert.Equal(7, xmlOut.SelectNodes("/TreeNodes//TreeNode").Count)
            Using f As New frmExport(h.Tree, "Office.spec")
                ' Calling Export directly with False writes the text form to the .txt path. Each
                ' node's copy text appears there as a CopyText line.
                f.Export(strText, False)
            End Using
            Assert.Contains("CopyText=F10/110 Clay facing brickwork", File.ReadAllText(strText))
        End Using
    End Sub

    <Fact>
    Public Sub OptionsChangeHowCopiedTextIsCased()
        Using h As New Host, d As New Dialogs
            h.Control.OpenFile(Write("Office.spec", SPEC))
            d.Answer(Of frmOptions)(Sub(f)
                                        f.rbUpperCase.Checked = True
                                        f.btnOK.PerformClick()
                                    End Sub)
            h.Control.mnuOptions.PerformClick()
            h.Tree.SelectedNode = h.Node("F Masonry\F10 Brick walling\110 Clay facing brickwork")
            h.Control.btnCopy.PerformClick()
            ' The upper-case option changes only the title part of the copied text; the clause
            ' reference was already upper case.
            Assert.Equal("F10/110 CLAY FACING BRICKWORK", Clipboard.GetText())
        End Using
    End Sub

    <Fact>
    Public Sub CheckForUpdatesSaysWhetherTheSoftwareIsUpToDate()
        Dim strVersions As String = Write("versions.xml",
            "<Versions><Product><ID>NorroVio</ID><Version>0.0.0.1</Version><RequiredVersion>0.0.0.1</RequiredVersion><URLDownload/><URLInfo/></Product></Versions>")
        ' Binding to port 0 lets the OS choose a free port. The listener is stopped straight away
        ' so that the version server can take that port.
        Dim objPort As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        objPort.Start()
        Dim intPort As Integer = CType(objPort.LocalEndpoint, Net.IPEndPoint).Port
        objPort.Stop()
        Dim objServer As New UpdateServer.VersionServer("http://127.0.0.1:" & intPort & "/", strVersions)
        objServer.Start()
        ' The update client's own setting (QuadeLix keeps it internal) points at the stand-in.
        Dim objSettings = CType(GetType(QuadeLix.clsQUAVOVEXOnlineUpdates).Assembly.GetType("QuadeLix.My.MySettings").GetProperty("Default").GetValue(Nothing), Configuration.ApplicationSettingsBase)
        objSettings("QuadeLix_QUAVOVEXOnlineUpdates_Service") = "http://127.0.0.1:" & intPort & "/VersionInfo.asmx"
        ' An empty WebProxy has no address, so the requests go straight to the loopback server.
        QuadeLix.ProxySettings.ProxyInformation = New Net.WebProxy()
        Dim fiMessage = GetType(ucAnnotationControl).GetField("m_strUpdateMessage", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Try
            Using h As New Host
                h.Control.mnuCheckForUpdates.PerformClick()
                Dim dtEnd As Date = Date.Now.AddSeconds(20)
                ' The message is set only after the click returns, so the loop pumps Windows
                ' messages and waits up to 20 seconds for it to appear.
                While CStr(fiMessage.GetValue(h.Control)) = "" AndAlso Date.Now < dtEnd
                    Application.DoEvents()
                    Threading.Thread.Sleep(20)
                End While
                Assert.Equal("Your software is currently up to date", fiMessage.GetValue(h.Control))
            End Using
        Finally
            ' The server is stopped in Finally so the port is released even when the assertion
            ' fails.
            objServer.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub AboutShowsTheAboutBox()
        Using h As New Host, d As New Dialogs
            h.Control.mnuAbout.PerformClick()
            ' Shown records dialog type names, and exactly one is expected: frmAbout.
            Assert.Equal({"frmAbout"}, d.Shown)
        End Using
    End Sub

End Class

''' <summary>
''' AnnotationManager, the class the command-file program and other callers use.
''' </summary>
<Collection("WinForms")>
Public Class AnnotationManagerTests

    Public Sub New()
        ' This class has no Dispose, so settings are only reset before each test.
        ResetSettings()
    End Sub

    <Fact>
    Public Sub SelectAnnotationReturnsTheClausePickedInThePicker()
        Dim strFile As String = Write("Office.spec", SPEC)
        Using d As New Dialogs
            d.Answer(Of frmAnnotationPicker)(Sub(f)
                                                 Dim tv As TreeView = f.acQuavovexMain.tvFilePreview
                                                 ' The node at Nodes(1).Nodes(0).Nodes(0) is F
                                                 ' Masonry, then F10, then clause 110, which is why
                                                 ' F_10_110 comes back. The answer waits until the
                                                 ' picker's tree is filled.
                                                 tv.SelectedNode = tv.Nodes(1).Nodes(0).Nodes(0)
                                                 f.acQuavovexMain.btnCopy.PerformClick()
                                             End Sub, Function(f) f.acQuavovexMain.tvFilePreview.Nodes.Count > 0)
            Dim ann As Annotation = New AnnotationManager().SelectAnnotation(strFile)
            Assert.Equal("F_10_110", ann.HiddenNumber)
        End Using
    End Sub

    <Fact>
    Public Sub ShowGuidanceAndManufacturersInfoOpenThePickerOnTheirTab()
        Dim strFile As String = Write("Office.spec", SPEC)
        Dim lstTabs As New List(Of String)
        Using d As New Dialogs
            d.Answer(Of frmAnnotationPicker)(Sub(f)
                                                 lstTabs.Add(f.acQuavovexMain.tcMain.SelectedTab.Name)
                                                 ' The picker is closed without a selection, after
                                                 ' the tab it opened on has been recorded.
                                                 f.Close()
                                             End Sub, Function(f) f.acQuavovexMain.tvFilePreview.Nodes.Count > 0)
            Dim objManager As New AnnotationManager()
            objManager.ShowGuidance(strFile)
            objManager.ShowManufacturersInfo(strFile)
        End Using
        ' Each call opens its own picker, and the picker starts on the matching tab in call order.
        Assert.Equal({"tpGuidance", "tpManuf"}, lstTabs)
    End Sub

    <Fact>
    Public Sub SelectSpecificationReturnsEmptyWhenCancelled()
        Using d As New Dialogs
            ' The dialog ends without a choice, and the method returns an empty string.
            Assert.Equal("", New AnnotationManager().SelectSpecification())
            Assert.NotEmpty(d.Shown)
        End Using
    End Sub

    <Fact>
    Public Sub LaunchSpecificationSaysSoWhenNoProductIsInstalled()
        Using d As New Dialogs
            Assert.False(New AnnotationManager().LaunchSpecification(Write("Office.spec", SPEC), New Annotation With {.Group = "F", .SectionKey = "10", .Number = "110"}))
            ' When nothing can show the clause, the method returns False after showing one
            ' message.
            Assert.Single(d.Shown)
        End Using
    End Sub

    <Fact>
    Public Sub LaunchSpecificationSaysSoWhenTheViewerStarts()
        Dim bLaunched As Boolean
        ' The call returns True when the viewer is started through the ViewerArguments hook.
        ViewerArguments(Sub() bLaunched = New AnnotationManager().LaunchSpecification(Write("Office.spec", SPEC)))
        Assert.True(bLaunched)
    End Sub

    <Fact>
    Public Sub UpdateAnnotationsRefreshesTitlesAndBlanksLostClauses()
        Dim objAnnotations As New Annotations
        ' Annotations are matched to clauses by HiddenNumber; the stored titles start as "old" so
        ' that changes show.
        objAnnotations.Add(New Annotation With {.HiddenNumber = "F_10_110", .NBSTitle = "old"})
        objAnnotations.Add(New Annotation With {.HiddenNumber = "F_10_130", .NBSTitle = "old"})
        objAnnotations.Add(New Annotation With {.HiddenNumber = "F_10_999", .NBSTitle = "old"})
        Call New AnnotationManager().UpdateAnnotations(Write("Office.spec", SPEC), objAnnotations)
        Assert.Equal("Clay facing brickwork", objAnnotations.Item(0).NBSTitle)
        ' DisplayTitle is rebuilt in the same clause-reference form the copy button uses.
        Assert.Equal("F10/110 Clay facing brickwork", objAnnotations.Item(0).DisplayTitle)
        ' An excluded clause (status 30) and a missing one are blanked.
        Assert.Equal("", objAnnotations.Item(1).NBSTitle)
        Assert.Equal("", objAnnotations.Item(2).NBSTitle)
    End Sub

    <Fact>
    Public Sub UpdateAnnotationsKeepsTitlesWhenTheScheduleCannotBeOpened()
        Dim objAnnotations As New Annotations
        objAnnotations.Add(New Annotation With {.HiddenNumber = "65_2269", .NBSTitle = "old"})
        ' When the file can't be read as a schedule, no annotation is touched and the stored
        ' titles stay.
        Call New AnnotationManager().UpdateAnnotations(Write("Broken.sdl", "not a schedule"), objAnnotations)
        Assert.Equal("old", objAnnotations.Item(0).NBSTitle)
    End Sub

    <Fact>
    Public Sub DisplayReportShowsTheAnnotationsOfAReportFile()
        Dim strReport As String = ResourceFile("report.xml",
            "<nbsReport><annotations><annotation><section>F</section><code>10</code><number>110</number><nbsTitle>Clay facing brickwork</nbsTitle></annotation>" &
            "<annotation><section>F</section><code>10</code><number>999</number></annotation></annotations></nbsReport>")
        Dim lstStatus As New List(Of String)
        Using d As New Dialogs
            d.Answer(Of frmReport)(Sub(f)
                                       ' Sub-item 6 is the status column of each report row.
                                       lstStatus.AddRange(f.lvReport.Items.Cast(Of ListViewItem)().Select(Function(i) i.SubItems(6).Text))
                                       f.Close()
                                   End Sub)
            Call New AnnotationManager().DisplayReport("Office.spec", "model.dwg", strReport)
        End Using
        ' A clause that is found leaves its status blank, while the missing clause 999 is flagged.
        Assert.Equal({"", "Not found in the document"}, lstStatus)
    End Sub

    <Fact>
    Public Sub TheSchemasAcceptCommandResultAndReportFilesAndRejectOthers()
        Dim strCommand As String = ResourceFile("command.xml",
            "<nbsCommand parent='CAD' version='1'><displayClause commandID='1'><nbsPath>a.spec</nbsPath>" &
            "<annotation><section>F</section><code>10</code><number>110</number></annotation></displayClause></nbsCommand>")
        Dim strResult As String = ResourceFile("result.xml",
            "<nbsResult parent='NBSAWPI' version='1'><displayClause commandID='1' error='specificationNotFound' errorDetails='x'/></nbsResult>")
        Dim strWrong As String = ResourceFile("wrong.xml", "<nbsCommand><openEverything commandID='1'/></nbsCommand>")
        ' ValidateXML returns an empty string on success and a message otherwise; the command file
        ' passes against the command schema.
        Assert.Equal("", modAnnot.ValidateXML(strCommand, AnnotationManager.XSD_NBSCommands()))
        Assert.Equal("", modAnnot.ValidateXML(strResult, AnnotationManager.XSD_NBSResults()))
        ' An unknown element under the command root fails, and a valid command file still fails
        ' against the report schema.
        Assert.NotEqual("", modAnnot.ValidateXML(strWrong, AnnotationManager.XSD_NBSCommands()))
        Assert.NotEqual("", modAnnot.ValidateXML(strCommand, AnnotationManager.XSD_NBSReport()))
    End Sub

End Class
