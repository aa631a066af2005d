<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUnpricedConstructions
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
        Me.picIcon = New System.Windows.Forms.PictureBox()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.lblText1 = New System.Windows.Forms.Label()
        Me.lblText2 = New System.Windows.Forms.Label()
        Me.lblText3 = New System.Windows.Forms.Label()
        Me.llblHelpLink = New System.Windows.Forms.LinkLabel()
        Me.picBHelpIcon1 = New System.Windows.Forms.PictureBox()
        Me.listUnpriced = New System.Windows.Forms.ListBox()
        CType(Me.picIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picBHelpIcon1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'picIcon
        '
        Me.picIcon.Location = New System.Drawing.Point(11, 11)
        Me.picIcon.Name = "picIcon"
        Me.picIcon.Size = New System.Drawing.Size(33, 32)
        Me.picIcon.TabIndex = 0
        Me.picIcon.TabStop = False
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(225, 358)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(143, 358)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 6
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitle.Location = New System.Drawing.Point(60, 18)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(74, 13)
        Me.lblTitle.TabIndex = 8
        Me.lblTitle.Text = "Please note"
        '
        'lblText1
        '
        Me.lblText1.AutoSize = True
        Me.lblText1.Location = New System.Drawing.Point(60, 49)
        Me.lblText1.Name = "lblText1"
        Me.lblText1.Size = New System.Drawing.Size(287, 13)
        Me.lblText1.TabIndex = 9
        Me.lblText1.Text = "You have not entered prices for the following constructions:"
        '
        'lblText2
        '
        Me.lblText2.Location = New System.Drawing.Point(60, 222)
        Me.lblText2.Name = "lblText2"
        Me.lblText2.Size = New System.Drawing.Size(358, 56)
        Me.lblText2.TabIndex = 11
        Me.lblText2.Text = "If you have intentionally left these incomplete select OK to continue. You will s" & _
            "till be able to mark them as complete, but you will not be able to track their c" & _
            "ost."
        '
        'lblText3
        '
        Me.lblText3.Location = New System.Drawing.Point(60, 278)
        Me.lblText3.Name = "lblText3"
        Me.lblText3.Size = New System.Drawing.Size(331, 26)
        Me.lblText3.TabIndex = 12
        Me.lblText3.Text = "If you wish to go back and enter prices for these constructions, select Cancel"
        '
        'llblHelpLink
        '
        Me.llblHelpLink.ActiveLinkColor = System.Drawing.Color.Blue
        Me.llblHelpLink.AutoSize = True
        Me.llblHelpLink.DisabledLinkColor = System.Drawing.Color.Blue
        Me.llblHelpLink.Location = New System.Drawing.Point(83, 321)
        Me.llblHelpLink.Name = "llblHelpLink"
        Me.llblHelpLink.Size = New System.Drawing.Size(214, 13)
        Me.llblHelpLink.TabIndex = 17
        Me.llblHelpLink.TabStop = True
        Me.llblHelpLink.Text = "More about entering prices for constructions"
        Me.llblHelpLink.VisitedLinkColor = System.Drawing.Color.Blue
        '
        'picBHelpIcon1
        '
        Me.picBHelpIcon1.Image = My.Resources.Resources.help_icon
        Me.picBHelpIcon1.Location = New System.Drawing.Point(63, 320)
        Me.picBHelpIcon1.Name = "picBHelpIcon1"
        Me.picBHelpIcon1.Size = New System.Drawing.Size(16, 16)
        Me.picBHelpIcon1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picBHelpIcon1.TabIndex = 16
        Me.picBHelpIcon1.TabStop = False
        '
        'listUnpriced
        '
        Me.listUnpriced.FormattingEnabled = True
        Me.listUnpriced.Location = New System.Drawing.Point(63, 76)
        Me.listUnpriced.Name = "listUnpriced"
        Me.listUnpriced.Size = New System.Drawing.Size(347, 134)
        Me.listUnpriced.TabIndex = 18
        '
        'frmUnpricedConstructions
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(444, 398)
        Me.Controls.Add(Me.listUnpriced)
        Me.Controls.Add(Me.llblHelpLink)
        Me.Controls.Add(Me.picBHelpIcon1)
        Me.Controls.Add(Me.lblText3)
        Me.Controls.Add(Me.lblText2)
        Me.Controls.Add(Me.lblText1)
        Me.Controls.Add(Me.lblTitle)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.picIcon)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmUnpricedConstructions"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Unpriced Items"
        CType(Me.picIcon, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picBHelpIcon1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents picIcon As System.Windows.Forms.PictureBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents lblText1 As System.Windows.Forms.Label
    Friend WithEvents lblText2 As System.Windows.Forms.Label
    Friend WithEvents lblText3 As System.Windows.Forms.Label
    Friend WithEvents llblHelpLink As System.Windows.Forms.LinkLabel
    Friend WithEvents picBHelpIcon1 As System.Windows.Forms.PictureBox
    Friend WithEvents listUnpriced As System.Windows.Forms.ListBox
End Class
