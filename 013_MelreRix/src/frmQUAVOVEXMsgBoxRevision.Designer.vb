Partial Class frmQUAVOVEXMsgBoxRevision
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel2 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel3 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel4 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel5 As System.Windows.Forms.LinkLabel
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnNoCancel As System.Windows.Forms.Button
    Friend WithEvents btnYesOK As System.Windows.Forms.Button
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents chkDontShowAgain As System.Windows.Forms.CheckBox
    Friend WithEvents txtMessage1 As System.Windows.Forms.Label
    Friend WithEvents picIcon As System.Windows.Forms.PictureBox
    Friend WithEvents lblMoreInfo As System.Windows.Forms.Label
    Friend WithEvents pbLink1 As System.Windows.Forms.PictureBox
    Friend WithEvents pbLink2 As System.Windows.Forms.PictureBox
    Friend WithEvents pbLink3 As System.Windows.Forms.PictureBox
    Friend WithEvents pbLink4 As System.Windows.Forms.PictureBox
    Friend WithEvents pbLink5 As System.Windows.Forms.PictureBox
    Friend WithEvents txtMessage As System.Windows.Forms.TextBox
    Friend WithEvents lblHeading As System.Windows.Forms.Label
    Friend WithEvents txtExtraMessage As System.Windows.Forms.Label

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmQUAVOVEXMsgBoxRevision))
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel
        Me.LinkLabel2 = New System.Windows.Forms.LinkLabel
        Me.LinkLabel3 = New System.Windows.Forms.LinkLabel
        Me.LinkLabel4 = New System.Windows.Forms.LinkLabel
        Me.LinkLabel5 = New System.Windows.Forms.LinkLabel
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnNoCancel = New System.Windows.Forms.Button
        Me.btnYesOK = New System.Windows.Forms.Button
        Me.btnHelp = New System.Windows.Forms.Button
        Me.chkDontShowAgain = New System.Windows.Forms.CheckBox
        Me.txtMessage1 = New System.Windows.Forms.Label
        Me.picIcon = New System.Windows.Forms.PictureBox
        Me.lblMoreInfo = New System.Windows.Forms.Label
        Me.pbLink1 = New System.Windows.Forms.PictureBox
        Me.pbLink2 = New System.Windows.Forms.PictureBox
        Me.pbLink3 = New System.Windows.Forms.PictureBox
        Me.pbLink4 = New System.Windows.Forms.PictureBox
        Me.pbLink5 = New System.Windows.Forms.PictureBox
        Me.txtExtraMessage = New System.Windows.Forms.Label
        Me.txtMessage = New System.Windows.Forms.TextBox
        Me.lblHeading = New System.Windows.Forms.Label
        CType(Me.picIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbLink1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbLink2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbLink3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbLink4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbLink5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LinkLabel1
        '
        Me.LinkLabel1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabel1.Location = New System.Drawing.Point(88, 208)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(440, 16)
        Me.LinkLabel1.TabIndex = 27
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "This is the 1st link to an external file"
        Me.LinkLabel1.Visible = False
        '
        'LinkLabel2
        '
        Me.LinkLabel2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabel2.Location = New System.Drawing.Point(88, 224)
        Me.LinkLabel2.Name = "LinkLabel2"
        Me.LinkLabel2.Size = New System.Drawing.Size(440, 16)
        Me.LinkLabel2.TabIndex = 28
        Me.LinkLabel2.TabStop = True
        Me.LinkLabel2.Text = "This is the 2nd link to an external file"
        Me.LinkLabel2.Visible = False
        '
        'LinkLabel3
        '
        Me.LinkLabel3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabel3.Location = New System.Drawing.Point(88, 240)
        Me.LinkLabel3.Name = "LinkLabel3"
        Me.LinkLabel3.Size = New System.Drawing.Size(440, 16)
        Me.LinkLabel3.TabIndex = 29
        Me.LinkLabel3.TabStop = True
        Me.LinkLabel3.Text = "This is the 3rd link to an external file"
        Me.LinkLabel3.Visible = False
        '
        'LinkLabel4
        '
        Me.LinkLabel4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabel4.Location = New System.Drawing.Point(88, 256)
        Me.LinkLabel4.Name = "LinkLabel4"
        Me.LinkLabel4.Size = New System.Drawing.Size(440, 16)
        Me.LinkLabel4.TabIndex = 30
        Me.LinkLabel4.TabStop = True
        Me.LinkLabel4.Text = "This is the 4th link to an external file"
        Me.LinkLabel4.Visible = False
        '
        'LinkLabel5
        '
        Me.LinkLabel5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabel5.Location = New System.Drawing.Point(88, 272)
        Me.LinkLabel5.Name = "LinkLabel5"
        Me.LinkLabel5.Size = New System.Drawing.Size(440, 16)
        Me.LinkLabel5.TabIndex = 32
        Me.LinkLabel5.TabStop = True
        Me.LinkLabel5.Text = "This is the 5th link to an external file"
        Me.LinkLabel5.Visible = False
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.Color.FromArgb(230, 247, 255)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCancel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancel.Location = New System.Drawing.Point(448, 304)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 24)
        Me.btnCancel.TabIndex = 24
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = False
        Me.btnCancel.Visible = False
        '
        'btnNoCancel
        '
        Me.btnNoCancel.BackColor = System.Drawing.Color.FromArgb(230, 247, 255)
        Me.btnNoCancel.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnNoCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnNoCancel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnNoCancel.Location = New System.Drawing.Point(360, 304)
        Me.btnNoCancel.Name = "btnNoCancel"
        Me.btnNoCancel.Size = New System.Drawing.Size(80, 24)
        Me.btnNoCancel.TabIndex = 23
        Me.btnNoCancel.Text = "No/Cancel"
        Me.btnNoCancel.UseVisualStyleBackColor = False
        Me.btnNoCancel.Visible = False
        '
        'btnYesOK
        '
        Me.btnYesOK.BackColor = System.Drawing.Color.FromArgb(230, 247, 255)
        Me.btnYesOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnYesOK.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnYesOK.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnYesOK.Location = New System.Drawing.Point(272, 304)
        Me.btnYesOK.Name = "btnYesOK"
        Me.btnYesOK.Size = New System.Drawing.Size(80, 24)
        Me.btnYesOK.TabIndex = 22
        Me.btnYesOK.Text = "Yes / OK"
        Me.btnYesOK.UseVisualStyleBackColor = False
        Me.btnYesOK.Visible = False
        '
        'btnHelp
        '
        Me.btnHelp.BackColor = System.Drawing.Color.FromArgb(230, 247, 255)
        Me.btnHelp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnHelp.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnHelp.Location = New System.Drawing.Point(66, 304)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(80, 24)
        Me.btnHelp.TabIndex = 31
        Me.btnHelp.Text = "Help"
        Me.btnHelp.UseVisualStyleBackColor = False
        Me.btnHelp.Visible = False
        '
        'chkDontShowAgain
        '
        Me.chkDontShowAgain.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkDontShowAgain.Location = New System.Drawing.Point(66, 336)
        Me.chkDontShowAgain.Name = "chkDontShowAgain"
        Me.chkDontShowAgain.Size = New System.Drawing.Size(192, 24)
        Me.chkDontShowAgain.TabIndex = 25
        Me.chkDontShowAgain.Text = "Don't show this message again"
        '
        'txtMessage1
        '
        Me.txtMessage1.Location = New System.Drawing.Point(0, 0)
        Me.txtMessage1.Name = "txtMessage1"
        Me.txtMessage1.Size = New System.Drawing.Size(100, 23)
        Me.txtMessage1.TabIndex = 0
        '
        'picIcon
        '
        Me.picIcon.Location = New System.Drawing.Point(16, 16)
        Me.picIcon.Name = "picIcon"
        Me.picIcon.Size = New System.Drawing.Size(48, 48)
        Me.picIcon.TabIndex = 20
        Me.picIcon.TabStop = False
        '
        'lblMoreInfo
        '
        Me.lblMoreInfo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMoreInfo.Location = New System.Drawing.Point(66, 114)
        Me.lblMoreInfo.Name = "lblMoreInfo"
        Me.lblMoreInfo.Size = New System.Drawing.Size(216, 16)
        Me.lblMoreInfo.TabIndex = 33
        Me.lblMoreInfo.Text = "More information:"
        '
        'pbLink1
        '
        Me.pbLink1.Image = CType(resources.GetObject("pbLink1.Image"), System.Drawing.Image)
        Me.pbLink1.Location = New System.Drawing.Point(66, 208)
        Me.pbLink1.Name = "pbLink1"
        Me.pbLink1.Size = New System.Drawing.Size(17, 17)
        Me.pbLink1.TabIndex = 34
        Me.pbLink1.TabStop = False
        Me.pbLink1.Visible = False
        '
        'pbLink2
        '
        Me.pbLink2.Image = CType(resources.GetObject("pbLink2.Image"), System.Drawing.Image)
        Me.pbLink2.Location = New System.Drawing.Point(66, 224)
        Me.pbLink2.Name = "pbLink2"
        Me.pbLink2.Size = New System.Drawing.Size(17, 17)
        Me.pbLink2.TabIndex = 35
        Me.pbLink2.TabStop = False
        Me.pbLink2.Visible = False
        '
        'pbLink3
        '
        Me.pbLink3.Image = CType(resources.GetObject("pbLink3.Image"), System.Drawing.Image)
        Me.pbLink3.Location = New System.Drawing.Point(66, 240)
        Me.pbLink3.Name = "pbLink3"
        Me.pbLink3.Size = New System.Drawing.Size(17, 17)
        Me.pbLink3.TabIndex = 35
        Me.pbLink3.TabStop = False
        Me.pbLink3.Visible = False
        '
        'pbLink4
        '
        Me.pbLink4.Image = CType(resources.GetObject("pbLink4.Image"), System.Drawing.Image)
        Me.pbLink4.Location = New System.Drawing.Point(66, 256)
        Me.pbLink4.Name = "pbLink4"
        Me.pbLink4.Size = New System.Drawing.Size(17, 17)
        Me.pbLink4.TabIndex = 35
        Me.pbLink4.TabStop = False
        Me.pbLink4.Visible = False
        '
        'pbLink5
        '
        Me.pbLink5.Image = CType(resources.GetObject("pbLink5.Image"), System.Drawing.Image)
        Me.pbLink5.Location = New System.Drawing.Point(66, 272)
        Me.pbLink5.Name = "pbLink5"
        Me.pbLink5.Size = New System.Drawing.Size(17, 17)
        Me.pbLink5.TabIndex = 35
        Me.pbLink5.TabStop = False
        Me.pbLink5.Visible = False
        '
        'txtExtraMessage
        '
        Me.txtExtraMessage.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtExtraMessage.Location = New System.Drawing.Point(66, 130)
        Me.txtExtraMessage.Name = "txtExtraMessage"
        Me.txtExtraMessage.Size = New System.Drawing.Size(464, 72)
        Me.txtExtraMessage.TabIndex = 36
        Me.txtExtraMessage.Text = "The extra text message goes here"
        '
        'txtMessage
        '
        Me.txtMessage.BackColor = System.Drawing.SystemColors.Window
        Me.txtMessage.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtMessage.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMessage.ForeColor = System.Drawing.Color.FromArgb(102, 102, 102)
        Me.txtMessage.Location = New System.Drawing.Point(70, 45)
        Me.txtMessage.Multiline = True
        Me.txtMessage.Name = "txtMessage"
        Me.txtMessage.ReadOnly = True
        Me.txtMessage.Size = New System.Drawing.Size(460, 60)
        Me.txtMessage.TabIndex = 37
        Me.txtMessage.Text = "The standard plain text message goes here"
        '
        'lblHeading
        '
        Me.lblHeading.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHeading.Location = New System.Drawing.Point(66, 16)
        Me.lblHeading.Name = "lblHeading"
        Me.lblHeading.Size = New System.Drawing.Size(468, 26)
        Me.lblHeading.TabIndex = 38
        '
        'frmQUAVOVEXMsgBoxRevision
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(546, 376)
        Me.Controls.Add(Me.lblHeading)
        Me.Controls.Add(Me.pbLink5)
        Me.Controls.Add(Me.pbLink4)
        Me.Controls.Add(Me.pbLink3)
        Me.Controls.Add(Me.txtExtraMessage)
        Me.Controls.Add(Me.pbLink2)
        Me.Controls.Add(Me.pbLink1)
        Me.Controls.Add(Me.lblMoreInfo)
        Me.Controls.Add(Me.LinkLabel1)
        Me.Controls.Add(Me.LinkLabel2)
        Me.Controls.Add(Me.LinkLabel3)
        Me.Controls.Add(Me.LinkLabel4)
        Me.Controls.Add(Me.LinkLabel5)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnNoCancel)
        Me.Controls.Add(Me.btnYesOK)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.chkDontShowAgain)
        Me.Controls.Add(Me.txtMessage)
        Me.Controls.Add(Me.picIcon)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.FromArgb(102, 102, 102)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmQUAVOVEXMsgBoxRevision"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "frmQUAVOVEXMsgBoxRevision"
        CType(Me.picIcon, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbLink1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbLink2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbLink3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbLink4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbLink5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
