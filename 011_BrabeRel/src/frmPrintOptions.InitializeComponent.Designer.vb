Partial Class frmPrintOptions
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPrintOptions))
        Dim ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
        Dim ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
        Dim ToolStripMenuItem3 As System.Windows.Forms.ToolStripSeparator
        Me.pnlTabLabels = New System.Windows.Forms.Panel()
        Me.lblContentLayout = New System.Windows.Forms.Label()
        Me.lblHandF = New System.Windows.Forms.Label()
        Me.lblTenderSummary = New System.Windows.Forms.Label()
        Me.lblSMReports = New System.Windows.Forms.Label()
        Me.lblStyles = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.cmdOpPreview = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdApply = New System.Windows.Forms.Button()
        Me.cmdOp = New System.Windows.Forms.Button()
        Me.pnlMain = New System.Windows.Forms.Panel()
        Me.pnlHeaderFooter = New System.Windows.Forms.Panel()
        Me.pnlNewHF = New System.Windows.Forms.Panel()
        Me.cboSelectedHeader = New System.Windows.Forms.ComboBox()
        Me.Label60 = New System.Windows.Forms.Label()
        Me.Panel12 = New System.Windows.Forms.Panel()
        Me.pnlHFFooters = New System.Windows.Forms.Panel()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.rtbFootLeft = New System.Windows.Forms.RichTextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.rtbFootCentre = New System.Windows.Forms.RichTextBox()
        Me.rtbFootRight = New System.Windows.Forms.RichTextBox()
        Me.pnlHFHeaders = New System.Windows.Forms.Panel()
        Me.lblHFCentre = New System.Windows.Forms.Label()
        Me.rtbHeadLeft = New System.Windows.Forms.RichTextBox()
        Me.lblHFRight = New System.Windows.Forms.Label()
        Me.lblHFLeft = New System.Windows.Forms.Label()
        Me.rtbHeadCentre = New System.Windows.Forms.RichTextBox()
        Me.rtbHeadRight = New System.Windows.Forms.RichTextBox()
        Me.cmdSectionRevisionPurpose = New System.Windows.Forms.Button()
        Me.cmdSectionRevisionNumber = New System.Windows.Forms.Button()
        Me.cmdSectionRevisionDate = New System.Windows.Forms.Button()
        Me.cmdDocumentSubtitle = New System.Windows.Forms.Button()
        Me.cmdReportType = New System.Windows.Forms.Button()
        Me.tsUGRtfEditor = New System.Windows.Forms.ToolStrip()
        Me.tsbUGBold = New System.Windows.Forms.ToolStripButton()
        Me.tsbUGUnderline = New System.Windows.Forms.ToolStripButton()
        Me.tsbUGItalic = New System.Windows.Forms.ToolStripButton()
        Me.tsbUGStrikethrough = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.tscbFontHeader = New System.Windows.Forms.ToolStripComboBox()
        Me.tscbFontSizeHeader = New System.Windows.Forms.ToolStripComboBox()
        Me.tsUGSeperator = New System.Windows.Forms.ToolStripButton()
        Me.tscbFontColourHeader = New System.Windows.Forms.ToolStripComboBox()
        Me.Label57 = New System.Windows.Forms.Label()
        Me.Label58 = New System.Windows.Forms.Label()
        Me.Label59 = New System.Windows.Forms.Label()
        Me.cmdWSStatus = New System.Windows.Forms.Button()
        Me.cmdWSCode = New System.Windows.Forms.Button()
        Me.cmdWSTitle = New System.Windows.Forms.Button()
        Me.cmdPageNo = New System.Windows.Forms.Button()
        Me.cmdPageXofY = New System.Windows.Forms.Button()
        Me.cmdLogo = New System.Windows.Forms.Button()
        Me.cmdDate = New System.Windows.Forms.Button()
        Me.cmdProject = New System.Windows.Forms.Button()
        Me.cmdTime = New System.Windows.Forms.Button()
        Me.cmdPageTotal = New System.Windows.Forms.Button()
        Me.pnlTenderSummary = New System.Windows.Forms.Panel()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.cboTSSymbol = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.chkTSHideRevision = New System.Windows.Forms.CheckBox()
        Me.tbTSTitleOverride = New System.Windows.Forms.TextBox()
        Me.chkTSTitleOverride = New System.Windows.Forms.CheckBox()
        Me.llFinancialSummaryMessage = New System.Windows.Forms.LinkLabel()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.llFinancialSummary = New System.Windows.Forms.LinkLabel()
        Me.cmdTSEditItem = New System.Windows.Forms.Button()
        Me.cmdTSDeleteItem = New System.Windows.Forms.Button()
        Me.cmdTSInsertSpace = New System.Windows.Forms.Button()
        Me.Label53 = New System.Windows.Forms.Label()
        Me.cmdTSDown = New System.Windows.Forms.Button()
        Me.cmdTSUp = New System.Windows.Forms.Button()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.rtbTSNotes = New System.Windows.Forms.RichTextBox()
        Me.chkTSNotes = New System.Windows.Forms.CheckBox()
        Me.cmdTSAdd = New System.Windows.Forms.Button()
        Me.cmdTSRemove = New System.Windows.Forms.Button()
        Me.cmdTSAddCustom = New System.Windows.Forms.Button()
        Me.txtTSCustomItem = New System.Windows.Forms.TextBox()
        Me.lvTSItems = New System.Windows.Forms.ListView()
        Me.chItem = New System.Windows.Forms.ColumnHeader()
        Me.chRev = New System.Windows.Forms.ColumnHeader()
        Me.chSrc = New System.Windows.Forms.ColumnHeader()
        Me.chCost = New System.Windows.Forms.ColumnHeader()
        Me.cbmnuTenderSummary = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.tsmiTSMoveUp = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiTSMoveDown = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiTSInsertSpace = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiTSRemoveItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiTSEditItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label52 = New System.Windows.Forms.Label()
        Me.chkTSEnabled = New System.Windows.Forms.CheckBox()
        Me.pnlContentLayout = New System.Windows.Forms.Panel()
        Me.pnlRevisions = New System.Windows.Forms.Panel()
        Me.chkClauseRevisionDetails = New System.Windows.Forms.CheckBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.chkClauseAmendments = New System.Windows.Forms.CheckBox()
        Me.chkRevisionHistory = New System.Windows.Forms.CheckBox()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.chkRevisionDetails = New System.Windows.Forms.CheckBox()
        Me.txtDocSubtitle = New System.Windows.Forms.TextBox()
        Me.chkDocSubtitle = New System.Windows.Forms.CheckBox()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.pnlTitlePageOptions = New System.Windows.Forms.Panel()
        Me.radNoCover = New System.Windows.Forms.RadioButton()
        Me.txtCustomCoverPath = New System.Windows.Forms.TextBox()
        Me.radCustomTitle = New System.Windows.Forms.RadioButton()
        Me.radAutomaticTitle = New System.Windows.Forms.RadioButton()
        Me.cmdBrowseForCoverSheetFile = New System.Windows.Forms.Button()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.chkShowHeaderOnTOC = New System.Windows.Forms.CheckBox()
        Me.chkShowHeaderOnTitlePg = New System.Windows.Forms.CheckBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.chkSectionSeperator = New System.Windows.Forms.CheckBox()
        Me.chkGroupSeperator = New System.Windows.Forms.CheckBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.txtRunGroups = New System.Windows.Forms.TextBox()
        Me.txtRunAll = New System.Windows.Forms.TextBox()
        Me.radRunGroups = New System.Windows.Forms.RadioButton()
        Me.radRunAll = New System.Windows.Forms.RadioButton()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.chkShowHeaderOnSeperatorPg = New System.Windows.Forms.CheckBox()
        Me.chkContents = New System.Windows.Forms.CheckBox()
        Me.pnlSpecification = New System.Windows.Forms.Panel()
        Me.radPrintPartial = New System.Windows.Forms.RadioButton()
        Me.radPrintAll = New System.Windows.Forms.RadioButton()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.pnlMargins = New System.Windows.Forms.Panel()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.nudTopMargin = New System.Windows.Forms.NumericUpDown()
        Me.nudLeftMargin = New System.Windows.Forms.NumericUpDown()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.nudBottomMargin = New System.Windows.Forms.NumericUpDown()
        Me.nudRightMargin = New System.Windows.Forms.NumericUpDown()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.chkWSNewPage = New System.Windows.Forms.CheckBox()
        Me.chkShowWarning = New System.Windows.Forms.CheckBox()
        Me.pnlStyles = New System.Windows.Forms.Panel()
        Me.pnlCashColumn = New System.Windows.Forms.Panel()
        Me.lblCCVisible = New System.Windows.Forms.Label()
        Me.numCCWidth = New System.Windows.Forms.NumericUpDown()
        Me.lblCCWidth = New System.Windows.Forms.Label()
        Me.numCashCol = New System.Windows.Forms.NumericUpDown()
        Me.txtCol4 = New System.Windows.Forms.TextBox()
        Me.txtCol3 = New System.Windows.Forms.TextBox()
        Me.txtCol2 = New System.Windows.Forms.TextBox()
        Me.txtCol1 = New System.Windows.Forms.TextBox()
        Me.lblCol1 = New System.Windows.Forms.Label()
        Me.lblCol4 = New System.Windows.Forms.Label()
        Me.lblCol3 = New System.Windows.Forms.Label()
        Me.lblCol2 = New System.Windows.Forms.Label()
        Me.lblCCTitle = New System.Windows.Forms.Label()
        Me.lblCC = New System.Windows.Forms.Label()
        Me.pnlIndent = New System.Windows.Forms.Panel()
        Me.numIndent = New System.Windows.Forms.NumericUpDown()
        Me.lblIndent = New System.Windows.Forms.Label()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.lnkLabelMain = New System.Windows.Forms.LinkLabel()
        Me.lnkLabelGroup = New System.Windows.Forms.LinkLabel()
        Me.lnkLabelTOC = New System.Windows.Forms.LinkLabel()
        Me.lnkLabelFront = New System.Windows.Forms.LinkLabel()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.pnlReport = New System.Windows.Forms.Panel()
        Me.wbStyles = New System.Windows.Forms.WebBrowser()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.cboFontStyle = New System.Windows.Forms.ComboBox()
        Me.cmdColorPick = New System.Windows.Forms.Button()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.chkUnderline = New System.Windows.Forms.CheckBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cboFontSize = New System.Windows.Forms.ComboBox()
        Me.cboFontFamily = New System.Windows.Forms.ComboBox()
        Me.cboStyle = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblColor = New System.Windows.Forms.Label()
        Me.chkStrikeout = New System.Windows.Forms.CheckBox()
        Me.pnlSMReports = New System.Windows.Forms.Panel()
        Me.llPerspectiveInformation = New System.Windows.Forms.LinkLabel()
        Me.pbxHelp = New System.Windows.Forms.PictureBox()
        Me.lblSchedInfo = New System.Windows.Forms.Label()
        Me.cmdSchedules = New System.Windows.Forms.Button()
        Me.lblReports = New System.Windows.Forms.Label()
        Me.lblPartial = New System.Windows.Forms.Label()
        Me.lvReports = New System.Windows.Forms.ListBox()
        Me.chktreeWorksections = New System.Windows.Forms.TreeView()
        Me.imlSpecNav = New System.Windows.Forms.ImageList(Me.components)
        Me.lbInformation = New System.Windows.Forms.RichTextBox()
        Me.picLine = New System.Windows.Forms.PictureBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.radPartial = New System.Windows.Forms.RadioButton()
        Me.radEntire = New System.Windows.Forms.RadioButton()
        Me.radReport = New System.Windows.Forms.RadioButton()
        Me.pnlDefaults = New System.Windows.Forms.Panel()
        Me.cmdLoad = New System.Windows.Forms.Button()
        Me.cmdSaveAs = New System.Windows.Forms.Button()
        Me.ctxmnuWorksections = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.MenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ColorDialog = New System.Windows.Forms.ColorDialog()
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.SaveFileDialog = New System.Windows.Forms.SaveFileDialog()
        Me.UcDocumentView2 = New BrabeRel.ucDocumentView()
        Me.UcDocumentView1 = New BrabeRel.ucDocumentView()
        ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator()
        Me.pnlTabLabels.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.pnlMain.SuspendLayout()
        Me.pnlHeaderFooter.SuspendLayout()
        Me.pnlNewHF.SuspendLayout()
        Me.Panel12.SuspendLayout()
        Me.pnlHFFooters.SuspendLayout()
        Me.pnlHFHeaders.SuspendLayout()
        Me.tsUGRtfEditor.SuspendLayout()
        Me.pnlTenderSummary.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel6.SuspendLayout()
        Me.cbmnuTenderSummary.SuspendLayout()
        Me.pnlContentLayout.SuspendLayout()
        Me.pnlRevisions.SuspendLayout()
        Me.pnlTitlePageOptions.SuspendLayout()
        Me.pnlSpecification.SuspendLayout()
        Me.pnlMargins.SuspendLayout()
        CType(Me.nudTopMargin, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudLeftMargin, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudBottomMargin, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudRightMargin, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlStyles.SuspendLayout()
        Me.pnlCashColumn.SuspendLayout()
        CType(Me.numCCWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numCashCol, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlIndent.SuspendLayout()
        CType(Me.numIndent, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlReport.SuspendLayout()
        Me.pnlSMReports.SuspendLayout()
        CType(Me.pbxHelp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picLine, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlDefaults.SuspendLayout()
        Me.ctxmnuWorksections.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStripMenuItem1
        '
        ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        ToolStripMenuItem1.Size = New System.Drawing.Size(135, 6)
        '
        'ToolStripMenuItem2
        '
        ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        ToolStripMenuItem2.Size = New System.Drawing.Size(135, 6)
        '
        'ToolStripMenuItem3
        '
        ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        ToolStripMenuItem3.Size = New System.Drawing.Size(135, 6)
        '
        'pnlTabLabels
        '
        Me.pnlTabLabels.Controls.Add(Me.lblContentLayout)
        Me.pnlTabLabels.Controls.Add(Me.lblHandF)
        Me.pnlTabLabels.Controls.Add(Me.lblTenderSummary)
        Me.pnlTabLabels.Controls.Add(Me.lblSMReports)
        Me.pnlTabLabels.Controls.Add(Me.lblStyles)
        Me.pnlTabLabels.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTabLabels.Location = New System.Drawing.Point(0, 0)
        Me.pnlTabLabels.Name = "pnlTabLabels"
        Me.pnlTabLabels.Size = New System.Drawing.Size(594, 32)
        Me.pnlTabLabels.TabIndex = 0
        '
        'lblContentLayout
        '
        Me.lblContentLayout.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(247, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblContentLayout.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblContentLayout.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lblContentLayout.Location = New System.Drawing.Point(120, 9)
        Me.lblContentLayout.Name = "lblContentLayout"
        Me.lblContentLayout.Size = New System.Drawing.Size(104, 24)
        Me.lblContentLayout.TabIndex = 1
        Me.lblContentLayout.Text = "Title"
        Me.lblContentLayout.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblHandF
        '
        Me.lblHandF.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(247, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblHandF.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblHandF.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lblHandF.Location = New System.Drawing.Point(328, 9)
        Me.lblHandF.Name = "lblHandF"
        Me.lblHandF.Size = New System.Drawing.Size(104, 24)
        Me.lblHandF.TabIndex = 3
        Me.lblHandF.Text = "Header/Footer"
        Me.lblHandF.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblTenderSummary
        '
        Me.lblTenderSummary.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(247, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblTenderSummary.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblTenderSummary.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lblTenderSummary.Location = New System.Drawing.Point(440, 9)
        Me.lblTenderSummary.Name = "lblTenderSummary"
        Me.lblTenderSummary.Size = New System.Drawing.Size(127, 24)
        Me.lblTenderSummary.TabIndex = 4
        Me.lblTenderSummary.Text = "Financial Summary"
        Me.lblTenderSummary.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSMReports
        '
        Me.lblSMReports.BackColor = System.Drawing.Color.White
        Me.lblSMReports.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSMReports.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSMReports.Location = New System.Drawing.Point(8, 9)
        Me.lblSMReports.Name = "lblSMReports"
        Me.lblSMReports.Size = New System.Drawing.Size(102, 24)
        Me.lblSMReports.TabIndex = 0
        Me.lblSMReports.Text = "Content"
        Me.lblSMReports.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblStyles
        '
        Me.lblStyles.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(247, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblStyles.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblStyles.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStyles.Location = New System.Drawing.Point(232, 9)
        Me.lblStyles.Name = "lblStyles"
        Me.lblStyles.Size = New System.Drawing.Size(88, 24)
        Me.lblStyles.TabIndex = 2
        Me.lblStyles.Text = "Styles"
        Me.lblStyles.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.cmdOpPreview)
        Me.Panel1.Controls.Add(Me.cmdOK)
        Me.Panel1.Controls.Add(Me.cmdCancel)
        Me.Panel1.Controls.Add(Me.cmdApply)
        Me.Panel1.Controls.Add(Me.cmdOp)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 440)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(594, 40)
        Me.Panel1.TabIndex = 3
        '
        'cmdOpPreview
        '
        Me.cmdOpPreview.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(247, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmdOpPreview.DialogResult = System.Windows.Forms.DialogResult.Yes
        Me.cmdOpPreview.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdOpPreview.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.cmdOpPreview.Location = New System.Drawing.Point(96, 8)
        Me.cmdOpPreview.Name = "cmdOpPreview"
        Me.cmdOpPreview.Size = New System.Drawing.Size(80, 23)
        Me.cmdOpPreview.TabIndex = 1
        Me.cmdOpPreview.Text = "Preview"
        Me.cmdOpPreview.UseVisualStyleBackColor = False
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(247, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.cmdOK.Location = New System.Drawing.Point(328, 8)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(80, 23)
        Me.cmdOK.TabIndex = 2
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(247, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.cmdCancel.Location = New System.Drawing.Point(504, 8)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(80, 24)
        Me.cmdCancel.TabIndex = 4
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'cmdApply
        '
        Me.cmdApply.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(247, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmdApply.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdApply.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.cmdApply.Location = New System.Drawing.Point(416, 8)
        Me.cmdApply.Name = "cmdApply"
        Me.cmdApply.Size = New System.Drawing.Size(80, 24)
        Me.cmdApply.TabIndex = 3
        Me.cmdApply.Text = "Apply"
        Me.cmdApply.UseVisualStyleBackColor = False
        '
        'cmdOp
        '
        Me.cmdOp.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(247, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmdOp.DialogResult = System.Windows.Forms.DialogResult.Yes
        Me.cmdOp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdOp.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.cmdOp.Location = New System.Drawing.Point(8, 8)
        Me.cmdOp.Name = "cmdOp"
        Me.cmdOp.Size = New System.Drawing.Size(80, 23)
        Me.cmdOp.TabIndex = 0
        Me.cmdOp.Text = "Operation"
        Me.cmdOp.UseVisualStyleBackColor = False
        '
        'pnlMain
        '
        Me.pnlMain.Controls.Add(Me.pnlHeaderFooter)
        Me.pnlMain.Controls.Add(Me.pnlTenderSummary)
        Me.pnlMain.Controls.Add(Me.pnlContentLayout)
        Me.pnlMain.Controls.Add(Me.pnlStyles)
        Me.pnlMain.Controls.Add(Me.pnlSMReports)
        Me.pnlMain.Controls.Add(Me.pnlDefaults)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMain.Location = New System.Drawing.Point(0, 32)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(594, 408)
        Me.pnlMain.TabIndex = 2
        '
        'pnlHeaderFooter
        '
        Me.pnlHeaderFooter.Controls.Add(Me.pnlNewHF)
        Me.pnlHeaderFooter.Location = New System.Drawing.Point(8, 0)
        Me.pnlHeaderFooter.Name = "pnlHeaderFooter"
        Me.pnlHeaderFooter.Size = New System.Drawing.Size(576, 368)
        Me.pnlHeaderFooter.TabIndex = 0
        '
        'pnlNewHF
        '
        Me.pnlNewHF.Controls.Add(Me.cboSelectedHeader)
        Me.pnlNewHF.Controls.Add(Me.Label60)
        Me.pnlNewHF.Controls.Add(Me.Panel12)
        Me.pnlNewHF.Location = New System.Drawing.Point(8, 3)
        Me.pnlNewHF.Name = "pnlNewHF"
        Me.pnlNewHF.Size = New System.Drawing.Size(560, 368)
        Me.pnlNewHF.TabIndex = 1
        '
        'cboSelectedHeader
        '
        Me.cboSelectedHeader.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSelectedHeader.FormattingEnabled = True
        Me.cboSelectedHeader.Items.AddRange(New Object() {"Headers", "Footers"})
        Me.cboSelectedHeader.Location = New System.Drawing.Point(78, 8)
        Me.cboSelectedHeader.Name = "cboSelectedHeader"
        Me.cboSelectedHeader.Size = New System.Drawing.Size(121, 19)
        Me.cboSelectedHeader.TabIndex = 1
        '
        'Label60
        '
        Me.Label60.AutoSize = True
        Me.Label60.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.Label60.Location = New System.Drawing.Point(9, 9)
        Me.Label60.Name = "Label60"
        Me.Label60.Size = New System.Drawing.Size(64, 13)
        Me.Label60.TabIndex = 155
        Me.Label60.Text = "Styles for:"
        '
        'Panel12
        '
        Me.Panel12.BackColor = System.Drawing.SystemColors.Control
        Me.Panel12.Controls.Add(Me.pnlHFFooters)
        Me.Panel12.Controls.Add(Me.pnlHFHeaders)
        Me.Panel12.Controls.Add(Me.cmdSectionRevisionPurpose)
        Me.Panel12.Controls.Add(Me.cmdSectionRevisionNumber)
        Me.Panel12.Controls.Add(Me.cmdSectionRevisionDate)
        Me.Panel12.Controls.Add(Me.cmdDocumentSubtitle)
        Me.Panel12.Controls.Add(Me.cmdReportType)
        Me.Panel12.Controls.Add(Me.tsUGRtfEditor)
        Me.Panel12.Controls.Add(Me.Label57)
        Me.Panel12.Controls.Add(Me.Label58)
        Me.Panel12.Controls.Add(Me.Label59)
        Me.Panel12.Controls.Add(Me.cmdWSStatus)
        Me.Panel12.Controls.Add(Me.cmdWSCode)
        Me.Panel12.Controls.Add(Me.cmdWSTitle)
        Me.Panel12.Controls.Add(Me.cmdPageNo)
        Me.Panel12.Controls.Add(Me.cmdPageXofY)
        Me.Panel12.Controls.Add(Me.cmdLogo)
        Me.Panel12.Controls.Add(Me.cmdDate)
        Me.Panel12.Controls.Add(Me.cmdProject)
        Me.Panel12.Controls.Add(Me.cmdTime)
        Me.Panel12.Controls.Add(Me.cmdPageTotal)
        Me.Panel12.Location = New System.Drawing.Point(7, 37)
        Me.Panel12.Name = "Panel12"
        Me.Panel12.Size = New System.Drawing.Size(547, 318)
        Me.Panel12.TabIndex = 154
        '
        'pnlHFFooters
        '
        Me.pnlHFFooters.Controls.Add(Me.Label16)
        Me.pnlHFFooters.Controls.Add(Me.rtbFootLeft)
        Me.pnlHFFooters.Controls.Add(Me.Label17)
        Me.pnlHFFooters.Controls.Add(Me.Label18)
        Me.pnlHFFooters.Controls.Add(Me.rtbFootCentre)
        Me.pnlHFFooters.Controls.Add(Me.rtbFootRight)
        Me.pnlHFFooters.Location = New System.Drawing.Point(11, 30)
        Me.pnlHFFooters.Name = "pnlHFFooters"
        Me.pnlHFFooters.Size = New System.Drawing.Size(522, 138)
        Me.pnlHFFooters.TabIndex = 158
        Me.pnlHFFooters.Visible = False
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.Color.Transparent
        Me.Label16.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.Label16.Location = New System.Drawing.Point(182, 6)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(158, 16)
        Me.Label16.TabIndex = 156
        Me.Label16.Text = "Centre Footer"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'rtbFootLeft
        '
        Me.rtbFootLeft.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtbFootLeft.HideSelection = False
        Me.rtbFootLeft.Location = New System.Drawing.Point(0, 27)
        Me.rtbFootLeft.Name = "rtbFootLeft"
        Me.rtbFootLeft.Size = New System.Drawing.Size(168, 100)
        Me.rtbFootLeft.TabIndex = 1
        Me.rtbFootLeft.Text = "Lorem ipsum dolor sit amet, consectetur adipiscing elit. Nam malesuada, neque veh" & _
            "icula varius auctor, lacus dolor tincidunt nisl, nec tempus."
        '
        'Label17
        '
        Me.Label17.BackColor = System.Drawing.Color.Transparent
        Me.Label17.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.Label17.Location = New System.Drawing.Point(361, 6)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(158, 16)
        Me.Label17.TabIndex = 155
        Me.Label17.Text = "Right Footer"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label18
        '
        Me.Label18.BackColor = System.Drawing.Color.Transparent
        Me.Label18.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.Label18.Location = New System.Drawing.Point(3, 6)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(158, 16)
        Me.Label18.TabIndex = 154
        Me.Label18.Text = "Left Footer"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'rtbFootCentre
        '
        Me.rtbFootCentre.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtbFootCentre.HideSelection = False
        Me.rtbFootCentre.Location = New System.Drawing.Point(179, 27)
        Me.rtbFootCentre.Name = "rtbFootCentre"
        Me.rtbFootCentre.Size = New System.Drawing.Size(167, 100)
        Me.rtbFootCentre.TabIndex = 2
        Me.rtbFootCentre.Text = "Lorem ipsum dolor sit amet, consectetur adipiscing elit. Nam malesuada, neque veh" & _
            "icula varius auctor, lacus dolor tincidunt nisl, nec tempus."
        '
        'rtbFootRight
        '
        Me.rtbFootRight.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtbFootRight.HideSelection = False
        Me.rtbFootRight.Location = New System.Drawing.Point(352, 27)
        Me.rtbFootRight.Name = "rtbFootRight"
        Me.rtbFootRight.Size = New System.Drawing.Size(167, 100)
        Me.rtbFootRight.TabIndex = 3
        Me.rtbFootRight.Text = "Lorem ipsum dolor sit amet, consectetur adipiscing elit. Nam malesuada, neque veh" & _
            "icula varius auctor, lacus dolor tincidunt nisl, nec tempus."
        '
        'pnlHFHeaders
        '
        Me.pnlHFHeaders.Controls.Add(Me.lblHFCentre)
        Me.pnlHFHeaders.Controls.Add(Me.rtbHeadLeft)
        Me.pnlHFHeaders.Controls.Add(Me.lblHFRight)
        Me.pnlHFHeaders.Controls.Add(Me.lblHFLeft)
        Me.pnlHFHeaders.Controls.Add(Me.rtbHeadCentre)
        Me.pnlHFHeaders.Controls.Add(Me.rtbHeadRight)
        Me.pnlHFHeaders.Location = New System.Drawing.Point(11, 31)
        Me.pnlHFHeaders.Name = "pnlHFHeaders"
        Me.pnlHFHeaders.Size = New System.Drawing.Size(522, 138)
        Me.pnlHFHeaders.TabIndex = 157
        '
        'lblHFCentre
        '
        Me.lblHFCentre.BackColor = System.Drawing.Color.Transparent
        Me.lblHFCentre.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.lblHFCentre.Location = New System.Drawing.Point(182, 6)
        Me.lblHFCentre.Name = "lblHFCentre"
        Me.lblHFCentre.Size = New System.Drawing.Size(158, 16)
        Me.lblHFCentre.TabIndex = 156
        Me.lblHFCentre.Text = "Centre Header"
        Me.lblHFCentre.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'rtbHeadLeft
        '
        Me.rtbHeadLeft.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtbHeadLeft.HideSelection = False
        Me.rtbHeadLeft.Location = New System.Drawing.Point(0, 27)
        Me.rtbHeadLeft.Name = "rtbHeadLeft"
        Me.rtbHeadLeft.Size = New System.Drawing.Size(168, 100)
        Me.rtbHeadLeft.TabIndex = 1
        Me.rtbHeadLeft.Text = "Lorem ipsum dolor sit amet, consectetur adipiscing elit. Nam malesuada, neque veh" & _
            "icula varius auctor, lacus dolor tincidunt nisl, nec tempus."
        '
        'lblHFRight
        '
        Me.lblHFRight.BackColor = System.Drawing.Color.Transparent
        Me.lblHFRight.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.lblHFRight.Location = New System.Drawing.Point(361, 6)
        Me.lblHFRight.Name = "lblHFRight"
        Me.lblHFRight.Size = New System.Drawing.Size(158, 16)
        Me.lblHFRight.TabIndex = 155
        Me.lblHFRight.Text = "Right Header"
        Me.lblHFRight.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblHFLeft
        '
        Me.lblHFLeft.BackColor = System.Drawing.Color.Transparent
        Me.lblHFLeft.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.lblHFLeft.Location = New System.Drawing.Point(3, 6)
        Me.lblHFLeft.Name = "lblHFLeft"
        Me.lblHFLeft.Size = New System.Drawing.Size(158, 16)
        Me.lblHFLeft.TabIndex = 154
        Me.lblHFLeft.Text = "Left Header"
        Me.lblHFLeft.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'rtbHeadCentre
        '
        Me.rtbHeadCentre.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtbHeadCentre.HideSelection = False
        Me.rtbHeadCentre.Location = New System.Drawing.Point(179, 27)
        Me.rtbHeadCentre.Name = "rtbHeadCentre"
        Me.rtbHeadCentre.Size = New System.Drawing.Size(167, 100)
        Me.rtbHeadCentre.TabIndex = 2
        Me.rtbHeadCentre.Text = "Lorem ipsum dolor sit amet, consectetur adipiscing elit. Nam malesuada, neque veh" & _
            "icula varius auctor, lacus dolor tincidunt nisl, nec tempus."
        '
        'rtbHeadRight
        '
        Me.rtbHeadRight.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtbHeadRight.HideSelection = False
        Me.rtbHeadRight.Location = New System.Drawing.Point(352, 27)
        Me.rtbHeadRight.Name = "rtbHeadRight"
        Me.rtbHeadRight.Size = New System.Drawing.Size(167, 100)
        Me.rtbHeadRight.TabIndex = 3
        Me.rtbHeadRight.Text = "Lorem ipsum dolor sit amet, consectetur adipiscing elit. Nam malesuada, neque veh" & _
            "icula varius auctor, lacus dolor tincidunt nisl, nec tempus."
        '
        'cmdSectionRevisionPurpose
        '
        Me.cmdSectionRevisionPurpose.BackColor = System.Drawing.Color.White
        Me.cmdSectionRevisionPurpose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdSectionRevisionPurpose.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.cmdSectionRevisionPurpose.Location = New System.Drawing.Point(233, 288)
        Me.cmdSectionRevisionPurpose.Name = "cmdSectionRevisionPurpose"
        Me.cmdSectionRevisionPurpose.Size = New System.Drawing.Size(144, 24)
        Me.cmdSectionRevisionPurpose.TabIndex = 15
        Me.cmdSectionRevisionPurpose.Text = "Section Revision Purpose"
        Me.cmdSectionRevisionPurpose.UseVisualStyleBackColor = False
        '
        'cmdSectionRevisionNumber
        '
        Me.cmdSectionRevisionNumber.BackColor = System.Drawing.Color.White
        Me.cmdSectionRevisionNumber.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdSectionRevisionNumber.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.cmdSectionRevisionNumber.Location = New System.Drawing.Point(233, 258)
        Me.cmdSectionRevisionNumber.Name = "cmdSectionRevisionNumber"
        Me.cmdSectionRevisionNumber.Size = New System.Drawing.Size(144, 24)
        Me.cmdSectionRevisionNumber.TabIndex = 14
        Me.cmdSectionRevisionNumber.Text = "Section Revision No."
        Me.cmdSectionRevisionNumber.UseVisualStyleBackColor = False
        '
        'cmdSectionRevisionDate
        '
        Me.cmdSectionRevisionDate.BackColor = System.Drawing.Color.White
        Me.cmdSectionRevisionDate.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdSectionRevisionDate.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.cmdSectionRevisionDate.Location = New System.Drawing.Point(233, 199)
        Me.cmdSectionRevisionDate.Name = "cmdSectionRevisionDate"
        Me.cmdSectionRevisionDate.Size = New System.Drawing.Size(144, 24)
        Me.cmdSectionRevisionDate.TabIndex = 12
        Me.cmdSectionRevisionDate.Text = "Section Revision Date"
        Me.cmdSectionRevisionDate.UseVisualStyleBackColor = False
        '
        'cmdDocumentSubtitle
        '
        Me.cmdDocumentSubtitle.BackColor = System.Drawing.Color.White
        Me.cmdDocumentSubtitle.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdDocumentSubtitle.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.cmdDocumentSubtitle.Location = New System.Drawing.Point(233, 228)
        Me.cmdDocumentSubtitle.Name = "cmdDocumentSubtitle"
        Me.cmdDocumentSubtitle.Size = New System.Drawing.Size(144, 24)
        Me.cmdDocumentSubtitle.TabIndex = 13
        Me.cmdDocumentSubtitle.Text = "Document Subtitle"
        Me.cmdDocumentSubtitle.UseVisualStyleBackColor = False
        '
        'cmdReportType
        '
        Me.cmdReportType.BackColor = System.Drawing.Color.White
        Me.cmdReportType.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdReportType.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.cmdReportType.Location = New System.Drawing.Point(116, 199)
        Me.cmdReportType.Name = "cmdReportType"
        Me.cmdReportType.Size = New System.Drawing.Size(95, 24)
        Me.cmdReportType.TabIndex = 5
        Me.cmdReportType.Text = "Report Type"
        Me.cmdReportType.UseVisualStyleBackColor = False
        '
        'tsUGRtfEditor
        '
        Me.tsUGRtfEditor.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tsUGRtfEditor.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbUGBold, Me.tsbUGUnderline, Me.tsbUGItalic, Me.tsbUGStrikethrough, Me.ToolStripSeparator10, Me.tscbFontHeader, Me.tscbFontSizeHeader, Me.tsUGSeperator, Me.tscbFontColourHeader})
        Me.tsUGRtfEditor.Location = New System.Drawing.Point(0, 0)
        Me.tsUGRtfEditor.Name = "tsUGRtfEditor"
        Me.tsUGRtfEditor.Padding = New System.Windows.Forms.Padding(2, 0, 1, 0)
        Me.tsUGRtfEditor.Size = New System.Drawing.Size(547, 25)
        Me.tsUGRtfEditor.TabIndex = 19
        Me.tsUGRtfEditor.Text = "ToolStrip1"
        '
        'tsbUGBold
        '
        Me.tsbUGBold.CheckOnClick = True
        Me.tsbUGBold.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbUGBold.Image = CType(resources.GetObject("tsbUGBold.Image"), System.Drawing.Image)
        Me.tsbUGBold.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbUGBold.Name = "tsbUGBold"
        Me.tsbUGBold.Size = New System.Drawing.Size(23, 22)
        Me.tsbUGBold.Text = "Bold"
        Me.tsbUGBold.ToolTipText = "Make the selected bold"
        '
        'tsbUGUnderline
        '
        Me.tsbUGUnderline.CheckOnClick = True
        Me.tsbUGUnderline.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbUGUnderline.Image = CType(resources.GetObject("tsbUGUnderline.Image"), System.Drawing.Image)
        Me.tsbUGUnderline.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbUGUnderline.Name = "tsbUGUnderline"
        Me.tsbUGUnderline.Size = New System.Drawing.Size(23, 22)
        Me.tsbUGUnderline.Text = "ToolStripButton1"
        '
        'tsbUGItalic
        '
        Me.tsbUGItalic.CheckOnClick = True
        Me.tsbUGItalic.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbUGItalic.Image = CType(resources.GetObject("tsbUGItalic.Image"), System.Drawing.Image)
        Me.tsbUGItalic.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbUGItalic.Name = "tsbUGItalic"
        Me.tsbUGItalic.Size = New System.Drawing.Size(23, 22)
        Me.tsbUGItalic.Text = "Italic"
        Me.tsbUGItalic.ToolTipText = "Make the selection italic"
        '
        'tsbUGStrikethrough
        '
        Me.tsbUGStrikethrough.CheckOnClick = True
        Me.tsbUGStrikethrough.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbUGStrikethrough.Image = CType(resources.GetObject("tsbUGStrikethrough.Image"), System.Drawing.Image)
        Me.tsbUGStrikethrough.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbUGStrikethrough.Name = "tsbUGStrikethrough"
        Me.tsbUGStrikethrough.Size = New System.Drawing.Size(23, 22)
        Me.tsbUGStrikethrough.Text = "Strikethrough"
        Me.tsbUGStrikethrough.ToolTipText = "Strike through the selection"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(6, 25)
        '
        'tscbFontHeader
        '
        Me.tscbFontHeader.AutoSize = False
        Me.tscbFontHeader.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.tscbFontHeader.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tscbFontHeader.Name = "tscbFontHeader"
        Me.tscbFontHeader.Size = New System.Drawing.Size(104, 21)
        Me.tscbFontHeader.ToolTipText = "Change the font face"
        '
        'tscbFontSizeHeader
        '
        Me.tscbFontSizeHeader.AutoSize = False
        Me.tscbFontSizeHeader.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.tscbFontSizeHeader.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.tscbFontSizeHeader.Name = "tscbFontSizeHeader"
        Me.tscbFontSizeHeader.Size = New System.Drawing.Size(40, 21)
        Me.tscbFontSizeHeader.ToolTipText = "Change the font size"
        '
        'tsUGSeperator
        '
        Me.tsUGSeperator.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.tsUGSeperator.CheckOnClick = True
        Me.tsUGSeperator.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsUGSeperator.Image = CType(resources.GetObject("tsUGSeperator.Image"), System.Drawing.Image)
        Me.tsUGSeperator.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsUGSeperator.Name = "tsUGSeperator"
        Me.tsUGSeperator.Size = New System.Drawing.Size(103, 22)
        Me.tsUGSeperator.Text = "Include Seperator"
        Me.tsUGSeperator.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        '
        'tscbFontColourHeader
        '
        Me.tscbFontColourHeader.AutoSize = False
        Me.tscbFontColourHeader.DropDownHeight = 1
        Me.tscbFontColourHeader.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.tscbFontColourHeader.DropDownWidth = 30
        Me.tscbFontColourHeader.IntegralHeight = False
        Me.tscbFontColourHeader.MaxDropDownItems = 1
        Me.tscbFontColourHeader.Name = "tscbFontColourHeader"
        Me.tscbFontColourHeader.Size = New System.Drawing.Size(35, 23)
        '
        'Label57
        '
        Me.Label57.BackColor = System.Drawing.Color.Transparent
        Me.Label57.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.Label57.Location = New System.Drawing.Point(389, 175)
        Me.Label57.Name = "Label57"
        Me.Label57.Size = New System.Drawing.Size(146, 16)
        Me.Label57.TabIndex = 149
        Me.Label57.Text = "Section information"
        Me.Label57.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label58
        '
        Me.Label58.BackColor = System.Drawing.Color.Transparent
        Me.Label58.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.Label58.Location = New System.Drawing.Point(34, 172)
        Me.Label58.Name = "Label58"
        Me.Label58.Size = New System.Drawing.Size(158, 16)
        Me.Label58.TabIndex = 147
        Me.Label58.Text = "Document and numbering"
        Me.Label58.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label59
        '
        Me.Label59.BackColor = System.Drawing.Color.Transparent
        Me.Label59.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.Label59.Location = New System.Drawing.Point(239, 175)
        Me.Label59.Name = "Label59"
        Me.Label59.Size = New System.Drawing.Size(136, 16)
        Me.Label59.TabIndex = 151
        Me.Label59.Text = "Revision information"
        Me.Label59.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmdWSStatus
        '
        Me.cmdWSStatus.BackColor = System.Drawing.Color.White
        Me.cmdWSStatus.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdWSStatus.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.cmdWSStatus.Location = New System.Drawing.Point(389, 258)
        Me.cmdWSStatus.Name = "cmdWSStatus"
        Me.cmdWSStatus.Size = New System.Drawing.Size(144, 24)
        Me.cmdWSStatus.TabIndex = 18
        Me.cmdWSStatus.Text = "Section Status"
        Me.cmdWSStatus.UseVisualStyleBackColor = False
        '
        'cmdWSCode
        '
        Me.cmdWSCode.BackColor = System.Drawing.Color.White
        Me.cmdWSCode.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdWSCode.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.cmdWSCode.Location = New System.Drawing.Point(389, 199)
        Me.cmdWSCode.Name = "cmdWSCode"
        Me.cmdWSCode.Size = New System.Drawing.Size(144, 24)
        Me.cmdWSCode.TabIndex = 16
        Me.cmdWSCode.Text = "Section Code"
        Me.cmdWSCode.UseVisualStyleBackColor = False
        '
        'cmdWSTitle
        '
        Me.cmdWSTitle.BackColor = System.Drawing.Color.White
        Me.cmdWSTitle.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdWSTitle.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.cmdWSTitle.Location = New System.Drawing.Point(389, 228)
        Me.cmdWSTitle.Name = "cmdWSTitle"
        Me.cmdWSTitle.Size = New System.Drawing.Size(144, 24)
        Me.cmdWSTitle.TabIndex = 17
        Me.cmdWSTitle.Text = "Section Title"
        Me.cmdWSTitle.UseVisualStyleBackColor = False
        '
        'cmdPageNo
        '
        Me.cmdPageNo.BackColor = System.Drawing.Color.White
        Me.cmdPageNo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdPageNo.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.cmdPageNo.Location = New System.Drawing.Point(116, 228)
        Me.cmdPageNo.Name = "cmdPageNo"
        Me.cmdPageNo.Size = New System.Drawing.Size(95, 24)
        Me.cmdPageNo.TabIndex = 7
        Me.cmdPageNo.Text = "Page No."
        Me.cmdPageNo.UseVisualStyleBackColor = False
        '
        'cmdPageXofY
        '
        Me.cmdPageXofY.BackColor = System.Drawing.Color.White
        Me.cmdPageXofY.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdPageXofY.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.cmdPageXofY.Location = New System.Drawing.Point(15, 199)
        Me.cmdPageXofY.Name = "cmdPageXofY"
        Me.cmdPageXofY.Size = New System.Drawing.Size(95, 24)
        Me.cmdPageXofY.TabIndex = 4
        Me.cmdPageXofY.Text = "Page x of y"
        Me.cmdPageXofY.UseVisualStyleBackColor = False
        '
        'cmdLogo
        '
        Me.cmdLogo.BackColor = System.Drawing.Color.White
        Me.cmdLogo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdLogo.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.cmdLogo.Location = New System.Drawing.Point(15, 258)
        Me.cmdLogo.Name = "cmdLogo"
        Me.cmdLogo.Size = New System.Drawing.Size(95, 24)
        Me.cmdLogo.TabIndex = 8
        Me.cmdLogo.Text = "Logo"
        Me.cmdLogo.UseVisualStyleBackColor = False
        '
        'cmdDate
        '
        Me.cmdDate.BackColor = System.Drawing.Color.White
        Me.cmdDate.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdDate.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.cmdDate.Location = New System.Drawing.Point(116, 288)
        Me.cmdDate.Name = "cmdDate"
        Me.cmdDate.Size = New System.Drawing.Size(95, 24)
        Me.cmdDate.TabIndex = 11
        Me.cmdDate.Text = "Date"
        Me.cmdDate.UseVisualStyleBackColor = False
        '
        'cmdProject
        '
        Me.cmdProject.BackColor = System.Drawing.Color.White
        Me.cmdProject.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdProject.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.cmdProject.Location = New System.Drawing.Point(15, 228)
        Me.cmdProject.Name = "cmdProject"
        Me.cmdProject.Size = New System.Drawing.Size(95, 24)
        Me.cmdProject.TabIndex = 6
        Me.cmdProject.Text = "Document Title"
        Me.cmdProject.UseVisualStyleBackColor = False
        '
        'cmdTime
        '
        Me.cmdTime.BackColor = System.Drawing.Color.White
        Me.cmdTime.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdTime.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.cmdTime.Location = New System.Drawing.Point(116, 258)
        Me.cmdTime.Name = "cmdTime"
        Me.cmdTime.Size = New System.Drawing.Size(95, 24)
        Me.cmdTime.TabIndex = 9
        Me.cmdTime.Text = "Time"
        Me.cmdTime.UseVisualStyleBackColor = False
        '
        'cmdPageTotal
        '
        Me.cmdPageTotal.BackColor = System.Drawing.Color.White
        Me.cmdPageTotal.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdPageTotal.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.cmdPageTotal.Location = New System.Drawing.Point(15, 288)
        Me.cmdPageTotal.Name = "cmdPageTotal"
        Me.cmdPageTotal.Size = New System.Drawing.Size(95, 24)
        Me.cmdPageTotal.TabIndex = 10
        Me.cmdPageTotal.Text = "Page Total"
        Me.cmdPageTotal.UseVisualStyleBackColor = False
        '
        'pnlTenderSummary
        '
        Me.pnlTenderSummary.Controls.Add(Me.Panel4)
        Me.pnlTenderSummary.Controls.Add(Me.Panel3)
        Me.pnlTenderSummary.Controls.Add(Me.cboTSSymbol)
        Me.pnlTenderSummary.Controls.Add(Me.Label3)
        Me.pnlTenderSummary.Controls.Add(Me.chkTSHideRevision)
        Me.pnlTenderSummary.Controls.Add(Me.tbTSTitleOverride)
        Me.pnlTenderSummary.Controls.Add(Me.chkTSTitleOverride)
        Me.pnlTenderSummary.Controls.Add(Me.llFinancialSummaryMessage)
        Me.pnlTenderSummary.Controls.Add(Me.PictureBox1)
        Me.pnlTenderSummary.Controls.Add(Me.llFinancialSummary)
        Me.pnlTenderSummary.Controls.Add(Me.cmdTSEditItem)
        Me.pnlTenderSummary.Controls.Add(Me.cmdTSDeleteItem)
        Me.pnlTenderSummary.Controls.Add(Me.cmdTSInsertSpace)
        Me.pnlTenderSummary.Controls.Add(Me.Label53)
        Me.pnlTenderSummary.Controls.Add(Me.cmdTSDown)
        Me.pnlTenderSummary.Controls.Add(Me.cmdTSUp)
        Me.pnlTenderSummary.Controls.Add(Me.Panel6)
        Me.pnlTenderSummary.Controls.Add(Me.chkTSNotes)
        Me.pnlTenderSummary.Controls.Add(Me.cmdTSAdd)
        Me.pnlTenderSummary.Controls.Add(Me.cmdTSRemove)
        Me.pnlTenderSummary.Controls.Add(Me.cmdTSAddCustom)
        Me.pnlTenderSummary.Controls.Add(Me.txtTSCustomItem)
        Me.pnlTenderSummary.Controls.Add(Me.lvTSItems)
        Me.pnlTenderSummary.Controls.Add(Me.UcDocumentView2)
        Me.pnlTenderSummary.Controls.Add(Me.Label52)
        Me.pnlTenderSummary.Controls.Add(Me.chkTSEnabled)
        Me.pnlTenderSummary.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.pnlTenderSummary.Location = New System.Drawing.Point(8, 0)
        Me.pnlTenderSummary.Name = "pnlTenderSummary"
        Me.pnlTenderSummary.Size = New System.Drawing.Size(576, 407)
        Me.pnlTenderSummary.TabIndex = 162
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(254, Byte), Integer))
        Me.Panel4.Location = New System.Drawing.Point(261, 384)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(1, 11)
        Me.Panel4.TabIndex = 48
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.Panel3.Location = New System.Drawing.Point(17, 32)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(543, 1)
        Me.Panel3.TabIndex = 47
        '
        'cboTSSymbol
        '
        Me.cboTSSymbol.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTSSymbol.Enabled = False
        Me.cboTSSymbol.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboTSSymbol.FormattingEnabled = True
        Me.cboTSSymbol.Items.AddRange(New Object() {"£", "R", "€", "$"})
        Me.cboTSSymbol.Location = New System.Drawing.Point(123, 343)
        Me.cboTSSymbol.Name = "cboTSSymbol"
        Me.cboTSSymbol.Size = New System.Drawing.Size(55, 21)
        Me.cboTSSymbol.TabIndex = 46
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(15, 345)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(96, 13)
        Me.Label3.TabIndex = 45
        Me.Label3.Text = "Currrency Symbol:"
        '
        'chkTSHideRevision
        '
        Me.chkTSHideRevision.AutoSize = True
        Me.chkTSHideRevision.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.chkTSHideRevision.Enabled = False
        Me.chkTSHideRevision.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkTSHideRevision.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkTSHideRevision.Location = New System.Drawing.Point(17, 272)
        Me.chkTSHideRevision.Name = "chkTSHideRevision"
        Me.chkTSHideRevision.Size = New System.Drawing.Size(156, 17)
        Me.chkTSHideRevision.TabIndex = 44
        Me.chkTSHideRevision.Text = "Always hide revision column"
        Me.chkTSHideRevision.UseVisualStyleBackColor = True
        '
        'tbTSTitleOverride
        '
        Me.tbTSTitleOverride.Enabled = False
        Me.tbTSTitleOverride.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbTSTitleOverride.Location = New System.Drawing.Point(17, 312)
        Me.tbTSTitleOverride.Name = "tbTSTitleOverride"
        Me.tbTSTitleOverride.Size = New System.Drawing.Size(199, 21)
        Me.tbTSTitleOverride.TabIndex = 43
        '
        'chkTSTitleOverride
        '
        Me.chkTSTitleOverride.AutoSize = True
        Me.chkTSTitleOverride.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.chkTSTitleOverride.Enabled = False
        Me.chkTSTitleOverride.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkTSTitleOverride.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkTSTitleOverride.Location = New System.Drawing.Point(17, 292)
        Me.chkTSTitleOverride.Name = "chkTSTitleOverride"
        Me.chkTSTitleOverride.Size = New System.Drawing.Size(149, 17)
        Me.chkTSTitleOverride.TabIndex = 42
        Me.chkTSTitleOverride.Text = "Override item column title:"
        Me.chkTSTitleOverride.UseVisualStyleBackColor = True
        '
        'llFinancialSummaryMessage
        '
        Me.llFinancialSummaryMessage.BackColor = System.Drawing.Color.White
        Me.llFinancialSummaryMessage.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.llFinancialSummaryMessage.ForeColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.llFinancialSummaryMessage.Location = New System.Drawing.Point(264, 382)
        Me.llFinancialSummaryMessage.Name = "llFinancialSummaryMessage"
        Me.llFinancialSummaryMessage.Size = New System.Drawing.Size(188, 18)
        Me.llFinancialSummaryMessage.TabIndex = 41
        Me.llFinancialSummaryMessage.TabStop = True
        Me.llFinancialSummaryMessage.Text = "More about financial summary pages"
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.InitialImage = CType(resources.GetObject("PictureBox1.InitialImage"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(15, 381)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(16, 16)
        Me.PictureBox1.TabIndex = 40
        Me.PictureBox1.TabStop = False
        '
        'llFinancialSummary
        '
        Me.llFinancialSummary.BackColor = System.Drawing.Color.White
        Me.llFinancialSummary.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.llFinancialSummary.ForeColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.llFinancialSummary.Location = New System.Drawing.Point(35, 382)
        Me.llFinancialSummary.Name = "llFinancialSummary"
        Me.llFinancialSummary.Size = New System.Drawing.Size(228, 18)
        Me.llFinancialSummary.TabIndex = 39
        Me.llFinancialSummary.TabStop = True
        Me.llFinancialSummary.Text = "More about creating financial summary pages"
        '
        'cmdTSEditItem
        '
        Me.cmdTSEditItem.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(247, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmdTSEditItem.Enabled = False
        Me.cmdTSEditItem.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdTSEditItem.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.cmdTSEditItem.Image = CType(resources.GetObject("cmdTSEditItem.Image"), System.Drawing.Image)
        Me.cmdTSEditItem.Location = New System.Drawing.Point(538, 188)
        Me.cmdTSEditItem.Name = "cmdTSEditItem"
        Me.cmdTSEditItem.Size = New System.Drawing.Size(22, 23)
        Me.cmdTSEditItem.TabIndex = 16
        Me.cmdTSEditItem.UseVisualStyleBackColor = False
        '
        'cmdTSDeleteItem
        '
        Me.cmdTSDeleteItem.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(247, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmdTSDeleteItem.Enabled = False
        Me.cmdTSDeleteItem.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdTSDeleteItem.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.cmdTSDeleteItem.Image = CType(resources.GetObject("cmdTSDeleteItem.Image"), System.Drawing.Image)
        Me.cmdTSDeleteItem.Location = New System.Drawing.Point(538, 157)
        Me.cmdTSDeleteItem.Name = "cmdTSDeleteItem"
        Me.cmdTSDeleteItem.Size = New System.Drawing.Size(22, 23)
        Me.cmdTSDeleteItem.TabIndex = 15
        Me.cmdTSDeleteItem.UseVisualStyleBackColor = False
        '
        'cmdTSInsertSpace
        '
        Me.cmdTSInsertSpace.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(247, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmdTSInsertSpace.Enabled = False
        Me.cmdTSInsertSpace.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdTSInsertSpace.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.cmdTSInsertSpace.Image = CType(resources.GetObject("cmdTSInsertSpace.Image"), System.Drawing.Image)
        Me.cmdTSInsertSpace.Location = New System.Drawing.Point(538, 126)
        Me.cmdTSInsertSpace.Name = "cmdTSInsertSpace"
        Me.cmdTSInsertSpace.Size = New System.Drawing.Size(22, 23)
        Me.cmdTSInsertSpace.TabIndex = 14
        Me.cmdTSInsertSpace.UseVisualStyleBackColor = False
        '
        'Label53
        '
        Me.Label53.AutoSize = True
        Me.Label53.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label53.Location = New System.Drawing.Point(278, 44)
        Me.Label53.Name = "Label53"
        Me.Label53.Size = New System.Drawing.Size(80, 13)
        Me.Label53.TabIndex = 13
        Me.Label53.Text = "Included items:"
        '
        'cmdTSDown
        '
        Me.cmdTSDown.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(247, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmdTSDown.Enabled = False
        Me.cmdTSDown.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdTSDown.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.cmdTSDown.Image = CType(resources.GetObject("cmdTSDown.Image"), System.Drawing.Image)
        Me.cmdTSDown.Location = New System.Drawing.Point(538, 95)
        Me.cmdTSDown.Name = "cmdTSDown"
        Me.cmdTSDown.Size = New System.Drawing.Size(22, 23)
        Me.cmdTSDown.TabIndex = 12
        Me.cmdTSDown.UseVisualStyleBackColor = False
        '
        'cmdTSUp
        '
        Me.cmdTSUp.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(247, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmdTSUp.Enabled = False
        Me.cmdTSUp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdTSUp.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.cmdTSUp.Image = CType(resources.GetObject("cmdTSUp.Image"), System.Drawing.Image)
        Me.cmdTSUp.Location = New System.Drawing.Point(538, 64)
        Me.cmdTSUp.Name = "cmdTSUp"
        Me.cmdTSUp.Size = New System.Drawing.Size(22, 23)
        Me.cmdTSUp.TabIndex = 11
        Me.cmdTSUp.UseVisualStyleBackColor = False
        '
        'Panel6
        '
        Me.Panel6.BackColor = System.Drawing.Color.Silver
        Me.Panel6.Controls.Add(Me.rtbTSNotes)
        Me.Panel6.Location = New System.Drawing.Point(281, 292)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Padding = New System.Windows.Forms.Padding(1)
        Me.Panel6.Size = New System.Drawing.Size(279, 70)
        Me.Panel6.TabIndex = 10
        '
        'rtbTSNotes
        '
        Me.rtbTSNotes.BackColor = System.Drawing.Color.White
        Me.rtbTSNotes.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rtbTSNotes.DetectUrls = False
        Me.rtbTSNotes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtbTSNotes.Enabled = False
        Me.rtbTSNotes.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtbTSNotes.Location = New System.Drawing.Point(1, 1)
        Me.rtbTSNotes.MaxLength = 300
        Me.rtbTSNotes.Name = "rtbTSNotes"
        Me.rtbTSNotes.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Vertical
        Me.rtbTSNotes.Size = New System.Drawing.Size(277, 68)
        Me.rtbTSNotes.TabIndex = 9
        Me.rtbTSNotes.Text = ""
        '
        'chkTSNotes
        '
        Me.chkTSNotes.AutoSize = True
        Me.chkTSNotes.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.chkTSNotes.Enabled = False
        Me.chkTSNotes.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkTSNotes.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkTSNotes.Location = New System.Drawing.Point(280, 272)
        Me.chkTSNotes.Name = "chkTSNotes"
        Me.chkTSNotes.Size = New System.Drawing.Size(268, 17)
        Me.chkTSNotes.TabIndex = 8
        Me.chkTSNotes.Text = "Include supplementary notes (max 300 characters)"
        Me.chkTSNotes.UseVisualStyleBackColor = True
        '
        'cmdTSAdd
        '
        Me.cmdTSAdd.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(247, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmdTSAdd.Enabled = False
        Me.cmdTSAdd.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdTSAdd.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.cmdTSAdd.Image = CType(resources.GetObject("cmdTSAdd.Image"), System.Drawing.Image)
        Me.cmdTSAdd.Location = New System.Drawing.Point(228, 119)
        Me.cmdTSAdd.Name = "cmdTSAdd"
        Me.cmdTSAdd.Size = New System.Drawing.Size(45, 24)
        Me.cmdTSAdd.TabIndex = 7
        Me.cmdTSAdd.UseVisualStyleBackColor = False
        '
        'cmdTSRemove
        '
        Me.cmdTSRemove.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(247, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmdTSRemove.Enabled = False
        Me.cmdTSRemove.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdTSRemove.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.cmdTSRemove.Image = CType(resources.GetObject("cmdTSRemove.Image"), System.Drawing.Image)
        Me.cmdTSRemove.Location = New System.Drawing.Point(228, 149)
        Me.cmdTSRemove.Name = "cmdTSRemove"
        Me.cmdTSRemove.Size = New System.Drawing.Size(45, 24)
        Me.cmdTSRemove.TabIndex = 6
        Me.cmdTSRemove.UseVisualStyleBackColor = False
        '
        'cmdTSAddCustom
        '
        Me.cmdTSAddCustom.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(247, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmdTSAddCustom.Enabled = False
        Me.cmdTSAddCustom.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdTSAddCustom.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.cmdTSAddCustom.Location = New System.Drawing.Point(166, 223)
        Me.cmdTSAddCustom.Name = "cmdTSAddCustom"
        Me.cmdTSAddCustom.Size = New System.Drawing.Size(53, 21)
        Me.cmdTSAddCustom.TabIndex = 5
        Me.cmdTSAddCustom.Text = "Add >"
        Me.cmdTSAddCustom.UseVisualStyleBackColor = False
        '
        'txtTSCustomItem
        '
        Me.txtTSCustomItem.Enabled = False
        Me.txtTSCustomItem.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTSCustomItem.ForeColor = System.Drawing.Color.Silver
        Me.txtTSCustomItem.Location = New System.Drawing.Point(17, 223)
        Me.txtTSCustomItem.Name = "txtTSCustomItem"
        Me.txtTSCustomItem.Size = New System.Drawing.Size(143, 21)
        Me.txtTSCustomItem.TabIndex = 4
        Me.txtTSCustomItem.Text = "Enter a custom item"
        '
        'lvTSItems
        '
        Me.lvTSItems.AllowColumnReorder = True
        Me.lvTSItems.AllowDrop = True
        Me.lvTSItems.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chItem, Me.chRev, Me.chSrc, Me.chCost})
        Me.lvTSItems.ContextMenuStrip = Me.cbmnuTenderSummary
        Me.lvTSItems.Enabled = False
        Me.lvTSItems.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvTSItems.FullRowSelect = True
        Me.lvTSItems.HideSelection = False
        Me.lvTSItems.Location = New System.Drawing.Point(281, 64)
        Me.lvTSItems.Name = "lvTSItems"
        Me.lvTSItems.Size = New System.Drawing.Size(248, 180)
        Me.lvTSItems.TabIndex = 3
        Me.lvTSItems.UseCompatibleStateImageBehavior = False
        Me.lvTSItems.View = System.Windows.Forms.View.Details
        '
        'chItem
        '
        Me.chItem.Text = "Item"
        Me.chItem.Width = 85
        '
        'chRev
        '
        Me.chRev.DisplayIndex = 2
        Me.chRev.Text = "Rev"
        Me.chRev.Width = 32
        '
        'chSrc
        '
        Me.chSrc.DisplayIndex = 1
        Me.chSrc.Text = "Src"
        Me.chSrc.Width = 30
        '
        'chCost
        '
        Me.chCost.Text = "Cost"
        Me.chCost.Width = 45
        '
        'cbmnuTenderSummary
        '
        Me.cbmnuTenderSummary.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmiTSMoveUp, Me.tsmiTSMoveDown, ToolStripMenuItem1, Me.tsmiTSInsertSpace, ToolStripMenuItem2, Me.tsmiTSRemoveItem, ToolStripMenuItem3, Me.tsmiTSEditItem})
        Me.cbmnuTenderSummary.Name = "cbmnuTenderSummary"
        Me.cbmnuTenderSummary.Size = New System.Drawing.Size(139, 132)
        '
        'tsmiTSMoveUp
        '
        Me.tsmiTSMoveUp.Image = CType(resources.GetObject("tsmiTSMoveUp.Image"), System.Drawing.Image)
        Me.tsmiTSMoveUp.Name = "tsmiTSMoveUp"
        Me.tsmiTSMoveUp.Size = New System.Drawing.Size(138, 22)
        Me.tsmiTSMoveUp.Text = "Move Up"
        '
        'tsmiTSMoveDown
        '
        Me.tsmiTSMoveDown.Image = CType(resources.GetObject("tsmiTSMoveDown.Image"), System.Drawing.Image)
        Me.tsmiTSMoveDown.Name = "tsmiTSMoveDown"
        Me.tsmiTSMoveDown.Size = New System.Drawing.Size(138, 22)
        Me.tsmiTSMoveDown.Text = "Move Down"
        '
        'tsmiTSInsertSpace
        '
        Me.tsmiTSInsertSpace.Image = CType(resources.GetObject("tsmiTSInsertSpace.Image"), System.Drawing.Image)
        Me.tsmiTSInsertSpace.Name = "tsmiTSInsertSpace"
        Me.tsmiTSInsertSpace.Size = New System.Drawing.Size(138, 22)
        Me.tsmiTSInsertSpace.Text = "Insert Space"
        '
        'tsmiTSRemoveItem
        '
        Me.tsmiTSRemoveItem.Image = CType(resources.GetObject("tsmiTSRemoveItem.Image"), System.Drawing.Image)
        Me.tsmiTSRemoveItem.Name = "tsmiTSRemoveItem"
        Me.tsmiTSRemoveItem.Size = New System.Drawing.Size(138, 22)
        Me.tsmiTSRemoveItem.Text = "Remove"
        '
        'tsmiTSEditItem
        '
        Me.tsmiTSEditItem.Image = CType(resources.GetObject("tsmiTSEditItem.Image"), System.Drawing.Image)
        Me.tsmiTSEditItem.Name = "tsmiTSEditItem"
        Me.tsmiTSEditItem.Size = New System.Drawing.Size(138, 22)
        Me.tsmiTSEditItem.Text = "Edit Item"
        '
        'Label52
        '
        Me.Label52.AutoSize = True
        Me.Label52.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label52.Location = New System.Drawing.Point(15, 44)
        Me.Label52.Name = "Label52"
        Me.Label52.Size = New System.Drawing.Size(90, 13)
        Me.Label52.TabIndex = 1
        Me.Label52.Text = "Suggested items:"
        '
        'chkTSEnabled
        '
        Me.chkTSEnabled.AutoSize = True
        Me.chkTSEnabled.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.chkTSEnabled.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkTSEnabled.Location = New System.Drawing.Point(17, 12)
        Me.chkTSEnabled.Name = "chkTSEnabled"
        Me.chkTSEnabled.Size = New System.Drawing.Size(203, 17)
        Me.chkTSEnabled.TabIndex = 0
        Me.chkTSEnabled.Text = "Include financial summary page"
        Me.chkTSEnabled.UseVisualStyleBackColor = True
        '
        'pnlContentLayout
        '
        Me.pnlContentLayout.Controls.Add(Me.pnlRevisions)
        Me.pnlContentLayout.Controls.Add(Me.Label51)
        Me.pnlContentLayout.Controls.Add(Me.pnlTitlePageOptions)
        Me.pnlContentLayout.Controls.Add(Me.Label29)
        Me.pnlContentLayout.Controls.Add(Me.Label5)
        Me.pnlContentLayout.Controls.Add(Me.chkShowHeaderOnTOC)
        Me.pnlContentLayout.Controls.Add(Me.chkShowHeaderOnTitlePg)
        Me.pnlContentLayout.Controls.Add(Me.Label30)
        Me.pnlContentLayout.Controls.Add(Me.chkSectionSeperator)
        Me.pnlContentLayout.Controls.Add(Me.chkGroupSeperator)
        Me.pnlContentLayout.Controls.Add(Me.Label13)
        Me.pnlContentLayout.Controls.Add(Me.txtRunGroups)
        Me.pnlContentLayout.Controls.Add(Me.txtRunAll)
        Me.pnlContentLayout.Controls.Add(Me.radRunGroups)
        Me.pnlContentLayout.Controls.Add(Me.radRunAll)
        Me.pnlContentLayout.Controls.Add(Me.Label11)
        Me.pnlContentLayout.Controls.Add(Me.chkShowHeaderOnSeperatorPg)
        Me.pnlContentLayout.Controls.Add(Me.chkContents)
        Me.pnlContentLayout.Controls.Add(Me.pnlSpecification)
        Me.pnlContentLayout.Controls.Add(Me.Panel5)
        Me.pnlContentLayout.Controls.Add(Me.pnlMargins)
        Me.pnlContentLayout.Location = New System.Drawing.Point(8, 0)
        Me.pnlContentLayout.Name = "pnlContentLayout"
        Me.pnlContentLayout.Size = New System.Drawing.Size(576, 368)
        Me.pnlContentLayout.TabIndex = 1
        '
        'pnlRevisions
        '
        Me.pnlRevisions.Controls.Add(Me.chkClauseRevisionDetails)
        Me.pnlRevisions.Controls.Add(Me.Label15)
        Me.pnlRevisions.Controls.Add(Me.chkClauseAmendments)
        Me.pnlRevisions.Controls.Add(Me.chkRevisionHistory)
        Me.pnlRevisions.Controls.Add(Me.Label35)
        Me.pnlRevisions.Controls.Add(Me.chkRevisionDetails)
        Me.pnlRevisions.Controls.Add(Me.txtDocSubtitle)
        Me.pnlRevisions.Controls.Add(Me.chkDocSubtitle)
        Me.pnlRevisions.Controls.Add(Me.Label34)
        Me.pnlRevisions.Controls.Add(Me.Label32)
        Me.pnlRevisions.Controls.Add(Me.Label33)
        Me.pnlRevisions.Location = New System.Drawing.Point(288, 16)
        Me.pnlRevisions.Name = "pnlRevisions"
        Me.pnlRevisions.Size = New System.Drawing.Size(280, 180)
        Me.pnlRevisions.TabIndex = 10
        Me.pnlRevisions.TabStop = True
        '
        'chkClauseRevisionDetails
        '
        Me.chkClauseRevisionDetails.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkClauseRevisionDetails.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.chkClauseRevisionDetails.Location = New System.Drawing.Point(10, 165)
        Me.chkClauseRevisionDetails.Name = "chkClauseRevisionDetails"
        Me.chkClauseRevisionDetails.Size = New System.Drawing.Size(144, 17)
        Me.chkClauseRevisionDetails.TabIndex = 138
        Me.chkClauseRevisionDetails.Text = "   Clause revision details"
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.Color.White
        Me.Label15.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.Label15.ForeColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.Label15.Location = New System.Drawing.Point(8, 146)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(208, 16)
        Me.Label15.TabIndex = 139
        Me.Label15.Text = "Include on section pages:"
        '
        'chkClauseAmendments
        '
        Me.chkClauseAmendments.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkClauseAmendments.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.chkClauseAmendments.Location = New System.Drawing.Point(10, 123)
        Me.chkClauseAmendments.Name = "chkClauseAmendments"
        Me.chkClauseAmendments.Size = New System.Drawing.Size(262, 18)
        Me.chkClauseAmendments.TabIndex = 5
        Me.chkClauseAmendments.Text = "   Details of amended clauses"
        '
        'chkRevisionHistory
        '
        Me.chkRevisionHistory.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkRevisionHistory.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.chkRevisionHistory.Location = New System.Drawing.Point(10, 105)
        Me.chkRevisionHistory.Name = "chkRevisionHistory"
        Me.chkRevisionHistory.Size = New System.Drawing.Size(144, 18)
        Me.chkRevisionHistory.TabIndex = 4
        Me.chkRevisionHistory.Text = "   Section revision history"
        '
        'Label35
        '
        Me.Label35.BackColor = System.Drawing.Color.White
        Me.Label35.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.Label35.ForeColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.Label35.Location = New System.Drawing.Point(8, 88)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(208, 16)
        Me.Label35.TabIndex = 137
        Me.Label35.Text = "Include on section separator page:"
        '
        'chkRevisionDetails
        '
        Me.chkRevisionDetails.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkRevisionDetails.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.chkRevisionDetails.Location = New System.Drawing.Point(10, 66)
        Me.chkRevisionDetails.Name = "chkRevisionDetails"
        Me.chkRevisionDetails.Size = New System.Drawing.Size(144, 18)
        Me.chkRevisionDetails.TabIndex = 3
        Me.chkRevisionDetails.Text = "   Section revision details"
        '
        'txtDocSubtitle
        '
        Me.txtDocSubtitle.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtDocSubtitle.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDocSubtitle.ForeColor = System.Drawing.Color.DimGray
        Me.txtDocSubtitle.Location = New System.Drawing.Point(134, 43)
        Me.txtDocSubtitle.Name = "txtDocSubtitle"
        Me.txtDocSubtitle.Size = New System.Drawing.Size(139, 21)
        Me.txtDocSubtitle.TabIndex = 2
        '
        'chkDocSubtitle
        '
        Me.chkDocSubtitle.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkDocSubtitle.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.chkDocSubtitle.Location = New System.Drawing.Point(10, 44)
        Me.chkDocSubtitle.Name = "chkDocSubtitle"
        Me.chkDocSubtitle.Size = New System.Drawing.Size(254, 18)
        Me.chkDocSubtitle.TabIndex = 1
        Me.chkDocSubtitle.Text = "   Document subtitle"
        '
        'Label34
        '
        Me.Label34.BackColor = System.Drawing.Color.White
        Me.Label34.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.Label34.ForeColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.Label34.Location = New System.Drawing.Point(8, 24)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(160, 16)
        Me.Label34.TabIndex = 0
        Me.Label34.Text = "Include on title page:"
        '
        'Label32
        '
        Me.Label32.BackColor = System.Drawing.Color.White
        Me.Label32.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.Label32.ForeColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.Label32.Location = New System.Drawing.Point(8, 0)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(160, 16)
        Me.Label32.TabIndex = 131
        Me.Label32.Text = "Revisions Information"
        '
        'Label33
        '
        Me.Label33.BackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.Label33.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label33.ForeColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.Label33.Location = New System.Drawing.Point(8, 16)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(264, 1)
        Me.Label33.TabIndex = 132
        '
        'Label51
        '
        Me.Label51.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.Label51.Location = New System.Drawing.Point(16, 140)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(262, 16)
        Me.Label51.TabIndex = 138
        Me.Label51.Text = "Other Page Options:"
        '
        'pnlTitlePageOptions
        '
        Me.pnlTitlePageOptions.Controls.Add(Me.radNoCover)
        Me.pnlTitlePageOptions.Controls.Add(Me.txtCustomCoverPath)
        Me.pnlTitlePageOptions.Controls.Add(Me.radCustomTitle)
        Me.pnlTitlePageOptions.Controls.Add(Me.radAutomaticTitle)
        Me.pnlTitlePageOptions.Controls.Add(Me.cmdBrowseForCoverSheetFile)
        Me.pnlTitlePageOptions.Location = New System.Drawing.Point(8, 56)
        Me.pnlTitlePageOptions.Name = "pnlTitlePageOptions"
        Me.pnlTitlePageOptions.Size = New System.Drawing.Size(264, 80)
        Me.pnlTitlePageOptions.TabIndex = 0
        '
        'radNoCover
        '
        Me.radNoCover.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.radNoCover.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.radNoCover.Location = New System.Drawing.Point(10, 56)
        Me.radNoCover.Name = "radNoCover"
        Me.radNoCover.Size = New System.Drawing.Size(104, 18)
        Me.radNoCover.TabIndex = 4
        Me.radNoCover.TabStop = True
        Me.radNoCover.Text = "   Hide title page"
        '
        'txtCustomCoverPath
        '
        Me.txtCustomCoverPath.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCustomCoverPath.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCustomCoverPath.ForeColor = System.Drawing.Color.DimGray
        Me.txtCustomCoverPath.Location = New System.Drawing.Point(120, 31)
        Me.txtCustomCoverPath.Name = "txtCustomCoverPath"
        Me.txtCustomCoverPath.Size = New System.Drawing.Size(104, 21)
        Me.txtCustomCoverPath.TabIndex = 2
        '
        'radCustomTitle
        '
        Me.radCustomTitle.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.radCustomTitle.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.radCustomTitle.Location = New System.Drawing.Point(10, 32)
        Me.radCustomTitle.Name = "radCustomTitle"
        Me.radCustomTitle.Size = New System.Drawing.Size(110, 18)
        Me.radCustomTitle.TabIndex = 1
        Me.radCustomTitle.TabStop = True
        Me.radCustomTitle.Text = "   Show custom..."
        '
        'radAutomaticTitle
        '
        Me.radAutomaticTitle.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.radAutomaticTitle.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.radAutomaticTitle.Location = New System.Drawing.Point(10, 8)
        Me.radAutomaticTitle.Name = "radAutomaticTitle"
        Me.radAutomaticTitle.Size = New System.Drawing.Size(184, 18)
        Me.radAutomaticTitle.TabIndex = 0
        Me.radAutomaticTitle.TabStop = True
        Me.radAutomaticTitle.Text = "   Show default title page"
        '
        'cmdBrowseForCoverSheetFile
        '
        Me.cmdBrowseForCoverSheetFile.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(247, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmdBrowseForCoverSheetFile.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdBrowseForCoverSheetFile.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBrowseForCoverSheetFile.ForeColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.cmdBrowseForCoverSheetFile.Location = New System.Drawing.Point(223, 31)
        Me.cmdBrowseForCoverSheetFile.Name = "cmdBrowseForCoverSheetFile"
        Me.cmdBrowseForCoverSheetFile.Size = New System.Drawing.Size(32, 21)
        Me.cmdBrowseForCoverSheetFile.TabIndex = 3
        Me.cmdBrowseForCoverSheetFile.Text = "..."
        Me.cmdBrowseForCoverSheetFile.UseVisualStyleBackColor = False
        '
        'Label29
        '
        Me.Label29.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.Label29.Location = New System.Drawing.Point(16, 225)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(262, 16)
        Me.Label29.TabIndex = 139
        Me.Label29.Text = "Display Header and Footer on:"
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.Label5.Location = New System.Drawing.Point(16, 40)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(262, 16)
        Me.Label5.TabIndex = 138
        Me.Label5.Text = "Title Page Options:"
        '
        'chkShowHeaderOnTOC
        '
        Me.chkShowHeaderOnTOC.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkShowHeaderOnTOC.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.chkShowHeaderOnTOC.Location = New System.Drawing.Point(18, 269)
        Me.chkShowHeaderOnTOC.Name = "chkShowHeaderOnTOC"
        Me.chkShowHeaderOnTOC.Size = New System.Drawing.Size(102, 18)
        Me.chkShowHeaderOnTOC.TabIndex = 4
        Me.chkShowHeaderOnTOC.Text = "   Contents page"
        '
        'chkShowHeaderOnTitlePg
        '
        Me.chkShowHeaderOnTitlePg.CausesValidation = False
        Me.chkShowHeaderOnTitlePg.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkShowHeaderOnTitlePg.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.chkShowHeaderOnTitlePg.Location = New System.Drawing.Point(18, 249)
        Me.chkShowHeaderOnTitlePg.Name = "chkShowHeaderOnTitlePg"
        Me.chkShowHeaderOnTitlePg.Size = New System.Drawing.Size(110, 18)
        Me.chkShowHeaderOnTitlePg.TabIndex = 3
        Me.chkShowHeaderOnTitlePg.Text = "   Title page"
        '
        'Label30
        '
        Me.Label30.BackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.Label30.Location = New System.Drawing.Point(16, 32)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(250, 1)
        Me.Label30.TabIndex = 131
        '
        'chkSectionSeperator
        '
        Me.chkSectionSeperator.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkSectionSeperator.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.chkSectionSeperator.ForeColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.chkSectionSeperator.Location = New System.Drawing.Point(18, 262)
        Me.chkSectionSeperator.Name = "chkSectionSeperator"
        Me.chkSectionSeperator.Size = New System.Drawing.Size(254, 18)
        Me.chkSectionSeperator.TabIndex = 2
        Me.chkSectionSeperator.Text = "   Separator page between sections"
        '
        'chkGroupSeperator
        '
        Me.chkGroupSeperator.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkGroupSeperator.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.chkGroupSeperator.ForeColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.chkGroupSeperator.Location = New System.Drawing.Point(18, 180)
        Me.chkGroupSeperator.Name = "chkGroupSeperator"
        Me.chkGroupSeperator.Size = New System.Drawing.Size(254, 18)
        Me.chkGroupSeperator.TabIndex = 140
        Me.chkGroupSeperator.Text = "   Separator page between groups"
        '
        'Label13
        '
        Me.Label13.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.Label13.Location = New System.Drawing.Point(16, 16)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(262, 16)
        Me.Label13.TabIndex = 0
        Me.Label13.Text = "General Options"
        '
        'txtRunGroups
        '
        Me.txtRunGroups.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtRunGroups.Enabled = False
        Me.txtRunGroups.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.txtRunGroups.ForeColor = System.Drawing.Color.DimGray
        Me.txtRunGroups.Location = New System.Drawing.Point(224, 340)
        Me.txtRunGroups.Name = "txtRunGroups"
        Me.txtRunGroups.Size = New System.Drawing.Size(48, 20)
        Me.txtRunGroups.TabIndex = 9
        Me.txtRunGroups.Text = "1"
        '
        'txtRunAll
        '
        Me.txtRunAll.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtRunAll.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.txtRunAll.ForeColor = System.Drawing.Color.DimGray
        Me.txtRunAll.Location = New System.Drawing.Point(224, 316)
        Me.txtRunAll.Name = "txtRunAll"
        Me.txtRunAll.Size = New System.Drawing.Size(48, 20)
        Me.txtRunAll.TabIndex = 7
        Me.txtRunAll.Text = "1"
        '
        'radRunGroups
        '
        Me.radRunGroups.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.radRunGroups.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.radRunGroups.Location = New System.Drawing.Point(18, 340)
        Me.radRunGroups.Name = "radRunGroups"
        Me.radRunGroups.Size = New System.Drawing.Size(224, 18)
        Me.radRunGroups.TabIndex = 8
        Me.radRunGroups.TabStop = True
        Me.radRunGroups.Text = "   Number each section from page"
        '
        'radRunAll
        '
        Me.radRunAll.Checked = True
        Me.radRunAll.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.radRunAll.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.radRunAll.Location = New System.Drawing.Point(18, 318)
        Me.radRunAll.Name = "radRunAll"
        Me.radRunAll.Size = New System.Drawing.Size(224, 18)
        Me.radRunAll.TabIndex = 6
        Me.radRunAll.TabStop = True
        Me.radRunAll.Text = "   Continuous numbering from page"
        '
        'Label11
        '
        Me.Label11.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.Label11.Location = New System.Drawing.Point(16, 296)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(262, 16)
        Me.Label11.TabIndex = 66
        Me.Label11.Text = "Page Numbering:"
        '
        'chkShowHeaderOnSeperatorPg
        '
        Me.chkShowHeaderOnSeperatorPg.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkShowHeaderOnSeperatorPg.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.chkShowHeaderOnSeperatorPg.Location = New System.Drawing.Point(134, 249)
        Me.chkShowHeaderOnSeperatorPg.Name = "chkShowHeaderOnSeperatorPg"
        Me.chkShowHeaderOnSeperatorPg.Size = New System.Drawing.Size(129, 18)
        Me.chkShowHeaderOnSeperatorPg.TabIndex = 5
        Me.chkShowHeaderOnSeperatorPg.Text = "   Separator pages"
        '
        'chkContents
        '
        Me.chkContents.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkContents.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.chkContents.Location = New System.Drawing.Point(18, 160)
        Me.chkContents.Name = "chkContents"
        Me.chkContents.Size = New System.Drawing.Size(152, 18)
        Me.chkContents.TabIndex = 1
        Me.chkContents.Text = "   Contents page"
        '
        'pnlSpecification
        '
        Me.pnlSpecification.Controls.Add(Me.radPrintPartial)
        Me.pnlSpecification.Controls.Add(Me.radPrintAll)
        Me.pnlSpecification.Controls.Add(Me.Label12)
        Me.pnlSpecification.Controls.Add(Me.Label31)
        Me.pnlSpecification.Location = New System.Drawing.Point(288, 184)
        Me.pnlSpecification.Name = "pnlSpecification"
        Me.pnlSpecification.Size = New System.Drawing.Size(280, 80)
        Me.pnlSpecification.TabIndex = 10
        '
        'radPrintPartial
        '
        Me.radPrintPartial.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.radPrintPartial.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.radPrintPartial.Location = New System.Drawing.Point(8, 56)
        Me.radPrintPartial.Name = "radPrintPartial"
        Me.radPrintPartial.Size = New System.Drawing.Size(264, 18)
        Me.radPrintPartial.TabIndex = 1
        Me.radPrintPartial.Text = "   Partial document (only highlighted sections)"
        '
        'radPrintAll
        '
        Me.radPrintAll.Checked = True
        Me.radPrintAll.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.radPrintAll.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.radPrintAll.Location = New System.Drawing.Point(8, 32)
        Me.radPrintAll.Name = "radPrintAll"
        Me.radPrintAll.Size = New System.Drawing.Size(224, 18)
        Me.radPrintAll.TabIndex = 0
        Me.radPrintAll.TabStop = True
        Me.radPrintAll.Text = "   Full document"
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.Color.White
        Me.Label12.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.Label12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.Label12.Location = New System.Drawing.Point(8, 8)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(262, 16)
        Me.Label12.TabIndex = 74
        Me.Label12.Text = "Document Contents"
        '
        'Label31
        '
        Me.Label31.BackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.Label31.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label31.ForeColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.Label31.Location = New System.Drawing.Point(8, 24)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(272, 1)
        Me.Label31.TabIndex = 132
        '
        'Panel5
        '
        Me.Panel5.BackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.Panel5.Location = New System.Drawing.Point(280, 8)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(1, 350)
        Me.Panel5.TabIndex = 118
        '
        'pnlMargins
        '
        Me.pnlMargins.Controls.Add(Me.Label27)
        Me.pnlMargins.Controls.Add(Me.nudTopMargin)
        Me.pnlMargins.Controls.Add(Me.nudLeftMargin)
        Me.pnlMargins.Controls.Add(Me.Label10)
        Me.pnlMargins.Controls.Add(Me.nudBottomMargin)
        Me.pnlMargins.Controls.Add(Me.nudRightMargin)
        Me.pnlMargins.Controls.Add(Me.Label9)
        Me.pnlMargins.Controls.Add(Me.Label7)
        Me.pnlMargins.Controls.Add(Me.Label8)
        Me.pnlMargins.Controls.Add(Me.Label6)
        Me.pnlMargins.Controls.Add(Me.Label39)
        Me.pnlMargins.Controls.Add(Me.Label50)
        Me.pnlMargins.Controls.Add(Me.chkWSNewPage)
        Me.pnlMargins.Controls.Add(Me.chkShowWarning)
        Me.pnlMargins.Location = New System.Drawing.Point(288, 16)
        Me.pnlMargins.Name = "pnlMargins"
        Me.pnlMargins.Size = New System.Drawing.Size(280, 155)
        Me.pnlMargins.TabIndex = 11
        '
        'Label27
        '
        Me.Label27.BackColor = System.Drawing.Color.White
        Me.Label27.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.Label27.ForeColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.Label27.Location = New System.Drawing.Point(8, 0)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(88, 16)
        Me.Label27.TabIndex = 120
        Me.Label27.Text = "Margins (cm)"
        '
        'nudTopMargin
        '
        Me.nudTopMargin.BackColor = System.Drawing.Color.WhiteSmoke
        Me.nudTopMargin.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.nudTopMargin.Cursor = System.Windows.Forms.Cursors.Default
        Me.nudTopMargin.DecimalPlaces = 1
        Me.nudTopMargin.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.nudTopMargin.ForeColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.nudTopMargin.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.nudTopMargin.Location = New System.Drawing.Point(64, 31)
        Me.nudTopMargin.Name = "nudTopMargin"
        Me.nudTopMargin.Size = New System.Drawing.Size(48, 21)
        Me.nudTopMargin.TabIndex = 0
        Me.nudTopMargin.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'nudLeftMargin
        '
        Me.nudLeftMargin.BackColor = System.Drawing.Color.WhiteSmoke
        Me.nudLeftMargin.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.nudLeftMargin.DecimalPlaces = 1
        Me.nudLeftMargin.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.nudLeftMargin.ForeColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.nudLeftMargin.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.nudLeftMargin.Location = New System.Drawing.Point(64, 55)
        Me.nudLeftMargin.Name = "nudLeftMargin"
        Me.nudLeftMargin.Size = New System.Drawing.Size(48, 21)
        Me.nudLeftMargin.TabIndex = 2
        Me.nudLeftMargin.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.Color.White
        Me.Label10.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.Label10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.Label10.Location = New System.Drawing.Point(152, 56)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(40, 18)
        Me.Label10.TabIndex = 86
        Me.Label10.Text = "Right:"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'nudBottomMargin
        '
        Me.nudBottomMargin.BackColor = System.Drawing.Color.WhiteSmoke
        Me.nudBottomMargin.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.nudBottomMargin.DecimalPlaces = 1
        Me.nudBottomMargin.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.nudBottomMargin.ForeColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.nudBottomMargin.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.nudBottomMargin.Location = New System.Drawing.Point(216, 31)
        Me.nudBottomMargin.Name = "nudBottomMargin"
        Me.nudBottomMargin.Size = New System.Drawing.Size(48, 21)
        Me.nudBottomMargin.TabIndex = 1
        Me.nudBottomMargin.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'nudRightMargin
        '
        Me.nudRightMargin.BackColor = System.Drawing.Color.WhiteSmoke
        Me.nudRightMargin.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.nudRightMargin.DecimalPlaces = 1
        Me.nudRightMargin.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.nudRightMargin.ForeColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.nudRightMargin.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.nudRightMargin.Location = New System.Drawing.Point(216, 55)
        Me.nudRightMargin.Name = "nudRightMargin"
        Me.nudRightMargin.Size = New System.Drawing.Size(48, 21)
        Me.nudRightMargin.TabIndex = 3
        Me.nudRightMargin.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.White
        Me.Label9.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.Label9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.Label9.Location = New System.Drawing.Point(8, 56)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(40, 18)
        Me.Label9.TabIndex = 1
        Me.Label9.Text = "Left:"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.White
        Me.Label7.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.Label7.Location = New System.Drawing.Point(8, 32)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(48, 18)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "Top:"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.White
        Me.Label8.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.Label8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.Label8.Location = New System.Drawing.Point(152, 32)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(48, 18)
        Me.Label8.TabIndex = 84
        Me.Label8.Text = "Bottom:"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.Label6.Location = New System.Drawing.Point(8, 16)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(264, 1)
        Me.Label6.TabIndex = 130
        '
        'Label39
        '
        Me.Label39.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.Label39.Location = New System.Drawing.Point(8, 96)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(262, 16)
        Me.Label39.TabIndex = 140
        Me.Label39.Text = "Other Options:"
        '
        'Label50
        '
        Me.Label50.BackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.Label50.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label50.ForeColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.Label50.Location = New System.Drawing.Point(8, 112)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(264, 1)
        Me.Label50.TabIndex = 130
        '
        'chkWSNewPage
        '
        Me.chkWSNewPage.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkWSNewPage.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.chkWSNewPage.ForeColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.chkWSNewPage.Location = New System.Drawing.Point(8, 120)
        Me.chkWSNewPage.Name = "chkWSNewPage"
        Me.chkWSNewPage.Size = New System.Drawing.Size(240, 18)
        Me.chkWSNewPage.TabIndex = 4
        Me.chkWSNewPage.Text = "   Start sections on a new page"
        '
        'chkShowWarning
        '
        Me.chkShowWarning.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkShowWarning.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.chkShowWarning.ForeColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.chkShowWarning.Location = New System.Drawing.Point(8, 140)
        Me.chkShowWarning.Name = "chkShowWarning"
        Me.chkShowWarning.Size = New System.Drawing.Size(240, 18)
        Me.chkShowWarning.TabIndex = 5
        Me.chkShowWarning.Text = "   Warn when printing incomplete clauses"
        '
        'pnlStyles
        '
        Me.pnlStyles.BackColor = System.Drawing.Color.White
        Me.pnlStyles.Controls.Add(Me.pnlCashColumn)
        Me.pnlStyles.Controls.Add(Me.pnlIndent)
        Me.pnlStyles.Controls.Add(Me.Label40)
        Me.pnlStyles.Controls.Add(Me.Label44)
        Me.pnlStyles.Controls.Add(Me.Label41)
        Me.pnlStyles.Controls.Add(Me.Label43)
        Me.pnlStyles.Controls.Add(Me.lnkLabelMain)
        Me.pnlStyles.Controls.Add(Me.lnkLabelGroup)
        Me.pnlStyles.Controls.Add(Me.lnkLabelTOC)
        Me.pnlStyles.Controls.Add(Me.lnkLabelFront)
        Me.pnlStyles.Controls.Add(Me.Label42)
        Me.pnlStyles.Controls.Add(Me.Label37)
        Me.pnlStyles.Controls.Add(Me.Label19)
        Me.pnlStyles.Controls.Add(Me.pnlReport)
        Me.pnlStyles.Controls.Add(Me.Label24)
        Me.pnlStyles.Controls.Add(Me.Label25)
        Me.pnlStyles.Controls.Add(Me.Label21)
        Me.pnlStyles.Controls.Add(Me.Label14)
        Me.pnlStyles.Controls.Add(Me.cboFontStyle)
        Me.pnlStyles.Controls.Add(Me.cmdColorPick)
        Me.pnlStyles.Controls.Add(Me.Panel2)
        Me.pnlStyles.Controls.Add(Me.chkUnderline)
        Me.pnlStyles.Controls.Add(Me.Label4)
        Me.pnlStyles.Controls.Add(Me.cboFontSize)
        Me.pnlStyles.Controls.Add(Me.cboFontFamily)
        Me.pnlStyles.Controls.Add(Me.cboStyle)
        Me.pnlStyles.Controls.Add(Me.Label1)
        Me.pnlStyles.Controls.Add(Me.Label2)
        Me.pnlStyles.Controls.Add(Me.lblColor)
        Me.pnlStyles.Controls.Add(Me.chkStrikeout)
        Me.pnlStyles.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pnlStyles.Location = New System.Drawing.Point(8, 0)
        Me.pnlStyles.Name = "pnlStyles"
        Me.pnlStyles.Size = New System.Drawing.Size(576, 368)
        Me.pnlStyles.TabIndex = 15
        '
        'pnlCashColumn
        '
        Me.pnlCashColumn.BackColor = System.Drawing.Color.White
        Me.pnlCashColumn.Controls.Add(Me.lblCCVisible)
        Me.pnlCashColumn.Controls.Add(Me.numCCWidth)
        Me.pnlCashColumn.Controls.Add(Me.lblCCWidth)
        Me.pnlCashColumn.Controls.Add(Me.numCashCol)
        Me.pnlCashColumn.Controls.Add(Me.txtCol4)
        Me.pnlCashColumn.Controls.Add(Me.txtCol3)
        Me.pnlCashColumn.Controls.Add(Me.txtCol2)
        Me.pnlCashColumn.Controls.Add(Me.txtCol1)
        Me.pnlCashColumn.Controls.Add(Me.lblCol1)
        Me.pnlCashColumn.Controls.Add(Me.lblCol4)
        Me.pnlCashColumn.Controls.Add(Me.lblCol3)
        Me.pnlCashColumn.Controls.Add(Me.lblCol2)
        Me.pnlCashColumn.Controls.Add(Me.lblCCTitle)
        Me.pnlCashColumn.Controls.Add(Me.lblCC)
        Me.pnlCashColumn.Location = New System.Drawing.Point(368, 223)
        Me.pnlCashColumn.Name = "pnlCashColumn"
        Me.pnlCashColumn.Size = New System.Drawing.Size(262, 112)
        Me.pnlCashColumn.TabIndex = 144
        '
        'lblCCVisible
        '
        Me.lblCCVisible.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.lblCCVisible.Location = New System.Drawing.Point(0, 64)
        Me.lblCCVisible.Name = "lblCCVisible"
        Me.lblCCVisible.Size = New System.Drawing.Size(112, 16)
        Me.lblCCVisible.TabIndex = 161
        Me.lblCCVisible.Text = "(0 Cash Columns set)"
        Me.lblCCVisible.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'numCCWidth
        '
        Me.numCCWidth.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.numCCWidth.DecimalPlaces = 1
        Me.numCCWidth.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.numCCWidth.ForeColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.numCCWidth.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.numCCWidth.Location = New System.Drawing.Point(120, 24)
        Me.numCCWidth.Maximum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.numCCWidth.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numCCWidth.Name = "numCCWidth"
        Me.numCCWidth.Size = New System.Drawing.Size(48, 20)
        Me.numCCWidth.TabIndex = 74
        Me.numCCWidth.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.numCCWidth.Value = New Decimal(New Integer() {25, 0, 0, 65536})
        '
        'lblCCWidth
        '
        Me.lblCCWidth.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.lblCCWidth.Location = New System.Drawing.Point(0, 24)
        Me.lblCCWidth.Name = "lblCCWidth"
        Me.lblCCWidth.Size = New System.Drawing.Size(112, 16)
        Me.lblCCWidth.TabIndex = 160
        Me.lblCCWidth.Text = "Column Width (cm):"
        '
        'numCashCol
        '
        Me.numCashCol.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.numCashCol.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.numCashCol.ForeColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.numCashCol.Location = New System.Drawing.Point(120, 0)
        Me.numCashCol.Maximum = New Decimal(New Integer() {4, 0, 0, 0})
        Me.numCashCol.Name = "numCashCol"
        Me.numCashCol.Size = New System.Drawing.Size(48, 20)
        Me.numCashCol.TabIndex = 73
        Me.numCashCol.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtCol4
        '
        Me.txtCol4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCol4.Enabled = False
        Me.txtCol4.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.txtCol4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.txtCol4.Location = New System.Drawing.Point(120, 88)
        Me.txtCol4.Name = "txtCol4"
        Me.txtCol4.Size = New System.Drawing.Size(48, 20)
        Me.txtCol4.TabIndex = 78
        Me.txtCol4.Visible = False
        '
        'txtCol3
        '
        Me.txtCol3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCol3.Enabled = False
        Me.txtCol3.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.txtCol3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.txtCol3.Location = New System.Drawing.Point(40, 88)
        Me.txtCol3.Name = "txtCol3"
        Me.txtCol3.Size = New System.Drawing.Size(48, 20)
        Me.txtCol3.TabIndex = 77
        Me.txtCol3.Visible = False
        '
        'txtCol2
        '
        Me.txtCol2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCol2.Enabled = False
        Me.txtCol2.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.txtCol2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.txtCol2.Location = New System.Drawing.Point(120, 64)
        Me.txtCol2.Name = "txtCol2"
        Me.txtCol2.Size = New System.Drawing.Size(48, 20)
        Me.txtCol2.TabIndex = 76
        Me.txtCol2.Visible = False
        '
        'txtCol1
        '
        Me.txtCol1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCol1.Enabled = False
        Me.txtCol1.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.txtCol1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.txtCol1.Location = New System.Drawing.Point(40, 64)
        Me.txtCol1.Name = "txtCol1"
        Me.txtCol1.Size = New System.Drawing.Size(48, 20)
        Me.txtCol1.TabIndex = 75
        Me.txtCol1.Visible = False
        '
        'lblCol1
        '
        Me.lblCol1.BackColor = System.Drawing.Color.White
        Me.lblCol1.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.lblCol1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.lblCol1.Location = New System.Drawing.Point(24, 64)
        Me.lblCol1.Name = "lblCol1"
        Me.lblCol1.Size = New System.Drawing.Size(16, 16)
        Me.lblCol1.TabIndex = 154
        Me.lblCol1.Text = "1:"
        Me.lblCol1.Visible = False
        '
        'lblCol4
        '
        Me.lblCol4.BackColor = System.Drawing.Color.White
        Me.lblCol4.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.lblCol4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.lblCol4.Location = New System.Drawing.Point(104, 88)
        Me.lblCol4.Name = "lblCol4"
        Me.lblCol4.Size = New System.Drawing.Size(16, 16)
        Me.lblCol4.TabIndex = 153
        Me.lblCol4.Text = "4:"
        Me.lblCol4.Visible = False
        '
        'lblCol3
        '
        Me.lblCol3.BackColor = System.Drawing.Color.White
        Me.lblCol3.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.lblCol3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.lblCol3.Location = New System.Drawing.Point(24, 88)
        Me.lblCol3.Name = "lblCol3"
        Me.lblCol3.Size = New System.Drawing.Size(16, 16)
        Me.lblCol3.TabIndex = 152
        Me.lblCol3.Text = "3:"
        Me.lblCol3.Visible = False
        '
        'lblCol2
        '
        Me.lblCol2.BackColor = System.Drawing.Color.White
        Me.lblCol2.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.lblCol2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.lblCol2.Location = New System.Drawing.Point(104, 64)
        Me.lblCol2.Name = "lblCol2"
        Me.lblCol2.Size = New System.Drawing.Size(16, 16)
        Me.lblCol2.TabIndex = 151
        Me.lblCol2.Text = "2:"
        Me.lblCol2.Visible = False
        '
        'lblCCTitle
        '
        Me.lblCCTitle.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.lblCCTitle.Location = New System.Drawing.Point(0, 48)
        Me.lblCCTitle.Name = "lblCCTitle"
        Me.lblCCTitle.Size = New System.Drawing.Size(88, 16)
        Me.lblCCTitle.TabIndex = 146
        Me.lblCCTitle.Text = "Column Titles:"
        '
        'lblCC
        '
        Me.lblCC.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.lblCC.ForeColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.lblCC.Location = New System.Drawing.Point(0, 0)
        Me.lblCC.Name = "lblCC"
        Me.lblCC.Size = New System.Drawing.Size(88, 16)
        Me.lblCC.TabIndex = 145
        Me.lblCC.Text = "Cash Columns:"
        Me.lblCC.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlIndent
        '
        Me.pnlIndent.Controls.Add(Me.numIndent)
        Me.pnlIndent.Controls.Add(Me.lblIndent)
        Me.pnlIndent.Location = New System.Drawing.Point(368, 216)
        Me.pnlIndent.Name = "pnlIndent"
        Me.pnlIndent.Size = New System.Drawing.Size(262, 26)
        Me.pnlIndent.TabIndex = 161
        Me.pnlIndent.Visible = False
        '
        'numIndent
        '
        Me.numIndent.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.numIndent.DecimalPlaces = 1
        Me.numIndent.Enabled = False
        Me.numIndent.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.numIndent.ForeColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.numIndent.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.numIndent.Location = New System.Drawing.Point(120, 3)
        Me.numIndent.Maximum = New Decimal(New Integer() {25, 0, 0, 65536})
        Me.numIndent.Name = "numIndent"
        Me.numIndent.Size = New System.Drawing.Size(48, 20)
        Me.numIndent.TabIndex = 72
        Me.numIndent.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblIndent
        '
        Me.lblIndent.BackColor = System.Drawing.Color.Transparent
        Me.lblIndent.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.lblIndent.Location = New System.Drawing.Point(0, 3)
        Me.lblIndent.Name = "lblIndent"
        Me.lblIndent.Size = New System.Drawing.Size(80, 16)
        Me.lblIndent.TabIndex = 162
        Me.lblIndent.Text = "Indent (cm):"
        Me.lblIndent.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label40
        '
        Me.Label40.BackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.Label40.Location = New System.Drawing.Point(368, 245)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(262, 1)
        Me.Label40.TabIndex = 160
        '
        'Label44
        '
        Me.Label44.BackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.Label44.Location = New System.Drawing.Point(316, 16)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(1, 13)
        Me.Label44.TabIndex = 157
        '
        'Label41
        '
        Me.Label41.BackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.Label41.Location = New System.Drawing.Point(223, 16)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(1, 13)
        Me.Label41.TabIndex = 156
        '
        'Label43
        '
        Me.Label43.BackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.Label43.Location = New System.Drawing.Point(125, 16)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(1, 13)
        Me.Label43.TabIndex = 155
        '
        'lnkLabelMain
        '
        Me.lnkLabelMain.ActiveLinkColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.lnkLabelMain.Font = New System.Drawing.Font("Tahoma", 7.5!, System.Drawing.FontStyle.Bold)
        Me.lnkLabelMain.LinkColor = System.Drawing.Color.SteelBlue
        Me.lnkLabelMain.Location = New System.Drawing.Point(320, 16)
        Me.lnkLabelMain.Name = "lnkLabelMain"
        Me.lnkLabelMain.Size = New System.Drawing.Size(32, 16)
        Me.lnkLabelMain.TabIndex = 64
        Me.lnkLabelMain.TabStop = True
        Me.lnkLabelMain.Text = "Main"
        '
        'lnkLabelGroup
        '
        Me.lnkLabelGroup.ActiveLinkColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.lnkLabelGroup.Font = New System.Drawing.Font("Tahoma", 7.5!, System.Drawing.FontStyle.Bold)
        Me.lnkLabelGroup.LinkColor = System.Drawing.Color.SteelBlue
        Me.lnkLabelGroup.Location = New System.Drawing.Point(226, 16)
        Me.lnkLabelGroup.Name = "lnkLabelGroup"
        Me.lnkLabelGroup.Size = New System.Drawing.Size(104, 16)
        Me.lnkLabelGroup.TabIndex = 63
        Me.lnkLabelGroup.TabStop = True
        Me.lnkLabelGroup.Text = "Separator Page"
        '
        'lnkLabelTOC
        '
        Me.lnkLabelTOC.ActiveLinkColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.lnkLabelTOC.Font = New System.Drawing.Font("Tahoma", 7.5!, System.Drawing.FontStyle.Bold)
        Me.lnkLabelTOC.LinkColor = System.Drawing.Color.SteelBlue
        Me.lnkLabelTOC.Location = New System.Drawing.Point(128, 16)
        Me.lnkLabelTOC.Name = "lnkLabelTOC"
        Me.lnkLabelTOC.Size = New System.Drawing.Size(104, 16)
        Me.lnkLabelTOC.TabIndex = 62
        Me.lnkLabelTOC.TabStop = True
        Me.lnkLabelTOC.Text = "Table of Contents"
        '
        'lnkLabelFront
        '
        Me.lnkLabelFront.ActiveLinkColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.lnkLabelFront.Font = New System.Drawing.Font("Tahoma", 7.5!, System.Drawing.FontStyle.Bold)
        Me.lnkLabelFront.LinkColor = System.Drawing.Color.SteelBlue
        Me.lnkLabelFront.Location = New System.Drawing.Point(64, 16)
        Me.lnkLabelFront.Name = "lnkLabelFront"
        Me.lnkLabelFront.Size = New System.Drawing.Size(64, 16)
        Me.lnkLabelFront.TabIndex = 61
        Me.lnkLabelFront.TabStop = True
        Me.lnkLabelFront.Text = "Front Page"
        '
        'Label42
        '
        Me.Label42.Font = New System.Drawing.Font("Tahoma", 7.5!, System.Drawing.FontStyle.Bold)
        Me.Label42.Location = New System.Drawing.Point(8, 16)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(56, 16)
        Me.Label42.TabIndex = 150
        Me.Label42.Text = "Jump to:"
        '
        'Label37
        '
        Me.Label37.BackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.Label37.Location = New System.Drawing.Point(368, 212)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(262, 1)
        Me.Label37.TabIndex = 142
        '
        'Label19
        '
        Me.Label19.BackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.Label19.Location = New System.Drawing.Point(368, 40)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(262, 1)
        Me.Label19.TabIndex = 141
        '
        'pnlReport
        '
        Me.pnlReport.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlReport.Controls.Add(Me.wbStyles)
        Me.pnlReport.Location = New System.Drawing.Point(8, 40)
        Me.pnlReport.Name = "pnlReport"
        Me.pnlReport.Size = New System.Drawing.Size(344, 320)
        Me.pnlReport.TabIndex = 123
        '
        'wbStyles
        '
        Me.wbStyles.AllowWebBrowserDrop = False
        Me.wbStyles.Dock = System.Windows.Forms.DockStyle.Fill
        Me.wbStyles.IsWebBrowserContextMenuEnabled = False
        Me.wbStyles.Location = New System.Drawing.Point(0, 0)
        Me.wbStyles.MinimumSize = New System.Drawing.Size(20, 20)
        Me.wbStyles.Name = "wbStyles"
        Me.wbStyles.ScriptErrorsSuppressed = True
        Me.wbStyles.Size = New System.Drawing.Size(342, 318)
        Me.wbStyles.TabIndex = 1
        Me.wbStyles.WebBrowserShortcutsEnabled = False
        '
        'Label24
        '
        Me.Label24.BackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.Label24.Location = New System.Drawing.Point(368, 168)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(262, 1)
        Me.Label24.TabIndex = 122
        '
        'Label25
        '
        Me.Label25.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.Label25.Location = New System.Drawing.Point(368, 176)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(48, 16)
        Me.Label25.TabIndex = 117
        Me.Label25.Text = "Effects:"
        '
        'Label21
        '
        Me.Label21.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.Label21.Location = New System.Drawing.Point(368, 48)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(48, 16)
        Me.Label21.TabIndex = 115
        Me.Label21.Text = "Font:"
        '
        'Label14
        '
        Me.Label14.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.Label14.Location = New System.Drawing.Point(368, 110)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(64, 24)
        Me.Label14.TabIndex = 113
        Me.Label14.Text = "Font Style:"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboFontStyle
        '
        Me.cboFontStyle.BackColor = System.Drawing.Color.WhiteSmoke
        Me.cboFontStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFontStyle.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboFontStyle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.cboFontStyle.Location = New System.Drawing.Point(432, 112)
        Me.cboFontStyle.Name = "cboFontStyle"
        Me.cboFontStyle.Size = New System.Drawing.Size(136, 21)
        Me.cboFontStyle.TabIndex = 68
        '
        'cmdColorPick
        '
        Me.cmdColorPick.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdColorPick.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdColorPick.Location = New System.Drawing.Point(432, 136)
        Me.cmdColorPick.Name = "cmdColorPick"
        Me.cmdColorPick.Size = New System.Drawing.Size(134, 21)
        Me.cmdColorPick.TabIndex = 69
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.Panel2.Location = New System.Drawing.Point(360, 8)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(1, 350)
        Me.Panel2.TabIndex = 39
        '
        'chkUnderline
        '
        Me.chkUnderline.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkUnderline.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.chkUnderline.Location = New System.Drawing.Point(432, 176)
        Me.chkUnderline.Name = "chkUnderline"
        Me.chkUnderline.Size = New System.Drawing.Size(80, 16)
        Me.chkUnderline.TabIndex = 70
        Me.chkUnderline.Text = " Underline"
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.Label4.Location = New System.Drawing.Point(368, 13)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(64, 16)
        Me.Label4.TabIndex = 13
        Me.Label4.Text = "Style :"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboFontSize
        '
        Me.cboFontSize.BackColor = System.Drawing.Color.WhiteSmoke
        Me.cboFontSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFontSize.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboFontSize.ForeColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.cboFontSize.Location = New System.Drawing.Point(432, 88)
        Me.cboFontSize.Name = "cboFontSize"
        Me.cboFontSize.Size = New System.Drawing.Size(136, 21)
        Me.cboFontSize.TabIndex = 67
        '
        'cboFontFamily
        '
        Me.cboFontFamily.BackColor = System.Drawing.Color.WhiteSmoke
        Me.cboFontFamily.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFontFamily.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboFontFamily.ForeColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.cboFontFamily.Location = New System.Drawing.Point(432, 64)
        Me.cboFontFamily.Name = "cboFontFamily"
        Me.cboFontFamily.Size = New System.Drawing.Size(136, 21)
        Me.cboFontFamily.TabIndex = 66
        '
        'cboStyle
        '
        Me.cboStyle.BackColor = System.Drawing.Color.WhiteSmoke
        Me.cboStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboStyle.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboStyle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.cboStyle.Location = New System.Drawing.Point(432, 11)
        Me.cboStyle.Name = "cboStyle"
        Me.cboStyle.Size = New System.Drawing.Size(136, 21)
        Me.cboStyle.TabIndex = 65
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.Label1.Location = New System.Drawing.Point(368, 62)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 24)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "Font Family:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.Label2.Location = New System.Drawing.Point(368, 86)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(64, 24)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "Font Size:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblColor
        '
        Me.lblColor.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.lblColor.Location = New System.Drawing.Point(368, 134)
        Me.lblColor.Name = "lblColor"
        Me.lblColor.Size = New System.Drawing.Size(64, 24)
        Me.lblColor.TabIndex = 64
        Me.lblColor.Text = "Colour:"
        Me.lblColor.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkStrikeout
        '
        Me.chkStrikeout.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkStrikeout.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.chkStrikeout.Location = New System.Drawing.Point(432, 192)
        Me.chkStrikeout.Name = "chkStrikeout"
        Me.chkStrikeout.Size = New System.Drawing.Size(88, 16)
        Me.chkStrikeout.TabIndex = 71
        Me.chkStrikeout.Text = " Strikeout"
        '
        'pnlSMReports
        '
        Me.pnlSMReports.Controls.Add(Me.llPerspectiveInformation)
        Me.pnlSMReports.Controls.Add(Me.pbxHelp)
        Me.pnlSMReports.Controls.Add(Me.lblSchedInfo)
        Me.pnlSMReports.Controls.Add(Me.cmdSchedules)
        Me.pnlSMReports.Controls.Add(Me.lblReports)
        Me.pnlSMReports.Controls.Add(Me.lblPartial)
        Me.pnlSMReports.Controls.Add(Me.lvReports)
        Me.pnlSMReports.Controls.Add(Me.chktreeWorksections)
        Me.pnlSMReports.Controls.Add(Me.lbInformation)
        Me.pnlSMReports.Controls.Add(Me.picLine)
        Me.pnlSMReports.Controls.Add(Me.Label28)
        Me.pnlSMReports.Controls.Add(Me.radPartial)
        Me.pnlSMReports.Controls.Add(Me.radEntire)
        Me.pnlSMReports.Controls.Add(Me.radReport)
        Me.pnlSMReports.Controls.Add(Me.UcDocumentView1)
        Me.pnlSMReports.Location = New System.Drawing.Point(8, 0)
        Me.pnlSMReports.Name = "pnlSMReports"
        Me.pnlSMReports.Size = New System.Drawing.Size(584, 407)
        Me.pnlSMReports.TabIndex = 0
        Me.pnlSMReports.TabStop = True
        '
        'llPerspectiveInformation
        '
        Me.llPerspectiveInformation.BackColor = System.Drawing.Color.White
        Me.llPerspectiveInformation.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.llPerspectiveInformation.ForeColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.llPerspectiveInformation.Location = New System.Drawing.Point(32, 382)
        Me.llPerspectiveInformation.Name = "llPerspectiveInformation"
        Me.llPerspectiveInformation.Size = New System.Drawing.Size(448, 18)
        Me.llPerspectiveInformation.TabIndex = 38
        Me.llPerspectiveInformation.TabStop = True
        Me.llPerspectiveInformation.Text = "More about exporting, publishing and issuing documents to the project team"
        Me.llPerspectiveInformation.Visible = False
        '
        'pbxHelp
        '
        Me.pbxHelp.Image = CType(resources.GetObject("pbxHelp.Image"), System.Drawing.Image)
        Me.pbxHelp.InitialImage = CType(resources.GetObject("pbxHelp.InitialImage"), System.Drawing.Image)
        Me.pbxHelp.Location = New System.Drawing.Point(16, 382)
        Me.pbxHelp.Name = "pbxHelp"
        Me.pbxHelp.Size = New System.Drawing.Size(16, 16)
        Me.pbxHelp.TabIndex = 37
        Me.pbxHelp.TabStop = False
        Me.pbxHelp.Visible = False
        '
        'lblSchedInfo
        '
        Me.lblSchedInfo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSchedInfo.Location = New System.Drawing.Point(40, 344)
        Me.lblSchedInfo.Name = "lblSchedInfo"
        Me.lblSchedInfo.Size = New System.Drawing.Size(144, 23)
        Me.lblSchedInfo.TabIndex = 6
        Me.lblSchedInfo.Text = "SchedInfo"
        Me.lblSchedInfo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmdSchedules
        '
        Me.cmdSchedules.BackColor = System.Drawing.Color.White
        Me.cmdSchedules.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdSchedules.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSchedules.Location = New System.Drawing.Point(184, 344)
        Me.cmdSchedules.Name = "cmdSchedules"
        Me.cmdSchedules.Size = New System.Drawing.Size(112, 24)
        Me.cmdSchedules.TabIndex = 5
        Me.cmdSchedules.Text = "Select schedules..."
        Me.cmdSchedules.UseVisualStyleBackColor = False
        '
        'lblReports
        '
        Me.lblReports.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblReports.Location = New System.Drawing.Point(160, 56)
        Me.lblReports.Name = "lblReports"
        Me.lblReports.Size = New System.Drawing.Size(100, 23)
        Me.lblReports.TabIndex = 18
        Me.lblReports.Text = "Select 'Reports' option to see list of reports here."
        '
        'lblPartial
        '
        Me.lblPartial.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPartial.Location = New System.Drawing.Point(192, 120)
        Me.lblPartial.Name = "lblPartial"
        Me.lblPartial.Size = New System.Drawing.Size(100, 23)
        Me.lblPartial.TabIndex = 17
        Me.lblPartial.Text = "Select 'Selection of sections' option to see list of sections here."
        '
        'lvReports
        '
        Me.lvReports.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lvReports.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvReports.ForeColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.lvReports.Items.AddRange(New Object() {"Contract Administrator's Action Report", "Main Contractor's Actions Report", "Maintenance Log", "Manufacturer's Products Report", "Health and Safety Considerations"})
        Me.lvReports.Location = New System.Drawing.Point(40, 264)
        Me.lvReports.Name = "lvReports"
        Me.lvReports.Size = New System.Drawing.Size(256, 67)
        Me.lvReports.TabIndex = 4
        '
        'chktreeWorksections
        '
        Me.chktreeWorksections.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.chktreeWorksections.CheckBoxes = True
        Me.chktreeWorksections.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chktreeWorksections.ImageIndex = 8
        Me.chktreeWorksections.ImageList = Me.imlSpecNav
        Me.chktreeWorksections.Location = New System.Drawing.Point(512, 336)
        Me.chktreeWorksections.Name = "chktreeWorksections"
        Me.chktreeWorksections.SelectedImageIndex = 0
        Me.chktreeWorksections.ShowLines = False
        Me.chktreeWorksections.ShowRootLines = False
        Me.chktreeWorksections.Size = New System.Drawing.Size(48, 24)
        Me.chktreeWorksections.TabIndex = 14
        Me.chktreeWorksections.Visible = False
        '
        'imlSpecNav
        '
        Me.imlSpecNav.ImageStream = CType(resources.GetObject("imlSpecNav.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlSpecNav.TransparentColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.imlSpecNav.Images.SetKeyName(0, "")
        Me.imlSpecNav.Images.SetKeyName(1, "")
        Me.imlSpecNav.Images.SetKeyName(2, "")
        Me.imlSpecNav.Images.SetKeyName(3, "")
        Me.imlSpecNav.Images.SetKeyName(4, "")
        Me.imlSpecNav.Images.SetKeyName(5, "")
        Me.imlSpecNav.Images.SetKeyName(6, "")
        Me.imlSpecNav.Images.SetKeyName(7, "")
        Me.imlSpecNav.Images.SetKeyName(8, "")
        Me.imlSpecNav.Images.SetKeyName(9, "")
        Me.imlSpecNav.Images.SetKeyName(10, "")
        Me.imlSpecNav.Images.SetKeyName(11, "")
        Me.imlSpecNav.Images.SetKeyName(12, "")
        Me.imlSpecNav.Images.SetKeyName(13, "")
        Me.imlSpecNav.Images.SetKeyName(14, "")
        Me.imlSpecNav.Images.SetKeyName(15, "")
        Me.imlSpecNav.Images.SetKeyName(16, "")
        Me.imlSpecNav.Images.SetKeyName(17, "")
        Me.imlSpecNav.Images.SetKeyName(18, "")
        Me.imlSpecNav.Images.SetKeyName(19, "")
        Me.imlSpecNav.Images.SetKeyName(20, "")
        Me.imlSpecNav.Images.SetKeyName(21, "")
        Me.imlSpecNav.Images.SetKeyName(22, "")
        Me.imlSpecNav.Images.SetKeyName(23, "")
        Me.imlSpecNav.Images.SetKeyName(24, "")
        Me.imlSpecNav.Images.SetKeyName(25, "")
        Me.imlSpecNav.Images.SetKeyName(26, "")
        Me.imlSpecNav.Images.SetKeyName(27, "")
        '
        'lbInformation
        '
        Me.lbInformation.BackColor = System.Drawing.Color.White
        Me.lbInformation.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lbInformation.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbInformation.Location = New System.Drawing.Point(320, 48)
        Me.lbInformation.Name = "lbInformation"
        Me.lbInformation.ReadOnly = True
        Me.lbInformation.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.lbInformation.Size = New System.Drawing.Size(232, 320)
        Me.lbInformation.TabIndex = 13
        Me.lbInformation.TabStop = False
        Me.lbInformation.Text = "Information here"
        '
        'picLine
        '
        Me.picLine.BackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.picLine.Location = New System.Drawing.Point(17, 31)
        Me.picLine.Name = "picLine"
        Me.picLine.Size = New System.Drawing.Size(542, 1)
        Me.picLine.TabIndex = 12
        Me.picLine.TabStop = False
        '
        'Label28
        '
        Me.Label28.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label28.Location = New System.Drawing.Point(15, 16)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(262, 16)
        Me.Label28.TabIndex = 11
        Me.Label28.Text = "What would you like to publish?"
        '
        'radPartial
        '
        Me.radPartial.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.radPartial.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.radPartial.Location = New System.Drawing.Point(16, 70)
        Me.radPartial.Name = "radPartial"
        Me.radPartial.Size = New System.Drawing.Size(152, 17)
        Me.radPartial.TabIndex = 1
        Me.radPartial.TabStop = True
        Me.radPartial.Text = " Selection of sections"
        '
        'radEntire
        '
        Me.radEntire.BackColor = System.Drawing.Color.Transparent
        Me.radEntire.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.radEntire.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.radEntire.Location = New System.Drawing.Point(16, 47)
        Me.radEntire.Name = "radEntire"
        Me.radEntire.Size = New System.Drawing.Size(128, 16)
        Me.radEntire.TabIndex = 0
        Me.radEntire.TabStop = True
        Me.radEntire.Text = " All sections"
        Me.radEntire.UseVisualStyleBackColor = False
        '
        'radReport
        '
        Me.radReport.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.radReport.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.radReport.Location = New System.Drawing.Point(16, 240)
        Me.radReport.Name = "radReport"
        Me.radReport.Size = New System.Drawing.Size(104, 16)
        Me.radReport.TabIndex = 3
        Me.radReport.TabStop = True
        Me.radReport.Text = " Reports"
        '
        'pnlDefaults
        '
        Me.pnlDefaults.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(247, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.pnlDefaults.Controls.Add(Me.cmdLoad)
        Me.pnlDefaults.Controls.Add(Me.cmdSaveAs)
        Me.pnlDefaults.Location = New System.Drawing.Point(8, 368)
        Me.pnlDefaults.Name = "pnlDefaults"
        Me.pnlDefaults.Size = New System.Drawing.Size(576, 40)
        Me.pnlDefaults.TabIndex = 0
        '
        'cmdLoad
        '
        Me.cmdLoad.BackColor = System.Drawing.Color.White
        Me.cmdLoad.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdLoad.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.cmdLoad.Location = New System.Drawing.Point(408, 8)
        Me.cmdLoad.Name = "cmdLoad"
        Me.cmdLoad.Size = New System.Drawing.Size(160, 24)
        Me.cmdLoad.TabIndex = 1
        Me.cmdLoad.Text = "Load Saved Stylesheet"
        Me.cmdLoad.UseVisualStyleBackColor = False
        '
        'cmdSaveAs
        '
        Me.cmdSaveAs.BackColor = System.Drawing.Color.White
        Me.cmdSaveAs.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdSaveAs.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.cmdSaveAs.Location = New System.Drawing.Point(320, 8)
        Me.cmdSaveAs.Name = "cmdSaveAs"
        Me.cmdSaveAs.Size = New System.Drawing.Size(80, 24)
        Me.cmdSaveAs.TabIndex = 0
        Me.cmdSaveAs.Text = "Save As..."
        Me.cmdSaveAs.UseVisualStyleBackColor = False
        '
        'ctxmnuWorksections
        '
        Me.ctxmnuWorksections.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItem1})
        Me.ctxmnuWorksections.Name = "ctxmnuWorksections"
        Me.ctxmnuWorksections.Size = New System.Drawing.Size(68, 26)
        '
        'MenuItem1
        '
        Me.MenuItem1.Name = "MenuItem1"
        Me.MenuItem1.Size = New System.Drawing.Size(67, 22)
        '
        'OpenFileDialog
        '
        '
        'SaveFileDialog
        '
        Me.SaveFileDialog.FileName = "doc1"
        '
        'UcDocumentView2
        '
        Me.UcDocumentView2.Enabled = False
        Me.UcDocumentView2.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.UcDocumentView2.Location = New System.Drawing.Point(17, 65)
        Me.UcDocumentView2.Name = "UcDocumentView2"
        Me.UcDocumentView2.Size = New System.Drawing.Size(202, 152)
        Me.UcDocumentView2.TabIndex = 2
        '
        'UcDocumentView1
        '
        Me.UcDocumentView1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UcDocumentView1.Location = New System.Drawing.Point(40, 96)
        Me.UcDocumentView1.Name = "UcDocumentView1"
        Me.UcDocumentView1.Size = New System.Drawing.Size(256, 128)
        Me.UcDocumentView1.TabIndex = 19
        '
        'frmPrintOptions
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 11)
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(594, 480)
        Me.Controls.Add(Me.pnlMain)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.pnlTabLabels)
        Me.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPrintOptions"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Print Options"
        Me.pnlTabLabels.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.pnlMain.ResumeLayout(False)
        Me.pnlHeaderFooter.ResumeLayout(False)
        Me.pnlNewHF.ResumeLayout(False)
        Me.pnlNewHF.PerformLayout()
        Me.Panel12.ResumeLayout(False)
        Me.Panel12.PerformLayout()
        Me.pnlHFFooters.ResumeLayout(False)
        Me.pnlHFHeaders.ResumeLayout(False)
        Me.tsUGRtfEditor.ResumeLayout(False)
        Me.tsUGRtfEditor.PerformLayout()
        Me.pnlTenderSummary.ResumeLayout(False)
        Me.pnlTenderSummary.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel6.ResumeLayout(False)
        Me.cbmnuTenderSummary.ResumeLayout(False)
        Me.pnlContentLayout.ResumeLayout(False)
        Me.pnlContentLayout.PerformLayout()
        Me.pnlRevisions.ResumeLayout(False)
        Me.pnlRevisions.PerformLayout()
        Me.pnlTitlePageOptions.ResumeLayout(False)
        Me.pnlTitlePageOptions.PerformLayout()
        Me.pnlSpecification.ResumeLayout(False)
        Me.pnlMargins.ResumeLayout(False)
        CType(Me.nudTopMargin, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudLeftMargin, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudBottomMargin, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudRightMargin, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlStyles.ResumeLayout(False)
        Me.pnlCashColumn.ResumeLayout(False)
        Me.pnlCashColumn.PerformLayout()
        CType(Me.numCCWidth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numCashCol, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlIndent.ResumeLayout(False)
        CType(Me.numIndent, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlReport.ResumeLayout(False)
        Me.pnlSMReports.ResumeLayout(False)
        CType(Me.pbxHelp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picLine, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlDefaults.ResumeLayout(False)
        Me.ctxmnuWorksections.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
