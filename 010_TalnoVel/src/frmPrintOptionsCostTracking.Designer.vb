<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPrintOptionsCostTracking
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
    Me.Label4 = New System.Windows.Forms.Label()
    Me.btnPrint = New System.Windows.Forms.Button()
    Me.btnCancel = New System.Windows.Forms.Button()
    Me.GroupBox1 = New System.Windows.Forms.GroupBox()
    Me.btnPreview = New System.Windows.Forms.Button()
    Me.chkLayoutDisplayHFOnTOC = New System.Windows.Forms.CheckBox()
    Me.chkLayoutDisplayHFOnTitlePage = New System.Windows.Forms.CheckBox()
    Me.Label15 = New System.Windows.Forms.Label()
    Me.GroupBox2 = New System.Windows.Forms.GroupBox()
    Me.GroupBox3 = New System.Windows.Forms.GroupBox()
    Me.Label34 = New System.Windows.Forms.Label()
    Me.llCashColumn04 = New System.Windows.Forms.Label()
    Me.llCashColumn02 = New System.Windows.Forms.Label()
    Me.llCashColumn03 = New System.Windows.Forms.Label()
    Me.llCashColumn01 = New System.Windows.Forms.Label()
    Me.Label35 = New System.Windows.Forms.Label()
    Me.Label33 = New System.Windows.Forms.Label()
    Me.txtCashColumn04 = New System.Windows.Forms.TextBox()
    Me.txtCashColumn02 = New System.Windows.Forms.TextBox()
    Me.txtCashColumn03 = New System.Windows.Forms.TextBox()
    Me.txtCashColumn01 = New System.Windows.Forms.TextBox()
    Me.txtLayoutPageNumberStart = New System.Windows.Forms.TextBox()
    Me.chkLayoutSpecifyIssueDate = New System.Windows.Forms.CheckBox()
    Me.btnLayoutSpecifyIssueDate = New System.Windows.Forms.Button()
    Me.nudLayoutRight = New System.Windows.Forms.NumericUpDown()
    Me.nudLayoutLeft = New System.Windows.Forms.NumericUpDown()
    Me.nudLayoutBottom = New System.Windows.Forms.NumericUpDown()
    Me.Label12 = New System.Windows.Forms.Label()
    Me.nudCashColumnWidth = New System.Windows.Forms.NumericUpDown()
    Me.nudNumberOfCashColumns = New System.Windows.Forms.NumericUpDown()
    Me.nudLayoutTop = New System.Windows.Forms.NumericUpDown()
    Me.Label11 = New System.Windows.Forms.Label()
    Me.Label10 = New System.Windows.Forms.Label()
    Me.Label9 = New System.Windows.Forms.Label()
    Me.comboLayoutIssueDateFormat = New System.Windows.Forms.ComboBox()
    Me.comboLayoutSymbol = New System.Windows.Forms.ComboBox()
    Me.Label18 = New System.Windows.Forms.Label()
    Me.Label14 = New System.Windows.Forms.Label()
    Me.lblLayoutCurrencySymbol = New System.Windows.Forms.Label()
    Me.chkLayoutCrossRefRS = New System.Windows.Forms.CheckBox()
    Me.chkLayoutDisplayTOC = New System.Windows.Forms.CheckBox()
    Me.Panel1 = New System.Windows.Forms.Panel()
    Me.radTitlePageNone = New System.Windows.Forms.RadioButton()
    Me.btnBrowseCustomTitlePage = New System.Windows.Forms.Button()
    Me.txtCustomTitlePage = New System.Windows.Forms.TextBox()
    Me.radTitlePageCustom = New System.Windows.Forms.RadioButton()
    Me.radTitlePageDefault = New System.Windows.Forms.RadioButton()
    Me.Label13 = New System.Windows.Forms.Label()
    Me.Label32 = New System.Windows.Forms.Label()
    Me.Label16 = New System.Windows.Forms.Label()
    Me.Label7 = New System.Windows.Forms.Label()
    Me.Label6 = New System.Windows.Forms.Label()
    Me.GroupBox4 = New System.Windows.Forms.GroupBox()
    Me.GroupBox10 = New System.Windows.Forms.GroupBox()
    Me.GroupBox12 = New System.Windows.Forms.GroupBox()
    Me.Label5 = New System.Windows.Forms.Label()
    Me.Panel2 = New System.Windows.Forms.Panel()
    Me.rbOrLandscape = New System.Windows.Forms.RadioButton()
    Me.rbOrPortrait = New System.Windows.Forms.RadioButton()
    Me.Label2 = New System.Windows.Forms.Label()
    Me.pnlPageSize = New System.Windows.Forms.Panel()
    Me.rbSizeA3 = New System.Windows.Forms.RadioButton()
    Me.rbSizeA4 = New System.Windows.Forms.RadioButton()
    Me.Label3 = New System.Windows.Forms.Label()
    Me.Label27 = New System.Windows.Forms.Label()
    Me.Label29 = New System.Windows.Forms.Label()
    Me.comboFontSize = New System.Windows.Forms.ComboBox()
    Me.comboFont = New System.Windows.Forms.ComboBox()
    Me.Label30 = New System.Windows.Forms.Label()
    Me.wbPreview = New System.Windows.Forms.WebBrowser()
    Me.GroupBox14 = New System.Windows.Forms.GroupBox()
    Me.GroupBox5 = New System.Windows.Forms.GroupBox()
    Me.GroupBox6 = New System.Windows.Forms.GroupBox()
    Me.lblPPds = New System.Windows.Forms.Label()
    Me.comboProgPeriods = New System.Windows.Forms.ComboBox()
    Me.gbPPSplit = New System.Windows.Forms.GroupBox()
    Me.btnHelp = New System.Windows.Forms.Button()
    Me.lblNoPageSize = New System.Windows.Forms.Label()
    Me.llblHelpLink = New System.Windows.Forms.LinkLabel()
    Me.picBHelpIcon1 = New System.Windows.Forms.PictureBox()
    CType(Me.nudLayoutRight, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.nudLayoutLeft, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.nudLayoutBottom, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.nudCashColumnWidth, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.nudNumberOfCashColumns, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.nudLayoutTop, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.Panel1.SuspendLayout()
    Me.Panel2.SuspendLayout()
    Me.pnlPageSize.SuspendLayout()
    CType(Me.picBHelpIcon1, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'Label4
    '
    Me.Label4.AutoSize = True
    Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label4.Location = New System.Drawing.Point(18, 18)
    Me.Label4.Name = "Label4"
    Me.Label4.Size = New System.Drawing.Size(116, 13)
    Me.Label4.TabIndex = 0
    Me.Label4.Text = "Document preview:"
    '
    'btnPrint
    '
    Me.btnPrint.DialogResult = System.Windows.Forms.DialogResult.OK
    Me.btnPrint.Location = New System.Drawing.Point(18, 407)
    Me.btnPrint.Name = "btnPrint"
    Me.btnPrint.Size = New System.Drawing.Size(75, 23)
    Me.btnPrint.TabIndex = 11
    Me.btnPrint.Text = "Print"
    Me.btnPrint.UseVisualStyleBackColor = True
    '
    'btnCancel
    '
    Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.btnCancel.Location = New System.Drawing.Point(536, 407)
    Me.btnCancel.Name = "btnCancel"
    Me.btnCancel.Size = New System.Drawing.Size(75, 23)
    Me.btnCancel.TabIndex = 13
    Me.btnCancel.Text = "Close"
    Me.btnCancel.UseVisualStyleBackColor = True
    '
    'GroupBox1
    '
    Me.GroupBox1.BackColor = System.Drawing.Color.Black
    Me.GroupBox1.Location = New System.Drawing.Point(18, 395)
    Me.GroupBox1.Name = "GroupBox1"
    Me.GroupBox1.Size = New System.Drawing.Size(595, 1)
    Me.GroupBox1.TabIndex = 4
    Me.GroupBox1.TabStop = False
    Me.GroupBox1.Text = "GroupBox2"
    '
    'btnPreview
    '
    Me.btnPreview.DialogResult = System.Windows.Forms.DialogResult.OK
    Me.btnPreview.Location = New System.Drawing.Point(101, 407)
    Me.btnPreview.Name = "btnPreview"
    Me.btnPreview.Size = New System.Drawing.Size(75, 23)
    Me.btnPreview.TabIndex = 12
    Me.btnPreview.Text = "Preview"
    Me.btnPreview.UseVisualStyleBackColor = True
    '
    'chkLayoutDisplayHFOnTOC
    '
    Me.chkLayoutDisplayHFOnTOC.AutoSize = True
    Me.chkLayoutDisplayHFOnTOC.Location = New System.Drawing.Point(112, 210)
    Me.chkLayoutDisplayHFOnTOC.Name = "chkLayoutDisplayHFOnTOC"
    Me.chkLayoutDisplayHFOnTOC.Size = New System.Drawing.Size(136, 17)
    Me.chkLayoutDisplayHFOnTOC.TabIndex = 7
    Me.chkLayoutDisplayHFOnTOC.Text = "Table of contents page"
    Me.chkLayoutDisplayHFOnTOC.UseVisualStyleBackColor = True
    '
    'chkLayoutDisplayHFOnTitlePage
    '
    Me.chkLayoutDisplayHFOnTitlePage.AutoSize = True
    Me.chkLayoutDisplayHFOnTitlePage.Location = New System.Drawing.Point(15, 210)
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
    Me.Label15.Location = New System.Drawing.Point(12, 189)
    Me.Label15.Name = "Label15"
    Me.Label15.Size = New System.Drawing.Size(151, 13)
    Me.Label15.TabIndex = 5
    Me.Label15.Text = "Display header and footer on:"
    '
    'GroupBox2
    '
    Me.GroupBox2.BackColor = System.Drawing.Color.Black
    Me.GroupBox2.Location = New System.Drawing.Point(10, 294)
    Me.GroupBox2.Name = "GroupBox2"
    Me.GroupBox2.Size = New System.Drawing.Size(276, 1)
    Me.GroupBox2.TabIndex = 11
    Me.GroupBox2.TabStop = False
    Me.GroupBox2.Text = "GroupBox2"
    '
    'GroupBox3
    '
    Me.GroupBox3.BackColor = System.Drawing.Color.Black
    Me.GroupBox3.Location = New System.Drawing.Point(10, 122)
    Me.GroupBox3.Name = "GroupBox3"
    Me.GroupBox3.Size = New System.Drawing.Size(276, 1)
    Me.GroupBox3.TabIndex = 2
    Me.GroupBox3.TabStop = False
    Me.GroupBox3.Text = "GroupBox2"
    '
    'Label34
    '
    Me.Label34.AutoSize = True
    Me.Label34.Location = New System.Drawing.Point(428, 270)
    Me.Label34.Name = "Label34"
    Me.Label34.Size = New System.Drawing.Size(61, 13)
    Me.Label34.TabIndex = 34
    Me.Label34.Text = "Width (cm):"
    '
    'llCashColumn04
    '
    Me.llCashColumn04.AutoSize = True
    Me.llCashColumn04.Location = New System.Drawing.Point(437, 350)
    Me.llCashColumn04.Name = "llCashColumn04"
    Me.llCashColumn04.Size = New System.Drawing.Size(16, 13)
    Me.llCashColumn04.TabIndex = 43
    Me.llCashColumn04.Text = "4:"
    '
    'llCashColumn02
    '
    Me.llCashColumn02.AutoSize = True
    Me.llCashColumn02.Location = New System.Drawing.Point(437, 325)
    Me.llCashColumn02.Name = "llCashColumn02"
    Me.llCashColumn02.Size = New System.Drawing.Size(16, 13)
    Me.llCashColumn02.TabIndex = 39
    Me.llCashColumn02.Text = "2:"
    '
    'llCashColumn03
    '
    Me.llCashColumn03.AutoSize = True
    Me.llCashColumn03.Location = New System.Drawing.Point(310, 350)
    Me.llCashColumn03.Name = "llCashColumn03"
    Me.llCashColumn03.Size = New System.Drawing.Size(16, 13)
    Me.llCashColumn03.TabIndex = 41
    Me.llCashColumn03.Text = "3:"
    '
    'llCashColumn01
    '
    Me.llCashColumn01.AutoSize = True
    Me.llCashColumn01.Location = New System.Drawing.Point(309, 323)
    Me.llCashColumn01.Name = "llCashColumn01"
    Me.llCashColumn01.Size = New System.Drawing.Size(16, 13)
    Me.llCashColumn01.TabIndex = 37
    Me.llCashColumn01.Text = "1:"
    '
    'Label35
    '
    Me.Label35.AutoSize = True
    Me.Label35.Location = New System.Drawing.Point(309, 300)
    Me.Label35.Name = "Label35"
    Me.Label35.Size = New System.Drawing.Size(95, 13)
    Me.Label35.TabIndex = 36
    Me.Label35.Text = "Cash column titles:"
    '
    'Label33
    '
    Me.Label33.AutoSize = True
    Me.Label33.Location = New System.Drawing.Point(309, 270)
    Me.Label33.Name = "Label33"
    Me.Label33.Size = New System.Drawing.Size(47, 13)
    Me.Label33.TabIndex = 32
    Me.Label33.Text = "Number:"
    '
    'txtCashColumn04
    '
    Me.txtCashColumn04.Location = New System.Drawing.Point(460, 347)
    Me.txtCashColumn04.Name = "txtCashColumn04"
    Me.txtCashColumn04.Size = New System.Drawing.Size(86, 20)
    Me.txtCashColumn04.TabIndex = 44
    '
    'txtCashColumn02
    '
    Me.txtCashColumn02.Location = New System.Drawing.Point(460, 320)
    Me.txtCashColumn02.Name = "txtCashColumn02"
    Me.txtCashColumn02.Size = New System.Drawing.Size(86, 20)
    Me.txtCashColumn02.TabIndex = 40
    '
    'txtCashColumn03
    '
    Me.txtCashColumn03.Location = New System.Drawing.Point(329, 347)
    Me.txtCashColumn03.Name = "txtCashColumn03"
    Me.txtCashColumn03.Size = New System.Drawing.Size(86, 20)
    Me.txtCashColumn03.TabIndex = 42
    '
    'txtCashColumn01
    '
    Me.txtCashColumn01.Location = New System.Drawing.Point(329, 320)
    Me.txtCashColumn01.Name = "txtCashColumn01"
    Me.txtCashColumn01.Size = New System.Drawing.Size(86, 20)
    Me.txtCashColumn01.TabIndex = 38
    Me.txtCashColumn01.Text = "£"
    '
    'txtLayoutPageNumberStart
    '
    Me.txtLayoutPageNumberStart.Location = New System.Drawing.Point(161, 337)
    Me.txtLayoutPageNumberStart.Name = "txtLayoutPageNumberStart"
    Me.txtLayoutPageNumberStart.Size = New System.Drawing.Size(52, 20)
    Me.txtLayoutPageNumberStart.TabIndex = 14
    Me.txtLayoutPageNumberStart.Text = "1"
    '
    'chkLayoutSpecifyIssueDate
    '
    Me.chkLayoutSpecifyIssueDate.AutoSize = True
    Me.chkLayoutSpecifyIssueDate.Checked = True
    Me.chkLayoutSpecifyIssueDate.CheckState = System.Windows.Forms.CheckState.Checked
    Me.chkLayoutSpecifyIssueDate.Location = New System.Drawing.Point(312, 165)
    Me.chkLayoutSpecifyIssueDate.Name = "chkLayoutSpecifyIssueDate"
    Me.chkLayoutSpecifyIssueDate.Size = New System.Drawing.Size(112, 17)
    Me.chkLayoutSpecifyIssueDate.TabIndex = 26
    Me.chkLayoutSpecifyIssueDate.Text = "Specify issue date"
    Me.chkLayoutSpecifyIssueDate.UseVisualStyleBackColor = True
    '
    'btnLayoutSpecifyIssueDate
    '
    Me.btnLayoutSpecifyIssueDate.Enabled = False
    Me.btnLayoutSpecifyIssueDate.Location = New System.Drawing.Point(431, 162)
    Me.btnLayoutSpecifyIssueDate.Name = "btnLayoutSpecifyIssueDate"
    Me.btnLayoutSpecifyIssueDate.Size = New System.Drawing.Size(27, 20)
    Me.btnLayoutSpecifyIssueDate.TabIndex = 27
    Me.btnLayoutSpecifyIssueDate.Text = "..."
    Me.btnLayoutSpecifyIssueDate.UseVisualStyleBackColor = True
    '
    'nudLayoutRight
    '
    Me.nudLayoutRight.DecimalPlaces = 1
    Me.nudLayoutRight.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
    Me.nudLayoutRight.Location = New System.Drawing.Point(479, 69)
    Me.nudLayoutRight.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
    Me.nudLayoutRight.Name = "nudLayoutRight"
    Me.nudLayoutRight.Size = New System.Drawing.Size(49, 20)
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
    Me.nudLayoutLeft.Size = New System.Drawing.Size(49, 20)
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
    Me.nudLayoutBottom.Size = New System.Drawing.Size(49, 20)
    Me.nudLayoutBottom.TabIndex = 19
    Me.nudLayoutBottom.Value = New Decimal(New Integer() {14, 0, 0, 65536})
    '
    'Label12
    '
    Me.Label12.AutoSize = True
    Me.Label12.Location = New System.Drawing.Point(430, 69)
    Me.Label12.Name = "Label12"
    Me.Label12.Size = New System.Drawing.Size(35, 13)
    Me.Label12.TabIndex = 22
    Me.Label12.Text = "Right:"
    '
    'nudCashColumnWidth
    '
    Me.nudCashColumnWidth.DecimalPlaces = 1
    Me.nudCashColumnWidth.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
    Me.nudCashColumnWidth.Location = New System.Drawing.Point(497, 268)
    Me.nudCashColumnWidth.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
    Me.nudCashColumnWidth.Name = "nudCashColumnWidth"
    Me.nudCashColumnWidth.Size = New System.Drawing.Size(49, 20)
    Me.nudCashColumnWidth.TabIndex = 35
    Me.nudCashColumnWidth.Value = New Decimal(New Integer() {14, 0, 0, 65536})
    '
    'nudNumberOfCashColumns
    '
    Me.nudNumberOfCashColumns.Location = New System.Drawing.Point(363, 268)
    Me.nudNumberOfCashColumns.Maximum = New Decimal(New Integer() {4, 0, 0, 0})
    Me.nudNumberOfCashColumns.Name = "nudNumberOfCashColumns"
    Me.nudNumberOfCashColumns.Size = New System.Drawing.Size(40, 20)
    Me.nudNumberOfCashColumns.TabIndex = 33
    Me.nudNumberOfCashColumns.Value = New Decimal(New Integer() {1, 0, 0, 0})
    '
    'nudLayoutTop
    '
    Me.nudLayoutTop.DecimalPlaces = 1
    Me.nudLayoutTop.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
    Me.nudLayoutTop.Location = New System.Drawing.Point(346, 40)
    Me.nudLayoutTop.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
    Me.nudLayoutTop.Name = "nudLayoutTop"
    Me.nudLayoutTop.Size = New System.Drawing.Size(49, 20)
    Me.nudLayoutTop.TabIndex = 17
    Me.nudLayoutTop.Value = New Decimal(New Integer() {14, 0, 0, 65536})
    '
    'Label11
    '
    Me.Label11.AutoSize = True
    Me.Label11.Location = New System.Drawing.Point(309, 71)
    Me.Label11.Name = "Label11"
    Me.Label11.Size = New System.Drawing.Size(28, 13)
    Me.Label11.TabIndex = 20
    Me.Label11.Text = "Left:"
    '
    'Label10
    '
    Me.Label10.AutoSize = True
    Me.Label10.Location = New System.Drawing.Point(430, 44)
    Me.Label10.Name = "Label10"
    Me.Label10.Size = New System.Drawing.Size(43, 13)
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
    Me.comboLayoutIssueDateFormat.Items.AddRange(New Object() {"06 July 2008"})
    Me.comboLayoutIssueDateFormat.Location = New System.Drawing.Point(403, 190)
    Me.comboLayoutIssueDateFormat.Name = "comboLayoutIssueDateFormat"
    Me.comboLayoutIssueDateFormat.Size = New System.Drawing.Size(112, 21)
    Me.comboLayoutIssueDateFormat.TabIndex = 29
    '
    'comboLayoutSymbol
    '
    Me.comboLayoutSymbol.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.comboLayoutSymbol.FormattingEnabled = True
    Me.comboLayoutSymbol.Items.AddRange(New Object() {"£", "€", "$", " "})
    Me.comboLayoutSymbol.Location = New System.Drawing.Point(109, 237)
    Me.comboLayoutSymbol.Name = "comboLayoutSymbol"
    Me.comboLayoutSymbol.Size = New System.Drawing.Size(43, 21)
    Me.comboLayoutSymbol.TabIndex = 9
    '
    'Label18
    '
    Me.Label18.AutoSize = True
    Me.Label18.Location = New System.Drawing.Point(310, 193)
    Me.Label18.Name = "Label18"
    Me.Label18.Size = New System.Drawing.Size(81, 13)
    Me.Label18.TabIndex = 28
    Me.Label18.Text = "Format for date:"
    '
    'Label14
    '
    Me.Label14.AutoSize = True
    Me.Label14.Location = New System.Drawing.Point(12, 340)
    Me.Label14.Name = "Label14"
    Me.Label14.Size = New System.Drawing.Size(138, 13)
    Me.Label14.TabIndex = 13
    Me.Label14.Text = "Continuous numbering from:"
    '
    'lblLayoutCurrencySymbol
    '
    Me.lblLayoutCurrencySymbol.AutoSize = True
    Me.lblLayoutCurrencySymbol.Location = New System.Drawing.Point(12, 240)
    Me.lblLayoutCurrencySymbol.Name = "lblLayoutCurrencySymbol"
    Me.lblLayoutCurrencySymbol.Size = New System.Drawing.Size(87, 13)
    Me.lblLayoutCurrencySymbol.TabIndex = 8
    Me.lblLayoutCurrencySymbol.Text = "Currency symbol:"
    '
    'chkLayoutCrossRefRS
    '
    Me.chkLayoutCrossRefRS.AutoSize = True
    Me.chkLayoutCrossRefRS.Location = New System.Drawing.Point(15, 262)
    Me.chkLayoutCrossRefRS.Name = "chkLayoutCrossRefRS"
    Me.chkLayoutCrossRefRS.Size = New System.Drawing.Size(258, 17)
    Me.chkLayoutCrossRefRS.TabIndex = 10
    Me.chkLayoutCrossRefRS.Text = "Display cross reference to reference specification"
    Me.chkLayoutCrossRefRS.UseVisualStyleBackColor = True
    '
    'chkLayoutDisplayTOC
    '
    Me.chkLayoutDisplayTOC.AutoSize = True
    Me.chkLayoutDisplayTOC.Location = New System.Drawing.Point(15, 165)
    Me.chkLayoutDisplayTOC.Name = "chkLayoutDisplayTOC"
    Me.chkLayoutDisplayTOC.Size = New System.Drawing.Size(169, 17)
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
    Me.radTitlePageNone.Size = New System.Drawing.Size(93, 17)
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
    Me.txtCustomTitlePage.ReadOnly = True
    Me.txtCustomTitlePage.Size = New System.Drawing.Size(131, 20)
    Me.txtCustomTitlePage.TabIndex = 3
    '
    'radTitlePageCustom
    '
    Me.radTitlePageCustom.AutoSize = True
    Me.radTitlePageCustom.Location = New System.Drawing.Point(12, 28)
    Me.radTitlePageCustom.Name = "radTitlePageCustom"
    Me.radTitlePageCustom.Size = New System.Drawing.Size(98, 17)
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
    Me.radTitlePageDefault.Size = New System.Drawing.Size(133, 17)
    Me.radTitlePageDefault.TabIndex = 0
    Me.radTitlePageDefault.TabStop = True
    Me.radTitlePageDefault.Text = "Show default title page"
    Me.radTitlePageDefault.UseVisualStyleBackColor = True
    '
    'Label13
    '
    Me.Label13.AutoSize = True
    Me.Label13.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label13.Location = New System.Drawing.Point(12, 310)
    Me.Label13.Name = "Label13"
    Me.Label13.Size = New System.Drawing.Size(102, 13)
    Me.Label13.TabIndex = 12
    Me.Label13.Text = "Page numbering:"
    '
    'Label32
    '
    Me.Label32.AutoSize = True
    Me.Label32.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label32.Location = New System.Drawing.Point(309, 242)
    Me.Label32.Name = "Label32"
    Me.Label32.Size = New System.Drawing.Size(87, 13)
    Me.Label32.TabIndex = 31
    Me.Label32.Text = "Cash columns:"
    '
    'Label16
    '
    Me.Label16.AutoSize = True
    Me.Label16.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label16.Location = New System.Drawing.Point(309, 138)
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
    'GroupBox4
    '
    Me.GroupBox4.BackColor = System.Drawing.Color.Black
    Me.GroupBox4.Location = New System.Drawing.Point(297, 15)
    Me.GroupBox4.Name = "GroupBox4"
    Me.GroupBox4.Size = New System.Drawing.Size(1, 362)
    Me.GroupBox4.TabIndex = 3
    Me.GroupBox4.TabStop = False
    Me.GroupBox4.Text = "GroupBox3"
    '
    'GroupBox10
    '
    Me.GroupBox10.BackColor = System.Drawing.Color.Black
    Me.GroupBox10.Location = New System.Drawing.Point(312, 226)
    Me.GroupBox10.Name = "GroupBox10"
    Me.GroupBox10.Size = New System.Drawing.Size(278, 1)
    Me.GroupBox10.TabIndex = 30
    Me.GroupBox10.TabStop = False
    Me.GroupBox10.Text = "GroupBox2"
    '
    'GroupBox12
    '
    Me.GroupBox12.BackColor = System.Drawing.Color.Black
    Me.GroupBox12.Location = New System.Drawing.Point(309, 122)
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
    'Panel2
    '
    Me.Panel2.Controls.Add(Me.rbOrLandscape)
    Me.Panel2.Controls.Add(Me.rbOrPortrait)
    Me.Panel2.Location = New System.Drawing.Point(395, 119)
    Me.Panel2.Name = "Panel2"
    Me.Panel2.Size = New System.Drawing.Size(141, 54)
    Me.Panel2.TabIndex = 3
    '
    'rbOrLandscape
    '
    Me.rbOrLandscape.AutoSize = True
    Me.rbOrLandscape.Location = New System.Drawing.Point(12, 28)
    Me.rbOrLandscape.Name = "rbOrLandscape"
    Me.rbOrLandscape.Size = New System.Drawing.Size(76, 17)
    Me.rbOrLandscape.TabIndex = 1
    Me.rbOrLandscape.Text = "Landscape"
    Me.rbOrLandscape.UseVisualStyleBackColor = True
    '
    'rbOrPortrait
    '
    Me.rbOrPortrait.AutoSize = True
    Me.rbOrPortrait.Checked = True
    Me.rbOrPortrait.Location = New System.Drawing.Point(12, 5)
    Me.rbOrPortrait.Name = "rbOrPortrait"
    Me.rbOrPortrait.Size = New System.Drawing.Size(61, 17)
    Me.rbOrPortrait.TabIndex = 0
    Me.rbOrPortrait.TabStop = True
    Me.rbOrPortrait.Text = "Portrait"
    Me.rbOrPortrait.UseVisualStyleBackColor = True
    '
    'Label2
    '
    Me.Label2.AutoSize = True
    Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label2.Location = New System.Drawing.Point(406, 99)
    Me.Label2.Name = "Label2"
    Me.Label2.Size = New System.Drawing.Size(101, 13)
    Me.Label2.TabIndex = 2
    Me.Label2.Text = "Page orientation"
    '
    'pnlPageSize
    '
    Me.pnlPageSize.Controls.Add(Me.rbSizeA3)
    Me.pnlPageSize.Controls.Add(Me.rbSizeA4)
    Me.pnlPageSize.Location = New System.Drawing.Point(395, 212)
    Me.pnlPageSize.Name = "pnlPageSize"
    Me.pnlPageSize.Size = New System.Drawing.Size(141, 54)
    Me.pnlPageSize.TabIndex = 5
    '
    'rbSizeA3
    '
    Me.rbSizeA3.AutoSize = True
    Me.rbSizeA3.Location = New System.Drawing.Point(12, 28)
    Me.rbSizeA3.Name = "rbSizeA3"
    Me.rbSizeA3.Size = New System.Drawing.Size(126, 17)
    Me.rbSizeA3.TabIndex = 1
    Me.rbSizeA3.Text = "A3 - 29.7 cm x 42 cm"
    Me.rbSizeA3.UseVisualStyleBackColor = True
    '
    'rbSizeA4
    '
    Me.rbSizeA4.AutoSize = True
    Me.rbSizeA4.Checked = True
    Me.rbSizeA4.Location = New System.Drawing.Point(12, 5)
    Me.rbSizeA4.Name = "rbSizeA4"
    Me.rbSizeA4.Size = New System.Drawing.Size(126, 17)
    Me.rbSizeA4.TabIndex = 0
    Me.rbSizeA4.TabStop = True
    Me.rbSizeA4.Text = "A4 - 21 cm x 29.7 cm"
    Me.rbSizeA4.UseVisualStyleBackColor = True
    '
    'Label3
    '
    Me.Label3.AutoSize = True
    Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label3.Location = New System.Drawing.Point(406, 193)
    Me.Label3.Name = "Label3"
    Me.Label3.Size = New System.Drawing.Size(60, 13)
    Me.Label3.TabIndex = 4
    Me.Label3.Text = "Page size"
    '
    'Label27
    '
    Me.Label27.AutoSize = True
    Me.Label27.Location = New System.Drawing.Point(406, 352)
    Me.Label27.Name = "Label27"
    Me.Label27.Size = New System.Drawing.Size(54, 13)
    Me.Label27.TabIndex = 9
    Me.Label27.Text = "Font size:"
    '
    'Label29
    '
    Me.Label29.AutoSize = True
    Me.Label29.Location = New System.Drawing.Point(406, 324)
    Me.Label29.Name = "Label29"
    Me.Label29.Size = New System.Drawing.Size(33, 13)
    Me.Label29.TabIndex = 7
    Me.Label29.Text = "Font:"
    '
    'comboFontSize
    '
    Me.comboFontSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.comboFontSize.FormattingEnabled = True
    Me.comboFontSize.Items.AddRange(New Object() {"8 pt", "9 pt", "10 pt", "11 pt", "12 pt"})
    Me.comboFontSize.Location = New System.Drawing.Point(472, 349)
    Me.comboFontSize.Name = "comboFontSize"
    Me.comboFontSize.Size = New System.Drawing.Size(139, 21)
    Me.comboFontSize.TabIndex = 10
    '
    'comboFont
    '
    Me.comboFont.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.comboFont.FormattingEnabled = True
    Me.comboFont.Items.AddRange(New Object() {"Arial", "Tahoma", "Times", "Verdana"})
    Me.comboFont.Location = New System.Drawing.Point(472, 321)
    Me.comboFont.Name = "comboFont"
    Me.comboFont.Size = New System.Drawing.Size(139, 21)
    Me.comboFont.TabIndex = 8
    '
    'Label30
    '
    Me.Label30.AutoSize = True
    Me.Label30.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label30.Location = New System.Drawing.Point(406, 290)
    Me.Label30.Name = "Label30"
    Me.Label30.Size = New System.Drawing.Size(115, 13)
    Me.Label30.TabIndex = 6
    Me.Label30.Text = "Formatting options"
    '
    'wbPreview
    '
    Me.wbPreview.AllowNavigation = False
    Me.wbPreview.AllowWebBrowserDrop = False
    Me.wbPreview.IsWebBrowserContextMenuEnabled = False
    Me.wbPreview.Location = New System.Drawing.Point(21, 43)
    Me.wbPreview.MinimumSize = New System.Drawing.Size(20, 20)
    Me.wbPreview.Name = "wbPreview"
    Me.wbPreview.Size = New System.Drawing.Size(349, 326)
    Me.wbPreview.TabIndex = 1
    Me.wbPreview.WebBrowserShortcutsEnabled = False
    '
    'GroupBox14
    '
    Me.GroupBox14.BackColor = System.Drawing.Color.Black
    Me.GroupBox14.Location = New System.Drawing.Point(388, 18)
    Me.GroupBox14.Name = "GroupBox14"
    Me.GroupBox14.Size = New System.Drawing.Size(1, 350)
    Me.GroupBox14.TabIndex = 35
    Me.GroupBox14.TabStop = False
    Me.GroupBox14.Text = "GroupBox14"
    '
    'GroupBox5
    '
    Me.GroupBox5.BackColor = System.Drawing.Color.Black
    Me.GroupBox5.Location = New System.Drawing.Point(409, 179)
    Me.GroupBox5.Name = "GroupBox5"
    Me.GroupBox5.Size = New System.Drawing.Size(198, 1)
    Me.GroupBox5.TabIndex = 36
    Me.GroupBox5.TabStop = False
    Me.GroupBox5.Text = "GroupBox2"
    '
    'GroupBox6
    '
    Me.GroupBox6.BackColor = System.Drawing.Color.Black
    Me.GroupBox6.Location = New System.Drawing.Point(409, 277)
    Me.GroupBox6.Name = "GroupBox6"
    Me.GroupBox6.Size = New System.Drawing.Size(198, 1)
    Me.GroupBox6.TabIndex = 36
    Me.GroupBox6.TabStop = False
    Me.GroupBox6.Text = "GroupBox2"
    '
    'lblPPds
    '
    Me.lblPPds.AutoSize = True
    Me.lblPPds.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblPPds.Location = New System.Drawing.Point(404, 18)
    Me.lblPPds.Name = "lblPPds"
    Me.lblPPds.Size = New System.Drawing.Size(102, 13)
    Me.lblPPds.TabIndex = 37
    Me.lblPPds.Text = "Progress periods"
    '
    'comboProgPeriods
    '
    Me.comboProgPeriods.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.comboProgPeriods.FormattingEnabled = True
    Me.comboProgPeriods.Location = New System.Drawing.Point(407, 43)
    Me.comboProgPeriods.Name = "comboProgPeriods"
    Me.comboProgPeriods.Size = New System.Drawing.Size(202, 21)
    Me.comboProgPeriods.TabIndex = 38
    '
    'gbPPSplit
    '
    Me.gbPPSplit.BackColor = System.Drawing.Color.Black
    Me.gbPPSplit.Location = New System.Drawing.Point(409, 82)
    Me.gbPPSplit.Name = "gbPPSplit"
    Me.gbPPSplit.Size = New System.Drawing.Size(198, 1)
    Me.gbPPSplit.TabIndex = 40
    Me.gbPPSplit.TabStop = False
    Me.gbPPSplit.Text = "GroupBox2"
    '
    'btnHelp
    '
    Me.btnHelp.DialogResult = System.Windows.Forms.DialogResult.OK
    Me.btnHelp.Location = New System.Drawing.Point(182, 407)
    Me.btnHelp.Name = "btnHelp"
    Me.btnHelp.Size = New System.Drawing.Size(75, 23)
    Me.btnHelp.TabIndex = 11
    Me.btnHelp.Text = "Help"
    Me.btnHelp.UseVisualStyleBackColor = True
    '
    'lblNoPageSize
    '
    Me.lblNoPageSize.Location = New System.Drawing.Point(406, 212)
    Me.lblNoPageSize.Name = "lblNoPageSize"
    Me.lblNoPageSize.Size = New System.Drawing.Size(185, 33)
    Me.lblNoPageSize.TabIndex = 2
    Me.lblNoPageSize.Text = "Page sizing is currently not available on this computer."
    Me.lblNoPageSize.Visible = False
    '
    'llblHelpLink
    '
    Me.llblHelpLink.ActiveLinkColor = System.Drawing.Color.Blue
    Me.llblHelpLink.AutoSize = True
    Me.llblHelpLink.DisabledLinkColor = System.Drawing.Color.Blue
    Me.llblHelpLink.Location = New System.Drawing.Point(429, 250)
    Me.llblHelpLink.Name = "llblHelpLink"
    Me.llblHelpLink.Size = New System.Drawing.Size(192, 13)
    Me.llblHelpLink.TabIndex = 42
    Me.llblHelpLink.TabStop = True
    Me.llblHelpLink.Text = "More about setting page size problems"
    Me.llblHelpLink.VisitedLinkColor = System.Drawing.Color.Blue
    '
    'picBHelpIcon1
    '
    Me.picBHelpIcon1.Image = My.Resources.Resources.help_icon
    Me.picBHelpIcon1.Location = New System.Drawing.Point(409, 249)
    Me.picBHelpIcon1.Name = "picBHelpIcon1"
    Me.picBHelpIcon1.Size = New System.Drawing.Size(16, 16)
    Me.picBHelpIcon1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
    Me.picBHelpIcon1.TabIndex = 41
    Me.picBHelpIcon1.TabStop = False
    '
    'frmPrintOptionsCostTracking
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.CancelButton = Me.btnCancel
    Me.ClientSize = New System.Drawing.Size(634, 448)
    Me.Controls.Add(Me.llblHelpLink)
    Me.Controls.Add(Me.picBHelpIcon1)
    Me.Controls.Add(Me.lblNoPageSize)
    Me.Controls.Add(Me.gbPPSplit)
    Me.Controls.Add(Me.comboProgPeriods)
    Me.Controls.Add(Me.lblPPds)
    Me.Controls.Add(Me.GroupBox6)
    Me.Controls.Add(Me.GroupBox5)
    Me.Controls.Add(Me.GroupBox14)
    Me.Controls.Add(Me.wbPreview)
    Me.Controls.Add(Me.Label27)
    Me.Controls.Add(Me.Label29)
    Me.Controls.Add(Me.comboFontSize)
    Me.Controls.Add(Me.comboFont)
    Me.Controls.Add(Me.Label30)
    Me.Controls.Add(Me.pnlPageSize)
    Me.Controls.Add(Me.Label3)
    Me.Controls.Add(Me.Panel2)
    Me.Controls.Add(Me.Label2)
    Me.Controls.Add(Me.btnCancel)
    Me.Controls.Add(Me.btnPreview)
    Me.Controls.Add(Me.btnHelp)
    Me.Controls.Add(Me.btnPrint)
    Me.Controls.Add(Me.GroupBox1)
    Me.Controls.Add(Me.Label4)
    Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "frmPrintOptionsCostTracking"
    Me.ShowIcon = False
    Me.ShowInTaskbar = False
    Me.Text = "Print Options"
    CType(Me.nudLayoutRight, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.nudLayoutLeft, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.nudLayoutBottom, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.nudCashColumnWidth, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.nudNumberOfCashColumns, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.nudLayoutTop, System.ComponentModel.ISupportInitialize).EndInit()
    Me.Panel1.ResumeLayout(False)
    Me.Panel1.PerformLayout()
    Me.Panel2.ResumeLayout(False)
    Me.Panel2.PerformLayout()
    Me.pnlPageSize.ResumeLayout(False)
    Me.pnlPageSize.PerformLayout()
    CType(Me.picBHelpIcon1, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Friend WithEvents Label4 As System.Windows.Forms.Label
  Friend WithEvents btnPrint As System.Windows.Forms.Button
  Friend WithEvents btnCancel As System.Windows.Forms.Button
  Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
  Friend WithEvents btnPreview As System.Windows.Forms.Button
  Friend WithEvents chkLayoutDisplayHFOnTOC As System.Windows.Forms.CheckBox
  Friend WithEvents chkLayoutDisplayHFOnTitlePage As System.Windows.Forms.CheckBox
  Friend WithEvents Label15 As System.Windows.Forms.Label
  Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
  Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
  Friend WithEvents Label34 As System.Windows.Forms.Label
  Friend WithEvents llCashColumn04 As System.Windows.Forms.Label
  Friend WithEvents llCashColumn02 As System.Windows.Forms.Label
  Friend WithEvents llCashColumn03 As System.Windows.Forms.Label
  Friend WithEvents llCashColumn01 As System.Windows.Forms.Label
  Friend WithEvents Label35 As System.Windows.Forms.Label
  Friend WithEvents Label33 As System.Windows.Forms.Label
  Friend WithEvents txtCashColumn04 As System.Windows.Forms.TextBox
  Friend WithEvents txtCashColumn02 As System.Windows.Forms.TextBox
  Friend WithEvents txtCashColumn03 As System.Windows.Forms.TextBox
  Friend WithEvents txtCashColumn01 As System.Windows.Forms.TextBox
  Friend WithEvents txtLayoutPageNumberStart As System.Windows.Forms.TextBox
  Friend WithEvents chkLayoutSpecifyIssueDate As System.Windows.Forms.CheckBox
  Friend WithEvents btnLayoutSpecifyIssueDate As System.Windows.Forms.Button
  Friend WithEvents nudLayoutRight As System.Windows.Forms.NumericUpDown
  Friend WithEvents nudLayoutLeft As System.Windows.Forms.NumericUpDown
  Friend WithEvents nudLayoutBottom As System.Windows.Forms.NumericUpDown
  Friend WithEvents Label12 As System.Windows.Forms.Label
  Friend WithEvents nudCashColumnWidth As System.Windows.Forms.NumericUpDown
  Friend WithEvents nudNumberOfCashColumns As System.Windows.Forms.NumericUpDown
  Friend WithEvents nudLayoutTop As System.Windows.Forms.NumericUpDown
  Friend WithEvents Label11 As System.Windows.Forms.Label
  Friend WithEvents Label10 As System.Windows.Forms.Label
  Friend WithEvents Label9 As System.Windows.Forms.Label
  Friend WithEvents comboLayoutIssueDateFormat As System.Windows.Forms.ComboBox
  Friend WithEvents comboLayoutSymbol As System.Windows.Forms.ComboBox
  Friend WithEvents Label18 As System.Windows.Forms.Label
  Friend WithEvents Label14 As System.Windows.Forms.Label
  Friend WithEvents lblLayoutCurrencySymbol As System.Windows.Forms.Label
  Friend WithEvents chkLayoutCrossRefRS As System.Windows.Forms.CheckBox
  Friend WithEvents chkLayoutDisplayTOC As System.Windows.Forms.CheckBox
  Friend WithEvents Panel1 As System.Windows.Forms.Panel
  Friend WithEvents radTitlePageNone As System.Windows.Forms.RadioButton
  Friend WithEvents btnBrowseCustomTitlePage As System.Windows.Forms.Button
  Friend WithEvents txtCustomTitlePage As System.Windows.Forms.TextBox
  Friend WithEvents radTitlePageCustom As System.Windows.Forms.RadioButton
  Friend WithEvents radTitlePageDefault As System.Windows.Forms.RadioButton
  Friend WithEvents Label13 As System.Windows.Forms.Label
  Friend WithEvents Label32 As System.Windows.Forms.Label
  Friend WithEvents Label16 As System.Windows.Forms.Label
  Friend WithEvents Label7 As System.Windows.Forms.Label
  Friend WithEvents Label6 As System.Windows.Forms.Label
  Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
  Friend WithEvents GroupBox10 As System.Windows.Forms.GroupBox
  Friend WithEvents GroupBox12 As System.Windows.Forms.GroupBox
  Friend WithEvents Label5 As System.Windows.Forms.Label
  Friend WithEvents Panel2 As System.Windows.Forms.Panel
  Friend WithEvents rbOrLandscape As System.Windows.Forms.RadioButton
  Friend WithEvents rbOrPortrait As System.Windows.Forms.RadioButton
  Friend WithEvents Label2 As System.Windows.Forms.Label
  Friend WithEvents pnlPageSize As System.Windows.Forms.Panel
  Friend WithEvents rbSizeA3 As System.Windows.Forms.RadioButton
  Friend WithEvents rbSizeA4 As System.Windows.Forms.RadioButton
  Friend WithEvents Label3 As System.Windows.Forms.Label
  Friend WithEvents Label27 As System.Windows.Forms.Label
  Friend WithEvents Label29 As System.Windows.Forms.Label
  Friend WithEvents comboFontSize As System.Windows.Forms.ComboBox
  Friend WithEvents comboFont As System.Windows.Forms.ComboBox
  Friend WithEvents Label30 As System.Windows.Forms.Label
  Friend WithEvents wbPreview As System.Windows.Forms.WebBrowser
  Friend WithEvents GroupBox14 As System.Windows.Forms.GroupBox
  Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
  Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
  Friend WithEvents lblPPds As System.Windows.Forms.Label
  Friend WithEvents comboProgPeriods As System.Windows.Forms.ComboBox
  Friend WithEvents gbPPSplit As System.Windows.Forms.GroupBox
  Friend WithEvents btnHelp As System.Windows.Forms.Button
  Friend WithEvents lblNoPageSize As System.Windows.Forms.Label
  Friend WithEvents llblHelpLink As System.Windows.Forms.LinkLabel
  Friend WithEvents picBHelpIcon1 As System.Windows.Forms.PictureBox
End Class
