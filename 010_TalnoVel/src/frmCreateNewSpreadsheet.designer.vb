<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCreateNewSpreadsheet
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCreateNewSpreadsheet))
        Me.txtBrowseSched = New System.Windows.Forms.TextBox()
        Me.lblFileName = New System.Windows.Forms.Label()
        Me.txtFileName = New System.Windows.Forms.TextBox()
        Me.btnBrowseSave = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btnCreate = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.picbTitle = New System.Windows.Forms.PictureBox()
        Me.lblIntroText = New System.Windows.Forms.Label()
        Me.picBHelpIcon1 = New System.Windows.Forms.PictureBox()
        Me.picBHelpIcon2 = New System.Windows.Forms.PictureBox()
        Me.llblHelpLink1 = New System.Windows.Forms.LinkLabel()
        Me.llblHelpLink2 = New System.Windows.Forms.LinkLabel()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.lblSaveLocation2 = New System.Windows.Forms.Label()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.btnBrowseSched = New System.Windows.Forms.Button()
        Me.lblCurrencyTitle = New System.Windows.Forms.Label()
        Me.lblCurrencyText = New System.Windows.Forms.Label()
        Me.cbbCurrency = New System.Windows.Forms.ComboBox()
        Me.rbBrowse = New System.Windows.Forms.RadioButton()
        Me.rbCreateBlank = New System.Windows.Forms.RadioButton()
        Me.lblSpreadsheet = New System.Windows.Forms.Label()
        Me.pnlGroupRadios = New System.Windows.Forms.Panel()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        CType(Me.picbTitle, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picBHelpIcon1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picBHelpIcon2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlGroupRadios.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtBrowseSched
        '
        Me.txtBrowseSched.BackColor = System.Drawing.SystemColors.Control
        Me.txtBrowseSched.Enabled = False
        Me.txtBrowseSched.Location = New System.Drawing.Point(45, 233)
        Me.txtBrowseSched.Name = "txtBrowseSched"
        Me.txtBrowseSched.Size = New System.Drawing.Size(389, 20)
        Me.txtBrowseSched.TabIndex = 1
        '
        'lblFileName
        '
        Me.lblFileName.AutoSize = True
        Me.lblFileName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFileName.Location = New System.Drawing.Point(20, 271)
        Me.lblFileName.Name = "lblFileName"
        Me.lblFileName.Size = New System.Drawing.Size(96, 13)
        Me.lblFileName.TabIndex = 2
        Me.lblFileName.Text = "Save File Name"
        '
        'txtFileName
        '
        Me.txtFileName.Location = New System.Drawing.Point(22, 290)
        Me.txtFileName.MaxLength = 255
        Me.txtFileName.Name = "txtFileName"
        Me.txtFileName.Size = New System.Drawing.Size(412, 20)
        Me.txtFileName.TabIndex = 3
        Me.txtFileName.Text = "New Document.sdlx"
        '
        'btnBrowseSave
        '
        Me.btnBrowseSave.Location = New System.Drawing.Point(440, 289)
        Me.btnBrowseSave.Name = "btnBrowseSave"
        Me.btnBrowseSave.Size = New System.Drawing.Size(26, 23)
        Me.btnBrowseSave.TabIndex = 4
        Me.btnBrowseSave.Text = "..."
        Me.btnBrowseSave.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Black
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.GroupBox1.Location = New System.Drawing.Point(22, 408)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(450, 1)
        Me.GroupBox1.TabIndex = 5
        Me.GroupBox1.TabStop = False
        '
        'btnCreate
        '
        Me.btnCreate.Location = New System.Drawing.Point(316, 426)
        Me.btnCreate.Name = "btnCreate"
        Me.btnCreate.Size = New System.Drawing.Size(75, 23)
        Me.btnCreate.TabIndex = 6
        Me.btnCreate.Text = "Create"
        Me.btnCreate.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(397, 426)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'FolderBrowserDialog1
        '
        Me.FolderBrowserDialog1.Description = "Select a location to save the spreadsheet..."
        '
        'btnHelp
        '
        Me.btnHelp.Location = New System.Drawing.Point(22, 426)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(75, 23)
        Me.btnHelp.TabIndex = 8
        Me.btnHelp.Text = "Help"
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'picbTitle
        '
        Me.picbTitle.Image = CType(resources.GetObject("picbTitle.Image"), System.Drawing.Image)
        Me.picbTitle.Location = New System.Drawing.Point(-1, -1)
        Me.picbTitle.Name = "picbTitle"
        Me.picbTitle.Size = New System.Drawing.Size(490, 70)
        Me.picbTitle.TabIndex = 9
        Me.picbTitle.TabStop = False
        '
        'lblIntroText
        '
        Me.lblIntroText.Location = New System.Drawing.Point(16, 75)
        Me.lblIntroText.Name = "lblIntroText"
        Me.lblIntroText.Size = New System.Drawing.Size(466, 36)
        Me.lblIntroText.TabIndex = 10
        Me.lblIntroText.Text = "The cost management spreadsheet has been designed to work in parallel with QUAVOVEX spe" & _
    "cification products by creating new spreadsheets based on existing specification" & _
    "s and schedules of work."
        '
        'picBHelpIcon1
        '
        Me.picBHelpIcon1.Image = My.Resources.Resources.help_icon
        Me.picBHelpIcon1.Location = New System.Drawing.Point(22, 112)
        Me.picBHelpIcon1.Name = "picBHelpIcon1"
        Me.picBHelpIcon1.Size = New System.Drawing.Size(16, 16)
        Me.picBHelpIcon1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picBHelpIcon1.TabIndex = 11
        Me.picBHelpIcon1.TabStop = False
        '
        'picBHelpIcon2
        '
        Me.picBHelpIcon2.Image = My.Resources.Resources.help_icon
        Me.picBHelpIcon2.Location = New System.Drawing.Point(22, 133)
        Me.picBHelpIcon2.Name = "picBHelpIcon2"
        Me.picBHelpIcon2.Size = New System.Drawing.Size(16, 16)
        Me.picBHelpIcon2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picBHelpIcon2.TabIndex = 12
        Me.picBHelpIcon2.TabStop = False
        '
        'llblHelpLink1
        '
        Me.llblHelpLink1.ActiveLinkColor = System.Drawing.Color.Blue
        Me.llblHelpLink1.AutoSize = True
        Me.llblHelpLink1.DisabledLinkColor = System.Drawing.Color.Blue
        Me.llblHelpLink1.Location = New System.Drawing.Point(42, 113)
        Me.llblHelpLink1.Name = "llblHelpLink1"
        Me.llblHelpLink1.Size = New System.Drawing.Size(220, 13)
        Me.llblHelpLink1.TabIndex = 13
        Me.llblHelpLink1.TabStop = True
        Me.llblHelpLink1.Text = "Creating your first Cost Tracking Spreadsheet"
        Me.llblHelpLink1.VisitedLinkColor = System.Drawing.Color.Blue
        '
        'llblHelpLink2
        '
        Me.llblHelpLink2.ActiveLinkColor = System.Drawing.Color.Blue
        Me.llblHelpLink2.AutoSize = True
        Me.llblHelpLink2.DisabledLinkColor = System.Drawing.Color.Blue
        Me.llblHelpLink2.Location = New System.Drawing.Point(42, 133)
        Me.llblHelpLink2.Name = "llblHelpLink2"
        Me.llblHelpLink2.Size = New System.Drawing.Size(153, 13)
        Me.llblHelpLink2.TabIndex = 14
        Me.llblHelpLink2.TabStop = True
        Me.llblHelpLink2.Text = "Working with your spreadsheet"
        Me.llblHelpLink2.VisitedLinkColor = System.Drawing.Color.Blue
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.Black
        Me.GroupBox2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.GroupBox2.Location = New System.Drawing.Point(22, 165)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(450, 1)
        Me.GroupBox2.TabIndex = 15
        Me.GroupBox2.TabStop = False
        '
        'lblSaveLocation2
        '
        Me.lblSaveLocation2.AutoSize = True
        Me.lblSaveLocation2.Location = New System.Drawing.Point(19, 314)
        Me.lblSaveLocation2.Name = "lblSaveLocation2"
        Me.lblSaveLocation2.Size = New System.Drawing.Size(0, 13)
        Me.lblSaveLocation2.TabIndex = 16
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.Filter = resources.GetString("OpenFileDialog1.Filter")
        Me.OpenFileDialog1.Title = "Browse"
        '
        'btnBrowseSched
        '
        Me.btnBrowseSched.Enabled = False
        Me.btnBrowseSched.Location = New System.Drawing.Point(440, 231)
        Me.btnBrowseSched.Name = "btnBrowseSched"
        Me.btnBrowseSched.Size = New System.Drawing.Size(26, 23)
        Me.btnBrowseSched.TabIndex = 17
        Me.btnBrowseSched.Text = "..."
        Me.btnBrowseSched.UseVisualStyleBackColor = True
        '
        'lblCurrencyTitle
        '
        Me.lblCurrencyTitle.AutoSize = True
        Me.lblCurrencyTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCurrencyTitle.Location = New System.Drawing.Point(18, 338)
        Me.lblCurrencyTitle.Name = "lblCurrencyTitle"
        Me.lblCurrencyTitle.Size = New System.Drawing.Size(57, 13)
        Me.lblCurrencyTitle.TabIndex = 18
        Me.lblCurrencyTitle.Text = "Currency"
        '
        'lblCurrencyText
        '
        Me.lblCurrencyText.AutoSize = True
        Me.lblCurrencyText.Location = New System.Drawing.Point(19, 356)
        Me.lblCurrencyText.Name = "lblCurrencyText"
        Me.lblCurrencyText.Size = New System.Drawing.Size(271, 13)
        Me.lblCurrencyText.TabIndex = 19
        Me.lblCurrencyText.Text = "Please select a currency type for your new spreadsheet:"
        '
        'cbbCurrency
        '
        Me.cbbCurrency.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbbCurrency.FormattingEnabled = True
        Me.cbbCurrency.Location = New System.Drawing.Point(22, 374)
        Me.cbbCurrency.Name = "cbbCurrency"
        Me.cbbCurrency.Size = New System.Drawing.Size(66, 21)
        Me.cbbCurrency.TabIndex = 20
        '
        'rbBrowse
        '
        Me.rbBrowse.AutoSize = True
        Me.rbBrowse.Location = New System.Drawing.Point(4, 20)
        Me.rbBrowse.Name = "rbBrowse"
        Me.rbBrowse.Size = New System.Drawing.Size(322, 17)
        Me.rbBrowse.TabIndex = 21
        Me.rbBrowse.Text = "Browse to an existing schedule of work, specification or csv file"
        Me.rbBrowse.UseVisualStyleBackColor = True
        '
        'rbCreateBlank
        '
        Me.rbCreateBlank.AutoSize = True
        Me.rbCreateBlank.Checked = True
        Me.rbCreateBlank.Location = New System.Drawing.Point(4, 3)
        Me.rbCreateBlank.Name = "rbCreateBlank"
        Me.rbCreateBlank.Size = New System.Drawing.Size(155, 17)
        Me.rbCreateBlank.TabIndex = 22
        Me.rbCreateBlank.TabStop = True
        Me.rbCreateBlank.Text = "Create a blank spreadsheet"
        Me.rbCreateBlank.UseVisualStyleBackColor = True
        '
        'lblSpreadsheet
        '
        Me.lblSpreadsheet.AutoSize = True
        Me.lblSpreadsheet.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSpreadsheet.Location = New System.Drawing.Point(22, 175)
        Me.lblSpreadsheet.Name = "lblSpreadsheet"
        Me.lblSpreadsheet.Size = New System.Drawing.Size(78, 13)
        Me.lblSpreadsheet.TabIndex = 23
        Me.lblSpreadsheet.Text = "Spreadsheet"
        '
        'pnlGroupRadios
        '
        Me.pnlGroupRadios.Controls.Add(Me.rbCreateBlank)
        Me.pnlGroupRadios.Controls.Add(Me.rbBrowse)
        Me.pnlGroupRadios.Location = New System.Drawing.Point(22, 191)
        Me.pnlGroupRadios.Name = "pnlGroupRadios"
        Me.pnlGroupRadios.Size = New System.Drawing.Size(450, 41)
        Me.pnlGroupRadios.TabIndex = 24
        '
        'GroupBox3
        '
        Me.GroupBox3.BackColor = System.Drawing.Color.Black
        Me.GroupBox3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.GroupBox3.Location = New System.Drawing.Point(22, 263)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(450, 1)
        Me.GroupBox3.TabIndex = 25
        Me.GroupBox3.TabStop = False
        '
        'frmCreateNewSpreadsheet
        '
        Me.AcceptButton = Me.btnCreate
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(488, 468)
        Me.Controls.Add(Me.txtBrowseSched)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.pnlGroupRadios)
        Me.Controls.Add(Me.lblSpreadsheet)
        Me.Controls.Add(Me.cbbCurrency)
        Me.Controls.Add(Me.lblCurrencyText)
        Me.Controls.Add(Me.lblCurrencyTitle)
        Me.Controls.Add(Me.btnBrowseSched)
        Me.Controls.Add(Me.lblSaveLocation2)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.llblHelpLink2)
        Me.Controls.Add(Me.llblHelpLink1)
        Me.Controls.Add(Me.picBHelpIcon2)
        Me.Controls.Add(Me.picBHelpIcon1)
        Me.Controls.Add(Me.lblIntroText)
        Me.Controls.Add(Me.picbTitle)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnCreate)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnBrowseSave)
        Me.Controls.Add(Me.txtFileName)
        Me.Controls.Add(Me.lblFileName)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCreateNewSpreadsheet"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Create New Cost Tracking Spreadsheet"
        CType(Me.picbTitle, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picBHelpIcon1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picBHelpIcon2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlGroupRadios.ResumeLayout(False)
        Me.pnlGroupRadios.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtBrowseSched As System.Windows.Forms.TextBox
    Friend WithEvents lblFileName As System.Windows.Forms.Label
    Friend WithEvents txtFileName As System.Windows.Forms.TextBox
    Friend WithEvents btnBrowseSave As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnCreate As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents picbTitle As System.Windows.Forms.PictureBox
    Friend WithEvents lblIntroText As System.Windows.Forms.Label
    Friend WithEvents picBHelpIcon1 As System.Windows.Forms.PictureBox
    Friend WithEvents picBHelpIcon2 As System.Windows.Forms.PictureBox
    Friend WithEvents llblHelpLink1 As System.Windows.Forms.LinkLabel
    Friend WithEvents llblHelpLink2 As System.Windows.Forms.LinkLabel
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents lblSaveLocation2 As System.Windows.Forms.Label
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents btnBrowseSched As System.Windows.Forms.Button
    Friend WithEvents lblCurrencyTitle As System.Windows.Forms.Label
    Friend WithEvents lblCurrencyText As System.Windows.Forms.Label
    Friend WithEvents cbbCurrency As System.Windows.Forms.ComboBox
    Friend WithEvents rbBrowse As System.Windows.Forms.RadioButton
    Friend WithEvents rbCreateBlank As System.Windows.Forms.RadioButton
    Friend WithEvents lblSpreadsheet As System.Windows.Forms.Label
    Friend WithEvents pnlGroupRadios As System.Windows.Forms.Panel
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
End Class
