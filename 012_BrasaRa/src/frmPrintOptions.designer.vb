Partial Class frmPrintOptions
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPrintOptions))
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.tpContent = New System.Windows.Forms.TabPage
        Me.cbCheckForIncompleateContent = New System.Windows.Forms.CheckBox
        Me.rtbInfo = New BrasaRa.TransparentRichTextBox
        Me.chkAutoTrades = New System.Windows.Forms.CheckBox
        Me.radTrades = New System.Windows.Forms.RadioButton
        Me.tvTrades = New System.Windows.Forms.TreeView
        Me.tvSections = New System.Windows.Forms.TreeView
        Me.radContentFullTrades = New System.Windows.Forms.RadioButton
        Me.radContentSections = New System.Windows.Forms.RadioButton
        Me.radContentWhole = New System.Windows.Forms.RadioButton
        Me.Label1 = New System.Windows.Forms.Label
        Me.tpLayout = New System.Windows.Forms.TabPage
        Me.chkThumbTabs = New System.Windows.Forms.CheckBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.chkSectionPageBreak = New System.Windows.Forms.CheckBox
        Me.dtpIssueDate = New System.Windows.Forms.DateTimePicker
        Me.chkLayoutDisplayHFOnTOC = New System.Windows.Forms.CheckBox
        Me.chkLayoutDisplayHFOnTitlePage = New System.Windows.Forms.CheckBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.txtLayoutPageNumberStart = New System.Windows.Forms.TextBox
        Me.chkLayoutSpecifyIssueDate = New System.Windows.Forms.CheckBox
        Me.nudLayoutRight = New System.Windows.Forms.NumericUpDown
        Me.nudLayoutLeft = New System.Windows.Forms.NumericUpDown
        Me.nudLayoutBottom = New System.Windows.Forms.NumericUpDown
        Me.Label12 = New System.Windows.Forms.Label
        Me.nudLayoutTop = New System.Windows.Forms.NumericUpDown
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.comboLayoutIssueDateFormat = New System.Windows.Forms.ComboBox
        Me.comboLayoutSymbol = New System.Windows.Forms.ComboBox
        Me.Label18 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.lblLayoutCurrencySymbol = New System.Windows.Forms.Label
        Me.chkLayoutCrossRefRS = New System.Windows.Forms.CheckBox
        Me.chkLayoutDisplayTOC = New System.Windows.Forms.CheckBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.radTitlePageNone = New System.Windows.Forms.RadioButton
        Me.btnBrowseCustomTitlePage = New System.Windows.Forms.Button
        Me.txtCustomTitlePage = New System.Windows.Forms.TextBox
        Me.radTitlePageCustom = New System.Windows.Forms.RadioButton
        Me.radTitlePageDefault = New System.Windows.Forms.RadioButton
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.GroupBox10 = New System.Windows.Forms.GroupBox
        Me.GroupBox12 = New System.Windows.Forms.GroupBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.pnlCashColumns = New System.Windows.Forms.Panel
        Me.chkLayoutIncludeSectionSummary = New System.Windows.Forms.CheckBox
        Me.Label32 = New System.Windows.Forms.Label
        Me.nudNumberOfCashColumns = New System.Windows.Forms.NumericUpDown
        Me.nudCashColumnWidth = New System.Windows.Forms.NumericUpDown
        Me.txtCashColumn01 = New System.Windows.Forms.TextBox
        Me.txtCashColumn03 = New System.Windows.Forms.TextBox
        Me.txtCashColumn02 = New System.Windows.Forms.TextBox
        Me.Label34 = New System.Windows.Forms.Label
        Me.txtCashColumn04 = New System.Windows.Forms.TextBox
        Me.llCashColumn04 = New System.Windows.Forms.Label
        Me.Label33 = New System.Windows.Forms.Label
        Me.llCashColumn02 = New System.Windows.Forms.Label
        Me.lblCCTitles = New System.Windows.Forms.Label
        Me.llCashColumn03 = New System.Windows.Forms.Label
        Me.llCashColumn01 = New System.Windows.Forms.Label
        Me.tpStyles = New System.Windows.Forms.TabPage
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.Label47 = New System.Windows.Forms.Label
        Me.Label46 = New System.Windows.Forms.Label
        Me.lnkStylesDoc = New System.Windows.Forms.LinkLabel
        Me.lnkStylesTOC = New System.Windows.Forms.LinkLabel
        Me.lnkStylesTitle = New System.Windows.Forms.LinkLabel
        Me.Label40 = New System.Windows.Forms.Label
        Me.wbPreview = New System.Windows.Forms.WebBrowser
        Me.Label41 = New System.Windows.Forms.Label
        Me.Label39 = New System.Windows.Forms.Label
        Me.comboStylesFont = New System.Windows.Forms.ComboBox
        Me.comboStylesName = New System.Windows.Forms.ComboBox
        Me.GroupBox13 = New System.Windows.Forms.GroupBox
        Me.btnStyleLoadStyleSheet = New System.Windows.Forms.Button
        Me.btnStyleSaveStyleSheet = New System.Windows.Forms.Button
        Me.GroupBox14 = New System.Windows.Forms.GroupBox
        Me.Label36 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label45 = New System.Windows.Forms.Label
        Me.pnlWholeDoc = New System.Windows.Forms.Panel
        Me.cbStylesHideNRTrade = New System.Windows.Forms.CheckBox
        Me.Label38 = New System.Windows.Forms.Label
        Me.btnStyleFontColour = New System.Windows.Forms.Button
        Me.comboStylesFontSize = New System.Windows.Forms.ComboBox
        Me.comboStylesFontStyle = New System.Windows.Forms.ComboBox
        Me.Label37 = New System.Windows.Forms.Label
        Me.Label42 = New System.Windows.Forms.Label
        Me.chkStyleFontUnderline = New System.Windows.Forms.CheckBox
        Me.chkStyleFontStrikeout = New System.Windows.Forms.CheckBox
        Me.tpHeaderFooters = New System.Windows.Forms.TabPage
        Me.btnHFLoadStyleSheet = New System.Windows.Forms.Button
        Me.btnHFSaveStyleSheet = New System.Windows.Forms.Button
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        Me.Label27 = New System.Windows.Forms.Label
        Me.Label28 = New System.Windows.Forms.Label
        Me.Label29 = New System.Windows.Forms.Label
        Me.comboHFFontSize = New System.Windows.Forms.ComboBox
        Me.comboHFFont = New System.Windows.Forms.ComboBox
        Me.comboHFName = New System.Windows.Forms.ComboBox
        Me.Label30 = New System.Windows.Forms.Label
        Me.Label31 = New System.Windows.Forms.Label
        Me.GroupBox8 = New System.Windows.Forms.GroupBox
        Me.Label24 = New System.Windows.Forms.Label
        Me.Label21 = New System.Windows.Forms.Label
        Me.Label23 = New System.Windows.Forms.Label
        Me.Label20 = New System.Windows.Forms.Label
        Me.Label22 = New System.Windows.Forms.Label
        Me.pnlHFAll = New System.Windows.Forms.Panel
        Me.chkHFDisplayLine = New System.Windows.Forms.CheckBox
        Me.Label26 = New System.Windows.Forms.Label
        Me.btnHFFontColour = New System.Windows.Forms.Button
        Me.comboHFFontStyle = New System.Windows.Forms.ComboBox
        Me.Label17 = New System.Windows.Forms.Label
        Me.chkHFFontUnderline = New System.Windows.Forms.CheckBox
        Me.chkHFFontStrikeout = New System.Windows.Forms.CheckBox
        Me.Label25 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.btnHFPageTotal = New System.Windows.Forms.Button
        Me.btnHFPageXOfY = New System.Windows.Forms.Button
        Me.btnHFPageNo = New System.Windows.Forms.Button
        Me.btnHFLogo = New System.Windows.Forms.Button
        Me.btnHFDate = New System.Windows.Forms.Button
        Me.btnHFDocumentTitle = New System.Windows.Forms.Button
        Me.rtbFooterRight = New System.Windows.Forms.RichTextBox
        Me.rtbFooterCentre = New System.Windows.Forms.RichTextBox
        Me.rtbHeaderRight = New System.Windows.Forms.RichTextBox
        Me.rtbFooterLeft = New System.Windows.Forms.RichTextBox
        Me.rtbHeaderCentre = New System.Windows.Forms.RichTextBox
        Me.rtbHeaderLeft = New System.Windows.Forms.RichTextBox
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.Label19 = New System.Windows.Forms.Label
        Me.btnPrint = New System.Windows.Forms.Button
        Me.btnPrintPreview = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnApply = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.TabControl1.SuspendLayout()
        Me.tpContent.SuspendLayout()
        Me.tpLayout.SuspendLayout()
        CType(Me.nudLayoutRight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudLayoutLeft, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudLayoutBottom, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudLayoutTop, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.pnlCashColumns.SuspendLayout()
        CType(Me.nudNumberOfCashColumns, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudCashColumnWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpStyles.SuspendLayout()
        Me.pnlWholeDoc.SuspendLayout()
        Me.tpHeaderFooters.SuspendLayout()
        Me.pnlHFAll.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.tpContent)
        Me.TabControl1.Controls.Add(Me.tpLayout)
        Me.TabControl1.Controls.Add(Me.tpStyles)
        Me.TabControl1.Controls.Add(Me.tpHeaderFooters)
        Me.TabControl1.Location = New System.Drawing.Point(21, 12)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(610, 422)
        Me.TabControl1.TabIndex = 0
        '
        'tpContent
        '
        Me.tpContent.Controls.Add(Me.cbCheckForIncompleateContent)
        Me.tpContent.Controls.Add(Me.rtbInfo)
        Me.tpContent.Controls.Add(Me.chkAutoTrades)
        Me.tpContent.Controls.Add(Me.radTrades)
        Me.tpContent.Controls.Add(Me.tvTrades)
        Me.tpContent.Controls.Add(Me.tvSections)
        Me.tpContent.Controls.Add(Me.radContentFullTrades)
        Me.tpContent.Controls.Add(Me.radContentSections)
        Me.tpContent.Controls.Add(Me.radContentWhole)
        Me.tpContent.Controls.Add(Me.Label1)
        Me.tpContent.Location = New System.Drawing.Point(4, 22)
        Me.tpContent.Name = "tpContent"
        Me.tpContent.Padding = New System.Windows.Forms.Padding(3)
        Me.tpContent.Size = New System.Drawing.Size(602, 396)
        Me.tpContent.TabIndex = 0
        Me.tpContent.Text = "Content"
        Me.tpContent.UseVisualStyleBackColor = True
        '
        'cbCheckForIncompleateContent
        '
        Me.cbCheckForIncompleateContent.AutoSize = True
        Me.cbCheckForIncompleateContent.Checked = True
        Me.cbCheckForIncompleateContent.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbCheckForIncompleateContent.Location = New System.Drawing.Point(15, 355)
        Me.cbCheckForIncompleateContent.Name = "cbCheckForIncompleateContent"
        Me.cbCheckForIncompleateContent.Size = New System.Drawing.Size(202, 17)
        Me.cbCheckForIncompleateContent.TabIndex = 12
        Me.cbCheckForIncompleateContent.Text = "Warn when printing incomplete items"
        Me.cbCheckForIncompleateContent.UseVisualStyleBackColor = True
        '
        'rtbInfo
        '
        Me.rtbInfo.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rtbInfo.Cursor = System.Windows.Forms.Cursors.Default
        Me.rtbInfo.Location = New System.Drawing.Point(320, 42)
        Me.rtbInfo.Name = "rtbInfo"
        Me.rtbInfo.ReadOnly = True
        Me.rtbInfo.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.rtbInfo.ShortcutsEnabled = False
        Me.rtbInfo.Size = New System.Drawing.Size(244, 348)
        Me.rtbInfo.TabIndex = 11
        Me.rtbInfo.Text = ""
        '
        'chkAutoTrades
        '
        Me.chkAutoTrades.AutoSize = True
        Me.chkAutoTrades.Checked = True
        Me.chkAutoTrades.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAutoTrades.Location = New System.Drawing.Point(15, 331)
        Me.chkAutoTrades.Name = "chkAutoTrades"
        Me.chkAutoTrades.Size = New System.Drawing.Size(257, 17)
        Me.chkAutoTrades.TabIndex = 7
        Me.chkAutoTrades.Text = "Display only trades relevant to schedule of work"
        Me.chkAutoTrades.UseVisualStyleBackColor = True
        Me.chkAutoTrades.Visible = False
        '
        'radTrades
        '
        Me.radTrades.AutoSize = True
        Me.radTrades.Location = New System.Drawing.Point(15, 196)
        Me.radTrades.Name = "radTrades"
        Me.radTrades.Size = New System.Drawing.Size(91, 17)
        Me.radTrades.TabIndex = 4
        Me.radTrades.TabStop = True
        Me.radTrades.Text = "Trades report"
        Me.radTrades.UseVisualStyleBackColor = True
        '
        'tvTrades
        '
        Me.tvTrades.FullRowSelect = True
        Me.tvTrades.HideSelection = False
        Me.tvTrades.Location = New System.Drawing.Point(15, 219)
        Me.tvTrades.Name = "tvTrades"
        Me.tvTrades.ShowLines = False
        Me.tvTrades.ShowPlusMinus = False
        Me.tvTrades.ShowRootLines = False
        Me.tvTrades.Size = New System.Drawing.Size(288, 103)
        Me.tvTrades.TabIndex = 6
        '
        'tvSections
        '
        Me.tvSections.CheckBoxes = True
        Me.tvSections.Enabled = False
        Me.tvSections.Location = New System.Drawing.Point(15, 87)
        Me.tvSections.Name = "tvSections"
        Me.tvSections.ShowLines = False
        Me.tvSections.ShowPlusMinus = False
        Me.tvSections.ShowRootLines = False
        Me.tvSections.Size = New System.Drawing.Size(288, 97)
        Me.tvSections.TabIndex = 3
        '
        'radContentFullTrades
        '
        Me.radContentFullTrades.AutoSize = True
        Me.radContentFullTrades.Location = New System.Drawing.Point(153, 196)
        Me.radContentFullTrades.Name = "radContentFullTrades"
        Me.radContentFullTrades.Size = New System.Drawing.Size(137, 17)
        Me.radContentFullTrades.TabIndex = 5
        Me.radContentFullTrades.Text = "Trades report (specific)"
        Me.radContentFullTrades.UseVisualStyleBackColor = True
        Me.radContentFullTrades.Visible = False
        '
        'radContentSections
        '
        Me.radContentSections.AutoSize = True
        Me.radContentSections.Location = New System.Drawing.Point(15, 64)
        Me.radContentSections.Name = "radContentSections"
        Me.radContentSections.Size = New System.Drawing.Size(123, 17)
        Me.radContentSections.TabIndex = 2
        Me.radContentSections.Text = "Selection of sections"
        Me.radContentSections.UseVisualStyleBackColor = True
        '
        'radContentWhole
        '
        Me.radContentWhole.AutoSize = True
        Me.radContentWhole.Checked = True
        Me.radContentWhole.Location = New System.Drawing.Point(15, 42)
        Me.radContentWhole.Name = "radContentWhole"
        Me.radContentWhole.Size = New System.Drawing.Size(137, 17)
        Me.radContentWhole.TabIndex = 1
        Me.radContentWhole.TabStop = True
        Me.radContentWhole.Text = "Entire schedule of work"
        Me.radContentWhole.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(183, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Content of published document"
        '
        'tpLayout
        '
        Me.tpLayout.Controls.Add(Me.chkThumbTabs)
        Me.tpLayout.Controls.Add(Me.GroupBox2)
        Me.tpLayout.Controls.Add(Me.chkSectionPageBreak)
        Me.tpLayout.Controls.Add(Me.dtpIssueDate)
        Me.tpLayout.Controls.Add(Me.chkLayoutDisplayHFOnTOC)
        Me.tpLayout.Controls.Add(Me.chkLayoutDisplayHFOnTitlePage)
        Me.tpLayout.Controls.Add(Me.Label15)
        Me.tpLayout.Controls.Add(Me.GroupBox1)
        Me.tpLayout.Controls.Add(Me.txtLayoutPageNumberStart)
        Me.tpLayout.Controls.Add(Me.chkLayoutSpecifyIssueDate)
        Me.tpLayout.Controls.Add(Me.nudLayoutRight)
        Me.tpLayout.Controls.Add(Me.nudLayoutLeft)
        Me.tpLayout.Controls.Add(Me.nudLayoutBottom)
        Me.tpLayout.Controls.Add(Me.Label12)
        Me.tpLayout.Controls.Add(Me.nudLayoutTop)
        Me.tpLayout.Controls.Add(Me.Label11)
        Me.tpLayout.Controls.Add(Me.Label10)
        Me.tpLayout.Controls.Add(Me.Label9)
        Me.tpLayout.Controls.Add(Me.comboLayoutIssueDateFormat)
        Me.tpLayout.Controls.Add(Me.comboLayoutSymbol)
        Me.tpLayout.Controls.Add(Me.Label18)
        Me.tpLayout.Controls.Add(Me.Label14)
        Me.tpLayout.Controls.Add(Me.lblLayoutCurrencySymbol)
        Me.tpLayout.Controls.Add(Me.chkLayoutCrossRefRS)
        Me.tpLayout.Controls.Add(Me.chkLayoutDisplayTOC)
        Me.tpLayout.Controls.Add(Me.Panel1)
        Me.tpLayout.Controls.Add(Me.Label13)
        Me.tpLayout.Controls.Add(Me.Label16)
        Me.tpLayout.Controls.Add(Me.Label7)
        Me.tpLayout.Controls.Add(Me.Label6)
        Me.tpLayout.Controls.Add(Me.GroupBox3)
        Me.tpLayout.Controls.Add(Me.GroupBox10)
        Me.tpLayout.Controls.Add(Me.GroupBox12)
        Me.tpLayout.Controls.Add(Me.Label5)
        Me.tpLayout.Controls.Add(Me.pnlCashColumns)
        Me.tpLayout.Location = New System.Drawing.Point(4, 22)
        Me.tpLayout.Name = "tpLayout"
        Me.tpLayout.Padding = New System.Windows.Forms.Padding(3)
        Me.tpLayout.Size = New System.Drawing.Size(602, 396)
        Me.tpLayout.TabIndex = 1
        Me.tpLayout.Text = "Layout"
        Me.tpLayout.UseVisualStyleBackColor = True
        '
        'chkThumbTabs
        '
        Me.chkThumbTabs.AutoSize = True
        Me.chkThumbTabs.Location = New System.Drawing.Point(15, 215)
        Me.chkThumbTabs.Name = "chkThumbTabs"
        Me.chkThumbTabs.Size = New System.Drawing.Size(117, 17)
        Me.chkThumbTabs.TabIndex = 49
        Me.chkThumbTabs.Text = "Display thumb tabs"
        Me.chkThumbTabs.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.Black
        Me.GroupBox2.Location = New System.Drawing.Point(10, 318)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(276, 1)
        Me.GroupBox2.TabIndex = 48
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "GroupBox2"
        '
        'chkSectionPageBreak
        '
        Me.chkSectionPageBreak.AutoSize = True
        Me.chkSectionPageBreak.Location = New System.Drawing.Point(15, 190)
        Me.chkSectionPageBreak.Name = "chkSectionPageBreak"
        Me.chkSectionPageBreak.Size = New System.Drawing.Size(187, 17)
        Me.chkSectionPageBreak.TabIndex = 47
        Me.chkSectionPageBreak.Text = "Start each section on a new page"
        Me.chkSectionPageBreak.UseVisualStyleBackColor = True
        '
        'dtpIssueDate
        '
        Me.dtpIssueDate.Location = New System.Drawing.Point(431, 145)
        Me.dtpIssueDate.Name = "dtpIssueDate"
        Me.dtpIssueDate.Size = New System.Drawing.Size(129, 21)
        Me.dtpIssueDate.TabIndex = 45
        '
        'chkLayoutDisplayHFOnTOC
        '
        Me.chkLayoutDisplayHFOnTOC.AutoSize = True
        Me.chkLayoutDisplayHFOnTOC.Location = New System.Drawing.Point(149, 291)
        Me.chkLayoutDisplayHFOnTOC.Name = "chkLayoutDisplayHFOnTOC"
        Me.chkLayoutDisplayHFOnTOC.Size = New System.Drawing.Size(137, 17)
        Me.chkLayoutDisplayHFOnTOC.TabIndex = 7
        Me.chkLayoutDisplayHFOnTOC.Text = "Table of contents page"
        Me.chkLayoutDisplayHFOnTOC.UseVisualStyleBackColor = True
        '
        'chkLayoutDisplayHFOnTitlePage
        '
        Me.chkLayoutDisplayHFOnTitlePage.AutoSize = True
        Me.chkLayoutDisplayHFOnTitlePage.Location = New System.Drawing.Point(15, 291)
        Me.chkLayoutDisplayHFOnTitlePage.Name = "chkLayoutDisplayHFOnTitlePage"
        Me.chkLayoutDisplayHFOnTitlePage.Size = New System.Drawing.Size(73, 17)
        Me.chkLayoutDisplayHFOnTitlePage.TabIndex = 6
        Me.chkLayoutDisplayHFOnTitlePage.Text = "Title page"
        Me.chkLayoutDisplayHFOnTitlePage.UseVisualStyleBackColor = True
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(12, 270)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(151, 13)
        Me.Label15.TabIndex = 5
        Me.Label15.Text = "Display header and footer on:"
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Black
        Me.GroupBox1.Location = New System.Drawing.Point(10, 122)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(276, 1)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "GroupBox2"
        '
        'txtLayoutPageNumberStart
        '
        Me.txtLayoutPageNumberStart.Location = New System.Drawing.Point(161, 353)
        Me.txtLayoutPageNumberStart.MaxLength = 6
        Me.txtLayoutPageNumberStart.Name = "txtLayoutPageNumberStart"
        Me.txtLayoutPageNumberStart.Size = New System.Drawing.Size(52, 21)
        Me.txtLayoutPageNumberStart.TabIndex = 14
        Me.txtLayoutPageNumberStart.Text = "1"
        '
        'chkLayoutSpecifyIssueDate
        '
        Me.chkLayoutSpecifyIssueDate.AutoSize = True
        Me.chkLayoutSpecifyIssueDate.Checked = True
        Me.chkLayoutSpecifyIssueDate.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkLayoutSpecifyIssueDate.Location = New System.Drawing.Point(312, 148)
        Me.chkLayoutSpecifyIssueDate.Name = "chkLayoutSpecifyIssueDate"
        Me.chkLayoutSpecifyIssueDate.Size = New System.Drawing.Size(117, 17)
        Me.chkLayoutSpecifyIssueDate.TabIndex = 26
        Me.chkLayoutSpecifyIssueDate.Text = "Specify issue date:"
        Me.chkLayoutSpecifyIssueDate.UseVisualStyleBackColor = True
        '
        'nudLayoutRight
        '
        Me.nudLayoutRight.DecimalPlaces = 1
        Me.nudLayoutRight.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.nudLayoutRight.Location = New System.Drawing.Point(479, 69)
        Me.nudLayoutRight.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nudLayoutRight.Name = "nudLayoutRight"
        Me.nudLayoutRight.Size = New System.Drawing.Size(49, 21)
        Me.nudLayoutRight.TabIndex = 23
        Me.nudLayoutRight.Value = New Decimal(New Integer() {14, 0, 0, 65536})
        '
        'nudLayoutLeft
        '
        Me.nudLayoutLeft.DecimalPlaces = 1
        Me.nudLayoutLeft.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.nudLayoutLeft.Location = New System.Drawing.Point(346, 69)
        Me.nudLayoutLeft.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nudLayoutLeft.Name = "nudLayoutLeft"
        Me.nudLayoutLeft.Size = New System.Drawing.Size(49, 21)
        Me.nudLayoutLeft.TabIndex = 21
        Me.nudLayoutLeft.Value = New Decimal(New Integer() {24, 0, 0, 65536})
        '
        'nudLayoutBottom
        '
        Me.nudLayoutBottom.DecimalPlaces = 1
        Me.nudLayoutBottom.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.nudLayoutBottom.Location = New System.Drawing.Point(479, 42)
        Me.nudLayoutBottom.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nudLayoutBottom.Name = "nudLayoutBottom"
        Me.nudLayoutBottom.Size = New System.Drawing.Size(49, 21)
        Me.nudLayoutBottom.TabIndex = 19
        Me.nudLayoutBottom.Value = New Decimal(New Integer() {14, 0, 0, 65536})
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(430, 69)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(36, 13)
        Me.Label12.TabIndex = 22
        Me.Label12.Text = "Right:"
        '
        'nudLayoutTop
        '
        Me.nudLayoutTop.DecimalPlaces = 1
        Me.nudLayoutTop.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.nudLayoutTop.Location = New System.Drawing.Point(346, 40)
        Me.nudLayoutTop.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nudLayoutTop.Name = "nudLayoutTop"
        Me.nudLayoutTop.Size = New System.Drawing.Size(49, 21)
        Me.nudLayoutTop.TabIndex = 17
        Me.nudLayoutTop.Value = New Decimal(New Integer() {14, 0, 0, 65536})
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(309, 71)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(30, 13)
        Me.Label11.TabIndex = 20
        Me.Label11.Text = "Left:"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(430, 44)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(45, 13)
        Me.Label10.TabIndex = 18
        Me.Label10.Text = "Bottom:"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(309, 44)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(29, 13)
        Me.Label9.TabIndex = 16
        Me.Label9.Text = "Top:"
        '
        'comboLayoutIssueDateFormat
        '
        Me.comboLayoutIssueDateFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboLayoutIssueDateFormat.FormattingEnabled = True
        Me.comboLayoutIssueDateFormat.Location = New System.Drawing.Point(431, 173)
        Me.comboLayoutIssueDateFormat.Name = "comboLayoutIssueDateFormat"
        Me.comboLayoutIssueDateFormat.Size = New System.Drawing.Size(129, 21)
        Me.comboLayoutIssueDateFormat.TabIndex = 29
        '
        'comboLayoutSymbol
        '
        Me.comboLayoutSymbol.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboLayoutSymbol.FormattingEnabled = True
        Me.comboLayoutSymbol.Items.AddRange(New Object() {"£", "€", "$", " "})
        Me.comboLayoutSymbol.Location = New System.Drawing.Point(243, 213)
        Me.comboLayoutSymbol.Name = "comboLayoutSymbol"
        Me.comboLayoutSymbol.Size = New System.Drawing.Size(43, 21)
        Me.comboLayoutSymbol.TabIndex = 9
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(310, 176)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(87, 13)
        Me.Label18.TabIndex = 28
        Me.Label18.Text = "Format for date:"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(12, 356)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(143, 13)
        Me.Label14.TabIndex = 13
        Me.Label14.Text = "Continuous numbering from:"
        '
        'lblLayoutCurrencySymbol
        '
        Me.lblLayoutCurrencySymbol.AutoSize = True
        Me.lblLayoutCurrencySymbol.Location = New System.Drawing.Point(146, 216)
        Me.lblLayoutCurrencySymbol.Name = "lblLayoutCurrencySymbol"
        Me.lblLayoutCurrencySymbol.Size = New System.Drawing.Size(91, 13)
        Me.lblLayoutCurrencySymbol.TabIndex = 8
        Me.lblLayoutCurrencySymbol.Text = "Currency symbol:"
        '
        'chkLayoutCrossRefRS
        '
        Me.chkLayoutCrossRefRS.AutoSize = True
        Me.chkLayoutCrossRefRS.Location = New System.Drawing.Point(15, 242)
        Me.chkLayoutCrossRefRS.Name = "chkLayoutCrossRefRS"
        Me.chkLayoutCrossRefRS.Size = New System.Drawing.Size(263, 17)
        Me.chkLayoutCrossRefRS.TabIndex = 10
        Me.chkLayoutCrossRefRS.Text = "Display cross reference to reference specification"
        Me.chkLayoutCrossRefRS.UseVisualStyleBackColor = True
        '
        'chkLayoutDisplayTOC
        '
        Me.chkLayoutDisplayTOC.AutoSize = True
        Me.chkLayoutDisplayTOC.Location = New System.Drawing.Point(15, 165)
        Me.chkLayoutDisplayTOC.Name = "chkLayoutDisplayTOC"
        Me.chkLayoutDisplayTOC.Size = New System.Drawing.Size(172, 17)
        Me.chkLayoutDisplayTOC.TabIndex = 4
        Me.chkLayoutDisplayTOC.Text = "Display table of contents page"
        Me.chkLayoutDisplayTOC.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.radTitlePageNone)
        Me.Panel1.Controls.Add(Me.btnBrowseCustomTitlePage)
        Me.Panel1.Controls.Add(Me.txtCustomTitlePage)
        Me.Panel1.Controls.Add(Me.radTitlePageCustom)
        Me.Panel1.Controls.Add(Me.radTitlePageDefault)
        Me.Panel1.Location = New System.Drawing.Point(3, 37)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(288, 78)
        Me.Panel1.TabIndex = 1
        '
        'radTitlePageNone
        '
        Me.radTitlePageNone.AutoSize = True
        Me.radTitlePageNone.Location = New System.Drawing.Point(12, 51)
        Me.radTitlePageNone.Name = "radTitlePageNone"
        Me.radTitlePageNone.Size = New System.Drawing.Size(94, 17)
        Me.radTitlePageNone.TabIndex = 2
        Me.radTitlePageNone.TabStop = True
        Me.radTitlePageNone.Text = "Hide title page"
        Me.radTitlePageNone.UseVisualStyleBackColor = True
        '
        'btnBrowseCustomTitlePage
        '
        Me.btnBrowseCustomTitlePage.Enabled = False
        Me.btnBrowseCustomTitlePage.Location = New System.Drawing.Point(256, 28)
        Me.btnBrowseCustomTitlePage.Name = "btnBrowseCustomTitlePage"
        Me.btnBrowseCustomTitlePage.Size = New System.Drawing.Size(27, 20)
        Me.btnBrowseCustomTitlePage.TabIndex = 4
        Me.btnBrowseCustomTitlePage.Text = "..."
        Me.btnBrowseCustomTitlePage.UseVisualStyleBackColor = True
        '
        'txtCustomTitlePage
        '
        Me.txtCustomTitlePage.BackColor = System.Drawing.SystemColors.Window
        Me.txtCustomTitlePage.Enabled = False
        Me.txtCustomTitlePage.Location = New System.Drawing.Point(112, 28)
        Me.txtCustomTitlePage.Name = "txtCustomTitlePage"
        Me.txtCustomTitlePage.Size = New System.Drawing.Size(131, 21)
        Me.txtCustomTitlePage.TabIndex = 3
        '
        'radTitlePageCustom
        '
        Me.radTitlePageCustom.AutoSize = True
        Me.radTitlePageCustom.Location = New System.Drawing.Point(12, 28)
        Me.radTitlePageCustom.Name = "radTitlePageCustom"
        Me.radTitlePageCustom.Size = New System.Drawing.Size(MAX_LOGO_FOOTER_HEIGHT, 17)
        Me.radTitlePageCustom.TabIndex = 1
        Me.radTitlePageCustom.Text = "Show custom..."
        Me.radTitlePageCustom.UseVisualStyleBackColor = True
        '
        'radTitlePageDefault
        '
        Me.radTitlePageDefault.AutoSize = True
        Me.radTitlePageDefault.Checked = True
        Me.radTitlePageDefault.Location = New System.Drawing.Point(12, 5)
        Me.radTitlePageDefault.Name = "radTitlePageDefault"
        Me.radTitlePageDefault.Size = New System.Drawing.Size(136, 17)
        Me.radTitlePageDefault.TabIndex = 0
        Me.radTitlePageDefault.TabStop = True
        Me.radTitlePageDefault.Text = "Show default title page"
        Me.radTitlePageDefault.UseVisualStyleBackColor = True
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(12, 326)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(102, 13)
        Me.Label13.TabIndex = 12
        Me.Label13.Text = "Page numbering:"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.Location = New System.Drawing.Point(309, 121)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(70, 13)
        Me.Label16.TabIndex = 25
        Me.Label16.Text = "Issue date:"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(12, 138)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(99, 13)
        Me.Label7.TabIndex = 3
        Me.Label7.Text = "General options:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(12, 12)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(111, 13)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "Title page options:"
        '
        'GroupBox3
        '
        Me.GroupBox3.BackColor = System.Drawing.Color.Black
        Me.GroupBox3.Location = New System.Drawing.Point(297, 15)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(1, 362)
        Me.GroupBox3.TabIndex = 3
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "GroupBox3"
        '
        'GroupBox10
        '
        Me.GroupBox10.BackColor = System.Drawing.Color.Black
        Me.GroupBox10.Location = New System.Drawing.Point(309, 209)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Size = New System.Drawing.Size(278, 1)
        Me.GroupBox10.TabIndex = 30
        Me.GroupBox10.TabStop = False
        Me.GroupBox10.Text = "GroupBox2"
        '
        'GroupBox12
        '
        Me.GroupBox12.BackColor = System.Drawing.Color.Black
        Me.GroupBox12.Location = New System.Drawing.Point(309, 105)
        Me.GroupBox12.Name = "GroupBox12"
        Me.GroupBox12.Size = New System.Drawing.Size(278, 1)
        Me.GroupBox12.TabIndex = 24
        Me.GroupBox12.TabStop = False
        Me.GroupBox12.Text = "GroupBox2"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(309, 12)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(82, 13)
        Me.Label5.TabIndex = 15
        Me.Label5.Text = "Margins (cm)"
        '
        'pnlCashColumns
        '
        Me.pnlCashColumns.Controls.Add(Me.chkLayoutIncludeSectionSummary)
        Me.pnlCashColumns.Controls.Add(Me.Label32)
        Me.pnlCashColumns.Controls.Add(Me.nudNumberOfCashColumns)
        Me.pnlCashColumns.Controls.Add(Me.nudCashColumnWidth)
        Me.pnlCashColumns.Controls.Add(Me.txtCashColumn01)
        Me.pnlCashColumns.Controls.Add(Me.txtCashColumn03)
        Me.pnlCashColumns.Controls.Add(Me.txtCashColumn02)
        Me.pnlCashColumns.Controls.Add(Me.Label34)
        Me.pnlCashColumns.Controls.Add(Me.txtCashColumn04)
        Me.pnlCashColumns.Controls.Add(Me.llCashColumn04)
        Me.pnlCashColumns.Controls.Add(Me.Label33)
        Me.pnlCashColumns.Controls.Add(Me.llCashColumn02)
        Me.pnlCashColumns.Controls.Add(Me.lblCCTitles)
        Me.pnlCashColumns.Controls.Add(Me.llCashColumn03)
        Me.pnlCashColumns.Controls.Add(Me.llCashColumn01)
        Me.pnlCashColumns.Location = New System.Drawing.Point(309, 209)
        Me.pnlCashColumns.Name = "pnlCashColumns"
        Me.pnlCashColumns.Size = New System.Drawing.Size(278, 181)
        Me.pnlCashColumns.TabIndex = 46
        '
        'chkLayoutIncludeSectionSummary
        '
        Me.chkLayoutIncludeSectionSummary.AutoSize = True
        Me.chkLayoutIncludeSectionSummary.Location = New System.Drawing.Point(3, 150)
        Me.chkLayoutIncludeSectionSummary.Name = "chkLayoutIncludeSectionSummary"
        Me.chkLayoutIncludeSectionSummary.Size = New System.Drawing.Size(245, 17)
        Me.chkLayoutIncludeSectionSummary.TabIndex = 45
        Me.chkLayoutIncludeSectionSummary.Text = "Include collection page at end of each section"
        Me.chkLayoutIncludeSectionSummary.UseVisualStyleBackColor = True
        Me.chkLayoutIncludeSectionSummary.Visible = False
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label32.Location = New System.Drawing.Point(0, 14)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(87, 13)
        Me.Label32.TabIndex = 31
        Me.Label32.Text = "Cash columns:"
        '
        'nudNumberOfCashColumns
        '
        Me.nudNumberOfCashColumns.Location = New System.Drawing.Point(54, 40)
        Me.nudNumberOfCashColumns.Maximum = New Decimal(New Integer() {4, 0, 0, 0})
        Me.nudNumberOfCashColumns.Name = "nudNumberOfCashColumns"
        Me.nudNumberOfCashColumns.Size = New System.Drawing.Size(40, 21)
        Me.nudNumberOfCashColumns.TabIndex = 33
        Me.nudNumberOfCashColumns.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'nudCashColumnWidth
        '
        Me.nudCashColumnWidth.DecimalPlaces = 1
        Me.nudCashColumnWidth.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.nudCashColumnWidth.Location = New System.Drawing.Point(188, 40)
        Me.nudCashColumnWidth.Maximum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.nudCashColumnWidth.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudCashColumnWidth.Name = "nudCashColumnWidth"
        Me.nudCashColumnWidth.Size = New System.Drawing.Size(49, 21)
        Me.nudCashColumnWidth.TabIndex = 35
        Me.nudCashColumnWidth.Value = New Decimal(New Integer() {14, 0, 0, 65536})
        '
        'txtCashColumn01
        '
        Me.txtCashColumn01.Location = New System.Drawing.Point(20, 92)
        Me.txtCashColumn01.Name = "txtCashColumn01"
        Me.txtCashColumn01.Size = New System.Drawing.Size(86, 21)
        Me.txtCashColumn01.TabIndex = 38
        Me.txtCashColumn01.Text = "£"
        Me.txtCashColumn01.Visible = False
        '
        'txtCashColumn03
        '
        Me.txtCashColumn03.Location = New System.Drawing.Point(20, 119)
        Me.txtCashColumn03.Name = "txtCashColumn03"
        Me.txtCashColumn03.Size = New System.Drawing.Size(86, 21)
        Me.txtCashColumn03.TabIndex = 42
        Me.txtCashColumn03.Visible = False
        '
        'txtCashColumn02
        '
        Me.txtCashColumn02.Location = New System.Drawing.Point(151, 92)
        Me.txtCashColumn02.Name = "txtCashColumn02"
        Me.txtCashColumn02.Size = New System.Drawing.Size(86, 21)
        Me.txtCashColumn02.TabIndex = 40
        Me.txtCashColumn02.Visible = False
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Location = New System.Drawing.Point(119, 42)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(63, 13)
        Me.Label34.TabIndex = 34
        Me.Label34.Text = "Width (cm):"
        '
        'txtCashColumn04
        '
        Me.txtCashColumn04.Location = New System.Drawing.Point(151, 119)
        Me.txtCashColumn04.Name = "txtCashColumn04"
        Me.txtCashColumn04.Size = New System.Drawing.Size(86, 21)
        Me.txtCashColumn04.TabIndex = 44
        Me.txtCashColumn04.Visible = False
        '
        'llCashColumn04
        '
        Me.llCashColumn04.AutoSize = True
        Me.llCashColumn04.Location = New System.Drawing.Point(128, 122)
        Me.llCashColumn04.Name = "llCashColumn04"
        Me.llCashColumn04.Size = New System.Drawing.Size(17, 13)
        Me.llCashColumn04.TabIndex = 43
        Me.llCashColumn04.Text = "4:"
        Me.llCashColumn04.Visible = False
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Location = New System.Drawing.Point(0, 42)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(48, 13)
        Me.Label33.TabIndex = 32
        Me.Label33.Text = "Number:"
        '
        'llCashColumn02
        '
        Me.llCashColumn02.AutoSize = True
        Me.llCashColumn02.Location = New System.Drawing.Point(128, 97)
        Me.llCashColumn02.Name = "llCashColumn02"
        Me.llCashColumn02.Size = New System.Drawing.Size(17, 13)
        Me.llCashColumn02.TabIndex = 39
        Me.llCashColumn02.Text = "2:"
        Me.llCashColumn02.Visible = False
        '
        'lblCCTitles
        '
        Me.lblCCTitles.AutoSize = True
        Me.lblCCTitles.Location = New System.Drawing.Point(0, 72)
        Me.lblCCTitles.Name = "lblCCTitles"
        Me.lblCCTitles.Size = New System.Drawing.Size(97, 13)
        Me.lblCCTitles.TabIndex = 36
        Me.lblCCTitles.Text = "Cash column titles:"
        Me.lblCCTitles.Visible = False
        '
        'llCashColumn03
        '
        Me.llCashColumn03.AutoSize = True
        Me.llCashColumn03.Location = New System.Drawing.Point(1, 122)
        Me.llCashColumn03.Name = "llCashColumn03"
        Me.llCashColumn03.Size = New System.Drawing.Size(17, 13)
        Me.llCashColumn03.TabIndex = 41
        Me.llCashColumn03.Text = "3:"
        Me.llCashColumn03.Visible = False
        '
        'llCashColumn01
        '
        Me.llCashColumn01.AutoSize = True
        Me.llCashColumn01.Location = New System.Drawing.Point(0, 95)
        Me.llCashColumn01.Name = "llCashColumn01"
        Me.llCashColumn01.Size = New System.Drawing.Size(17, 13)
        Me.llCashColumn01.TabIndex = 37
        Me.llCashColumn01.Text = "1:"
        Me.llCashColumn01.Visible = False
        '
        'tpStyles
        '
        Me.tpStyles.Controls.Add(Me.GroupBox4)
        Me.tpStyles.Controls.Add(Me.Label47)
        Me.tpStyles.Controls.Add(Me.Label46)
        Me.tpStyles.Controls.Add(Me.lnkStylesDoc)
        Me.tpStyles.Controls.Add(Me.lnkStylesTOC)
        Me.tpStyles.Controls.Add(Me.lnkStylesTitle)
        Me.tpStyles.Controls.Add(Me.Label40)
        Me.tpStyles.Controls.Add(Me.wbPreview)
        Me.tpStyles.Controls.Add(Me.Label41)
        Me.tpStyles.Controls.Add(Me.Label39)
        Me.tpStyles.Controls.Add(Me.comboStylesFont)
        Me.tpStyles.Controls.Add(Me.comboStylesName)
        Me.tpStyles.Controls.Add(Me.GroupBox13)
        Me.tpStyles.Controls.Add(Me.btnStyleLoadStyleSheet)
        Me.tpStyles.Controls.Add(Me.btnStyleSaveStyleSheet)
        Me.tpStyles.Controls.Add(Me.GroupBox14)
        Me.tpStyles.Controls.Add(Me.Label36)
        Me.tpStyles.Controls.Add(Me.Label4)
        Me.tpStyles.Controls.Add(Me.Label45)
        Me.tpStyles.Controls.Add(Me.pnlWholeDoc)
        Me.tpStyles.Location = New System.Drawing.Point(4, 22)
        Me.tpStyles.Name = "tpStyles"
        Me.tpStyles.Padding = New System.Windows.Forms.Padding(3)
        Me.tpStyles.Size = New System.Drawing.Size(602, 396)
        Me.tpStyles.TabIndex = 2
        Me.tpStyles.Text = "Styles"
        Me.tpStyles.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.BackColor = System.Drawing.Color.Black
        Me.GroupBox4.Location = New System.Drawing.Point(391, 103)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(188, 1)
        Me.GroupBox4.TabIndex = 12
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "GroupBox2"
        '
        'Label47
        '
        Me.Label47.AutoSize = True
        Me.Label47.Location = New System.Drawing.Point(225, 32)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(11, 13)
        Me.Label47.TabIndex = 5
        Me.Label47.Text = "|"
        '
        'Label46
        '
        Me.Label46.AutoSize = True
        Me.Label46.Location = New System.Drawing.Point(119, 32)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(11, 13)
        Me.Label46.TabIndex = 3
        Me.Label46.Text = "|"
        '
        'lnkStylesDoc
        '
        Me.lnkStylesDoc.AutoSize = True
        Me.lnkStylesDoc.Location = New System.Drawing.Point(238, 32)
        Me.lnkStylesDoc.Name = "lnkStylesDoc"
        Me.lnkStylesDoc.Size = New System.Drawing.Size(79, 13)
        Me.lnkStylesDoc.TabIndex = 6
        Me.lnkStylesDoc.TabStop = True
        Me.lnkStylesDoc.Text = "Main document"
        '
        'lnkStylesTOC
        '
        Me.lnkStylesTOC.AutoSize = True
        Me.lnkStylesTOC.Location = New System.Drawing.Point(132, 32)
        Me.lnkStylesTOC.Name = "lnkStylesTOC"
        Me.lnkStylesTOC.Size = New System.Drawing.Size(91, 13)
        Me.lnkStylesTOC.TabIndex = 4
        Me.lnkStylesTOC.TabStop = True
        Me.lnkStylesTOC.Text = "Table of contents"
        '
        'lnkStylesTitle
        '
        Me.lnkStylesTitle.AutoSize = True
        Me.lnkStylesTitle.Location = New System.Drawing.Point(63, 32)
        Me.lnkStylesTitle.Name = "lnkStylesTitle"
        Me.lnkStylesTitle.Size = New System.Drawing.Size(54, 13)
        Me.lnkStylesTitle.TabIndex = 2
        Me.lnkStylesTitle.TabStop = True
        Me.lnkStylesTitle.Text = "Title page"
        '
        'Label40
        '
        Me.Label40.AutoSize = True
        Me.Label40.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label40.Location = New System.Drawing.Point(12, 32)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(49, 13)
        Me.Label40.TabIndex = 1
        Me.Label40.Text = "Jump to:"
        '
        'wbPreview
        '
        Me.wbPreview.AllowNavigation = False
        Me.wbPreview.AllowWebBrowserDrop = False
        Me.wbPreview.IsWebBrowserContextMenuEnabled = False
        Me.wbPreview.Location = New System.Drawing.Point(18, 56)
        Me.wbPreview.MinimumSize = New System.Drawing.Size(20, 20)
        Me.wbPreview.Name = "wbPreview"
        Me.wbPreview.Size = New System.Drawing.Size(348, 270)
        Me.wbPreview.TabIndex = 7
        Me.wbPreview.WebBrowserShortcutsEnabled = False
        '
        'Label41
        '
        Me.Label41.AutoSize = True
        Me.Label41.Location = New System.Drawing.Point(388, 32)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(129, 13)
        Me.Label41.TabIndex = 10
        Me.Label41.Text = "Select the style to modify"
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.Location = New System.Drawing.Point(389, 154)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(33, 13)
        Me.Label39.TabIndex = 14
        Me.Label39.Text = "Font:"
        '
        'comboStylesFont
        '
        Me.comboStylesFont.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboStylesFont.FormattingEnabled = True
        Me.comboStylesFont.Location = New System.Drawing.Point(455, 151)
        Me.comboStylesFont.Name = "comboStylesFont"
        Me.comboStylesFont.Size = New System.Drawing.Size(133, 21)
        Me.comboStylesFont.TabIndex = 15
        '
        'comboStylesName
        '
        Me.comboStylesName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboStylesName.FormattingEnabled = True
        Me.comboStylesName.Location = New System.Drawing.Point(392, 63)
        Me.comboStylesName.Name = "comboStylesName"
        Me.comboStylesName.Size = New System.Drawing.Size(196, 21)
        Me.comboStylesName.TabIndex = 11
        '
        'GroupBox13
        '
        Me.GroupBox13.BackColor = System.Drawing.Color.Black
        Me.GroupBox13.Location = New System.Drawing.Point(15, 345)
        Me.GroupBox13.Name = "GroupBox13"
        Me.GroupBox13.Size = New System.Drawing.Size(570, 1)
        Me.GroupBox13.TabIndex = 35
        Me.GroupBox13.TabStop = False
        Me.GroupBox13.Text = "GroupBox13"
        '
        'btnStyleLoadStyleSheet
        '
        Me.btnStyleLoadStyleSheet.Location = New System.Drawing.Point(437, 360)
        Me.btnStyleLoadStyleSheet.Name = "btnStyleLoadStyleSheet"
        Me.btnStyleLoadStyleSheet.Size = New System.Drawing.Size(151, 23)
        Me.btnStyleLoadStyleSheet.TabIndex = 25
        Me.btnStyleLoadStyleSheet.Text = "Load saved stylesheet..."
        Me.btnStyleLoadStyleSheet.UseVisualStyleBackColor = True
        '
        'btnStyleSaveStyleSheet
        '
        Me.btnStyleSaveStyleSheet.Location = New System.Drawing.Point(299, 360)
        Me.btnStyleSaveStyleSheet.Name = "btnStyleSaveStyleSheet"
        Me.btnStyleSaveStyleSheet.Size = New System.Drawing.Size(132, 23)
        Me.btnStyleSaveStyleSheet.TabIndex = 24
        Me.btnStyleSaveStyleSheet.Text = "Save stylesheet as..."
        Me.btnStyleSaveStyleSheet.UseVisualStyleBackColor = True
        '
        'GroupBox14
        '
        Me.GroupBox14.BackColor = System.Drawing.Color.Black
        Me.GroupBox14.Location = New System.Drawing.Point(380, 16)
        Me.GroupBox14.Name = "GroupBox14"
        Me.GroupBox14.Size = New System.Drawing.Size(1, 310)
        Me.GroupBox14.TabIndex = 8
        Me.GroupBox14.TabStop = False
        Me.GroupBox14.Text = "GroupBox14"
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label36.Location = New System.Drawing.Point(389, 120)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(115, 13)
        Me.Label36.TabIndex = 13
        Me.Label36.Text = "Formatting options"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(388, 12)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(71, 13)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "Style name"
        '
        'Label45
        '
        Me.Label45.AutoSize = True
        Me.Label45.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label45.Location = New System.Drawing.Point(12, 12)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(113, 13)
        Me.Label45.TabIndex = 0
        Me.Label45.Text = "Document preview"
        '
        'pnlWholeDoc
        '
        Me.pnlWholeDoc.Controls.Add(Me.cbStylesHideNRTrade)
        Me.pnlWholeDoc.Controls.Add(Me.Label38)
        Me.pnlWholeDoc.Controls.Add(Me.btnStyleFontColour)
        Me.pnlWholeDoc.Controls.Add(Me.comboStylesFontSize)
        Me.pnlWholeDoc.Controls.Add(Me.comboStylesFontStyle)
        Me.pnlWholeDoc.Controls.Add(Me.Label37)
        Me.pnlWholeDoc.Controls.Add(Me.Label42)
        Me.pnlWholeDoc.Controls.Add(Me.chkStyleFontUnderline)
        Me.pnlWholeDoc.Controls.Add(Me.chkStyleFontStrikeout)
        Me.pnlWholeDoc.Location = New System.Drawing.Point(380, 103)
        Me.pnlWholeDoc.Name = "pnlWholeDoc"
        Me.pnlWholeDoc.Size = New System.Drawing.Size(222, 223)
        Me.pnlWholeDoc.TabIndex = 37
        '
        'cbStylesHideNRTrade
        '
        Me.cbStylesHideNRTrade.AutoSize = True
        Me.cbStylesHideNRTrade.Location = New System.Drawing.Point(12, 186)
        Me.cbStylesHideNRTrade.Name = "cbStylesHideNRTrade"
        Me.cbStylesHideNRTrade.Size = New System.Drawing.Size(146, 17)
        Me.cbStylesHideNRTrade.TabIndex = 37
        Me.cbStylesHideNRTrade.Text = "Hide non-relevant trades"
        Me.cbStylesHideNRTrade.UseVisualStyleBackColor = True
        Me.cbStylesHideNRTrade.Visible = False
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Location = New System.Drawing.Point(9, 78)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(54, 13)
        Me.Label38.TabIndex = 16
        Me.Label38.Text = "Font size:"
        '
        'btnStyleFontColour
        '
        Me.btnStyleFontColour.BackColor = System.Drawing.Color.Black
        Me.btnStyleFontColour.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnStyleFontColour.Location = New System.Drawing.Point(75, 130)
        Me.btnStyleFontColour.Name = "btnStyleFontColour"
        Me.btnStyleFontColour.Size = New System.Drawing.Size(133, 21)
        Me.btnStyleFontColour.TabIndex = 36
        Me.btnStyleFontColour.UseVisualStyleBackColor = False
        '
        'comboStylesFontSize
        '
        Me.comboStylesFontSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboStylesFontSize.FormattingEnabled = True
        Me.comboStylesFontSize.Items.AddRange(New Object() {"6", "7", "8", "9", "10", "11", "12", "13", "14", "15", "16", "17", "18", "19", "20", "21", "22", "23", "24", "25"})
        Me.comboStylesFontSize.Location = New System.Drawing.Point(75, 75)
        Me.comboStylesFontSize.Name = "comboStylesFontSize"
        Me.comboStylesFontSize.Size = New System.Drawing.Size(133, 21)
        Me.comboStylesFontSize.TabIndex = 17
        '
        'comboStylesFontStyle
        '
        Me.comboStylesFontStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboStylesFontStyle.FormattingEnabled = True
        Me.comboStylesFontStyle.Items.AddRange(New Object() {"Regular", "Bold", "Italic", "Bold Italic"})
        Me.comboStylesFontStyle.Location = New System.Drawing.Point(75, 102)
        Me.comboStylesFontStyle.Name = "comboStylesFontStyle"
        Me.comboStylesFontStyle.Size = New System.Drawing.Size(133, 21)
        Me.comboStylesFontStyle.TabIndex = 19
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.Location = New System.Drawing.Point(9, 106)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(59, 13)
        Me.Label37.TabIndex = 18
        Me.Label37.Text = "Font style:"
        '
        'Label42
        '
        Me.Label42.AutoSize = True
        Me.Label42.Location = New System.Drawing.Point(9, 134)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(65, 13)
        Me.Label42.TabIndex = 20
        Me.Label42.Text = "Font colour:"
        '
        'chkStyleFontUnderline
        '
        Me.chkStyleFontUnderline.AutoSize = True
        Me.chkStyleFontUnderline.Location = New System.Drawing.Point(12, 162)
        Me.chkStyleFontUnderline.Name = "chkStyleFontUnderline"
        Me.chkStyleFontUnderline.Size = New System.Drawing.Size(94, 17)
        Me.chkStyleFontUnderline.TabIndex = 22
        Me.chkStyleFontUnderline.Text = "Underline text"
        Me.chkStyleFontUnderline.UseVisualStyleBackColor = True
        '
        'chkStyleFontStrikeout
        '
        Me.chkStyleFontStrikeout.AutoSize = True
        Me.chkStyleFontStrikeout.Location = New System.Drawing.Point(116, 162)
        Me.chkStyleFontStrikeout.Name = "chkStyleFontStrikeout"
        Me.chkStyleFontStrikeout.Size = New System.Drawing.Size(92, 17)
        Me.chkStyleFontStrikeout.TabIndex = 23
        Me.chkStyleFontStrikeout.Text = "Strikeout text"
        Me.chkStyleFontStrikeout.UseVisualStyleBackColor = True
        '
        'tpHeaderFooters
        '
        Me.tpHeaderFooters.Controls.Add(Me.btnHFLoadStyleSheet)
        Me.tpHeaderFooters.Controls.Add(Me.btnHFSaveStyleSheet)
        Me.tpHeaderFooters.Controls.Add(Me.GroupBox6)
        Me.tpHeaderFooters.Controls.Add(Me.Label27)
        Me.tpHeaderFooters.Controls.Add(Me.Label28)
        Me.tpHeaderFooters.Controls.Add(Me.Label29)
        Me.tpHeaderFooters.Controls.Add(Me.comboHFFontSize)
        Me.tpHeaderFooters.Controls.Add(Me.comboHFFont)
        Me.tpHeaderFooters.Controls.Add(Me.comboHFName)
        Me.tpHeaderFooters.Controls.Add(Me.Label30)
        Me.tpHeaderFooters.Controls.Add(Me.Label31)
        Me.tpHeaderFooters.Controls.Add(Me.GroupBox8)
        Me.tpHeaderFooters.Controls.Add(Me.Label24)
        Me.tpHeaderFooters.Controls.Add(Me.Label21)
        Me.tpHeaderFooters.Controls.Add(Me.Label23)
        Me.tpHeaderFooters.Controls.Add(Me.Label20)
        Me.tpHeaderFooters.Controls.Add(Me.Label22)
        Me.tpHeaderFooters.Controls.Add(Me.pnlHFAll)
        Me.tpHeaderFooters.Controls.Add(Me.Label25)
        Me.tpHeaderFooters.Controls.Add(Me.Label8)
        Me.tpHeaderFooters.Controls.Add(Me.btnHFPageTotal)
        Me.tpHeaderFooters.Controls.Add(Me.btnHFPageXOfY)
        Me.tpHeaderFooters.Controls.Add(Me.btnHFPageNo)
        Me.tpHeaderFooters.Controls.Add(Me.btnHFLogo)
        Me.tpHeaderFooters.Controls.Add(Me.btnHFDate)
        Me.tpHeaderFooters.Controls.Add(Me.btnHFDocumentTitle)
        Me.tpHeaderFooters.Controls.Add(Me.rtbFooterRight)
        Me.tpHeaderFooters.Controls.Add(Me.rtbFooterCentre)
        Me.tpHeaderFooters.Controls.Add(Me.rtbHeaderRight)
        Me.tpHeaderFooters.Controls.Add(Me.rtbFooterLeft)
        Me.tpHeaderFooters.Controls.Add(Me.rtbHeaderCentre)
        Me.tpHeaderFooters.Controls.Add(Me.rtbHeaderLeft)
        Me.tpHeaderFooters.Controls.Add(Me.GroupBox5)
        Me.tpHeaderFooters.Controls.Add(Me.Label19)
        Me.tpHeaderFooters.Location = New System.Drawing.Point(4, 22)
        Me.tpHeaderFooters.Name = "tpHeaderFooters"
        Me.tpHeaderFooters.Size = New System.Drawing.Size(602, 396)
        Me.tpHeaderFooters.TabIndex = 3
        Me.tpHeaderFooters.Text = "Header/Footer"
        Me.tpHeaderFooters.UseVisualStyleBackColor = True
        '
        'btnHFLoadStyleSheet
        '
        Me.btnHFLoadStyleSheet.Location = New System.Drawing.Point(437, 360)
        Me.btnHFLoadStyleSheet.Name = "btnHFLoadStyleSheet"
        Me.btnHFLoadStyleSheet.Size = New System.Drawing.Size(151, 23)
        Me.btnHFLoadStyleSheet.TabIndex = 36
        Me.btnHFLoadStyleSheet.Text = "Load saved stylesheet..."
        Me.btnHFLoadStyleSheet.UseVisualStyleBackColor = True
        '
        'btnHFSaveStyleSheet
        '
        Me.btnHFSaveStyleSheet.Location = New System.Drawing.Point(299, 360)
        Me.btnHFSaveStyleSheet.Name = "btnHFSaveStyleSheet"
        Me.btnHFSaveStyleSheet.Size = New System.Drawing.Size(132, 23)
        Me.btnHFSaveStyleSheet.TabIndex = 35
        Me.btnHFSaveStyleSheet.Text = "Save stylesheet as..."
        Me.btnHFSaveStyleSheet.UseVisualStyleBackColor = True
        '
        'GroupBox6
        '
        Me.GroupBox6.BackColor = System.Drawing.Color.Black
        Me.GroupBox6.Location = New System.Drawing.Point(391, 103)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(192, 1)
        Me.GroupBox6.TabIndex = 23
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "GroupBox2"
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(389, 182)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(54, 13)
        Me.Label27.TabIndex = 27
        Me.Label27.Text = "Font size:"
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(388, 32)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(136, 13)
        Me.Label28.TabIndex = 21
        Me.Label28.Text = "Select the region to modify"
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(389, 154)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(33, 13)
        Me.Label29.TabIndex = 25
        Me.Label29.Text = "Font:"
        '
        'comboHFFontSize
        '
        Me.comboHFFontSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboHFFontSize.FormattingEnabled = True
        Me.comboHFFontSize.Items.AddRange(New Object() {"6", "7", "8", "9", "10", "11", "12", "13", "14", "15", "16", "17", "18", "19", "20", "21", "22", "23", "24", "25"})
        Me.comboHFFontSize.Location = New System.Drawing.Point(455, 179)
        Me.comboHFFontSize.Name = "comboHFFontSize"
        Me.comboHFFontSize.Size = New System.Drawing.Size(133, 21)
        Me.comboHFFontSize.TabIndex = 28
        '
        'comboHFFont
        '
        Me.comboHFFont.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboHFFont.FormattingEnabled = True
        Me.comboHFFont.Location = New System.Drawing.Point(455, 151)
        Me.comboHFFont.Name = "comboHFFont"
        Me.comboHFFont.Size = New System.Drawing.Size(133, 21)
        Me.comboHFFont.TabIndex = 26
        '
        'comboHFName
        '
        Me.comboHFName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboHFName.FormattingEnabled = True
        Me.comboHFName.Location = New System.Drawing.Point(392, 63)
        Me.comboHFName.Name = "comboHFName"
        Me.comboHFName.Size = New System.Drawing.Size(196, 21)
        Me.comboHFName.TabIndex = 22
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label30.Location = New System.Drawing.Point(389, 120)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(115, 13)
        Me.Label30.TabIndex = 24
        Me.Label30.Text = "Formatting options"
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label31.Location = New System.Drawing.Point(388, 12)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(129, 13)
        Me.Label31.TabIndex = 20
        Me.Label31.Text = "Header/ Footer name"
        '
        'GroupBox8
        '
        Me.GroupBox8.BackColor = System.Drawing.Color.Black
        Me.GroupBox8.Location = New System.Drawing.Point(15, 340)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(570, 1)
        Me.GroupBox8.TabIndex = 16
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "GroupBox8"
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(303, 312)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(66, 13)
        Me.Label24.TabIndex = 19
        Me.Label24.Text = "Bottom right"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(321, 134)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(50, 13)
        Me.Label21.TabIndex = 7
        Me.Label21.Text = "Top right"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(158, 312)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(74, 13)
        Me.Label23.TabIndex = 18
        Me.Label23.Text = "Bottom middle"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(163, 134)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(58, 13)
        Me.Label20.TabIndex = 6
        Me.Label20.Text = "Top middle"
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(15, 312)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(60, 13)
        Me.Label22.TabIndex = 17
        Me.Label22.Text = "Bottom left"
        '
        'pnlHFAll
        '
        Me.pnlHFAll.Controls.Add(Me.chkHFDisplayLine)
        Me.pnlHFAll.Controls.Add(Me.Label26)
        Me.pnlHFAll.Controls.Add(Me.btnHFFontColour)
        Me.pnlHFAll.Controls.Add(Me.comboHFFontStyle)
        Me.pnlHFAll.Controls.Add(Me.Label17)
        Me.pnlHFAll.Controls.Add(Me.chkHFFontUnderline)
        Me.pnlHFAll.Controls.Add(Me.chkHFFontStrikeout)
        Me.pnlHFAll.Location = New System.Drawing.Point(382, 103)
        Me.pnlHFAll.Name = "pnlHFAll"
        Me.pnlHFAll.Size = New System.Drawing.Size(220, 231)
        Me.pnlHFAll.TabIndex = 38
        '
        'chkHFDisplayLine
        '
        Me.chkHFDisplayLine.AutoSize = True
        Me.chkHFDisplayLine.Location = New System.Drawing.Point(10, 186)
        Me.chkHFDisplayLine.Name = "chkHFDisplayLine"
        Me.chkHFDisplayLine.Size = New System.Drawing.Size(129, 17)
        Me.chkHFDisplayLine.TabIndex = 38
        Me.chkHFDisplayLine.Text = "Display separator line"
        Me.chkHFDisplayLine.UseVisualStyleBackColor = True
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(7, 107)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(59, 13)
        Me.Label26.TabIndex = 29
        Me.Label26.Text = "Font style:"
        '
        'btnHFFontColour
        '
        Me.btnHFFontColour.BackColor = System.Drawing.Color.Black
        Me.btnHFFontColour.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnHFFontColour.Location = New System.Drawing.Point(73, 131)
        Me.btnHFFontColour.Name = "btnHFFontColour"
        Me.btnHFFontColour.Size = New System.Drawing.Size(133, 21)
        Me.btnHFFontColour.TabIndex = 37
        Me.btnHFFontColour.UseVisualStyleBackColor = False
        '
        'comboHFFontStyle
        '
        Me.comboHFFontStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboHFFontStyle.FormattingEnabled = True
        Me.comboHFFontStyle.Items.AddRange(New Object() {"Regular", "Bold", "Italic", "Bold Italic"})
        Me.comboHFFontStyle.Location = New System.Drawing.Point(73, 103)
        Me.comboHFFontStyle.Name = "comboHFFontStyle"
        Me.comboHFFontStyle.Size = New System.Drawing.Size(133, 21)
        Me.comboHFFontStyle.TabIndex = 30
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(7, 135)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(65, 13)
        Me.Label17.TabIndex = 31
        Me.Label17.Text = "Font colour:"
        '
        'chkHFFontUnderline
        '
        Me.chkHFFontUnderline.AutoSize = True
        Me.chkHFFontUnderline.Location = New System.Drawing.Point(10, 163)
        Me.chkHFFontUnderline.Name = "chkHFFontUnderline"
        Me.chkHFFontUnderline.Size = New System.Drawing.Size(94, 17)
        Me.chkHFFontUnderline.TabIndex = 33
        Me.chkHFFontUnderline.Text = "Underline text"
        Me.chkHFFontUnderline.UseVisualStyleBackColor = True
        '
        'chkHFFontStrikeout
        '
        Me.chkHFFontStrikeout.AutoSize = True
        Me.chkHFFontStrikeout.Location = New System.Drawing.Point(114, 163)
        Me.chkHFFontStrikeout.Name = "chkHFFontStrikeout"
        Me.chkHFFontStrikeout.Size = New System.Drawing.Size(92, 17)
        Me.chkHFFontStrikeout.TabIndex = 34
        Me.chkHFFontStrikeout.Text = "Strikeout text"
        Me.chkHFFontStrikeout.UseVisualStyleBackColor = True
        '
        'Label25
        '
        Me.Label25.Location = New System.Drawing.Point(12, 32)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(355, 46)
        Me.Label25.TabIndex = 1
        Me.Label25.Text = "Type into a text box below or position your mouse in a text box and click the butt" & _
            "on to insert a special field."
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(15, 134)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(44, 13)
        Me.Label8.TabIndex = 5
        Me.Label8.Text = "Top left"
        '
        'btnHFPageTotal
        '
        Me.btnHFPageTotal.Location = New System.Drawing.Point(257, 209)
        Me.btnHFPageTotal.Name = "btnHFPageTotal"
        Me.btnHFPageTotal.Size = New System.Drawing.Size(113, 23)
        Me.btnHFPageTotal.TabIndex = 13
        Me.btnHFPageTotal.Text = "Page total"
        Me.btnHFPageTotal.UseVisualStyleBackColor = True
        '
        'btnHFPageXOfY
        '
        Me.btnHFPageXOfY.Location = New System.Drawing.Point(137, 209)
        Me.btnHFPageXOfY.Name = "btnHFPageXOfY"
        Me.btnHFPageXOfY.Size = New System.Drawing.Size(113, 23)
        Me.btnHFPageXOfY.TabIndex = 12
        Me.btnHFPageXOfY.Text = "Page x of y"
        Me.btnHFPageXOfY.UseVisualStyleBackColor = True
        '
        'btnHFPageNo
        '
        Me.btnHFPageNo.Location = New System.Drawing.Point(18, 209)
        Me.btnHFPageNo.Name = "btnHFPageNo"
        Me.btnHFPageNo.Size = New System.Drawing.Size(113, 23)
        Me.btnHFPageNo.TabIndex = 11
        Me.btnHFPageNo.Text = "Page number"
        Me.btnHFPageNo.UseVisualStyleBackColor = True
        '
        'btnHFLogo
        '
        Me.btnHFLogo.Location = New System.Drawing.Point(257, 180)
        Me.btnHFLogo.Name = "btnHFLogo"
        Me.btnHFLogo.Size = New System.Drawing.Size(113, 23)
        Me.btnHFLogo.TabIndex = 10
        Me.btnHFLogo.Text = "Logo"
        Me.btnHFLogo.UseVisualStyleBackColor = True
        '
        'btnHFDate
        '
        Me.btnHFDate.Location = New System.Drawing.Point(137, 179)
        Me.btnHFDate.Name = "btnHFDate"
        Me.btnHFDate.Size = New System.Drawing.Size(113, 23)
        Me.btnHFDate.TabIndex = 9
        Me.btnHFDate.Text = "Date"
        Me.btnHFDate.UseVisualStyleBackColor = True
        '
        'btnHFDocumentTitle
        '
        Me.btnHFDocumentTitle.Location = New System.Drawing.Point(18, 179)
        Me.btnHFDocumentTitle.Name = "btnHFDocumentTitle"
        Me.btnHFDocumentTitle.Size = New System.Drawing.Size(113, 23)
        Me.btnHFDocumentTitle.TabIndex = 8
        Me.btnHFDocumentTitle.Text = "Document title"
        Me.btnHFDocumentTitle.UseVisualStyleBackColor = True
        '
        'rtbFooterRight
        '
        Me.rtbFooterRight.Location = New System.Drawing.Point(253, 264)
        Me.rtbFooterRight.Name = "rtbFooterRight"
        Me.rtbFooterRight.Size = New System.Drawing.Size(113, 45)
        Me.rtbFooterRight.TabIndex = 16
        Me.rtbFooterRight.Text = ""
        '
        'rtbFooterCentre
        '
        Me.rtbFooterCentre.Location = New System.Drawing.Point(134, 264)
        Me.rtbFooterCentre.Name = "rtbFooterCentre"
        Me.rtbFooterCentre.Size = New System.Drawing.Size(113, 45)
        Me.rtbFooterCentre.TabIndex = 15
        Me.rtbFooterCentre.Text = ""
        '
        'rtbHeaderRight
        '
        Me.rtbHeaderRight.Location = New System.Drawing.Point(253, 86)
        Me.rtbHeaderRight.Name = "rtbHeaderRight"
        Me.rtbHeaderRight.Size = New System.Drawing.Size(113, 45)
        Me.rtbHeaderRight.TabIndex = 4
        Me.rtbHeaderRight.Text = ""
        '
        'rtbFooterLeft
        '
        Me.rtbFooterLeft.Location = New System.Drawing.Point(15, 264)
        Me.rtbFooterLeft.Name = "rtbFooterLeft"
        Me.rtbFooterLeft.Size = New System.Drawing.Size(113, 45)
        Me.rtbFooterLeft.TabIndex = 14
        Me.rtbFooterLeft.Text = ""
        '
        'rtbHeaderCentre
        '
        Me.rtbHeaderCentre.Location = New System.Drawing.Point(134, 86)
        Me.rtbHeaderCentre.Name = "rtbHeaderCentre"
        Me.rtbHeaderCentre.Size = New System.Drawing.Size(113, 45)
        Me.rtbHeaderCentre.TabIndex = 3
        Me.rtbHeaderCentre.Text = ""
        '
        'rtbHeaderLeft
        '
        Me.rtbHeaderLeft.Location = New System.Drawing.Point(15, 86)
        Me.rtbHeaderLeft.Name = "rtbHeaderLeft"
        Me.rtbHeaderLeft.Size = New System.Drawing.Size(113, 45)
        Me.rtbHeaderLeft.TabIndex = 2
        Me.rtbHeaderLeft.Text = ""
        '
        'GroupBox5
        '
        Me.GroupBox5.BackColor = System.Drawing.Color.Black
        Me.GroupBox5.Location = New System.Drawing.Point(380, 16)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(1, 310)
        Me.GroupBox5.TabIndex = 8
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "GroupBox5"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.Location = New System.Drawing.Point(12, 12)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(141, 13)
        Me.Label19.TabIndex = 0
        Me.Label19.Text = "Header/ Footer content"
        '
        'btnPrint
        '
        Me.btnPrint.Location = New System.Drawing.Point(21, 446)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(75, 23)
        Me.btnPrint.TabIndex = 1
        Me.btnPrint.Text = "Print"
        Me.btnPrint.UseVisualStyleBackColor = True
        '
        'btnPrintPreview
        '
        Me.btnPrintPreview.Location = New System.Drawing.Point(108, 446)
        Me.btnPrintPreview.Name = "btnPrintPreview"
        Me.btnPrintPreview.Size = New System.Drawing.Size(85, 23)
        Me.btnPrintPreview.TabIndex = 2
        Me.btnPrintPreview.Text = "Preview"
        Me.btnPrintPreview.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(389, 446)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 3
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnApply
        '
        Me.btnApply.Location = New System.Drawing.Point(470, 446)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(75, 23)
        Me.btnApply.TabIndex = 4
        Me.btnApply.Text = "Apply"
        Me.btnApply.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(552, 446)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'frmPrintOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(655, 487)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnPrintPreview)
        Me.Controls.Add(Me.btnPrint)
        Me.Controls.Add(Me.TabControl1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPrintOptions"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "QUAVOVEX Scheduler - Schedule of Works - Print Options"
        Me.TabControl1.ResumeLayout(False)
        Me.tpContent.ResumeLayout(False)
        Me.tpContent.PerformLayout()
        Me.tpLayout.ResumeLayout(False)
        Me.tpLayout.PerformLayout()
        CType(Me.nudLayoutRight, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudLayoutLeft, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudLayoutBottom, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudLayoutTop, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.pnlCashColumns.ResumeLayout(False)
        Me.pnlCashColumns.PerformLayout()
        CType(Me.nudNumberOfCashColumns, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudCashColumnWidth, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpStyles.ResumeLayout(False)
        Me.tpStyles.PerformLayout()
        Me.pnlWholeDoc.ResumeLayout(False)
        Me.pnlWholeDoc.PerformLayout()
        Me.tpHeaderFooters.ResumeLayout(False)
        Me.tpHeaderFooters.PerformLayout()
        Me.pnlHFAll.ResumeLayout(False)
        Me.pnlHFAll.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
