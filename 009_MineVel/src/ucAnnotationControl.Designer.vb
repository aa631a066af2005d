Partial Public Class ucAnnotationControl
    Inherits System.Windows.Forms.UserControl

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()

        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucAnnotationControl))
        Me.ilTreeview = New System.Windows.Forms.ImageList(Me.components)
        Me.mnu = New System.Windows.Forms.MenuStrip()
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileOpen = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileClose = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripLine1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuFileExport = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuFileExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTools = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuToolsAlwaysOnTop = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripLine2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuToolsClause = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuToolsManuf = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuToolsGuidance = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuToolsHideExcluded = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuToolsFind = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuToolsAnnoReport = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuCheckForUpdates = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOptions = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelpContents = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSupport = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAbout = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsMain = New System.Windows.Forms.ToolStrip()
        Me.tsbOpen = New System.Windows.Forms.ToolStripButton()
        Me.tsbClose = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbCopy = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbClause = New System.Windows.Forms.ToolStripButton()
        Me.tsbGuidance = New System.Windows.Forms.ToolStripButton()
        Me.tsbManuf = New System.Windows.Forms.ToolStripButton()
        Me.btn_ShowHideGuMa = New System.Windows.Forms.ToolStripButton()
        Me.tss_showHide = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbFind = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbReport = New System.Windows.Forms.ToolStripButton()
        Me.tsbExport = New System.Windows.Forms.ToolStripButton()
        Me.tsbTopMost = New System.Windows.Forms.ToolStripButton()
        Me.wbStartUp = New System.Windows.Forms.WebBrowser()
        Me.tcMain = New System.Windows.Forms.TabControl()
        Me.tpClause = New System.Windows.Forms.TabPage()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.tvFilePreview = New MineVel.QUAVOVEXTreeView(Me.components)
        Me.cms_treeView = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.tsmi_ExpandAllNodes = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_CollapseAllNodes = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_ViewInParentDoc = New System.Windows.Forms.ToolStripMenuItem()
        Me.pnlFindToolBar = New System.Windows.Forms.Panel()
        Me.tsClauseFind = New System.Windows.Forms.ToolStrip()
        Me.tsCFClose = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.tsCFQuery = New System.Windows.Forms.ToolStripTextBox()
        Me.tsCFNext = New System.Windows.Forms.ToolStripButton()
        Me.tsCFPrevious = New System.Windows.Forms.ToolStripButton()
        Me.tsCFHighlightAll = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsCFCount = New System.Windows.Forms.ToolStripLabel()
        Me.tpGuidance = New System.Windows.Forms.TabPage()
        Me.pnlWebGuidance = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.wbGuidance = New System.Windows.Forms.WebBrowser()
        Me.pnlGuidanceTs = New System.Windows.Forms.Panel()
        Me.tsGuidanceNav = New System.Windows.Forms.ToolStrip()
        Me.tsbGoBackGuidance = New System.Windows.Forms.ToolStripButton()
        Me.tsbGoForwardGuidance = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbGoHomeGuidance = New System.Windows.Forms.ToolStripButton()
        Me.tsbSearchGuidance = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbSyncGuidance = New System.Windows.Forms.ToolStripButton()
        Me.tpManuf = New System.Windows.Forms.TabPage()
        Me.pnlWebManufacturer = New System.Windows.Forms.Panel()
        Me.pnlWebManuf = New System.Windows.Forms.Panel()
        Me.wbManuf = New System.Windows.Forms.WebBrowser()
        Me.pnlTsManuf = New System.Windows.Forms.Panel()
        Me.tsManufNav = New System.Windows.Forms.ToolStrip()
        Me.tsbGoBackManuf = New System.Windows.Forms.ToolStripButton()
        Me.tsbGoForwardManuf = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbGoHomeManuf = New System.Windows.Forms.ToolStripButton()
        Me.tsbSearchManuf = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbSyncManuf = New System.Windows.Forms.ToolStripButton()
        Me.btnCopy = New System.Windows.Forms.Button()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.sc_Main = New System.Windows.Forms.SplitContainer()
        Me.tcGuMa = New System.Windows.Forms.TabControl()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.miniToolStrip = New System.Windows.Forms.ToolStrip()
        Me.mnu.SuspendLayout()
        Me.tsMain.SuspendLayout()
        Me.tcMain.SuspendLayout()
        Me.tpClause.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.cms_treeView.SuspendLayout()
        Me.pnlFindToolBar.SuspendLayout()
        Me.tsClauseFind.SuspendLayout()
        Me.tpGuidance.SuspendLayout()
        Me.pnlWebGuidance.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.pnlGuidanceTs.SuspendLayout()
        Me.tsGuidanceNav.SuspendLayout()
        Me.tpManuf.SuspendLayout()
        Me.pnlWebManufacturer.SuspendLayout()
        Me.pnlWebManuf.SuspendLayout()
        Me.pnlTsManuf.SuspendLayout()
        Me.tsManufNav.SuspendLayout()
        Me.Panel4.SuspendLayout()
        CType(Me.sc_Main, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.sc_Main.Panel1.SuspendLayout()
        Me.sc_Main.Panel2.SuspendLayout()
        Me.sc_Main.SuspendLayout()
        Me.SuspendLayout()
        '
        'ilTreeview
        '
        Me.ilTreeview.ImageStream = CType(resources.GetObject("ilTreeview.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilTreeview.TransparentColor = System.Drawing.Color.Transparent
        Me.ilTreeview.Images.SetKeyName(0, "admin.gif")
        Me.ilTreeview.Images.SetKeyName(1, "b_folder_closed.gif")
        Me.ilTreeview.Images.SetKeyName(2, "b_folder_nochildren.gif")
        Me.ilTreeview.Images.SetKeyName(3, "b_folder_open.gif")
        Me.ilTreeview.Images.SetKeyName(4, "con_small.gif")
        Me.ilTreeview.Images.SetKeyName(5, "doc_stdspec.gif")
        Me.ilTreeview.Images.SetKeyName(6, "doc_esnbsprlm.gif")
        Me.ilTreeview.Images.SetKeyName(7, "doc_esnbssched.gif")
        Me.ilTreeview.Images.SetKeyName(8, "doc_esnbsspec.gif")
        Me.ilTreeview.Images.SetKeyName(9, "doc_esprlm.gif")
        Me.ilTreeview.Images.SetKeyName(10, "doc_esref.gif")
        Me.ilTreeview.Images.SetKeyName(11, "doc_esspec.gif")
        Me.ilTreeview.Images.SetKeyName(12, "doc_esstdprlm.gif")
        Me.ilTreeview.Images.SetKeyName(13, "doc_esstdspec.gif")
        Me.ilTreeview.Images.SetKeyName(14, "doc_lnbsprlm.gif")
        Me.ilTreeview.Images.SetKeyName(15, "doc_lnbsspec.gif")
        Me.ilTreeview.Images.SetKeyName(16, "doc_lprlm.gif")
        Me.ilTreeview.Images.SetKeyName(17, "doc_lspec.gif")
        Me.ilTreeview.Images.SetKeyName(18, "doc_lstdprlm.gif")
        Me.ilTreeview.Images.SetKeyName(19, "doc_lstdspec.gif")
        Me.ilTreeview.Images.SetKeyName(20, "doc_nbsprlm.gif")
        Me.ilTreeview.Images.SetKeyName(21, "doc_nbsspec.gif")
        Me.ilTreeview.Images.SetKeyName(22, "doc_prlm.gif")
        Me.ilTreeview.Images.SetKeyName(23, "doc_spec.gif")
        Me.ilTreeview.Images.SetKeyName(24, "doc_stdprlm.gif")
        Me.ilTreeview.Images.SetKeyName(25, "folder_esnbssched_open.gif")
        Me.ilTreeview.Images.SetKeyName(26, "folder_esnbsschedule.gif")
        Me.ilTreeview.Images.SetKeyName(27, "g_folder_closed.gif")
        Me.ilTreeview.Images.SetKeyName(28, "g_folder_nochildren.gif")
        Me.ilTreeview.Images.SetKeyName(29, "g_folder_open.gif")
        Me.ilTreeview.Images.SetKeyName(30, "midpie_0.gif")
        Me.ilTreeview.Images.SetKeyName(31, "midpie_1.gif")
        Me.ilTreeview.Images.SetKeyName(32, "midpie_2.gif")
        Me.ilTreeview.Images.SetKeyName(33, "midpie_3.gif")
        Me.ilTreeview.Images.SetKeyName(34, "midpie_4.gif")
        Me.ilTreeview.Images.SetKeyName(35, "midpie_5.gif")
        Me.ilTreeview.Images.SetKeyName(36, "midpie_6.gif")
        Me.ilTreeview.Images.SetKeyName(37, "midpie_7.gif")
        Me.ilTreeview.Images.SetKeyName(38, "midpie_8.gif")
        Me.ilTreeview.Images.SetKeyName(39, "pie0.gif")
        Me.ilTreeview.Images.SetKeyName(40, "doc_plm.gif")
        Me.ilTreeview.Images.SetKeyName(41, "doc_sdl.gif")
        Me.ilTreeview.Images.SetKeyName(42, "signoff_r1_c1.gif")
        Me.ilTreeview.Images.SetKeyName(43, "signoff_r1_c3.gif")
        Me.ilTreeview.Images.SetKeyName(44, "smpie_0.gif")
        Me.ilTreeview.Images.SetKeyName(45, "smpie_1.gif")
        Me.ilTreeview.Images.SetKeyName(46, "smpie_2.gif")
        Me.ilTreeview.Images.SetKeyName(47, "smpie_3.gif")
        Me.ilTreeview.Images.SetKeyName(48, "smpie_4.gif")
        Me.ilTreeview.Images.SetKeyName(49, "smpie_5.gif")
        Me.ilTreeview.Images.SetKeyName(50, "smpie_6.gif")
        Me.ilTreeview.Images.SetKeyName(51, "smpie_7.gif")
        Me.ilTreeview.Images.SetKeyName(52, "smpie_8.gif")
        Me.ilTreeview.Images.SetKeyName(53, "user.gif")
        Me.ilTreeview.Images.SetKeyName(54, "blank.gif")
        Me.ilTreeview.Images.SetKeyName(55, "wslv-question.gif")
        Me.ilTreeview.Images.SetKeyName(56, "wslv-cross.gif")
        Me.ilTreeview.Images.SetKeyName(57, "wslv-tick.gif")
        Me.ilTreeview.Images.SetKeyName(58, "doc_toc.gif")
        Me.ilTreeview.Images.SetKeyName(59, "biProjectNavigatorEditSystem.Image.png")
        Me.ilTreeview.Images.SetKeyName(60, "perlims.png")
        Me.ilTreeview.Images.SetKeyName(61, "prelims-doc.png")
        Me.ilTreeview.Images.SetKeyName(62, "secondary-node.png")
        Me.ilTreeview.Images.SetKeyName(63, "specifications.png")
        Me.ilTreeview.Images.SetKeyName(64, "clause-icon-16x16.png")
        '
        'mnu
        '
        Me.mnu.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World)
        Me.mnu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile, Me.mnuTools, Me.mnuHelp})
        Me.mnu.Location = New System.Drawing.Point(0, 0)
        Me.mnu.Name = "mnu"
        Me.mnu.Size = New System.Drawing.Size(961, 24)
        Me.mnu.TabIndex = 0
        Me.mnu.Text = "MenuStrip1"
        '
        'mnuFile
        '
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFileOpen, Me.mnuFileClose, Me.ToolStripLine1, Me.mnuFileExport, Me.ToolStripMenuItem2, Me.mnuFileExit})
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.Size = New System.Drawing.Size(35, 20)
        Me.mnuFile.Text = "&File"
        '
        'mnuFileOpen
        '
        Me.mnuFileOpen.Image = CType(resources.GetObject("mnuFileOpen.Image"), System.Drawing.Image)
        Me.mnuFileOpen.Name = "mnuFileOpen"
        Me.mnuFileOpen.Size = New System.Drawing.Size(133, 22)
        Me.mnuFileOpen.Text = "&Open..."
        '
        'mnuFileClose
        '
        Me.mnuFileClose.Enabled = False
        Me.mnuFileClose.Image = CType(resources.GetObject("mnuFileClose.Image"), System.Drawing.Image)
        Me.mnuFileClose.Name = "mnuFileClose"
        Me.mnuFileClose.Size = New System.Drawing.Size(133, 22)
        Me.mnuFileClose.Text = "&Close"
        '
        'ToolStripLine1
        '
        Me.ToolStripLine1.Name = "ToolStripLine1"
        Me.ToolStripLine1.Size = New System.Drawing.Size(130, 6)
        '
        'mnuFileExport
        '
        Me.mnuFileExport.Enabled = False
        Me.mnuFileExport.Image = CType(resources.GetObject("mnuFileExport.Image"), System.Drawing.Image)
        Me.mnuFileExport.Name = "mnuFileExport"
        Me.mnuFileExport.Size = New System.Drawing.Size(133, 22)
        Me.mnuFileExport.Text = "&Export As..."
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(130, 6)
        '
        'mnuFileExit
        '
        Me.mnuFileExit.Name = "mnuFileExit"
        Me.mnuFileExit.Size = New System.Drawing.Size(133, 22)
        Me.mnuFileExit.Text = "E&xit"
        '
        'mnuTools
        '
        Me.mnuTools.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuToolsAlwaysOnTop, Me.ToolStripLine2, Me.mnuToolsClause, Me.mnuToolsManuf, Me.mnuToolsGuidance, Me.ToolStripMenuItem3, Me.mnuToolsHideExcluded, Me.ToolStripMenuItem6, Me.mnuToolsFind, Me.ToolStripMenuItem4, Me.mnuToolsAnnoReport, Me.ToolStripSeparator10, Me.mnuCheckForUpdates, Me.mnuOptions})
        Me.mnuTools.Name = "mnuTools"
        Me.mnuTools.Size = New System.Drawing.Size(44, 20)
        Me.mnuTools.Text = "&Tools"
        '
        'mnuToolsAlwaysOnTop
        '
        Me.mnuToolsAlwaysOnTop.CheckOnClick = True
        Me.mnuToolsAlwaysOnTop.Image = My.Resources.Resources.pin_off
        Me.mnuToolsAlwaysOnTop.Name = "mnuToolsAlwaysOnTop"
        Me.mnuToolsAlwaysOnTop.Size = New System.Drawing.Size(180, 22)
        Me.mnuToolsAlwaysOnTop.Text = "&Always on top"
        '
        'ToolStripLine2
        '
        Me.ToolStripLine2.Name = "ToolStripLine2"
        Me.ToolStripLine2.Size = New System.Drawing.Size(177, 6)
        '
        'mnuToolsClause
        '
        Me.mnuToolsClause.Enabled = False
        Me.mnuToolsClause.Image = CType(resources.GetObject("mnuToolsClause.Image"), System.Drawing.Image)
        Me.mnuToolsClause.Name = "mnuToolsClause"
        Me.mnuToolsClause.Size = New System.Drawing.Size(180, 22)
        Me.mnuToolsClause.Text = "&Clause"
        Me.mnuToolsClause.Visible = False
        '
        'mnuToolsManuf
        '
        Me.mnuToolsManuf.Enabled = False
        Me.mnuToolsManuf.Image = CType(resources.GetObject("mnuToolsManuf.Image"), System.Drawing.Image)
        Me.mnuToolsManuf.Name = "mnuToolsManuf"
        Me.mnuToolsManuf.Size = New System.Drawing.Size(180, 22)
        Me.mnuToolsManuf.Text = "&Manufacturer"
        Me.mnuToolsManuf.Visible = False
        '
        'mnuToolsGuidance
        '
        Me.mnuToolsGuidance.Enabled = False
        Me.mnuToolsGuidance.Image = CType(resources.GetObject("mnuToolsGuidance.Image"), System.Drawing.Image)
        Me.mnuToolsGuidance.Name = "mnuToolsGuidance"
        Me.mnuToolsGuidance.Size = New System.Drawing.Size(180, 22)
        Me.mnuToolsGuidance.Text = "&Guidance"
        Me.mnuToolsGuidance.Visible = False
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(177, 6)
        Me.ToolStripMenuItem3.Visible = False
        '
        'mnuToolsHideExcluded
        '
        Me.mnuToolsHideExcluded.Checked = True
        Me.mnuToolsHideExcluded.CheckOnClick = True
        Me.mnuToolsHideExcluded.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuToolsHideExcluded.Enabled = False
        Me.mnuToolsHideExcluded.Name = "mnuToolsHideExcluded"
        Me.mnuToolsHideExcluded.Size = New System.Drawing.Size(180, 22)
        Me.mnuToolsHideExcluded.Text = "&Hide excluded clauses"
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Size = New System.Drawing.Size(177, 6)
        '
        'mnuToolsFind
        '
        Me.mnuToolsFind.CheckOnClick = True
        Me.mnuToolsFind.Image = CType(resources.GetObject("mnuToolsFind.Image"), System.Drawing.Image)
        Me.mnuToolsFind.Name = "mnuToolsFind"
        Me.mnuToolsFind.Size = New System.Drawing.Size(180, 22)
        Me.mnuToolsFind.Text = "&Find"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(177, 6)
        Me.ToolStripMenuItem4.Visible = False
        '
        'mnuToolsAnnoReport
        '
        Me.mnuToolsAnnoReport.Enabled = False
        Me.mnuToolsAnnoReport.Image = CType(resources.GetObject("mnuToolsAnnoReport.Image"), System.Drawing.Image)
        Me.mnuToolsAnnoReport.Name = "mnuToolsAnnoReport"
        Me.mnuToolsAnnoReport.Size = New System.Drawing.Size(180, 22)
        Me.mnuToolsAnnoReport.Text = "Annotations &Report..."
        Me.mnuToolsAnnoReport.Visible = False
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(177, 6)
        '
        'mnuCheckForUpdates
        '
        Me.mnuCheckForUpdates.Name = "mnuCheckForUpdates"
        Me.mnuCheckForUpdates.Size = New System.Drawing.Size(180, 22)
        Me.mnuCheckForUpdates.Text = "Check for updates..."
        '
        'mnuOptions
        '
        Me.mnuOptions.Name = "mnuOptions"
        Me.mnuOptions.Size = New System.Drawing.Size(180, 22)
        Me.mnuOptions.Text = "Options..."
        '
        'mnuHelp
        '
        Me.mnuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuHelpContents, Me.mnuSupport, Me.mnuAbout})
        Me.mnuHelp.Name = "mnuHelp"
        Me.mnuHelp.Size = New System.Drawing.Size(40, 20)
        Me.mnuHelp.Text = "&Help"
        '
        'mnuHelpContents
        '
        Me.mnuHelpContents.Image = CType(resources.GetObject("mnuHelpContents.Image"), System.Drawing.Image)
        Me.mnuHelpContents.Name = "mnuHelpContents"
        Me.mnuHelpContents.ShortcutKeys = System.Windows.Forms.Keys.F1
        Me.mnuHelpContents.Size = New System.Drawing.Size(219, 22)
        Me.mnuHelpContents.Text = "&Help Contents"
        '
        'mnuSupport
        '
        Me.mnuSupport.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World)
        Me.mnuSupport.ForeColor = System.Drawing.SystemColors.ControlText
        Me.mnuSupport.Name = "mnuSupport"
        Me.mnuSupport.Size = New System.Drawing.Size(219, 22)
        Me.mnuSupport.Text = "Online Support for Developers"
        '
        'mnuAbout
        '
        Me.mnuAbout.Name = "mnuAbout"
        Me.mnuAbout.Size = New System.Drawing.Size(219, 22)
        Me.mnuAbout.Text = "About Annotator..."
        '
        'tsMain
        '
        Me.tsMain.AutoSize = False
        Me.tsMain.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World)
        Me.tsMain.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tsMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbOpen, Me.tsbClose, Me.ToolStripSeparator3, Me.tsbCopy, Me.ToolStripSeparator4, Me.tsbClause, Me.tsbGuidance, Me.tsbManuf, Me.btn_ShowHideGuMa, Me.tss_showHide, Me.tsbFind, Me.ToolStripSeparator1, Me.tsbReport, Me.tsbExport, Me.tsbTopMost})
        Me.tsMain.Location = New System.Drawing.Point(0, 24)
        Me.tsMain.Name = "tsMain"
        Me.tsMain.Size = New System.Drawing.Size(961, 25)
        Me.tsMain.TabIndex = 11
        Me.tsMain.Text = "ToolStrip1"
        '
        'tsbOpen
        '
        Me.tsbOpen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbOpen.Image = CType(resources.GetObject("tsbOpen.Image"), System.Drawing.Image)
        Me.tsbOpen.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbOpen.Name = "tsbOpen"
        Me.tsbOpen.Size = New System.Drawing.Size(23, 22)
        Me.tsbOpen.Text = "Open"
        '
        'tsbClose
        '
        Me.tsbClose.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbClose.Enabled = False
        Me.tsbClose.Image = CType(resources.GetObject("tsbClose.Image"), System.Drawing.Image)
        Me.tsbClose.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbClose.Name = "tsbClose"
        Me.tsbClose.Size = New System.Drawing.Size(23, 22)
        Me.tsbClose.Text = "Close"
        Me.tsbClose.ToolTipText = "Close"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'tsbCopy
        '
        Me.tsbCopy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbCopy.Enabled = False
        Me.tsbCopy.Image = CType(resources.GetObject("tsbCopy.Image"), System.Drawing.Image)
        Me.tsbCopy.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbCopy.Name = "tsbCopy"
        Me.tsbCopy.Size = New System.Drawing.Size(23, 22)
        Me.tsbCopy.Text = "Copy"
        Me.tsbCopy.ToolTipText = "Copy to Clipboard"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 25)
        '
        'tsbClause
        '
        Me.tsbClause.CheckOnClick = True
        Me.tsbClause.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbClause.Enabled = False
        Me.tsbClause.Image = CType(resources.GetObject("tsbClause.Image"), System.Drawing.Image)
        Me.tsbClause.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbClause.Name = "tsbClause"
        Me.tsbClause.Size = New System.Drawing.Size(23, 22)
        Me.tsbClause.Text = "Clause"
        Me.tsbClause.ToolTipText = "View Clause tab"
        Me.tsbClause.Visible = False
        '
        'tsbGuidance
        '
        Me.tsbGuidance.CheckOnClick = True
        Me.tsbGuidance.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbGuidance.Enabled = False
        Me.tsbGuidance.Image = CType(resources.GetObject("tsbGuidance.Image"), System.Drawing.Image)
        Me.tsbGuidance.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbGuidance.Name = "tsbGuidance"
        Me.tsbGuidance.Size = New System.Drawing.Size(23, 22)
        Me.tsbGuidance.Text = "Guidance"
        Me.tsbGuidance.ToolTipText = "View Guidance tab"
        Me.tsbGuidance.Visible = False
        '
        'tsbManuf
        '
        Me.tsbManuf.CheckOnClick = True
        Me.tsbManuf.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbManuf.Enabled = False
        Me.tsbManuf.Image = CType(resources.GetObject("tsbManuf.Image"), System.Drawing.Image)
        Me.tsbManuf.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbManuf.Name = "tsbManuf"
        Me.tsbManuf.Size = New System.Drawing.Size(23, 22)
        Me.tsbManuf.Text = "Manufactures"
        Me.tsbManuf.ToolTipText = "View Manufactures tab"
        Me.tsbManuf.Visible = False
        '
        'btn_ShowHideGuMa
        '
        Me.btn_ShowHideGuMa.CheckOnClick = True
        Me.btn_ShowHideGuMa.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_ShowHideGuMa.Image = CType(resources.GetObject("btn_ShowHideGuMa.Image"), System.Drawing.Image)
        Me.btn_ShowHideGuMa.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_ShowHideGuMa.Name = "btn_ShowHideGuMa"
        Me.btn_ShowHideGuMa.Size = New System.Drawing.Size(23, 22)
        Me.btn_ShowHideGuMa.ToolTipText = "Show Guidance and Manufacturer Tabs"
        '
        'tss_showHide
        '
        Me.tss_showHide.Name = "tss_showHide"
        Me.tss_showHide.Size = New System.Drawing.Size(6, 25)
        '
        'tsbFind
        '
        Me.tsbFind.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbFind.Image = CType(resources.GetObject("tsbFind.Image"), System.Drawing.Image)
        Me.tsbFind.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbFind.Name = "tsbFind"
        Me.tsbFind.Size = New System.Drawing.Size(23, 22)
        Me.tsbFind.Text = "Find"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'tsbReport
        '
        Me.tsbReport.Enabled = False
        Me.tsbReport.Image = CType(resources.GetObject("tsbReport.Image"), System.Drawing.Image)
        Me.tsbReport.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbReport.Name = "tsbReport"
        Me.tsbReport.Size = New System.Drawing.Size(89, 22)
        Me.tsbReport.Text = "Show Report"
        Me.tsbReport.Visible = False
        '
        'tsbExport
        '
        Me.tsbExport.Enabled = False
        Me.tsbExport.Image = CType(resources.GetObject("tsbExport.Image"), System.Drawing.Image)
        Me.tsbExport.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbExport.Name = "tsbExport"
        Me.tsbExport.Size = New System.Drawing.Size(86, 22)
        Me.tsbExport.Text = "Export As..."
        '
        'tsbTopMost
        '
        Me.tsbTopMost.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.tsbTopMost.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbTopMost.Image = My.Resources.Resources.pin_off
        Me.tsbTopMost.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbTopMost.Name = "tsbTopMost"
        Me.tsbTopMost.Size = New System.Drawing.Size(23, 22)
        Me.tsbTopMost.Text = "Always on top"
        '
        'wbStartUp
        '
        Me.wbStartUp.AllowWebBrowserDrop = False
        Me.wbStartUp.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.wbStartUp.IsWebBrowserContextMenuEnabled = False
        Me.wbStartUp.Location = New System.Drawing.Point(18, 67)
        Me.wbStartUp.MinimumSize = New System.Drawing.Size(20, 20)
        Me.wbStartUp.Name = "wbStartUp"
        Me.wbStartUp.ScriptErrorsSuppressed = True
        Me.wbStartUp.ScrollBarsEnabled = False
        Me.wbStartUp.Size = New System.Drawing.Size(925, 550)
        Me.wbStartUp.TabIndex = 10
        Me.wbStartUp.WebBrowserShortcutsEnabled = False
        '
        'tcMain
        '
        Me.tcMain.Controls.Add(Me.tpClause)
        Me.tcMain.Controls.Add(Me.tpGuidance)
        Me.tcMain.Controls.Add(Me.tpManuf)
        Me.tcMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tcMain.Location = New System.Drawing.Point(0, 0)
        Me.tcMain.Name = "tcMain"
        Me.tcMain.SelectedIndex = 0
        Me.tcMain.Size = New System.Drawing.Size(925, 548)
        Me.tcMain.TabIndex = 0
        '
        'tpClause
        '
        Me.tpClause.Controls.Add(Me.Panel5)
        Me.tpClause.Location = New System.Drawing.Point(4, 22)
        Me.tpClause.Name = "tpClause"
        Me.tpClause.Padding = New System.Windows.Forms.Padding(8)
        Me.tpClause.Size = New System.Drawing.Size(917, 522)
        Me.tpClause.TabIndex = 0
        Me.tpClause.Text = "Clause"
        Me.tpClause.UseVisualStyleBackColor = True
        '
        'Panel5
        '
        Me.Panel5.BackColor = System.Drawing.Color.SteelBlue
        Me.Panel5.Controls.Add(Me.tvFilePreview)
        Me.Panel5.Controls.Add(Me.pnlFindToolBar)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel5.Location = New System.Drawing.Point(8, 8)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Padding = New System.Windows.Forms.Padding(1)
        Me.Panel5.Size = New System.Drawing.Size(901, 506)
        Me.Panel5.TabIndex = 5
        '
        'tvFilePreview
        '
        Me.tvFilePreview.BackColor = System.Drawing.SystemColors.Window
        Me.tvFilePreview.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tvFilePreview.ContextMenuStrip = Me.cms_treeView
        Me.tvFilePreview.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvFilePreview.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tvFilePreview.HideSelection = False
        Me.tvFilePreview.ImageIndex = 0
        Me.tvFilePreview.ImageList = Me.ilTreeview
        Me.tvFilePreview.Location = New System.Drawing.Point(1, 27)
        Me.tvFilePreview.Name = "tvFilePreview"
        Me.tvFilePreview.SelectedImageIndex = 0
        Me.tvFilePreview.Size = New System.Drawing.Size(899, 478)
        Me.tvFilePreview.TabIndex = 0
        '
        'cms_treeView
        '
        Me.cms_treeView.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmi_ExpandAllNodes, Me.tsmi_CollapseAllNodes, Me.tsmi_ViewInParentDoc})
        Me.cms_treeView.Name = "cms_treeView"
        Me.cms_treeView.Size = New System.Drawing.Size(235, 70)
        '
        'tsmi_ExpandAllNodes
        '
        Me.tsmi_ExpandAllNodes.Name = "tsmi_ExpandAllNodes"
        Me.tsmi_ExpandAllNodes.Size = New System.Drawing.Size(234, 22)
        Me.tsmi_ExpandAllNodes.Text = "Expand All Nodes"
        '
        'tsmi_CollapseAllNodes
        '
        Me.tsmi_CollapseAllNodes.Name = "tsmi_CollapseAllNodes"
        Me.tsmi_CollapseAllNodes.Size = New System.Drawing.Size(234, 22)
        Me.tsmi_CollapseAllNodes.Text = "Collapse All Nodes"
        '
        'tsmi_ViewInParentDoc
        '
        Me.tsmi_ViewInParentDoc.Name = "tsmi_ViewInParentDoc"
        Me.tsmi_ViewInParentDoc.Size = New System.Drawing.Size(234, 22)
        Me.tsmi_ViewInParentDoc.Text = "View item in parent document"
        Me.tsmi_ViewInParentDoc.Visible = False
        '
        'pnlFindToolBar
        '
        Me.pnlFindToolBar.BackColor = System.Drawing.Color.Transparent
        Me.pnlFindToolBar.Controls.Add(Me.tsClauseFind)
        Me.pnlFindToolBar.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlFindToolBar.Location = New System.Drawing.Point(1, 1)
        Me.pnlFindToolBar.Name = "pnlFindToolBar"
        Me.pnlFindToolBar.Size = New System.Drawing.Size(899, 26)
        Me.pnlFindToolBar.TabIndex = 1
        Me.pnlFindToolBar.Visible = False
        '
        'tsClauseFind
        '
        Me.tsClauseFind.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World)
        Me.tsClauseFind.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tsClauseFind.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsCFClose, Me.ToolStripLabel1, Me.tsCFQuery, Me.tsCFNext, Me.tsCFPrevious, Me.tsCFHighlightAll, Me.ToolStripSeparator2, Me.tsCFCount})
        Me.tsClauseFind.Location = New System.Drawing.Point(0, 0)
        Me.tsClauseFind.Name = "tsClauseFind"
        Me.tsClauseFind.Size = New System.Drawing.Size(899, 26)
        Me.tsClauseFind.Stretch = True
        Me.tsClauseFind.TabIndex = 0
        Me.tsClauseFind.TabStop = True
        Me.tsClauseFind.Text = "ToolStrip2"
        '
        'tsCFClose
        '
        Me.tsCFClose.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsCFClose.Image = CType(resources.GetObject("tsCFClose.Image"), System.Drawing.Image)
        Me.tsCFClose.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsCFClose.Name = "tsCFClose"
        Me.tsCFClose.Size = New System.Drawing.Size(23, 23)
        Me.tsCFClose.Text = "Close Find"
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(31, 23)
        Me.ToolStripLabel1.Text = "Find:"
        '
        'tsCFQuery
        '
        Me.tsCFQuery.Margin = New System.Windows.Forms.Padding(1, 1, 1, 2)
        Me.tsCFQuery.Name = "tsCFQuery"
        Me.tsCFQuery.Size = New System.Drawing.Size(100, 23)
        Me.tsCFQuery.ToolTipText = "Search Term"
        '
        'tsCFNext
        '
        Me.tsCFNext.Enabled = False
        Me.tsCFNext.Image = CType(resources.GetObject("tsCFNext.Image"), System.Drawing.Image)
        Me.tsCFNext.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsCFNext.Name = "tsCFNext"
        Me.tsCFNext.Size = New System.Drawing.Size(73, 23)
        Me.tsCFNext.Text = "Find Next"
        '
        'tsCFPrevious
        '
        Me.tsCFPrevious.Enabled = False
        Me.tsCFPrevious.Image = CType(resources.GetObject("tsCFPrevious.Image"), System.Drawing.Image)
        Me.tsCFPrevious.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsCFPrevious.Name = "tsCFPrevious"
        Me.tsCFPrevious.Size = New System.Drawing.Size(91, 23)
        Me.tsCFPrevious.Text = "Find Previous"
        '
        'tsCFHighlightAll
        '
        Me.tsCFHighlightAll.Checked = True
        Me.tsCFHighlightAll.CheckOnClick = True
        Me.tsCFHighlightAll.CheckState = System.Windows.Forms.CheckState.Checked
        Me.tsCFHighlightAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsCFHighlightAll.Image = CType(resources.GetObject("tsCFHighlightAll.Image"), System.Drawing.Image)
        Me.tsCFHighlightAll.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsCFHighlightAll.Name = "tsCFHighlightAll"
        Me.tsCFHighlightAll.Size = New System.Drawing.Size(23, 23)
        Me.tsCFHighlightAll.Text = "Highlight All"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 26)
        '
        'tsCFCount
        '
        Me.tsCFCount.Name = "tsCFCount"
        Me.tsCFCount.Size = New System.Drawing.Size(56, 23)
        Me.tsCFCount.Text = "0 Matches"
        Me.tsCFCount.ToolTipText = "Occurences Found"
        Me.tsCFCount.Visible = False
        '
        'tpGuidance
        '
        Me.tpGuidance.Controls.Add(Me.pnlWebGuidance)
        Me.tpGuidance.Location = New System.Drawing.Point(4, 22)
        Me.tpGuidance.Name = "tpGuidance"
        Me.tpGuidance.Padding = New System.Windows.Forms.Padding(8)
        Me.tpGuidance.Size = New System.Drawing.Size(917, 522)
        Me.tpGuidance.TabIndex = 1
        Me.tpGuidance.Text = "Guidance"
        Me.tpGuidance.UseVisualStyleBackColor = True
        '
        'pnlWebGuidance
        '
        Me.pnlWebGuidance.BackColor = System.Drawing.Color.SteelBlue
        Me.pnlWebGuidance.Controls.Add(Me.Panel3)
        Me.pnlWebGuidance.Controls.Add(Me.pnlGuidanceTs)
        Me.pnlWebGuidance.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlWebGuidance.Location = New System.Drawing.Point(8, 8)
        Me.pnlWebGuidance.Name = "pnlWebGuidance"
        Me.pnlWebGuidance.Padding = New System.Windows.Forms.Padding(1)
        Me.pnlWebGuidance.Size = New System.Drawing.Size(901, 506)
        Me.pnlWebGuidance.TabIndex = 1
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.wbGuidance)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(1, 27)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(899, 478)
        Me.Panel3.TabIndex = 2
        '
        'wbGuidance
        '
        Me.wbGuidance.Dock = System.Windows.Forms.DockStyle.Fill
        Me.wbGuidance.Location = New System.Drawing.Point(0, 0)
        Me.wbGuidance.MinimumSize = New System.Drawing.Size(20, 20)
        Me.wbGuidance.Name = "wbGuidance"
        Me.wbGuidance.ScriptErrorsSuppressed = True
        Me.wbGuidance.Size = New System.Drawing.Size(899, 478)
        Me.wbGuidance.TabIndex = 0
        Me.wbGuidance.Url = New System.Uri("", System.UriKind.Relative)
        '
        'pnlGuidanceTs
        '
        Me.pnlGuidanceTs.BackColor = System.Drawing.Color.SteelBlue
        Me.pnlGuidanceTs.Controls.Add(Me.tsGuidanceNav)
        Me.pnlGuidanceTs.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlGuidanceTs.Location = New System.Drawing.Point(1, 1)
        Me.pnlGuidanceTs.Name = "pnlGuidanceTs"
        Me.pnlGuidanceTs.Size = New System.Drawing.Size(899, 26)
        Me.pnlGuidanceTs.TabIndex = 1
        '
        'tsGuidanceNav
        '
        Me.tsGuidanceNav.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tsGuidanceNav.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbGoBackGuidance, Me.tsbGoForwardGuidance, Me.ToolStripSeparator8, Me.tsbGoHomeGuidance, Me.tsbSearchGuidance, Me.ToolStripSeparator9, Me.tsbSyncGuidance})
        Me.tsGuidanceNav.Location = New System.Drawing.Point(0, 0)
        Me.tsGuidanceNav.Name = "tsGuidanceNav"
        Me.tsGuidanceNav.Size = New System.Drawing.Size(899, 25)
        Me.tsGuidanceNav.TabIndex = 1
        Me.tsGuidanceNav.Text = "ToolStrip2"
        '
        'tsbGoBackGuidance
        '
        Me.tsbGoBackGuidance.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbGoBackGuidance.Enabled = False
        Me.tsbGoBackGuidance.Image = My.Resources.Resources.back_active_16
        Me.tsbGoBackGuidance.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbGoBackGuidance.Name = "tsbGoBackGuidance"
        Me.tsbGoBackGuidance.Size = New System.Drawing.Size(23, 22)
        Me.tsbGoBackGuidance.Text = "Go Back"
        '
        'tsbGoForwardGuidance
        '
        Me.tsbGoForwardGuidance.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbGoForwardGuidance.Enabled = False
        Me.tsbGoForwardGuidance.Image = My.Resources.Resources.forward_active_16
        Me.tsbGoForwardGuidance.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbGoForwardGuidance.Name = "tsbGoForwardGuidance"
        Me.tsbGoForwardGuidance.Size = New System.Drawing.Size(23, 22)
        Me.tsbGoForwardGuidance.Text = "Go Forward"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(6, 25)
        '
        'tsbGoHomeGuidance
        '
        Me.tsbGoHomeGuidance.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbGoHomeGuidance.Image = My.Resources.Resources.home_active
        Me.tsbGoHomeGuidance.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbGoHomeGuidance.Name = "tsbGoHomeGuidance"
        Me.tsbGoHomeGuidance.Size = New System.Drawing.Size(23, 22)
        Me.tsbGoHomeGuidance.Text = "Go To Guidance Home"
        '
        'tsbSearchGuidance
        '
        Me.tsbSearchGuidance.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbSearchGuidance.Image = My.Resources.Resources.search_active
        Me.tsbSearchGuidance.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbSearchGuidance.Name = "tsbSearchGuidance"
        Me.tsbSearchGuidance.Size = New System.Drawing.Size(23, 22)
        Me.tsbSearchGuidance.Text = "Search Guidance"
        Me.tsbSearchGuidance.Visible = False
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(6, 25)
        '
        'tsbSyncGuidance
        '
        Me.tsbSyncGuidance.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbSyncGuidance.Image = My.Resources.Resources.sync_active
        Me.tsbSyncGuidance.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbSyncGuidance.Name = "tsbSyncGuidance"
        Me.tsbSyncGuidance.Size = New System.Drawing.Size(23, 22)
        Me.tsbSyncGuidance.Text = "Sync With Selected Item"
        '
        'tpManuf
        '
        Me.tpManuf.Controls.Add(Me.pnlWebManufacturer)
        Me.tpManuf.Location = New System.Drawing.Point(4, 22)
        Me.tpManuf.Name = "tpManuf"
        Me.tpManuf.Padding = New System.Windows.Forms.Padding(8)
        Me.tpManuf.Size = New System.Drawing.Size(917, 522)
        Me.tpManuf.TabIndex = 2
        Me.tpManuf.Text = "Manufacturer"
        Me.tpManuf.UseVisualStyleBackColor = True
        '
        'pnlWebManufacturer
        '
        Me.pnlWebManufacturer.BackColor = System.Drawing.Color.SteelBlue
        Me.pnlWebManufacturer.Controls.Add(Me.pnlWebManuf)
        Me.pnlWebManufacturer.Controls.Add(Me.pnlTsManuf)
        Me.pnlWebManufacturer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlWebManufacturer.Location = New System.Drawing.Point(8, 8)
        Me.pnlWebManufacturer.Name = "pnlWebManufacturer"
        Me.pnlWebManufacturer.Padding = New System.Windows.Forms.Padding(1)
        Me.pnlWebManufacturer.Size = New System.Drawing.Size(901, 506)
        Me.pnlWebManufacturer.TabIndex = 1
        '
        'pnlWebManuf
        '
        Me.pnlWebManuf.Controls.Add(Me.wbManuf)
        Me.pnlWebManuf.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlWebManuf.Location = New System.Drawing.Point(1, 27)
        Me.pnlWebManuf.Name = "pnlWebManuf"
        Me.pnlWebManuf.Size = New System.Drawing.Size(899, 478)
        Me.pnlWebManuf.TabIndex = 2
        '
        'wbManuf
        '
        Me.wbManuf.Dock = System.Windows.Forms.DockStyle.Fill
        Me.wbManuf.Location = New System.Drawing.Point(0, 0)
        Me.wbManuf.MinimumSize = New System.Drawing.Size(20, 20)
        Me.wbManuf.Name = "wbManuf"
        Me.wbManuf.ScriptErrorsSuppressed = True
        Me.wbManuf.Size = New System.Drawing.Size(899, 478)
        Me.wbManuf.TabIndex = 0
        Me.wbManuf.Url = New System.Uri("", System.UriKind.Relative)
        '
        'pnlTsManuf
        '
        Me.pnlTsManuf.Controls.Add(Me.tsManufNav)
        Me.pnlTsManuf.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTsManuf.Location = New System.Drawing.Point(1, 1)
        Me.pnlTsManuf.Name = "pnlTsManuf"
        Me.pnlTsManuf.Size = New System.Drawing.Size(899, 26)
        Me.pnlTsManuf.TabIndex = 1
        '
        'tsManufNav
        '
        Me.tsManufNav.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World)
        Me.tsManufNav.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tsManufNav.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbGoBackManuf, Me.tsbGoForwardManuf, Me.ToolStripSeparator6, Me.tsbGoHomeManuf, Me.tsbSearchManuf, Me.ToolStripSeparator7, Me.tsbSyncManuf})
        Me.tsManufNav.Location = New System.Drawing.Point(0, 0)
        Me.tsManufNav.Name = "tsManufNav"
        Me.tsManufNav.Size = New System.Drawing.Size(899, 25)
        Me.tsManufNav.TabIndex = 0
        Me.tsManufNav.Text = "ToolStrip1"
        '
        'tsbGoBackManuf
        '
        Me.tsbGoBackManuf.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbGoBackManuf.Enabled = False
        Me.tsbGoBackManuf.Image = My.Resources.Resources.back_active_16
        Me.tsbGoBackManuf.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbGoBackManuf.Name = "tsbGoBackManuf"
        Me.tsbGoBackManuf.Size = New System.Drawing.Size(23, 22)
        Me.tsbGoBackManuf.Text = "Go Back"
        '
        'tsbGoForwardManuf
        '
        Me.tsbGoForwardManuf.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbGoForwardManuf.Enabled = False
        Me.tsbGoForwardManuf.Image = My.Resources.Resources.forward_active_16
        Me.tsbGoForwardManuf.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbGoForwardManuf.Name = "tsbGoForwardManuf"
        Me.tsbGoForwardManuf.Size = New System.Drawing.Size(23, 22)
        Me.tsbGoForwardManuf.Text = "Go Forward"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(6, 25)
        '
        'tsbGoHomeManuf
        '
        Me.tsbGoHomeManuf.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbGoHomeManuf.Image = My.Resources.Resources.home_active
        Me.tsbGoHomeManuf.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbGoHomeManuf.Name = "tsbGoHomeManuf"
        Me.tsbGoHomeManuf.Size = New System.Drawing.Size(23, 22)
        Me.tsbGoHomeManuf.Text = "Go To Manufacturer Homepage"
        '
        'tsbSearchManuf
        '
        Me.tsbSearchManuf.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbSearchManuf.Image = My.Resources.Resources.search_active
        Me.tsbSearchManuf.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbSearchManuf.Name = "tsbSearchManuf"
        Me.tsbSearchManuf.Size = New System.Drawing.Size(23, 22)
        Me.tsbSearchManuf.Text = "Search Manufacturers"
        Me.tsbSearchManuf.Visible = False
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(6, 25)
        '
        'tsbSyncManuf
        '
        Me.tsbSyncManuf.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbSyncManuf.Image = My.Resources.Resources.sync_active
        Me.tsbSyncManuf.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbSyncManuf.Name = "tsbSyncManuf"
        Me.tsbSyncManuf.Size = New System.Drawing.Size(23, 22)
        Me.tsbSyncManuf.Text = "Sync With Selected Item"
        '
        'btnCopy
        '
        Me.btnCopy.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCopy.Enabled = False
        Me.btnCopy.Location = New System.Drawing.Point(752, 605)
        Me.btnCopy.Name = "btnCopy"
        Me.btnCopy.Size = New System.Drawing.Size(109, 23)
        Me.btnCopy.TabIndex = 2
        Me.btnCopy.Text = "Copy to Clipboard"
        Me.btnCopy.UseVisualStyleBackColor = True
        Me.btnCopy.Visible = False
        '
        'btnHelp
        '
        Me.btnHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnHelp.Location = New System.Drawing.Point(18, 605)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(75, 23)
        Me.btnHelp.TabIndex = 1
        Me.btnHelp.Text = "Help"
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(868, 605)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 3
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Location = New System.Drawing.Point(18, 588)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(925, 1)
        Me.Panel1.TabIndex = 16
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.sc_Main)
        Me.Panel4.Controls.Add(Me.ProgressBar1)
        Me.Panel4.Controls.Add(Me.Panel1)
        Me.Panel4.Controls.Add(Me.btnClose)
        Me.Panel4.Controls.Add(Me.btnHelp)
        Me.Panel4.Controls.Add(Me.btnCopy)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel4.Location = New System.Drawing.Point(0, 49)
        Me.Panel4.Margin = New System.Windows.Forms.Padding(20)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(961, 646)
        Me.Panel4.TabIndex = 14
        '
        'sc_Main
        '
        Me.sc_Main.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.sc_Main.Location = New System.Drawing.Point(18, 18)
        Me.sc_Main.Name = "sc_Main"
        '
        'sc_Main.Panel1
        '
        Me.sc_Main.Panel1.Controls.Add(Me.tcMain)
        '
        'sc_Main.Panel2
        '
        Me.sc_Main.Panel2.Controls.Add(Me.tcGuMa)
        Me.sc_Main.Panel2Collapsed = True
        Me.sc_Main.Size = New System.Drawing.Size(925, 548)
        Me.sc_Main.SplitterDistance = 308
        Me.sc_Main.TabIndex = 19
        '
        'tcGuMa
        '
        Me.tcGuMa.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tcGuMa.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.tcGuMa.Location = New System.Drawing.Point(0, 0)
        Me.tcGuMa.Name = "tcGuMa"
        Me.tcGuMa.SelectedIndex = 0
        Me.tcGuMa.Size = New System.Drawing.Size(96, 100)
        Me.tcGuMa.TabIndex = 18
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProgressBar1.Location = New System.Drawing.Point(18, 572)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(925, 12)
        Me.ProgressBar1.TabIndex = 17
        Me.ProgressBar1.Visible = False
        '
        'miniToolStrip
        '
        Me.miniToolStrip.AutoSize = False
        Me.miniToolStrip.CanOverflow = False
        Me.miniToolStrip.Dock = System.Windows.Forms.DockStyle.None
        Me.miniToolStrip.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World)
        Me.miniToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.miniToolStrip.Location = New System.Drawing.Point(0, 0)
        Me.miniToolStrip.Name = "miniToolStrip"
        Me.miniToolStrip.Size = New System.Drawing.Size(587, 25)
        Me.miniToolStrip.TabIndex = 0
        '
        'ucAnnotationControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Panel4)
        Me.Controls.Add(Me.wbStartUp)
        Me.Controls.Add(Me.tsMain)
        Me.Controls.Add(Me.mnu)
        Me.Name = "ucAnnotationControl"
        Me.Size = New System.Drawing.Size(961, 695)
        Me.mnu.ResumeLayout(False)
        Me.mnu.PerformLayout()
        Me.tsMain.ResumeLayout(False)
        Me.tsMain.PerformLayout()
        Me.tcMain.ResumeLayout(False)
        Me.tpClause.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.cms_treeView.ResumeLayout(False)
        Me.pnlFindToolBar.ResumeLayout(False)
        Me.pnlFindToolBar.PerformLayout()
        Me.tsClauseFind.ResumeLayout(False)
        Me.tsClauseFind.PerformLayout()
        Me.tpGuidance.ResumeLayout(False)
        Me.pnlWebGuidance.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.pnlGuidanceTs.ResumeLayout(False)
        Me.pnlGuidanceTs.PerformLayout()
        Me.tsGuidanceNav.ResumeLayout(False)
        Me.tsGuidanceNav.PerformLayout()
        Me.tpManuf.ResumeLayout(False)
        Me.pnlWebManufacturer.ResumeLayout(False)
        Me.pnlWebManuf.ResumeLayout(False)
        Me.pnlTsManuf.ResumeLayout(False)
        Me.pnlTsManuf.PerformLayout()
        Me.tsManufNav.ResumeLayout(False)
        Me.tsManufNav.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.sc_Main.Panel1.ResumeLayout(False)
        Me.sc_Main.Panel2.ResumeLayout(False)
        CType(Me.sc_Main, System.ComponentModel.ISupportInitialize).EndInit()
        Me.sc_Main.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
