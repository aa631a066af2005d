' Sets up a document viewer control, opens files chosen by the user or passed from a start page,
' and shows them as a summary tree or list beside a preview pane. The constructor creates the
' summary and preview helper objects, the most-recently-used list and a start-page manager whose
' events call back into opening and previewing. The open dialog and the start page both lead into
' PreviewDocument, which builds the document object, fits the tool bar to the document's product
' type, and then either loads the summary or rejects, hands off or closes the file.
' OpenDocumentInApp later uses the same document object to launch the matching program, and
' CloseViewer saves the splitter position and detaches the global exception handlers before
' disposing the control.
Imports System.Xml
Imports QuadeLix
Imports MelreRix

Partial Public Class ucDocumentViewer
    Inherits System.Windows.Forms.UserControl



    'Used to check for online updates


    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()
        ' Mono lays a tool-strip panel's strips out by TabIndex and sizes it to one row: the tool
        ' bar goes below the menu, and the panel keeps the height of both rows.
        tsToolStrip.TabIndex = 2 : tscToolStripContainer.TopToolStripPanel.AutoSize = False

        ' Add any initialization after the InitializeComponent() call.

        InitialiseCustom()

    End Sub

    ''' <summary>
    ''' The order matters here: m_MRU must exist before m_startUpManager.Init runs, because the
    ''' start page's DocumentComplete handler reads m_MRU.MRUList.
    ''' </summary>
    Private Sub InitialiseCustom()

        ' set up the document summary view
        m_objDocumentSummaryView = New clsDocumentSummaryView(tvDocumentStructure, lvDocumentStructure)

        ' set up the preview view
        m_objDocumentPreviewView = New clsDocumentPreviewView(Me)

        ' prime the init values
        tsbDocSummaryTreeView.Checked = True

        txtPageNum.Text = ""

        ' Makes the first list column fill the list view's width, less 10 pixels.
        lvDocumentStructure.Columns.Item(0).Width = lvDocumentStructure.Width - 10

        ' Restores the splitter position that CloseViewer saves to the same setting.
        scSplitContainer.SplitterDistance = My.Settings.DocViewerSplitterDistance

        m_bCreateDummyReport = True

        ApplicationType = modPublicValues.ProductType.PrisaNex
        UserPermission = modPublicValues.UserPermissions.upSpecifier
        Dim thisDomain As AppDomain = AppDomain.CurrentDomain
        mnuHelpAbout.Text = "About Viewer"

        ' Get Most Recently Used Files List
        Dim arrMRU As ArrayList = GetMRU()
        ' The recently-used list is built from the saved entries returned by GetMRU, so the start
        ' page can show them once it has loaded.
        m_MRU = New clsMRU(arrMRU)

        m_startUpManager = New StartUpManager(wbStartupPage)
        ' Init loads the start page; its DocumentComplete and OpenDocument events are handled
        ' further down.
        m_startUpManager.Init()

        ' These handlers are attached to process-wide events, so CloseViewer removes them;
        ' otherwise the AppDomain and Application would keep a reference to the disposed control.
        AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf UnhandledExceptionHandler
        AddHandler Application.ThreadException, AddressOf ThreadExceptionHandler
    End Sub

    ''' <summary>
    ''' Runs once the start page has finished loading: the update checker is created, and the page
    ''' is filled with the recently-used files.
    ''' </summary>
    Private Sub m_startUpManager_DocumentComplete() Handles m_startUpManager.DocumentComplete
        m_objOnlineUpdates = New clsQUAVOVEXOnlineUpdates(True, "PrisaNex", "")
        m_startUpManager.PopulateMRUList(m_MRU.MRUList)
    End Sub


    ''' <summary>
    ''' Callers must not use the control after this returns, because it ends by disposing itself.
    ''' </summary>
    Public Sub CloseViewer()
        'Called when closing the app and when closing the document

        'save the state of the splitter between the tree and preview pane

        My.Settings.DocViewerSplitterDistance = scSplitContainer.SplitterDistance
        My.Settings.Save()

        RemoveHandler AppDomain.CurrentDomain.UnhandledException, AddressOf UnhandledExceptionHandler
        RemoveHandler Application.ThreadException, AddressOf ThreadExceptionHandler
        Me.Dispose(True)
    End Sub

    ''' <summary>
    ''' Relies on m_objDocument, which PreviewDocument sets, so this is only meaningful after a
    ''' document has been previewed.
    ''' </summary>
    Private Sub OpenDocumentInApp()
        ' attempt to open the DOCUMENT in the respective application
        Me.Cursor = Cursors.WaitCursor

        Dim strFile As String = GetProductExePath(m_objDocument.Product)
        ' An empty path means no program was found for this product, so the user is sent to the
        ' product web site instead.
        If strFile <> "" Then
            Select Case m_objDocument.Product
                Case clsQUAVOVEXDocument.ProductTypes.Building, clsQUAVOVEXDocument.ProductTypes.EngineeringServices, _
                     clsQUAVOVEXDocument.ProductTypes.Landscape
                    ' Chr(34) wraps the path in double quotes so a path with spaces stays one
                    ' argument, e.g. C:\Docs\My Spec.spec is passed as \os "C:\Docs\My Spec.spec".
                    LaunchExternalApp(strFile, "\os " & Chr(34) & m_objDocument.FileName & Chr(34), False)
                Case clsQUAVOVEXDocument.ProductTypes.Scheduler, clsQUAVOVEXDocument.ProductTypes.SchedulerPrelims
                    LaunchExternalApp(strFile, Chr(34) & m_objDocument.FileName & Chr(34), False)
                Case clsQUAVOVEXDocument.ProductTypes.CA
                    Dim strProjectID As String = ""
                    Dim xmlSummary As XmlDocument = m_objDocument.GetSummaryXml
                    If xmlSummary IsNot Nothing Then
                        ' XmlElement.GetAttribute returns an empty string when ProjectID is
                        ' missing, so the program is then started with an empty argument.
                        strProjectID = xmlSummary.DocumentElement.GetAttribute("ProjectID")
                    End If
                    LaunchExternalApp(strFile, strProjectID, False)
                Case Else
                    LaunchExternalApp(strFile, "", False)
            End Select
        Else
            LaunchProductWebSite(m_objDocument.Product)
        End If

        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Builds the document object, resets the tool bar to a baseline with every open button
    ''' disabled, then lets the product type enable its own buttons and choose the panel image.
    ''' Unsupported files, cost-tracking files and zip files all leave early; only the remaining
    ''' types reach the shared tail, which loads the summary and restarts the background worker.
    ''' </summary>
    Public Sub PreviewDocument(ByVal strFilename As String)

        Me.Cursor = Cursors.WaitCursor

        ' This is the default panel image; it stays in place whenever the inner file-type Select
        ' matches nothing, e.g. a Building document whose FileType is not one of the four
        ' specifier types.
        Dim imgDocTypeImage As Image = My.Resources.panelleft_nodoc

        ' use this to display preview of document
        ' create a new NBS Document object, this will test if file passed is nbs document
        m_objDocument = New clsQUAVOVEXDocument(strFilename)

        tscToolStripContainer.TopToolStripPanelVisible = True
        tscToolStripContainer.RightToolStripPanelVisible = True
        tscToolStripContainer.LeftToolStripPanelVisible = True
        tscToolStripContainer.BottomToolStripPanelVisible = True
        tsbOpenInBuilding.Enabled = False
        tsbOpenInEngineering.Enabled = False
        tsbOpenInLandscape.Enabled = False
        tsbOpenInScheduler.Enabled = False
        tsbOpenInCA.Enabled = False
        tsbDocSummaryListView.Enabled = True
        tsbPublish.Enabled = False

        If wbStartupPage.Visible Then wbStartupPage.Visible = False

        ' This runs before the product type is checked, so files that are rejected or handed off
        ' below have still gone through it.
        AddItemToMRU(strFilename)

        Select Case m_objDocument.Product
            Case clsQUAVOVEXDocument.ProductTypes.Building
                tscToolStripContainer.ContentPanel.Padding = New Padding(3)
                tsbOpenInBuilding.Enabled = True
                tssArSeparator1.Visible = True
                tsbArZoomIn.Visible = True
                tsbArZoomOut.Visible = True
                tsbArZoom.Visible = True
                ' The three specifier products share the same four file types and differ only in
                ' the image set chosen for each.
                Select Case m_objDocument.FileType
                    Case clsQUAVOVEXDocument.FileTypes.SpecifierPrelims
                        imgDocTypeImage = My.Resources.panelleft_prlm
                    Case clsQUAVOVEXDocument.FileTypes.SpecifierSpec
                        imgDocTypeImage = My.Resources.panelleft_spec
                    Case clsQUAVOVEXDocument.FileTypes.SpecifierStdPrelims
                        imgDocTypeImage = My.Resources.panelleft_stdprlm
                    Case clsQUAVOVEXDocument.FileTypes.SpecifierStdSpec
                        imgDocTypeImage = My.Resources.panelleft_stdspec
                End Select
            Case clsQUAVOVEXDocument.ProductTypes.EngineeringServices
                tscToolStripContainer.ContentPanel.Padding = New Padding(3)
                tsbOpenInEngineering.Enabled = True
                tssArSeparator1.Visible = True
                tsbArZoomIn.Visible = True
                tsbArZoomOut.Visible = True
                tsbArZoom.Visible = True

                Select Case m_objDocument.FileType
                    Case clsQUAVOVEXDocument.FileTypes.SpecifierPrelims
                        imgDocTypeImage = My.Resources.panelleft_prlm_es
                    Case clsQUAVOVEXDocument.FileTypes.SpecifierSpec
                        imgDocTypeImage = My.Resources.panelleft_spec_es
                    Case clsQUAVOVEXDocument.FileTypes.SpecifierStdPrelims
                        imgDocTypeImage = My.Resources.panelleft_stdprlm_es
                    Case clsQUAVOVEXDocument.FileTypes.SpecifierStdSpec
                        imgDocTypeImage = My.Resources.panelleft_stdspec_es
                End Select
            Case clsQUAVOVEXDocument.ProductTypes.Landscape
                tscToolStripContainer.ContentPanel.Padding = New Padding(3)
                tsbOpenInLandscape.Enabled = True
                tssArSeparator1.Visible = True
                tsbArZoomIn.Visible = True
                tsbArZoomOut.Visible = True
                tsbArZoom.Visible = True

                Select Case m_objDocument.FileType
                    Case clsQUAVOVEXDocument.FileTypes.SpecifierPrelims
                        imgDocTypeImage = My.Resources.panelleft_prlm_land
                    Case clsQUAVOVEXDocument.FileTypes.SpecifierSpec
                        imgDocTypeImage = My.Resources.panelleft_spec_land
                    Case clsQUAVOVEXDocument.FileTypes.SpecifierStdPrelims
                        imgDocTypeImage = My.Resources.panelleft_stdprlm_land
                    Case clsQUAVOVEXDocument.FileTypes.SpecifierStdSpec
                        imgDocTypeImage = My.Resources.panelleft_stdspec_land
                End Select
            Case clsQUAVOVEXDocument.ProductTypes.Scheduler
                tscToolStripContainer.ContentPanel.Padding = New Padding(3)
                ' The button's Tag holds a format string, and its placeholder receives the target
                ' program's display name to build the tooltip.
                tsbOpenInScheduler.ToolTipText = String.Format(tsbOpenInScheduler.Tag, "NBS Scheduler")
                tsbOpenInScheduler.Enabled = True
                imgDocTypeImage = My.Resources.panelleft_unknowndoc
                tssArSeparator1.Visible = False
                tsbArZoomIn.Visible = False
                tsbArZoomOut.Visible = False
                tsbArZoom.Visible = False
                tsbPublish.Enabled = True
                ' Switches the summary to the tree view and then disables the list-view button, so
                ' this type can only be shown as a tree.
                tsbDocSummaryTreeView_Click(Me, Nothing)
                tsbDocSummaryListView.Enabled = False
            Case clsQUAVOVEXDocument.ProductTypes.SchedulerPrelims
                tscToolStripContainer.ContentPanel.Padding = New Padding(3)
                tsbOpenInScheduler.ToolTipText = String.Format(tsbOpenInScheduler.Tag, "NBS Scheduler Preliminaries")
                tsbOpenInScheduler.Enabled = True
                imgDocTypeImage = My.Resources.panelleft_unknowndoc
                tssArSeparator1.Visible = False
                tsbArZoomIn.Visible = False
                tsbArZoomOut.Visible = False
                tsbArZoom.Visible = False
                tsbPublish.Enabled = True
                tsbDocSummaryTreeView_Click(Me, Nothing)
                tsbDocSummaryListView.Enabled = False
            Case clsQUAVOVEXDocument.ProductTypes.Assistant
                tssArSeparator1.Visible = False
                tsbArZoomIn.Visible = False
                tsbArZoomOut.Visible = False
                tsbArZoom.Visible = False
                tsbDocSummaryTreeView_Click(Me, Nothing)
                tsbDocSummaryListView.Enabled = False
            Case clsQUAVOVEXDocument.ProductTypes.CA
                tscToolStripContainer.ContentPanel.Padding = New Padding(3)
                tssArSeparator1.Visible = False
                tsbArZoomIn.Visible = False
                tsbArZoomOut.Visible = False
                tsbArZoom.Visible = False
                ' Only JobData files enable the open button and force the tree view; any other CA
                ' file keeps the default image and continues with no open button enabled.
                If m_objDocument.FileType = clsQUAVOVEXDocument.FileTypes.JobData Then
                    tsbOpenInCA.ToolTipText = String.Format(tsbOpenInCA.Tag, "NBS Contract Administrator")
                    tsbOpenInCA.Enabled = True
                    imgDocTypeImage = My.Resources.panelleft_unknowndoc
                    tsbDocSummaryTreeView_Click(Me, Nothing)
                    tsbDocSummaryListView.Enabled = False
                End If
            Case clsQUAVOVEXDocument.ProductTypes.CostTracking
                Try
                    ' Cost-tracking files are not previewed: the file is passed to a separate
                    ' program found through the install location stored in the registry. Any
                    ' failure to read the key or start the process is swallowed, and the viewer
                    ' closes the document either way.
                    Using ctKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.LocalMachine.OpenSubKey("SOFTWARE\QUAVABEX Ltd.\NBS Tools")
                    Dim strCTExe As String = ""
                    If ctKey IsNot Nothing Then strCTExe = My.Computer.FileSystem.CombinePath(ctKey.GetValue("InstallLocation"), "TalnoVel.exe")
                    System.Diagnostics.Process.Start(strCTExe, strFilename)
                    End Using
                Catch ex As Exception
                    ' do nothing
                End Try
                ' DoEvents lets pending paint messages run before the close below tears the view
                ' down.
                Application.DoEvents()
                Me.Cursor = Cursors.Default
                ' Clicking the File > Close menu item sends the document through the normal close
                ' path, so the rejected or handed-off file does not stay loaded.
                mnuFileClose.PerformClick()
                Exit Sub
            Case clsQUAVOVEXDocument.ProductTypes.RecognisedOther
                ' Do nowt - document is other recognised document
                m_objDocumentPreviewView.ResetPreviewView(True)
                ' Zip files bypass the summary: the left pane is collapsed and the preview pane
                ' lists the archive contents instead.
                If m_objDocument.FileType = clsQUAVOVEXDocument.FileTypes.ZIP Then
                    ''handles only zip
                    'do not test if in archive - instead display zip's contents
                    tscToolStripContainer.ContentPanel.Padding = New Padding(0)
                    scSplitContainer.Panel1Collapsed = True
                    tssArSeparator1.Visible = False
                    tsbArZoomIn.Visible = False
                    tsbArZoomOut.Visible = False
                    tsbArZoom.Visible = False
                    Me.Cursor = Cursors.Default
                    m_objDocumentSummaryView.ResetSummaryView()
                    m_objDocumentPreviewView.ResetPreviewView(True)
                    lblDocSummaryTitle.Text = ""
                    picDocumentType.Image = My.Resources.panelleft_unknowndoc
                    scSplitContainer.Panel1Collapsed = True

                    m_objDocumentPreviewView.DisplayZipFilePreview(m_objDocument.FileName)
                    zvZipViewer.Invalidate(True)

                    wbStartupPage.Visible = False
                    m_MRU.AddMRUItem(strFilename)
                    ' Exits before the shared tail, so no summary is built and no worker is
                    ' started for a zip.
                    Exit Sub

                Else
                    MessageBox.Show(Me, m_objDocument.FileName & " is not a valid NBS Document", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Application.DoEvents()
                    Me.Cursor = Cursors.Default
                End If
                mnuFileClose.PerformClick()
                Exit Sub
            Case Else
                MessageBox.Show(Me, m_objDocument.FileName & " is not a valid NBS Document", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Application.DoEvents()
                Me.Cursor = Cursors.Default
                mnuFileClose.PerformClick()
                Exit Sub
        End Select

        ' Only Building, EngineeringServices, Landscape, Scheduler, SchedulerPrelims, Assistant
        ' and CA reach this point, because every other branch above exits early.
        scSplitContainer.Panel1Collapsed = False

        lblDocSummaryTitle.Text = ""
        picDocumentType.Image = imgDocTypeImage
        Application.DoEvents()
        Me.Cursor = Cursors.WaitCursor
        ' Resets the preview to its welcome page before the summary loads.
        m_objDocumentPreviewView.DisplayWelcomePage()

        m_objDocumentSummaryView.ResetSummaryView()

        ' When visual styles cannot draw progress bars, both bars and their panel are hidden, and
        ' Update repaints the panel at once.
        If ProgressBarRenderer.IsSupported Then
            tsProgressBar.Visible = True
            tsProgressBar2.Visible = True
        Else
            tsProgressBar.Visible = False
            tsProgressBar2.Visible = False
            pnlProgressBar.Visible = False
            pnlProgressBar.Update()
        End If

        ' DocumentTitle is read after DisplayDocumentSummary, because that call is what fills it
        ' in.
        m_objDocumentSummaryView.DisplayDocumentSummary(m_objDocument)
        tsslStatusLabel.Text = strFilename
        lblDocSummaryTitle.Text = m_objDocumentSummaryView.DocumentTitle
        ' A worker still running from an earlier document is told to cancel and then dropped;
        ' cancellation is only a request, so the old worker stops only if its work checks
        ' CancellationPending.
        If m_objWorker IsNot Nothing AndAlso m_objWorker.IsBusy Then
            m_objWorker.CancelAsync()
            m_objWorker = Nothing
        End If
        m_objWorker = New System.ComponentModel.BackgroundWorker
        m_objWorker.WorkerSupportsCancellation = True
        m_objWorker.RunWorkerAsync()

        ' Clearing the tree selection leaves no section chosen, which matches the welcome page
        ' shown next.
        tvDocumentStructure.SelectedNode = Nothing
        m_objDocumentPreviewView.DisplayWelcomePage()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub m_startUpManager_OpenDocument(ByVal strFileName As String) Handles m_startUpManager.OpenDocument
        ' An empty file name from the start page means "browse", so the open dialog is shown;
        ' otherwise the named file is previewed directly.
        If strFileName = "" Then
            OpenDocument()
        Else
            PreviewDocument(strFileName)
            ' Refreshes the start page list after PreviewDocument has added the file to the
            ' recently-used items.
            m_startUpManager.PopulateMRUList(m_MRU.MRUList)
        End If
    End Sub


    Public Sub OpenDocument()
        Dim strAllFilter, strSpecFilter, strPrelimsFilter, strStdSpecFilter, strStdPrelimsFilter, strSDLFilter, strCAFilter As String
        strSpecFilter = "*.spec; *.lspec; *.esspec"
        strPrelimsFilter = "*.prlm; *.lprlm; *.esprlm; *.prlm; *.plm"
        strStdSpecFilter = "*.stdspec; *.lstdspec; *.esstdspec"
        strStdPrelimsFilter = "*.stdprlm; *.lstdprlm; *.esstdprlm"
        strSDLFilter = "*.sdl"
        strCAFilter = "JobData.xml"
        ' Each filter is a "description|pattern" pair, and the pairs are joined with "|". The
        ' all-documents pair comes first, so the dialog opens on it by default; e.g. the spec pair
        ' reads "Specifications (*.spec; *.lspec; *.esspec)|*.spec; *.lspec; *.esspec". A plain
        ' name such as JobData.xml matches only that exact file.
        strAllFilter = String.Format("All NBS Documents ({0})|{1}", strSpecFilter & "; " & strPrelimsFilter & "; " & strStdSpecFilter & "; " & strStdPrelimsFilter & "; " & strSDLFilter & "; " & strCAFilter, strSpecFilter & "; " & strPrelimsFilter & "; " & strStdSpecFilter & "; " & strStdPrelimsFilter & "; " & strSDLFilter & "; " & strCAFilter)
        ofdOpenDocument.Filter = strAllFilter & _
                                 String.Format("|Specifications ({0})|{1}", strSpecFilter, strSpecFilter) & _
                                 String.Format("|Set of Preliminaries ({0})|{1}", strPrelimsFilter, strPrelimsFilter) & _
                                 String.Format("|Office Standard Specifications ({0})|{1}", strStdSpecFilter, strStdSpecFilter) & _
                                 String.Format("|Office Standard Preliminaries ({0})|{1}", strStdPrelimsFilter, strStdPrelimsFilter) & _
                                 String.Format("|Schedules of Work({0})|{1}", strSDLFilter, strSDLFilter) & _
                                 String.Format("|Contract Administrator JobData ({0})|{1}", strCAFilter, strCAFilter) & _
                                 String.Format("|Zip Files ({0})|{1}", "*.zip", "*.zip")

        ' The flag brackets the dialog and the preview, and it is cleared again whether the user
        ' picks a file or cancels.
        m_bOpeningDocument = True
        If ofdOpenDocument.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            PreviewDocument(ofdOpenDocument.FileName)
            m_startUpManager.PopulateMRUList(m_MRU.MRUList)
            ' Forces the control and its children to repaint after the new document has been laid
            ' out.
            Me.Invalidate(True)
        End If
        m_bOpeningDocument = False

    End Sub

End Class
