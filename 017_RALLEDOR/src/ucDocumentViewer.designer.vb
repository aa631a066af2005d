Partial Class ucDocumentViewer
    Inherits System.Windows.Forms.UserControl

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucDocumentViewer))
        Me.arvViewer = New DataDynamics.ActiveReports.Viewer.Viewer()
        Me.ilTreeview = New System.Windows.Forms.ImageList(Me.components)
        Me.tscToolStripContainer = New System.Windows.Forms.ToolStripContainer()
        Me.ssStatus = New System.Windows.Forms.StatusStrip()
        Me.tsslStatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tsProgressBar = New System.Windows.Forms.ToolStripProgressBar()
        Me.wbStartupPage = New System.Windows.Forms.WebBrowser()
        Me.scSplitContainer = New System.Windows.Forms.SplitContainer()
        Me.lvDocumentStructure = New System.Windows.Forms.ListView()
        Me.colTitle = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.tvDocumentStructure = New System.Windows.Forms.TreeView()
        Me.pnlDocumentSummaryTop = New System.Windows.Forms.Panel()
        Me.tsDocSummaryToolbar = New System.Windows.Forms.ToolStrip()
        Me.tsbDocSummaryTreeView = New System.Windows.Forms.ToolStripButton()
        Me.tsbDocSummaryListView = New System.Windows.Forms.ToolStripButton()
        Me.pnlDocSummaryTitle = New System.Windows.Forms.Panel()
        Me.lblDocSummaryTitle = New System.Windows.Forms.Label()
        Me.picDocumentType = New System.Windows.Forms.PictureBox()
        Me.pnlOtherControls = New System.Windows.Forms.Panel()
        Me.pnlZipViewer = New System.Windows.Forms.Panel()
        Me.zvZipViewer = New WELRONOR.Perspective.ZipViewer.ZipViewer()
        Me.pnlWebBrowser = New System.Windows.Forms.Panel()
        Me.wbInfoWebBrowser = New System.Windows.Forms.WebBrowser()
        Me.pnlProgressBar = New System.Windows.Forms.Panel()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.pnlActiveReportsViewer = New System.Windows.Forms.Panel()
        Me.pnlActiveReportsToolStrip = New System.Windows.Forms.Panel()
        Me.flpArToolStrip = New System.Windows.Forms.FlowLayoutPanel()
        Me.nbsbFirstPage = New RALLEDOR.ucQUAVOVEXButton()
        Me.nbsbPreviousPage = New RALLEDOR.ucQUAVOVEXButton()
        Me.txtPageNum = New System.Windows.Forms.TextBox()
        Me.nbsbNextPage = New RALLEDOR.ucQUAVOVEXButton()
        Me.nbsbLastPage = New RALLEDOR.ucQUAVOVEXButton()
        Me.msMenu = New System.Windows.Forms.MenuStrip()
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileNew = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileOpen = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileOpenWith = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileOpenWithBuilding = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileOpenWithCA = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileOpenWithES = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileOpenWithLandscape = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileOpenWithScheduler = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileClose = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFilePublishSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuFilePublish = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileExitSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuFileExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuView = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewZoomIn = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewZoomOut = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewZoomSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuViewZoom = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewZoom10 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewZoom25 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewZoom50 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewZoom75 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewZoom100 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewZoom200 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewZoom400 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewZoom800 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewZoomPageWidth = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewZoomWholePage = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTools = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCheckForUpdates = New System.Windows.Forms.ToolStripMenuItem()
        Me.CustomizeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OptionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelpHelpTopics = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelpAboutSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuHelpAbout = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsToolStrip = New System.Windows.Forms.ToolStrip()
        Me.tsbPin = New System.Windows.Forms.ToolStripButton()
        Me.tsbAlwaysOnTop = New System.Windows.Forms.ToolStripButton()
        Me.tssNewSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbNew = New System.Windows.Forms.ToolStripButton()
        Me.tsbOpen = New System.Windows.Forms.ToolStripButton()
        Me.tsbPublish = New System.Windows.Forms.ToolStripButton()
        Me.tssArSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbArZoomOut = New System.Windows.Forms.ToolStripButton()
        Me.tsbArZoomIn = New System.Windows.Forms.ToolStripButton()
        Me.tsbArZoom = New System.Windows.Forms.ToolStripComboBox()
        Me.tssHelpSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbOpenInBuilding = New System.Windows.Forms.ToolStripButton()
        Me.tsbOpenInCA = New System.Windows.Forms.ToolStripButton()
        Me.tsbOpenInEngineering = New System.Windows.Forms.ToolStripButton()
        Me.tsbOpenInLandscape = New System.Windows.Forms.ToolStripButton()
        Me.tsbOpenInScheduler = New System.Windows.Forms.ToolStripButton()
        Me.tsProgressBar2 = New System.Windows.Forms.ToolStripProgressBar()
        Me.ofdOpenDocument = New System.Windows.Forms.OpenFileDialog()
        Me.timReportDelay = New System.Windows.Forms.Timer(Me.components)
        Me.KryptonManager1 = New ComponentFactory.Krypton.Toolkit.KryptonManager(Me.components)
        Me.tscToolStripContainer.BottomToolStripPanel.SuspendLayout()
        Me.tscToolStripContainer.ContentPanel.SuspendLayout()
        Me.tscToolStripContainer.TopToolStripPanel.SuspendLayout()
        Me.tscToolStripContainer.SuspendLayout()
        Me.ssStatus.SuspendLayout()
        CType(Me.scSplitContainer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scSplitContainer.Panel1.SuspendLayout()
        Me.scSplitContainer.Panel2.SuspendLayout()
        Me.scSplitContainer.SuspendLayout()
        Me.pnlDocumentSummaryTop.SuspendLayout()
        Me.tsDocSummaryToolbar.SuspendLayout()
        Me.pnlDocSummaryTitle.SuspendLayout()
        CType(Me.picDocumentType, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlZipViewer.SuspendLayout()
        Me.pnlWebBrowser.SuspendLayout()
        Me.pnlProgressBar.SuspendLayout()
        Me.pnlActiveReportsViewer.SuspendLayout()
        Me.pnlActiveReportsToolStrip.SuspendLayout()
        Me.flpArToolStrip.SuspendLayout()
        Me.msMenu.SuspendLayout()
        Me.tsToolStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'arvViewer
        '
        Me.arvViewer.BackColor = System.Drawing.SystemColors.Control
        Me.arvViewer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.arvViewer.Location = New System.Drawing.Point(0, 0)
        Me.arvViewer.Name = "arvViewer"
        '
        '
        '
        Me.arvViewer.ReportViewer.AllowSplitter = False
        Me.arvViewer.ReportViewer.CurrentPage = 0
        Me.arvViewer.ReportViewer.DisplayUnits = DataDynamics.ActiveReports.Viewer.DisplayUnits.Metric
        Me.arvViewer.ReportViewer.MultiplePageCols = 1
        Me.arvViewer.ReportViewer.MultiplePageRows = 1
        Me.arvViewer.ReportViewer.RulerVisible = False
        Me.arvViewer.ReportViewer.ViewType = DataDynamics.ActiveReports.Viewer.ViewType.Normal
        Me.arvViewer.Size = New System.Drawing.Size(272, 172)
        Me.arvViewer.TabIndex = 0
        Me.arvViewer.TableOfContents.Text = "Table Of Contents"
        Me.arvViewer.TableOfContents.Width = 200
        Me.arvViewer.Toolbar.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.arvViewer.Toolbar.Visible = False
        '
        'ilTreeview
        '
        Me.ilTreeview.ImageStream = CType(resources.GetObject("ilTreeview.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilTreeview.TransparentColor = System.Drawing.Color.Transparent
        Me.ilTreeview.Images.SetKeyName(0, "admin.gif")
        Me.ilTreeview.Images.SetKeyName(1, "b_folder_closed.gif")
        Me.ilTreeview.Images.SetKeyName(2, "b_folder_nochildren.gif")
        Me.ilTreeview.Images.SetKeyName(3, "b_folder_open.gif")
        Me.ilTreeview.Images.SetKeyName(4, "blank.gif")
        Me.ilTreeview.Images.SetKeyName(5, "ca_jobdata.png")
        Me.ilTreeview.Images.SetKeyName(6, "con_small.gif")
        Me.ilTreeview.Images.SetKeyName(7, "doc_esnbsprlm.gif")
        Me.ilTreeview.Images.SetKeyName(8, "doc_esnbssched.gif")
        Me.ilTreeview.Images.SetKeyName(9, "doc_esnbsspec.gif")
        Me.ilTreeview.Images.SetKeyName(10, "doc_esprlm.gif")
        Me.ilTreeview.Images.SetKeyName(11, "doc_esref.gif")
        Me.ilTreeview.Images.SetKeyName(12, "doc_esspec.gif")
        Me.ilTreeview.Images.SetKeyName(13, "doc_esstdprlm.gif")
        Me.ilTreeview.Images.SetKeyName(14, "doc_esstdspec.gif")
        Me.ilTreeview.Images.SetKeyName(15, "doc_lnbsprlm.gif")
        Me.ilTreeview.Images.SetKeyName(16, "doc_lnbsspec.gif")
        Me.ilTreeview.Images.SetKeyName(17, "doc_lprlm.gif")
        Me.ilTreeview.Images.SetKeyName(18, "doc_lspec.gif")
        Me.ilTreeview.Images.SetKeyName(19, "doc_lstdprlm.gif")
        Me.ilTreeview.Images.SetKeyName(20, "doc_lstdspec.gif")
        Me.ilTreeview.Images.SetKeyName(21, "doc_nbsprlm.gif")
        Me.ilTreeview.Images.SetKeyName(22, "doc_nbsspec.gif")
        Me.ilTreeview.Images.SetKeyName(23, "doc_plm.gif")
        Me.ilTreeview.Images.SetKeyName(24, "doc_prlm.gif")
        Me.ilTreeview.Images.SetKeyName(25, "doc_sdl.gif")
        Me.ilTreeview.Images.SetKeyName(26, "doc_spec.gif")
        Me.ilTreeview.Images.SetKeyName(27, "doc_stdprlm.gif")
        Me.ilTreeview.Images.SetKeyName(28, "doc_stdspec.gif")
        Me.ilTreeview.Images.SetKeyName(29, "doc_toc.gif")
        Me.ilTreeview.Images.SetKeyName(30, "folder_esnbssched_open.gif")
        Me.ilTreeview.Images.SetKeyName(31, "folder_esnbsschedule.gif")
        Me.ilTreeview.Images.SetKeyName(32, "g_folder_closed.gif")
        Me.ilTreeview.Images.SetKeyName(33, "g_folder_nochildren.gif")
        Me.ilTreeview.Images.SetKeyName(34, "g_folder_open.gif")
        Me.ilTreeview.Images.SetKeyName(35, "midpie_0.gif")
        Me.ilTreeview.Images.SetKeyName(36, "midpie_1.gif")
        Me.ilTreeview.Images.SetKeyName(37, "midpie_2.gif")
        Me.ilTreeview.Images.SetKeyName(38, "midpie_3.gif")
        Me.ilTreeview.Images.SetKeyName(39, "midpie_4.gif")
        Me.ilTreeview.Images.SetKeyName(40, "midpie_5.gif")
        Me.ilTreeview.Images.SetKeyName(41, "midpie_6.gif")
        Me.ilTreeview.Images.SetKeyName(42, "midpie_7.gif")
        Me.ilTreeview.Images.SetKeyName(43, "midpie_8.gif")
        Me.ilTreeview.Images.SetKeyName(44, "pie0.gif")
        Me.ilTreeview.Images.SetKeyName(45, "signoff_r1_c1.gif")
        Me.ilTreeview.Images.SetKeyName(46, "signoff_r1_c3.gif")
        Me.ilTreeview.Images.SetKeyName(47, "smpie_0.gif")
        Me.ilTreeview.Images.SetKeyName(48, "smpie_1.gif")
        Me.ilTreeview.Images.SetKeyName(49, "smpie_2.gif")
        Me.ilTreeview.Images.SetKeyName(50, "smpie_3.gif")
        Me.ilTreeview.Images.SetKeyName(51, "smpie_4.gif")
        Me.ilTreeview.Images.SetKeyName(52, "smpie_5.gif")
        Me.ilTreeview.Images.SetKeyName(53, "smpie_6.gif")
        Me.ilTreeview.Images.SetKeyName(54, "smpie_7.gif")
        Me.ilTreeview.Images.SetKeyName(55, "smpie_8.gif")
        Me.ilTreeview.Images.SetKeyName(56, "user.gif")
        Me.ilTreeview.Images.SetKeyName(57, "wslv-cross.gif")
        Me.ilTreeview.Images.SetKeyName(58, "wslv-question.gif")
        Me.ilTreeview.Images.SetKeyName(59, "wslv-tick.gif")
        '
        'tscToolStripContainer
        '
        '
        'tscToolStripContainer.BottomToolStripPanel
        '
        Me.tscToolStripContainer.BottomToolStripPanel.Controls.Add(Me.ssStatus)
        '
        'tscToolStripContainer.ContentPanel
        '
        Me.tscToolStripContainer.ContentPanel.Controls.Add(Me.wbStartupPage)
        Me.tscToolStripContainer.ContentPanel.Controls.Add(Me.scSplitContainer)
        Me.tscToolStripContainer.ContentPanel.RenderMode = System.Windows.Forms.ToolStripRenderMode.ManagerRenderMode
        Me.tscToolStripContainer.ContentPanel.Size = New System.Drawing.Size(610, 389)
        Me.tscToolStripContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tscToolStripContainer.Location = New System.Drawing.Point(0, 0)
        Me.tscToolStripContainer.Name = "tscToolStripContainer"
        Me.tscToolStripContainer.Size = New System.Drawing.Size(610, 438)
        Me.tscToolStripContainer.TabIndex = 0
        Me.tscToolStripContainer.Text = "ToolStripContainer1"
        '
        'tscToolStripContainer.TopToolStripPanel
        '
        Me.tscToolStripContainer.TopToolStripPanel.Controls.Add(Me.msMenu)
        Me.tscToolStripContainer.TopToolStripPanel.Controls.Add(Me.tsToolStrip)
        '
        'ssStatus
        '
        Me.ssStatus.Dock = System.Windows.Forms.DockStyle.None
        Me.ssStatus.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsslStatusLabel, Me.tsProgressBar})
        Me.ssStatus.Location = New System.Drawing.Point(0, 0)
        Me.ssStatus.Name = "ssStatus"
        Me.ssStatus.Size = New System.Drawing.Size(119, 22)
        Me.ssStatus.TabIndex = 0
        Me.ssStatus.Visible = False
        '
        'tsslStatusLabel
        '
        Me.tsslStatusLabel.Name = "tsslStatusLabel"
        Me.tsslStatusLabel.Size = New System.Drawing.Size(104, 17)
        Me.tsslStatusLabel.Spring = True
        Me.tsslStatusLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tsProgressBar
        '
        Me.tsProgressBar.Name = "tsProgressBar"
        Me.tsProgressBar.Size = New System.Drawing.Size(100, 16)
        Me.tsProgressBar.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.tsProgressBar.Visible = False
        '
        'wbStartupPage
        '
        Me.wbStartupPage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.wbStartupPage.IsWebBrowserContextMenuEnabled = False
        Me.wbStartupPage.Location = New System.Drawing.Point(0, 0)
        Me.wbStartupPage.MinimumSize = New System.Drawing.Size(20, 20)
        Me.wbStartupPage.Name = "wbStartupPage"
        Me.wbStartupPage.ScriptErrorsSuppressed = True
        Me.wbStartupPage.ScrollBarsEnabled = False
        Me.wbStartupPage.Size = New System.Drawing.Size(610, 389)
        Me.wbStartupPage.TabIndex = 2
        Me.wbStartupPage.WebBrowserShortcutsEnabled = False
        '
        'scSplitContainer
        '
        Me.scSplitContainer.BackColor = System.Drawing.Color.Transparent
        Me.scSplitContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scSplitContainer.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.scSplitContainer.Location = New System.Drawing.Point(0, 0)
        Me.scSplitContainer.Name = "scSplitContainer"
        '
        'scSplitContainer.Panel1
        '
        Me.scSplitContainer.Panel1.Controls.Add(Me.lvDocumentStructure)
        Me.scSplitContainer.Panel1.Controls.Add(Me.tvDocumentStructure)
        Me.scSplitContainer.Panel1.Controls.Add(Me.pnlDocumentSummaryTop)
        '
        'scSplitContainer.Panel2
        '
        Me.scSplitContainer.Panel2.Controls.Add(Me.pnlOtherControls)
        Me.scSplitContainer.Panel2.Controls.Add(Me.pnlZipViewer)
        Me.scSplitContainer.Panel2.Controls.Add(Me.pnlWebBrowser)
        Me.scSplitContainer.Panel2.Controls.Add(Me.pnlActiveReportsViewer)
        Me.scSplitContainer.Size = New System.Drawing.Size(610, 389)
        Me.scSplitContainer.SplitterDistance = 228
        Me.scSplitContainer.TabIndex = 0
        Me.scSplitContainer.TabStop = False
        '
        'lvDocumentStructure
        '
        Me.lvDocumentStructure.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colTitle})
        Me.lvDocumentStructure.FullRowSelect = True
        Me.lvDocumentStructure.HideSelection = False
        Me.lvDocumentStructure.Location = New System.Drawing.Point(8, 160)
        Me.lvDocumentStructure.MultiSelect = False
        Me.lvDocumentStructure.Name = "lvDocumentStructure"
        Me.lvDocumentStructure.Size = New System.Drawing.Size(208, 128)
        Me.lvDocumentStructure.SmallImageList = Me.ilTreeview
        Me.lvDocumentStructure.TabIndex = 1
        Me.lvDocumentStructure.UseCompatibleStateImageBehavior = False
        Me.lvDocumentStructure.View = System.Windows.Forms.View.Details
        Me.lvDocumentStructure.Visible = False
        '
        'colTitle
        '
        Me.colTitle.Text = "Title"
        Me.colTitle.Width = 180
        '
        'tvDocumentStructure
        '
        Me.tvDocumentStructure.HideSelection = False
        Me.tvDocumentStructure.ImageIndex = 0
        Me.tvDocumentStructure.ImageList = Me.ilTreeview
        Me.tvDocumentStructure.Location = New System.Drawing.Point(8, 64)
        Me.tvDocumentStructure.Name = "tvDocumentStructure"
        Me.tvDocumentStructure.SelectedImageIndex = 0
        Me.tvDocumentStructure.Size = New System.Drawing.Size(208, 88)
        Me.tvDocumentStructure.TabIndex = 0
        Me.tvDocumentStructure.TabStop = False
        Me.tvDocumentStructure.Visible = False
        '
        'pnlDocumentSummaryTop
        '
        Me.pnlDocumentSummaryTop.Controls.Add(Me.tsDocSummaryToolbar)
        Me.pnlDocumentSummaryTop.Controls.Add(Me.pnlDocSummaryTitle)
        Me.pnlDocumentSummaryTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlDocumentSummaryTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlDocumentSummaryTop.Name = "pnlDocumentSummaryTop"
        Me.pnlDocumentSummaryTop.Size = New System.Drawing.Size(228, 51)
        Me.pnlDocumentSummaryTop.TabIndex = 1
        Me.pnlDocumentSummaryTop.TabStop = True
        '
        'tsDocSummaryToolbar
        '
        Me.tsDocSummaryToolbar.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World)
        Me.tsDocSummaryToolbar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tsDocSummaryToolbar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbDocSummaryTreeView, Me.tsbDocSummaryListView})
        Me.tsDocSummaryToolbar.Location = New System.Drawing.Point(0, 25)
        Me.tsDocSummaryToolbar.Name = "tsDocSummaryToolbar"
        Me.tsDocSummaryToolbar.Padding = New System.Windows.Forms.Padding(0)
        Me.tsDocSummaryToolbar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.tsDocSummaryToolbar.Size = New System.Drawing.Size(228, 25)
        Me.tsDocSummaryToolbar.TabIndex = 0
        '
        'tsbDocSummaryTreeView
        '
        Me.tsbDocSummaryTreeView.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbDocSummaryTreeView.Image = CType(resources.GetObject("tsbDocSummaryTreeView.Image"), System.Drawing.Image)
        Me.tsbDocSummaryTreeView.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsbDocSummaryTreeView.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbDocSummaryTreeView.Name = "tsbDocSummaryTreeView"
        Me.tsbDocSummaryTreeView.Size = New System.Drawing.Size(23, 22)
        Me.tsbDocSummaryTreeView.Text = "Document tree view"
        Me.tsbDocSummaryTreeView.ToolTipText = "Document tree view"
        '
        'tsbDocSummaryListView
        '
        Me.tsbDocSummaryListView.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbDocSummaryListView.Image = CType(resources.GetObject("tsbDocSummaryListView.Image"), System.Drawing.Image)
        Me.tsbDocSummaryListView.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsbDocSummaryListView.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbDocSummaryListView.Name = "tsbDocSummaryListView"
        Me.tsbDocSummaryListView.Size = New System.Drawing.Size(23, 22)
        Me.tsbDocSummaryListView.Text = "Document list view"
        Me.tsbDocSummaryListView.ToolTipText = "Document list view"
        '
        'pnlDocSummaryTitle
        '
        Me.pnlDocSummaryTitle.BackColor = System.Drawing.Color.Transparent
        Me.pnlDocSummaryTitle.BackgroundImage = CType(resources.GetObject("pnlDocSummaryTitle.BackgroundImage"), System.Drawing.Image)
        Me.pnlDocSummaryTitle.Controls.Add(Me.lblDocSummaryTitle)
        Me.pnlDocSummaryTitle.Controls.Add(Me.picDocumentType)
        Me.pnlDocSummaryTitle.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlDocSummaryTitle.Location = New System.Drawing.Point(0, 0)
        Me.pnlDocSummaryTitle.Name = "pnlDocSummaryTitle"
        Me.pnlDocSummaryTitle.Size = New System.Drawing.Size(228, 25)
        Me.pnlDocSummaryTitle.TabIndex = 0
        '
        'lblDocSummaryTitle
        '
        Me.lblDocSummaryTitle.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDocSummaryTitle.AutoEllipsis = True
        Me.lblDocSummaryTitle.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDocSummaryTitle.Location = New System.Drawing.Point(24, 6)
        Me.lblDocSummaryTitle.Name = "lblDocSummaryTitle"
        Me.lblDocSummaryTitle.Size = New System.Drawing.Size(204, 13)
        Me.lblDocSummaryTitle.TabIndex = 0
        Me.lblDocSummaryTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'picDocumentType
        '
        Me.picDocumentType.BackgroundImage = My.Resources.Resources.panelleft_nodoc
        Me.picDocumentType.Dock = System.Windows.Forms.DockStyle.Left
        Me.picDocumentType.Location = New System.Drawing.Point(0, 0)
        Me.picDocumentType.Name = "picDocumentType"
        Me.picDocumentType.Size = New System.Drawing.Size(24, 25)
        Me.picDocumentType.TabIndex = 0
        Me.picDocumentType.TabStop = False
        '
        'pnlOtherControls
        '
        Me.pnlOtherControls.Location = New System.Drawing.Point(287, 351)
        Me.pnlOtherControls.Name = "pnlOtherControls"
        Me.pnlOtherControls.Size = New System.Drawing.Size(200, 100)
        Me.pnlOtherControls.TabIndex = 7
        Me.pnlOtherControls.Visible = False
        '
        'pnlZipViewer
        '
        Me.pnlZipViewer.Controls.Add(Me.zvZipViewer)
        Me.pnlZipViewer.Location = New System.Drawing.Point(286, 16)
        Me.pnlZipViewer.Name = "pnlZipViewer"
        Me.pnlZipViewer.Size = New System.Drawing.Size(200, 160)
        Me.pnlZipViewer.TabIndex = 5
        Me.pnlZipViewer.Visible = False
        '
        'zvZipViewer
        '
        Me.zvZipViewer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.zvZipViewer.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.zvZipViewer.Location = New System.Drawing.Point(0, 0)
        Me.zvZipViewer.Name = "zvZipViewer"
        Me.zvZipViewer.Padding = New System.Windows.Forms.Padding(2)
        Me.zvZipViewer.Size = New System.Drawing.Size(200, 160)
        Me.zvZipViewer.TabIndex = 0
        Me.zvZipViewer.ZipFileName = ""
        Me.zvZipViewer.ZipTempPathname = ""
        '
        'pnlWebBrowser
        '
        Me.pnlWebBrowser.Controls.Add(Me.wbInfoWebBrowser)
        Me.pnlWebBrowser.Controls.Add(Me.pnlProgressBar)
        Me.pnlWebBrowser.Location = New System.Drawing.Point(8, 16)
        Me.pnlWebBrowser.Name = "pnlWebBrowser"
        Me.pnlWebBrowser.Size = New System.Drawing.Size(272, 160)
        Me.pnlWebBrowser.TabIndex = 4
        Me.pnlWebBrowser.Visible = False
        '
        'wbInfoWebBrowser
        '
        Me.wbInfoWebBrowser.AllowWebBrowserDrop = False
        Me.wbInfoWebBrowser.Dock = System.Windows.Forms.DockStyle.Fill
        Me.wbInfoWebBrowser.Location = New System.Drawing.Point(0, 0)
        Me.wbInfoWebBrowser.MinimumSize = New System.Drawing.Size(20, 20)
        Me.wbInfoWebBrowser.Name = "wbInfoWebBrowser"
        Me.wbInfoWebBrowser.ScriptErrorsSuppressed = True
        Me.wbInfoWebBrowser.Size = New System.Drawing.Size(272, 138)
        Me.wbInfoWebBrowser.TabIndex = 0
        '
        'pnlProgressBar
        '
        Me.pnlProgressBar.Controls.Add(Me.ProgressBar1)
        Me.pnlProgressBar.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlProgressBar.Location = New System.Drawing.Point(0, 138)
        Me.pnlProgressBar.Name = "pnlProgressBar"
        Me.pnlProgressBar.Padding = New System.Windows.Forms.Padding(0, 3, 3, 3)
        Me.pnlProgressBar.Size = New System.Drawing.Size(272, 22)
        Me.pnlProgressBar.TabIndex = 0
        Me.pnlProgressBar.Visible = False
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Dock = System.Windows.Forms.DockStyle.Right
        Me.ProgressBar1.Location = New System.Drawing.Point(169, 3)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(100, 16)
        Me.ProgressBar1.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.ProgressBar1.TabIndex = 0
        '
        'pnlActiveReportsViewer
        '
        Me.pnlActiveReportsViewer.Controls.Add(Me.arvViewer)
        Me.pnlActiveReportsViewer.Controls.Add(Me.pnlActiveReportsToolStrip)
        Me.pnlActiveReportsViewer.Location = New System.Drawing.Point(8, 184)
        Me.pnlActiveReportsViewer.Name = "pnlActiveReportsViewer"
        Me.pnlActiveReportsViewer.Size = New System.Drawing.Size(272, 201)
        Me.pnlActiveReportsViewer.TabIndex = 3
        Me.pnlActiveReportsViewer.Visible = False
        '
        'pnlActiveReportsToolStrip
        '
        Me.pnlActiveReportsToolStrip.BackColor = System.Drawing.SystemColors.Control
        Me.pnlActiveReportsToolStrip.Controls.Add(Me.flpArToolStrip)
        Me.pnlActiveReportsToolStrip.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlActiveReportsToolStrip.Location = New System.Drawing.Point(0, 172)
        Me.pnlActiveReportsToolStrip.Name = "pnlActiveReportsToolStrip"
        Me.pnlActiveReportsToolStrip.Size = New System.Drawing.Size(272, 29)
        Me.pnlActiveReportsToolStrip.TabIndex = 0
        '
        'flpArToolStrip
        '
        Me.flpArToolStrip.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.flpArToolStrip.Controls.Add(Me.nbsbFirstPage)
        Me.flpArToolStrip.Controls.Add(Me.nbsbPreviousPage)
        Me.flpArToolStrip.Controls.Add(Me.txtPageNum)
        Me.flpArToolStrip.Controls.Add(Me.nbsbNextPage)
        Me.flpArToolStrip.Controls.Add(Me.nbsbLastPage)
        Me.flpArToolStrip.Location = New System.Drawing.Point(28, 3)
        Me.flpArToolStrip.Name = "flpArToolStrip"
        Me.flpArToolStrip.Size = New System.Drawing.Size(216, 22)
        Me.flpArToolStrip.TabIndex = 0
        '
        'nbsbFirstPage
        '
        Me.nbsbFirstPage.BackgroundImage = CType(resources.GetObject("nbsbFirstPage.BackgroundImage"), System.Drawing.Image)
        Me.nbsbFirstPage.DisabledImage = CType(resources.GetObject("nbsbFirstPage.DisabledImage"), System.Drawing.Image)
        Me.nbsbFirstPage.Enabled = False
        Me.nbsbFirstPage.EnabledImage = CType(resources.GetObject("nbsbFirstPage.EnabledImage"), System.Drawing.Image)
        Me.nbsbFirstPage.HoverImage = CType(resources.GetObject("nbsbFirstPage.HoverImage"), System.Drawing.Image)
        Me.nbsbFirstPage.Location = New System.Drawing.Point(0, 0)
        Me.nbsbFirstPage.Margin = New System.Windows.Forms.Padding(0)
        Me.nbsbFirstPage.MouseDownImage = CType(resources.GetObject("nbsbFirstPage.MouseDownImage"), System.Drawing.Image)
        Me.nbsbFirstPage.Name = "nbsbFirstPage"
        Me.nbsbFirstPage.Size = New System.Drawing.Size(22, 22)
        Me.nbsbFirstPage.TabIndex = 0
        Me.nbsbFirstPage.TabStop = False
        Me.nbsbFirstPage.ToolTip = "First page"
        '
        'nbsbPreviousPage
        '
        Me.nbsbPreviousPage.BackgroundImage = CType(resources.GetObject("nbsbPreviousPage.BackgroundImage"), System.Drawing.Image)
        Me.nbsbPreviousPage.DisabledImage = CType(resources.GetObject("nbsbPreviousPage.DisabledImage"), System.Drawing.Image)
        Me.nbsbPreviousPage.Enabled = False
        Me.nbsbPreviousPage.EnabledImage = CType(resources.GetObject("nbsbPreviousPage.EnabledImage"), System.Drawing.Image)
        Me.nbsbPreviousPage.HoverImage = CType(resources.GetObject("nbsbPreviousPage.HoverImage"), System.Drawing.Image)
        Me.nbsbPreviousPage.Location = New System.Drawing.Point(22, 0)
        Me.nbsbPreviousPage.Margin = New System.Windows.Forms.Padding(0)
        Me.nbsbPreviousPage.MouseDownImage = CType(resources.GetObject("nbsbPreviousPage.MouseDownImage"), System.Drawing.Image)
        Me.nbsbPreviousPage.Name = "nbsbPreviousPage"
        Me.nbsbPreviousPage.Size = New System.Drawing.Size(22, 22)
        Me.nbsbPreviousPage.TabIndex = 1
        Me.nbsbPreviousPage.TabStop = False
        Me.nbsbPreviousPage.ToolTip = "Previous page"
        '
        'txtPageNum
        '
        Me.txtPageNum.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPageNum.Location = New System.Drawing.Point(44, 0)
        Me.txtPageNum.Margin = New System.Windows.Forms.Padding(0)
        Me.txtPageNum.Multiline = True
        Me.txtPageNum.Name = "txtPageNum"
        Me.txtPageNum.ReadOnly = True
        Me.txtPageNum.Size = New System.Drawing.Size(125, 22)
        Me.txtPageNum.TabIndex = 5
        Me.txtPageNum.Text = "B12 page 500 of 500"
        Me.txtPageNum.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'nbsbNextPage
        '
        Me.nbsbNextPage.BackgroundImage = CType(resources.GetObject("nbsbNextPage.BackgroundImage"), System.Drawing.Image)
        Me.nbsbNextPage.DisabledImage = CType(resources.GetObject("nbsbNextPage.DisabledImage"), System.Drawing.Image)
        Me.nbsbNextPage.Enabled = False
        Me.nbsbNextPage.EnabledImage = CType(resources.GetObject("nbsbNextPage.EnabledImage"), System.Drawing.Image)
        Me.nbsbNextPage.HoverImage = CType(resources.GetObject("nbsbNextPage.HoverImage"), System.Drawing.Image)
        Me.nbsbNextPage.Location = New System.Drawing.Point(169, 0)
        Me.nbsbNextPage.Margin = New System.Windows.Forms.Padding(0)
        Me.nbsbNextPage.MouseDownImage = CType(resources.GetObject("nbsbNextPage.MouseDownImage"), System.Drawing.Image)
        Me.nbsbNextPage.Name = "nbsbNextPage"
        Me.nbsbNextPage.Size = New System.Drawing.Size(22, 22)
        Me.nbsbNextPage.TabIndex = 2
        Me.nbsbNextPage.TabStop = False
        Me.nbsbNextPage.ToolTip = "Next page"
        '
        'nbsbLastPage
        '
        Me.nbsbLastPage.BackgroundImage = CType(resources.GetObject("nbsbLastPage.BackgroundImage"), System.Drawing.Image)
        Me.nbsbLastPage.DisabledImage = CType(resources.GetObject("nbsbLastPage.DisabledImage"), System.Drawing.Image)
        Me.nbsbLastPage.Enabled = False
        Me.nbsbLastPage.EnabledImage = CType(resources.GetObject("nbsbLastPage.EnabledImage"), System.Drawing.Image)
        Me.nbsbLastPage.HoverImage = CType(resources.GetObject("nbsbLastPage.HoverImage"), System.Drawing.Image)
        Me.nbsbLastPage.Location = New System.Drawing.Point(191, 0)
        Me.nbsbLastPage.Margin = New System.Windows.Forms.Padding(0)
        Me.nbsbLastPage.MouseDownImage = CType(resources.GetObject("nbsbLastPage.MouseDownImage"), System.Drawing.Image)
        Me.nbsbLastPage.Name = "nbsbLastPage"
        Me.nbsbLastPage.Size = New System.Drawing.Size(22, 22)
        Me.nbsbLastPage.TabIndex = 3
        Me.nbsbLastPage.TabStop = False
        Me.nbsbLastPage.ToolTip = "Last page"
        '
        'msMenu
        '
        Me.msMenu.Dock = System.Windows.Forms.DockStyle.None
        Me.msMenu.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World)
        Me.msMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile, Me.mnuView, Me.mnuTools, Me.mnuHelp})
        Me.msMenu.Location = New System.Drawing.Point(0, 0)
        Me.msMenu.Name = "msMenu"
        Me.msMenu.Size = New System.Drawing.Size(610, 24)
        Me.msMenu.TabIndex = 1
        Me.msMenu.Text = "msMenu"
        '
        'mnuFile
        '
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFileNew, Me.mnuFileOpen, Me.mnuFileOpenWith, Me.mnuFileClose, Me.mnuFilePublishSeparator, Me.mnuFilePublish, Me.mnuFileExitSeparator, Me.mnuFileExit})
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.Size = New System.Drawing.Size(37, 20)
        Me.mnuFile.Text = "&File"
        '
        'mnuFileNew
        '
        Me.mnuFileNew.Image = CType(resources.GetObject("mnuFileNew.Image"), System.Drawing.Image)
        Me.mnuFileNew.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuFileNew.Name = "mnuFileNew"
        Me.mnuFileNew.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
        Me.mnuFileNew.Size = New System.Drawing.Size(163, 22)
        Me.mnuFileNew.Text = "&New"
        Me.mnuFileNew.Visible = False
        '
        'mnuFileOpen
        '
        Me.mnuFileOpen.Image = CType(resources.GetObject("mnuFileOpen.Image"), System.Drawing.Image)
        Me.mnuFileOpen.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuFileOpen.Name = "mnuFileOpen"
        Me.mnuFileOpen.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.mnuFileOpen.Size = New System.Drawing.Size(163, 22)
        Me.mnuFileOpen.Text = "&Open"
        '
        'mnuFileOpenWith
        '
        Me.mnuFileOpenWith.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFileOpenWithBuilding, Me.mnuFileOpenWithCA, Me.mnuFileOpenWithES, Me.mnuFileOpenWithLandscape, Me.mnuFileOpenWithScheduler})
        Me.mnuFileOpenWith.Name = "mnuFileOpenWith"
        Me.mnuFileOpenWith.Size = New System.Drawing.Size(163, 22)
        Me.mnuFileOpenWith.Text = "Open With"
        '
        'mnuFileOpenWithBuilding
        '
        Me.mnuFileOpenWithBuilding.Image = CType(resources.GetObject("mnuFileOpenWithBuilding.Image"), System.Drawing.Image)
        Me.mnuFileOpenWithBuilding.Name = "mnuFileOpenWithBuilding"
        Me.mnuFileOpenWithBuilding.Size = New System.Drawing.Size(230, 22)
        Me.mnuFileOpenWithBuilding.Text = "QUAVOVEX &Building..."
        '
        'mnuFileOpenWithCA
        '
        Me.mnuFileOpenWithCA.Image = CType(resources.GetObject("mnuFileOpenWithCA.Image"), System.Drawing.Image)
        Me.mnuFileOpenWithCA.Name = "mnuFileOpenWithCA"
        Me.mnuFileOpenWithCA.Size = New System.Drawing.Size(230, 22)
        Me.mnuFileOpenWithCA.Text = "QUAVOVEX &Contract Administrator..."
        '
        'mnuFileOpenWithES
        '
        Me.mnuFileOpenWithES.Image = CType(resources.GetObject("mnuFileOpenWithES.Image"), System.Drawing.Image)
        Me.mnuFileOpenWithES.Name = "mnuFileOpenWithES"
        Me.mnuFileOpenWithES.Size = New System.Drawing.Size(230, 22)
        Me.mnuFileOpenWithES.Text = "QUAVOVEX &Engineering Services..."
        '
        'mnuFileOpenWithLandscape
        '
        Me.mnuFileOpenWithLandscape.Image = CType(resources.GetObject("mnuFileOpenWithLandscape.Image"), System.Drawing.Image)
        Me.mnuFileOpenWithLandscape.Name = "mnuFileOpenWithLandscape"
        Me.mnuFileOpenWithLandscape.Size = New System.Drawing.Size(230, 22)
        Me.mnuFileOpenWithLandscape.Text = "QUAVOVEX &Landscape...."
        '
        'mnuFileOpenWithScheduler
        '
        Me.mnuFileOpenWithScheduler.Image = CType(resources.GetObject("mnuFileOpenWithScheduler.Image"), System.Drawing.Image)
        Me.mnuFileOpenWithScheduler.Name = "mnuFileOpenWithScheduler"
        Me.mnuFileOpenWithScheduler.Size = New System.Drawing.Size(230, 22)
        Me.mnuFileOpenWithScheduler.Text = "QUAVOVEX &Scheduler..."
        '
        'mnuFileClose
        '
        Me.mnuFileClose.Name = "mnuFileClose"
        Me.mnuFileClose.Size = New System.Drawing.Size(163, 22)
        Me.mnuFileClose.Text = "&Close"
        '
        'mnuFilePublishSeparator
        '
        Me.mnuFilePublishSeparator.Name = "mnuFilePublishSeparator"
        Me.mnuFilePublishSeparator.Size = New System.Drawing.Size(160, 6)
        '
        'mnuFilePublish
        '
        Me.mnuFilePublish.Image = CType(resources.GetObject("mnuFilePublish.Image"), System.Drawing.Image)
        Me.mnuFilePublish.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuFilePublish.Name = "mnuFilePublish"
        Me.mnuFilePublish.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.P), System.Windows.Forms.Keys)
        Me.mnuFilePublish.Size = New System.Drawing.Size(163, 22)
        Me.mnuFilePublish.Text = "&Publish..."
        '
        'mnuFileExitSeparator
        '
        Me.mnuFileExitSeparator.Name = "mnuFileExitSeparator"
        Me.mnuFileExitSeparator.Size = New System.Drawing.Size(160, 6)
        Me.mnuFileExitSeparator.Visible = False
        '
        'mnuFileExit
        '
        Me.mnuFileExit.Name = "mnuFileExit"
        Me.mnuFileExit.Size = New System.Drawing.Size(163, 22)
        Me.mnuFileExit.Text = "E&xit"
        Me.mnuFileExit.Visible = False
        '
        'mnuView
        '
        Me.mnuView.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuViewZoomIn, Me.mnuViewZoomOut, Me.mnuViewZoomSeparator, Me.mnuViewZoom})
        Me.mnuView.Name = "mnuView"
        Me.mnuView.Size = New System.Drawing.Size(44, 20)
        Me.mnuView.Text = "&View"
        '
        'mnuViewZoomIn
        '
        Me.mnuViewZoomIn.Image = CType(resources.GetObject("mnuViewZoomIn.Image"), System.Drawing.Image)
        Me.mnuViewZoomIn.Name = "mnuViewZoomIn"
        Me.mnuViewZoomIn.Size = New System.Drawing.Size(129, 22)
        Me.mnuViewZoomIn.Text = "Zoom &In"
        '
        'mnuViewZoomOut
        '
        Me.mnuViewZoomOut.Image = CType(resources.GetObject("mnuViewZoomOut.Image"), System.Drawing.Image)
        Me.mnuViewZoomOut.Name = "mnuViewZoomOut"
        Me.mnuViewZoomOut.Size = New System.Drawing.Size(129, 22)
        Me.mnuViewZoomOut.Text = "Zoom &Out"
        '
        'mnuViewZoomSeparator
        '
        Me.mnuViewZoomSeparator.Name = "mnuViewZoomSeparator"
        Me.mnuViewZoomSeparator.Size = New System.Drawing.Size(126, 6)
        '
        'mnuViewZoom
        '
        Me.mnuViewZoom.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuViewZoom10, Me.mnuViewZoom25, Me.mnuViewZoom50, Me.mnuViewZoom75, Me.mnuViewZoom100, Me.mnuViewZoom200, Me.mnuViewZoom400, Me.mnuViewZoom800, Me.mnuViewZoomPageWidth, Me.mnuViewZoomWholePage})
        Me.mnuViewZoom.Name = "mnuViewZoom"
        Me.mnuViewZoom.Size = New System.Drawing.Size(129, 22)
        Me.mnuViewZoom.Text = "&Zoom"
        '
        'mnuViewZoom10
        '
        Me.mnuViewZoom10.Name = "mnuViewZoom10"
        Me.mnuViewZoom10.Size = New System.Drawing.Size(137, 22)
        Me.mnuViewZoom10.Text = "10%"
        '
        'mnuViewZoom25
        '
        Me.mnuViewZoom25.Name = "mnuViewZoom25"
        Me.mnuViewZoom25.Size = New System.Drawing.Size(137, 22)
        Me.mnuViewZoom25.Text = "25%"
        '
        'mnuViewZoom50
        '
        Me.mnuViewZoom50.Name = "mnuViewZoom50"
        Me.mnuViewZoom50.Size = New System.Drawing.Size(137, 22)
        Me.mnuViewZoom50.Text = "50%"
        '
        'mnuViewZoom75
        '
        Me.mnuViewZoom75.Name = "mnuViewZoom75"
        Me.mnuViewZoom75.Size = New System.Drawing.Size(137, 22)
        Me.mnuViewZoom75.Text = "75%"
        '
        'mnuViewZoom100
        '
        Me.mnuViewZoom100.Name = "mnuViewZoom100"
        Me.mnuViewZoom100.Size = New System.Drawing.Size(137, 22)
        Me.mnuViewZoom100.Text = "100%"
        '
        'mnuViewZoom200
        '
        Me.mnuViewZoom200.Name = "mnuViewZoom200"
        Me.mnuViewZoom200.Size = New System.Drawing.Size(137, 22)
        Me.mnuViewZoom200.Text = "200%"
        '
        'mnuViewZoom400
        '
        Me.mnuViewZoom400.Name = "mnuViewZoom400"
        Me.mnuViewZoom400.Size = New System.Drawing.Size(137, 22)
        Me.mnuViewZoom400.Text = "400%"
        '
        'mnuViewZoom800
        '
        Me.mnuViewZoom800.Name = "mnuViewZoom800"
        Me.mnuViewZoom800.Size = New System.Drawing.Size(137, 22)
        Me.mnuViewZoom800.Text = "800%"
        '
        'mnuViewZoomPageWidth
        '
        Me.mnuViewZoomPageWidth.Name = "mnuViewZoomPageWidth"
        Me.mnuViewZoomPageWidth.Size = New System.Drawing.Size(137, 22)
        Me.mnuViewZoomPageWidth.Text = "Page Width"
        '
        'mnuViewZoomWholePage
        '
        Me.mnuViewZoomWholePage.Name = "mnuViewZoomWholePage"
        Me.mnuViewZoomWholePage.Size = New System.Drawing.Size(137, 22)
        Me.mnuViewZoomWholePage.Text = "Whole Page"
        '
        'mnuTools
        '
        Me.mnuTools.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCheckForUpdates, Me.CustomizeToolStripMenuItem, Me.OptionsToolStripMenuItem})
        Me.mnuTools.Name = "mnuTools"
        Me.mnuTools.Size = New System.Drawing.Size(48, 20)
        Me.mnuTools.Text = "&Tools"
        '
        'mnuCheckForUpdates
        '
        Me.mnuCheckForUpdates.Name = "mnuCheckForUpdates"
        Me.mnuCheckForUpdates.Size = New System.Drawing.Size(179, 22)
        Me.mnuCheckForUpdates.Text = "Check for updates..."
        '
        'CustomizeToolStripMenuItem
        '
        Me.CustomizeToolStripMenuItem.Name = "CustomizeToolStripMenuItem"
        Me.CustomizeToolStripMenuItem.Size = New System.Drawing.Size(179, 22)
        Me.CustomizeToolStripMenuItem.Text = "&Customize"
        Me.CustomizeToolStripMenuItem.Visible = False
        '
        'OptionsToolStripMenuItem
        '
        Me.OptionsToolStripMenuItem.Name = "OptionsToolStripMenuItem"
        Me.OptionsToolStripMenuItem.Size = New System.Drawing.Size(179, 22)
        Me.OptionsToolStripMenuItem.Text = "&Options"
        '
        'mnuHelp
        '
        Me.mnuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuHelpHelpTopics, Me.mnuHelpAboutSeparator, Me.mnuHelpAbout})
        Me.mnuHelp.Name = "mnuHelp"
        Me.mnuHelp.Size = New System.Drawing.Size(44, 20)
        Me.mnuHelp.Text = "&Help"
        '
        'mnuHelpHelpTopics
        '
        Me.mnuHelpHelpTopics.Image = CType(resources.GetObject("mnuHelpHelpTopics.Image"), System.Drawing.Image)
        Me.mnuHelpHelpTopics.Name = "mnuHelpHelpTopics"
        Me.mnuHelpHelpTopics.ShortcutKeys = System.Windows.Forms.Keys.F1
        Me.mnuHelpHelpTopics.Size = New System.Drawing.Size(165, 22)
        Me.mnuHelpHelpTopics.Text = "&Help Topics..."
        '
        'mnuHelpAboutSeparator
        '
        Me.mnuHelpAboutSeparator.Name = "mnuHelpAboutSeparator"
        Me.mnuHelpAboutSeparator.Size = New System.Drawing.Size(162, 6)
        '
        'mnuHelpAbout
        '
        Me.mnuHelpAbout.Name = "mnuHelpAbout"
        Me.mnuHelpAbout.Size = New System.Drawing.Size(165, 22)
        Me.mnuHelpAbout.Text = "&About..."
        '
        'tsToolStrip
        '
        Me.tsToolStrip.Dock = System.Windows.Forms.DockStyle.None
        Me.tsToolStrip.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World)
        Me.tsToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tsToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbPin, Me.tsbAlwaysOnTop, Me.tssNewSeparator, Me.tsbNew, Me.tsbOpen, Me.tsbPublish, Me.tssArSeparator1, Me.tsbArZoomOut, Me.tsbArZoomIn, Me.tsbArZoom, Me.tssHelpSeparator, Me.tsbOpenInBuilding, Me.tsbOpenInCA, Me.tsbOpenInEngineering, Me.tsbOpenInLandscape, Me.tsbOpenInScheduler, Me.tsProgressBar2})
        Me.tsToolStrip.Location = New System.Drawing.Point(0, 24)
        Me.tsToolStrip.Name = "tsToolStrip"
        Me.tsToolStrip.Padding = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.tsToolStrip.Size = New System.Drawing.Size(610, 25)
        Me.tsToolStrip.Stretch = True
        Me.tsToolStrip.TabIndex = 0
        '
        'tsbPin
        '
        Me.tsbPin.CheckOnClick = True
        Me.tsbPin.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbPin.Image = CType(resources.GetObject("tsbPin.Image"), System.Drawing.Image)
        Me.tsbPin.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsbPin.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbPin.Name = "tsbPin"
        Me.tsbPin.Size = New System.Drawing.Size(23, 22)
        Me.tsbPin.Text = "Pin"
        Me.tsbPin.Visible = False
        '
        'tsbAlwaysOnTop
        '
        Me.tsbAlwaysOnTop.CheckOnClick = True
        Me.tsbAlwaysOnTop.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbAlwaysOnTop.Image = CType(resources.GetObject("tsbAlwaysOnTop.Image"), System.Drawing.Image)
        Me.tsbAlwaysOnTop.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsbAlwaysOnTop.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbAlwaysOnTop.Name = "tsbAlwaysOnTop"
        Me.tsbAlwaysOnTop.Size = New System.Drawing.Size(23, 22)
        Me.tsbAlwaysOnTop.Text = "Always on top"
        Me.tsbAlwaysOnTop.Visible = False
        '
        'tssNewSeparator
        '
        Me.tssNewSeparator.Name = "tssNewSeparator"
        Me.tssNewSeparator.Size = New System.Drawing.Size(6, 25)
        Me.tssNewSeparator.Visible = False
        '
        'tsbNew
        '
        Me.tsbNew.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbNew.Image = CType(resources.GetObject("tsbNew.Image"), System.Drawing.Image)
        Me.tsbNew.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsbNew.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbNew.Name = "tsbNew"
        Me.tsbNew.Size = New System.Drawing.Size(23, 22)
        Me.tsbNew.Text = "New"
        Me.tsbNew.Visible = False
        '
        'tsbOpen
        '
        Me.tsbOpen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbOpen.Image = CType(resources.GetObject("tsbOpen.Image"), System.Drawing.Image)
        Me.tsbOpen.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsbOpen.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbOpen.Name = "tsbOpen"
        Me.tsbOpen.Size = New System.Drawing.Size(23, 22)
        Me.tsbOpen.Text = "&Open"
        '
        'tsbPublish
        '
        Me.tsbPublish.Enabled = False
        Me.tsbPublish.Image = CType(resources.GetObject("tsbPublish.Image"), System.Drawing.Image)
        Me.tsbPublish.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsbPublish.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbPublish.Name = "tsbPublish"
        Me.tsbPublish.Size = New System.Drawing.Size(66, 22)
        Me.tsbPublish.Text = "&Publish"
        '
        'tssArSeparator1
        '
        Me.tssArSeparator1.Name = "tssArSeparator1"
        Me.tssArSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'tsbArZoomOut
        '
        Me.tsbArZoomOut.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbArZoomOut.Enabled = False
        Me.tsbArZoomOut.Image = CType(resources.GetObject("tsbArZoomOut.Image"), System.Drawing.Image)
        Me.tsbArZoomOut.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbArZoomOut.Name = "tsbArZoomOut"
        Me.tsbArZoomOut.Size = New System.Drawing.Size(23, 22)
        Me.tsbArZoomOut.Text = "Zoom out"
        '
        'tsbArZoomIn
        '
        Me.tsbArZoomIn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbArZoomIn.Enabled = False
        Me.tsbArZoomIn.Image = CType(resources.GetObject("tsbArZoomIn.Image"), System.Drawing.Image)
        Me.tsbArZoomIn.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbArZoomIn.Name = "tsbArZoomIn"
        Me.tsbArZoomIn.Size = New System.Drawing.Size(23, 22)
        Me.tsbArZoomIn.Text = "Zoom in"
        '
        'tsbArZoom
        '
        Me.tsbArZoom.Enabled = False
        Me.tsbArZoom.Items.AddRange(New Object() {"10%", "25%", "50%", "75%", "100%", "200%", "400%", "800%", "Page Width", "Whole Page"})
        Me.tsbArZoom.MaxLength = 4
        Me.tsbArZoom.Name = "tsbArZoom"
        Me.tsbArZoom.Size = New System.Drawing.Size(85, 25)
        Me.tsbArZoom.Text = "75%"
        '
        'tssHelpSeparator
        '
        Me.tssHelpSeparator.Name = "tssHelpSeparator"
        Me.tssHelpSeparator.Size = New System.Drawing.Size(6, 25)
        '
        'tsbOpenInBuilding
        '
        Me.tsbOpenInBuilding.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbOpenInBuilding.Enabled = False
        Me.tsbOpenInBuilding.Image = My.Resources.Resources.building_active_16
        Me.tsbOpenInBuilding.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsbOpenInBuilding.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbOpenInBuilding.Name = "tsbOpenInBuilding"
        Me.tsbOpenInBuilding.Size = New System.Drawing.Size(23, 22)
        Me.tsbOpenInBuilding.Tag = "Open document in {0}"
        Me.tsbOpenInBuilding.Text = "Open document in QUAVOVEX Building"
        '
        'tsbOpenInCA
        '
        Me.tsbOpenInCA.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbOpenInCA.Enabled = False
        Me.tsbOpenInCA.Image = My.Resources.Resources.contract_16x16_PROG
        Me.tsbOpenInCA.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsbOpenInCA.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbOpenInCA.Name = "tsbOpenInCA"
        Me.tsbOpenInCA.Size = New System.Drawing.Size(23, 22)
        Me.tsbOpenInCA.Tag = "Open document in {0}"
        Me.tsbOpenInCA.Text = "Open document in QUAVOVEX Contract Administrator"
        Me.tsbOpenInCA.ToolTipText = "Open document in QUAVOVEX Contract Administrator"
        '
        'tsbOpenInEngineering
        '
        Me.tsbOpenInEngineering.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbOpenInEngineering.Enabled = False
        Me.tsbOpenInEngineering.Image = My.Resources.Resources.engineering_active_16
        Me.tsbOpenInEngineering.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbOpenInEngineering.Name = "tsbOpenInEngineering"
        Me.tsbOpenInEngineering.Size = New System.Drawing.Size(23, 22)
        Me.tsbOpenInEngineering.Tag = "Open document in {0}"
        Me.tsbOpenInEngineering.Text = "Open document in QUAVOVEX Engineering Services"
        '
        'tsbOpenInLandscape
        '
        Me.tsbOpenInLandscape.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbOpenInLandscape.Enabled = False
        Me.tsbOpenInLandscape.Image = My.Resources.Resources.landscape_active_16
        Me.tsbOpenInLandscape.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbOpenInLandscape.Name = "tsbOpenInLandscape"
        Me.tsbOpenInLandscape.Size = New System.Drawing.Size(23, 22)
        Me.tsbOpenInLandscape.Tag = "Open document in {0}"
        Me.tsbOpenInLandscape.Text = "Open document in QUAVOVEX Landscape"
        '
        'tsbOpenInScheduler
        '
        Me.tsbOpenInScheduler.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbOpenInScheduler.Enabled = False
        Me.tsbOpenInScheduler.Image = My.Resources.Resources.scheduler_16x16_PROG
        Me.tsbOpenInScheduler.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbOpenInScheduler.Name = "tsbOpenInScheduler"
        Me.tsbOpenInScheduler.Size = New System.Drawing.Size(23, 22)
        Me.tsbOpenInScheduler.Tag = "Open document in {0}"
        Me.tsbOpenInScheduler.Text = "Open document in QUAVOVEX Scheduler"
        '
        'tsProgressBar2
        '
        Me.tsProgressBar2.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.tsProgressBar2.AutoSize = False
        Me.tsProgressBar2.Margin = New System.Windows.Forms.Padding(1, 2, 4, 1)
        Me.tsProgressBar2.Name = "tsProgressBar2"
        Me.tsProgressBar2.Size = New System.Drawing.Size(100, 16)
        Me.tsProgressBar2.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.tsProgressBar2.Visible = False
        '
        'ofdOpenDocument
        '
        Me.ofdOpenDocument.Filter = "All Files (*.*)|*.*"
        '
        'timReportDelay
        '
        Me.timReportDelay.Interval = 350
        '
        'KryptonManager1
        '
        Me.KryptonManager1.GlobalPaletteMode = ComponentFactory.Krypton.Toolkit.PaletteModeManager.ProfessionalSystem
        '
        'ucDocumentViewer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.tscToolStripContainer)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ucDocumentViewer"
        Me.Size = New System.Drawing.Size(610, 438)
        Me.tscToolStripContainer.BottomToolStripPanel.ResumeLayout(False)
        Me.tscToolStripContainer.BottomToolStripPanel.PerformLayout()
        Me.tscToolStripContainer.ContentPanel.ResumeLayout(False)
        Me.tscToolStripContainer.TopToolStripPanel.ResumeLayout(False)
        Me.tscToolStripContainer.TopToolStripPanel.PerformLayout()
        Me.tscToolStripContainer.ResumeLayout(False)
        Me.tscToolStripContainer.PerformLayout()
        Me.ssStatus.ResumeLayout(False)
        Me.ssStatus.PerformLayout()
        Me.scSplitContainer.Panel1.ResumeLayout(False)
        Me.scSplitContainer.Panel2.ResumeLayout(False)
        CType(Me.scSplitContainer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scSplitContainer.ResumeLayout(False)
        Me.pnlDocumentSummaryTop.ResumeLayout(False)
        Me.pnlDocumentSummaryTop.PerformLayout()
        Me.tsDocSummaryToolbar.ResumeLayout(False)
        Me.tsDocSummaryToolbar.PerformLayout()
        Me.pnlDocSummaryTitle.ResumeLayout(False)
        CType(Me.picDocumentType, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlZipViewer.ResumeLayout(False)
        Me.pnlWebBrowser.ResumeLayout(False)
        Me.pnlProgressBar.ResumeLayout(False)
        Me.pnlActiveReportsViewer.ResumeLayout(False)
        Me.pnlActiveReportsToolStrip.ResumeLayout(False)
        Me.flpArToolStrip.ResumeLayout(False)
        Me.flpArToolStrip.PerformLayout()
        Me.msMenu.ResumeLayout(False)
        Me.msMenu.PerformLayout()
        Me.tsToolStrip.ResumeLayout(False)
        Me.tsToolStrip.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
