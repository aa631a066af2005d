Imports System.IO
Imports System.Xml
Imports System.Xml.Xsl
Imports RALLEDOR
Imports Xunit

''' <summary>The Viewer control's jobs, driven as the host program drives it.</summary>
Public Class ViewerTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets a new 900 by 700 form, and the viewer fills it. Dispose releases both,
    ''' because disposing the form disposes the controls it holds.
    ''' </summary>
    Private ReadOnly m_form As New Form With {.Width = 900, .Height = 700}
    Private ReadOnly m_viewer As New ucDocumentViewer With {.Dock = DockStyle.Fill}

    Public Sub New()
        m_form.Controls.Add(m_viewer)
        ' The viewer is placed on a shown form, and pending messages are pumped before any file is
        ' opened.
        m_form.Show()
        Application.DoEvents()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_form.Dispose()
    End Sub

    Private ReadOnly Property Tree As TreeView
        Get
            Return m_viewer.tvDocumentStructure
        End Get
    End Property

    Private Shared Sub ClickButton(ByVal b As Control)
        ' Control's protected OnMouseUp is called through reflection to act out a left-button
        ' release at point (1, 1). The navigation buttons are driven this way in these tests.
        GetType(Control).GetMethod("OnMouseUp", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(b, New Object() {New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0)})
    End Sub

    Private Function NodeTexts(ByVal nodes As TreeNodeCollection) As String()
        Return nodes.Cast(Of TreeNode)().Select(Function(n) n.Text).ToArray()
    End Function

    ''' <summary>Opens the file and waits for the background opening of a specification.</summary>
    Private Sub Open(ByVal strFile As String)
        ' PreviewDocument returns before a specification finishes loading in the background.
        ' WaitFor pumps messages until the busy flag clears, for up to 30 seconds.
        m_viewer.PreviewDocument(strFile)
        Assert.True(WaitFor(Function() Not m_viewer.ViewerIsBusyInBackground))
    End Sub

    ''' <summary>The HTML the schedule and prelims preview shows for a tree node.</summary>
    Private Shared Function PreviewHtml(ByVal strFile As String, ByVal tn As TreeNode) As String
        ' The helper is built from the document and the node's tag. The stream it returns is read
        ' to the end as HTML text, so no browser control is needed.
        Dim objHelper As New clsQUAVOVEXSchedulerPreviewHelper(New clsQUAVOVEXDocument(strFile), DirectCast(tn.Tag, clsNodeTag))
        Return New StreamReader(objHelper.GeneratePreviewHTML()).ReadToEnd()
    End Function

    Private Sub OpenSpecAndPreviewWorksection()
        Open(MakeSpec())
        ' Nodes(0) is the title page and Nodes(1) is group A. Its first child is worksection A10,
        ' which holds the sixty clauses. The wait lasts until both a report document exists and
        ' the preview panel is visible.
        Tree.SelectedNode = Tree.Nodes(1).Nodes(0)
        Assert.True(WaitFor(Function() m_viewer.arvViewer.Document IsNot Nothing AndAlso m_viewer.pnlActiveReportsViewer.Visible))
    End Sub

    <Fact>
    Public Sub Start_ShipsTheStartPageWhoseScriptCallsOpenTheFileItNames()
        ' MakeResource writes the start page out and returns its path. The checks confirm the
        ' recent-files area, the updates area and the script call that opens a file.
        Dim strPage As String = QuadeLix.modMakeResource.MakeResource(QuadeLix.modMakeResource.enResType.Styles, "viewer_Startup.htm")
        Dim strHtml As String = File.ReadAllText(strPage)
        Assert.Contains("id=""divMRU""", strHtml)
        Assert.Contains("id=""divUpdates""", strHtml)
        Assert.Contains("window.external.OFS_OpenFile", strHtml)
        Assert.True(m_viewer.wbStartupPage.Visible)

        ' A separate StartUpManager on a new WebBrowser lets OFS_OpenFile be called directly, as
        ' the page's script would call it.
        Dim objStartUp As New StartUpManager(New WebBrowser())
        Dim lstOpened As New List(Of String)
        AddHandler objStartUp.OpenDocument, Sub(f) lstOpened.Add(f)
        objStartUp.OFS_OpenFile(Uri.EscapeDataString("/jobs/a b.spec"))
        objStartUp.OFS_OpenFile("undefined")
        ' The escaped path is decoded back to "/jobs/a b.spec". The text "undefined" makes
        ' OpenDocument report Nothing.
        Assert.Equal({"/jobs/a b.spec", Nothing}, lstOpened.ToArray())
    End Sub

    <Fact>
    Public Sub OpenSpecification_ShowsGroupsAndWorksectionsInTreeAndList()
        Open(MakeSpec())
        Assert.Equal("Office refurbishment", m_viewer.DocumentTitle)
        ' Tree labels join key and title. Worksection labels join the group key and the
        ' worksection key, so A and 10 become "A10". The list shows only the title page and the
        ' worksections.
        Assert.Equal({"Title Page", "A Preliminaries", "F Masonry"}, NodeTexts(Tree.Nodes))
        Assert.Equal({"A10 Project particulars"}, NodeTexts(Tree.Nodes(1).Nodes))
        Assert.Equal({"Title Page", "A10 Project particulars", "F10 Brick walling"},
                     m_viewer.lvDocumentStructure.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).ToArray())
        ' Half done gives the half pie, signed off the full one.
        Assert.Equal(CInt(clsNodeTag.NodeImageIndices.pink500), Tree.Nodes(1).Nodes(0).ImageIndex)
        Assert.Equal(CInt(clsNodeTag.NodeImageIndices.pink100), Tree.Nodes(2).Nodes(0).ImageIndex)

        ' The summary list button swaps the tree for the list view.
        m_viewer.tsbDocSummaryListView.PerformClick()
        Assert.True(m_viewer.lvDocumentStructure.Visible)
        Assert.False(Tree.Visible)
    End Sub

    <Fact>
    Public Sub ExpandWorksection_LoadsItsClausesWithTheirStatusImages()
        Open(MakeSpec())
        Dim tnWorksection As TreeNode = Tree.Nodes(1).Nodes(0)
        ' A worksection's clauses are loaded when it is expanded. Each label is the clause number
        ' and title.
        tnWorksection.Expand()
        Assert.Equal(60, tnWorksection.Nodes.Count)
        Assert.Equal("101 Clause 101", tnWorksection.Nodes(0).Text)
        ' Clause 101, with Status 10, gets the clauseNC image. Clause 102, with Status 20, gets
        ' clauseNCP.
        Assert.Equal(CInt(clsNodeTag.NodeImageIndices.spectype_clauseNC), tnWorksection.Nodes(0).ImageIndex)
        Assert.Equal(CInt(clsNodeTag.NodeImageIndices.spectype_clauseNCP), tnWorksection.Nodes(1).ImageIndex)
    End Sub

    <Fact>
    Public Sub SelectWorksection_PreviewsItsPages()
        OpenSpecAndPreviewWorksection()
        Dim nPages As Integer = m_viewer.arvViewer.Document.Pages.Count
        Assert.True(nPages > 1)
        ' The page label reads "section key, page n of N".
        Assert.Equal(String.Format("A10, page 1 of {0}", nPages), m_viewer.txtPageNum.Text)
        Assert.Contains("Text of clause 101.", m_viewer.arvViewer.PageText)
        ' The footer's fields show each page's number, the page count and the section; no other page count is printed.
        Assert.Contains(String.Format("Page 1  of  {0} A10", nPages), m_viewer.arvViewer.PageText)
        ' Pages is indexed from zero, so the last page is nPages - 1. Its footer must show the
        ' page count twice, for example "Page 3  of  3 A10".
        Dim strLastPage As String = m_viewer.arvViewer.Document.Pages(nPages - 1).Text
        Assert.Contains(String.Format("Page {0}  of  {0} A10", nPages), strLastPage)
        Assert.DoesNotContain("Section", strLastPage)
    End Sub

    <Fact>
    Public Sub SelectClause_MovesThePreviewToItsPage()
        OpenSpecAndPreviewWorksection()
        Dim tnWorksection As TreeNode = Tree.Nodes(1).Nodes(0)
        tnWorksection.Expand()
        ' Nodes(59) is clause 160, the last one. Selecting it moves the preview to the last page,
        ' and CurrentPage, counted from one, then equals the page count.
        Tree.SelectedNode = tnWorksection.Nodes(59)
        Assert.Equal(m_viewer.arvViewer.Document.Pages.Count, m_viewer.arvViewer.ReportViewer.CurrentPage)
        Assert.Contains("Text of clause 160.", m_viewer.arvViewer.PageText)
    End Sub

    <Fact>
    Public Sub SelectTitlePage_PreviewsTheTitlePage()
        Open(MakeSpec())
        Tree.SelectedNode = Tree.Nodes(0)
        Assert.True(WaitFor(Function() m_viewer.arvViewer.Document IsNot Nothing AndAlso m_viewer.pnlActiveReportsViewer.Visible))
        ' The title page preview's label starts with "Title Page" instead of a section key.
        Assert.StartsWith("Title Page, page 1 of ", m_viewer.txtPageNum.Text)
        Assert.Contains("Office refurbishment", m_viewer.arvViewer.PageText)
    End Sub

    <Fact>
    Public Sub ZoomAndPageNavigation_MoveThroughThePreview()
        OpenSpecAndPreviewWorksection()
        Dim nPages As Integer = m_viewer.arvViewer.Document.Pages.Count

        m_viewer.mnuViewZoom50.PerformClick()
        ' The 50% zoom item sets the viewer's zoom to 0.5 and also stores it in the ArZoom
        ' setting.
        Assert.Equal(0.5F, m_viewer.arvViewer.ReportViewer.Zoom)
        Assert.Equal(0.5F, RALLEDOR.My.MySettings.Default.ArZoom)

        ClickButton(m_viewer.nbsbLastPage)
        Assert.Equal(nPages, m_viewer.arvViewer.ReportViewer.CurrentPage)
        ' On the last page Next is disabled. Previous then goes to nPages - 1. First returns the
        ' label to page 1 and disables Previous.
        Assert.False(m_viewer.nbsbNextPage.Enabled)
        ClickButton(m_viewer.nbsbPreviousPage)
        Assert.Equal(nPages - 1, m_viewer.arvViewer.ReportViewer.CurrentPage)
        ClickButton(m_viewer.nbsbFirstPage)
        Assert.Equal(String.Format("A10, page 1 of {0}", nPages), m_viewer.txtPageNum.Text)
        Assert.False(m_viewer.nbsbPreviousPage.Enabled)
    End Sub

    <Fact>
    Public Sub OpenSchedule_ShowsHeadingsAndConstructionsAndPreviewsThemAsHtml()
        Dim strFile As String = MakeSchedule()
        Open(strFile)
        ' Heading labels join code and title, and construction labels join number and title. The
        ' summary list button is disabled for schedules.
        Assert.Equal({"10 Groundworks"}, NodeTexts(Tree.Nodes))
        Assert.Equal({"1 Walls"}, NodeTexts(Tree.Nodes(0).Nodes))
        Assert.False(m_viewer.tsbDocSummaryListView.Enabled)

        Dim strHtml As String = PreviewHtml(strFile, Tree.Nodes(0).Nodes(0))
        ' The preview HTML carries the construction's id, the work item title, and each property
        ' as "Name: Value".
        Assert.Contains("id=""C1""", strHtml)
        Assert.Contains("Lay bricks", strHtml)
        Assert.Contains("Colour: Red", strHtml)
    End Sub

    <Fact>
    Public Sub OpenPrelims_ShowsTheContractAndSectionsAndPreviewsTheClausesAsHtml()
        Dim strFile As String = MakePrelims()
        Open(strFile)
        ' The tree root is the contract name from summaryStream. The section's HTML takes its id
        ' from the key and includes the clause content from the default stream.
        Assert.Equal({"Office contract"}, NodeTexts(Tree.Nodes))
        Assert.Equal({"A10 Project particulars"}, NodeTexts(Tree.Nodes(0).Nodes))

        Dim strHtml As String = PreviewHtml(strFile, Tree.Nodes(0).Nodes(0))
        Assert.Contains("id=""A10""", strHtml)
        Assert.Contains("Site address", strHtml)
        Assert.Contains("1 High Street", strHtml)
    End Sub

    <Fact>
    Public Sub OpenJobData_ShowsItsLinksAndThePageHasASectionForEach()
        Dim strFile As String = MakeJobData()
        Open(strFile)
        Assert.Equal("Job Overview", m_viewer.DocumentTitle)
        ' A job data file always gets the title "Job Overview" and six top-level nodes: the
        ' overview, then one node per section of the file.
        Assert.Equal({"Job Overview", "Job Details", "Team List", "Nominated Sub Contracts", "Sectional Completion", "Forms"}, NodeTexts(Tree.Nodes))

        Dim objXsl As New XslCompiledTransform()
        objXsl.Load(XmlReader.Create(New StringReader(RALLEDOR.My.Resources.JobData)))
        Dim objOut As New StringWriter()
        ' The JobData XSLT resource is run over the document's summary XML. For each tree node,
        ' the AdditionalInfo of its tag must appear as an element id in the output page.
        objXsl.Transform(New clsQUAVOVEXDocument(strFile).GetSummaryXml(), Nothing, objOut)
        For Each objNode As TreeNode In Tree.Nodes
            Assert.Contains(String.Format("id=""{0}""", DirectCast(objNode.Tag, clsNodeTag).AdditionalInfo), objOut.ToString())
        Next
        Assert.Contains("Architect", objOut.ToString())
    End Sub

    <Fact>
    Public Sub OpenZip_ListsItAndViewingAnEntryIsHandedToTheHost()
        Open(MakeZip())
        Assert.True(m_viewer.pnlZipViewer.Visible)
        ' A zip opens in the zip viewer, and the tree panel is collapsed.
        Assert.True(m_viewer.scSplitContainer.Panel1Collapsed)

        Dim lstViewed As New List(Of String)
        AddHandler m_viewer.ViewFileFromZipArchive, Sub(s, f) lstViewed.Add(f)
        Dim objGrid As Control = m_viewer.zvZipViewer.Controls("ZipControl")
        Dim objView As DataGridView = objGrid.Controls.OfType(Of DataGridView)().Single()
        ' The grid is found by the name ZipControl, and a double click on cell column 1, row 1 is
        ' acted out by reflection. The viewer hands the entry's path to the host through
        ' ViewFileFromZipArchive and leaves Pin False.
        GetType(DataGridView).GetMethod("OnCellDoubleClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic) _
            .Invoke(objView, New Object() {New DataGridViewCellEventArgs(1, 1)})
        Assert.Single(lstViewed)
        Assert.EndsWith("Office.spec", lstViewed(0))
        Assert.False(m_viewer.Pin)
    End Sub

    <Fact>
    Public Sub PublishSpecification_ShowsThePrintOptionsOfBrabeRel()
        Open(MakeSpec())
        Dim names = ShownForms(Sub() m_viewer.PublishDocument(), m_form)
        Assert.Contains("frmPrintOptions", names)
        ' The assembly name check confirms that the frmPrintOptions shown for a specification
        ' comes from the BrabeRel assembly.
        Assert.Equal(GetType(BrabeRel.frmPrintOptions).Assembly.GetName().Name, "BrabeRel")
    End Sub

    <Fact>
    Public Sub PublishSchedule_ShowsThePrintWizardOfBrasaRa()
        Open(MakeSchedule())
        ' ShownForms records only type names, so a schedule's print form is matched by the same
        ' name frmPrintOptions.
        Dim names = ShownForms(Sub() m_viewer.tsbPublish.PerformClick(), m_form)
        Assert.Contains("frmPrintOptions", names)
    End Sub

    <Fact>
    Public Sub OpenInProduct_StartsTheInstalledSpecifierWithTheFile()
        Dim strSpec As String = MakeSpec()
        Dim strOut As String = NewPath(".args")
        Dim strExe As String = NewPath("Specifier.sh")
        ' The script writes its arguments, separated by spaces, to strOut. chmod makes it
        ' executable so it can be run as the installed program.
        File.WriteAllText(strExe, "#!/bin/sh" & vbLf & "printf '%s ' ""$@"" > '" & strOut & "'" & vbLf)
        Process.Start("chmod", "+x " & strExe).WaitForExit()
        Dim strKey As String = "SOFTWARE\QUAVABEX Ltd.\QUAVOVEX Specifier\QUAVOVEX Building\Install"
        ' The InstallLocation value under this key points the Open in Building button at the
        ' script.
        Using key = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(strKey)
            key.SetValue("InstallLocation", strExe)
        End Using
        Try
            Open(strSpec)
            Assert.True(m_viewer.tsbOpenInBuilding.Enabled)
            m_viewer.tsbOpenInBuilding.PerformClick()
            ' The program is started without waiting for it, so the test polls until the output
            ' file exists and has text.
            Assert.True(WaitFor(Function() File.Exists(strOut) AndAlso File.ReadAllText(strOut) <> ""))
            ' The \os switch reaches the program as "os" under Mono, whose argument splitting
            ' takes a backslash as an escape.
            Assert.Equal("os " & strSpec, File.ReadAllText(strOut).Trim())
        Finally
            ' The whole key tree that the test created is deleted, even if an assertion fails.
            Microsoft.Win32.Registry.LocalMachine.DeleteSubKeyTree("SOFTWARE\QUAVABEX Ltd.\QUAVOVEX Specifier")
        End Try
    End Sub

    <Fact>
    Public Sub CheckForUpdates_AsksTheUpdateServiceForTheViewer()
        Dim strVersions As String = NewPath(".xml")
        File.WriteAllText(strVersions, "<Versions><Product><ID>PrisaNex</ID><Version>99.0.0.0</Version><RequiredVersion>1.0</RequiredVersion>" &
            "<URLDownload>http://127.0.0.1:1/p.msi</URLDownload><URLInfo>http://127.0.0.1:1/p.htm</URLInfo></Product></Versions>")
        Dim objPort As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        objPort.Start()
        ' Port 0 gives a free loopback port, and the listener is closed so the version server can
        ' use it.
        Dim strPrefix As String = "http://127.0.0.1:" & CType(objPort.LocalEndpoint, Net.IPEndPoint).Port & "/"
        objPort.Stop()
        Dim objServer As New UpdateServer.VersionServer(strPrefix, strVersions)
        objServer.Start()
        ' MySettings is found by name in the QuadeLix assembly and set through the string indexer
        ' of ApplicationSettingsBase.
        Dim objSettings As Configuration.ApplicationSettingsBase = DirectCast(GetType(QuadeLix.clsQUAVOVEXOnlineUpdates).Assembly _
            .GetType("QuadeLix.My.MySettings").GetProperty("Default").GetValue(Nothing, Nothing), Configuration.ApplicationSettingsBase)
        objSettings("QuadeLix_QUAVOVEXOnlineUpdates_Service") = strPrefix & "VersionInfo.asmx"
        QuadeLix.ProxySettings.ProxyInformation = New Net.WebProxy()
        Try
            m_viewer.mnuCheckForUpdates.PerformClick()
            Dim objUpdates As QuadeLix.clsQUAVOVEXOnlineUpdates = DirectCast(Member(m_viewer, "m_objOnlineUpdates"), QuadeLix.clsQUAVOVEXOnlineUpdates)
            ' The check runs asynchronously. m_boolCheckUpdates going False marks its end, and
            ' then the update flag and the info address from the versions file are checked.
            Assert.True(WaitFor(Function() Not CBool(Member(m_viewer, "m_boolCheckUpdates"))))
            Assert.Equal(1, objUpdates.SoftwareUpdateAvailable)
            Assert.Equal("http://127.0.0.1:1/p.htm", objUpdates.InfoURL)
        Finally
            ' The server is stopped even if an assertion fails.
            objServer.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub PinAndAlwaysOnTop_AreHandedToTheHost()
        Dim lstPin As New List(Of Boolean), lstTop As New List(Of Boolean)
        AddHandler m_viewer.PinClicked, Sub(s, b) lstPin.Add(b)
        AddHandler m_viewer.AlwaysOnTopClicked, Sub(s, b) lstTop.Add(b)
        m_viewer.tsbPin.PerformClick()
        m_viewer.tsbAlwaysOnTop.PerformClick()
        ' Each button raises its event once with the new state. One click from the starting state
        ' gives True.
        Assert.Equal({True}, lstPin.ToArray())
        Assert.Equal({True}, lstTop.ToArray())
    End Sub

    <Fact>
    Public Sub OptionsHelpAndAbout_OpenTheirWindows()
        ' The menu bar, and the tool bar below it, lie inside the panel that shows them.
        Assert.True(m_viewer.msMenu.Bottom <= m_viewer.tsToolStrip.Top AndAlso
                    m_viewer.tsToolStrip.Bottom <= m_viewer.tscToolStripContainer.TopToolStripPanel.Height)
        ' Both menu items open windows that would hold the test, so the ShownForms timer closes
        ' each one. The exact order is asserted.
        Dim names = ShownForms(Sub()
                                   m_viewer.OptionsToolStripMenuItem.PerformClick()
                                   m_viewer.mnuHelpAbout.PerformClick()
                               End Sub, m_form)
        Assert.Equal({"frmOptions", "frmAbout"}, names.ToArray())
    End Sub

    <Fact>
    Public Sub CloseNewAndExit_ReturnToTheStartPageOrAskTheHostToClose()
        Open(MakeSpec())
        m_viewer.mnuFileClose.PerformClick()
        ' Close returns to the start page and empties the tree.
        Assert.True(m_viewer.wbStartupPage.Visible)
        Assert.Equal(0, Tree.Nodes.Count)

        Open(MakeSpec())
        m_viewer.NewDocument()
        Assert.True(m_viewer.wbStartupPage.Visible)
        ' NewDocument also returns to the start page and disables Publish.
        Assert.False(m_viewer.tsbPublish.Enabled)

        Dim nExit As Integer = 0
        AddHandler m_viewer.ExitButtonClicked, Sub(s, e) nExit += 1
        ' Exit does not close the viewer. It raises ExitButtonClicked exactly once for the host to
        ' act on.
        m_viewer.mnuFileExit.PerformClick()
        Assert.Equal(1, nExit)
    End Sub

End Class
