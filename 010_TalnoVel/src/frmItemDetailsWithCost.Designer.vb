<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmItemDetailsWithCost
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
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.llblHelpLink1 = New System.Windows.Forms.LinkLabel()
        Me.picBHelpIcon1 = New System.Windows.Forms.PictureBox()
        Me.lblEnterTitle = New System.Windows.Forms.Label()
        Me.lblEnterEstimated = New System.Windows.Forms.Label()
        Me.lblEnterClaimed = New System.Windows.Forms.Label()
        Me.lblenterAgreed = New System.Windows.Forms.Label()
        Me.txtTitle = New System.Windows.Forms.TextBox()
        Me.txtEstimated = New System.Windows.Forms.TextBox()
        Me.txtClaimed = New System.Windows.Forms.TextBox()
        Me.txtAgreed = New System.Windows.Forms.TextBox()
        Me.lblCurrenySymbol1 = New System.Windows.Forms.Label()
        Me.lblCurrenySymbol2 = New System.Windows.Forms.Label()
        Me.lblCurrenySymbol3 = New System.Windows.Forms.Label()
        CType(Me.picBHelpIcon1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(176, 231)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(95, 231)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 4
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Black
        Me.GroupBox1.Location = New System.Drawing.Point(21, 213)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(230, 1)
        Me.GroupBox1.TabIndex = 6
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "GroupBox1"
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitle.Location = New System.Drawing.Point(18, 15)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(168, 13)
        Me.lblTitle.TabIndex = 9
        Me.lblTitle.Text = "Enter instruction item details"
        '
        'llblHelpLink1
        '
        Me.llblHelpLink1.ActiveLinkColor = System.Drawing.Color.Blue
        Me.llblHelpLink1.AutoSize = True
        Me.llblHelpLink1.DisabledLinkColor = System.Drawing.Color.Blue
        Me.llblHelpLink1.Location = New System.Drawing.Point(42, 36)
        Me.llblHelpLink1.Name = "llblHelpLink1"
        Me.llblHelpLink1.Size = New System.Drawing.Size(139, 13)
        Me.llblHelpLink1.TabIndex = 6
        Me.llblHelpLink1.TabStop = True
        Me.llblHelpLink1.Text = "More about instruction items"
        Me.llblHelpLink1.VisitedLinkColor = System.Drawing.Color.Blue
        '
        'picBHelpIcon1
        '
        Me.picBHelpIcon1.Image = My.Resources.Resources.help_icon
        Me.picBHelpIcon1.Location = New System.Drawing.Point(22, 35)
        Me.picBHelpIcon1.Name = "picBHelpIcon1"
        Me.picBHelpIcon1.Size = New System.Drawing.Size(16, 16)
        Me.picBHelpIcon1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picBHelpIcon1.TabIndex = 14
        Me.picBHelpIcon1.TabStop = False
        '
        'lblEnterTitle
        '
        Me.lblEnterTitle.AutoSize = True
        Me.lblEnterTitle.Location = New System.Drawing.Point(19, 63)
        Me.lblEnterTitle.Name = "lblEnterTitle"
        Me.lblEnterTitle.Size = New System.Drawing.Size(49, 13)
        Me.lblEnterTitle.TabIndex = 16
        Me.lblEnterTitle.Text = "Item title:"
        '
        'lblEnterEstimated
        '
        Me.lblEnterEstimated.AutoSize = True
        Me.lblEnterEstimated.Location = New System.Drawing.Point(19, 111)
        Me.lblEnterEstimated.Name = "lblEnterEstimated"
        Me.lblEnterEstimated.Size = New System.Drawing.Size(79, 13)
        Me.lblEnterEstimated.TabIndex = 17
        Me.lblEnterEstimated.Text = "Estimated cost:"
        '
        'lblEnterClaimed
        '
        Me.lblEnterClaimed.AutoSize = True
        Me.lblEnterClaimed.Location = New System.Drawing.Point(19, 139)
        Me.lblEnterClaimed.Name = "lblEnterClaimed"
        Me.lblEnterClaimed.Size = New System.Drawing.Size(70, 13)
        Me.lblEnterClaimed.TabIndex = 18
        Me.lblEnterClaimed.Text = "Claimed cost:"
        '
        'lblenterAgreed
        '
        Me.lblenterAgreed.AutoSize = True
        Me.lblenterAgreed.Location = New System.Drawing.Point(19, 167)
        Me.lblenterAgreed.Name = "lblenterAgreed"
        Me.lblenterAgreed.Size = New System.Drawing.Size(67, 13)
        Me.lblenterAgreed.TabIndex = 19
        Me.lblenterAgreed.Text = "Agreed cost:"
        '
        'txtTitle
        '
        Me.txtTitle.Location = New System.Drawing.Point(22, 80)
        Me.txtTitle.Name = "txtTitle"
        Me.txtTitle.Size = New System.Drawing.Size(229, 20)
        Me.txtTitle.TabIndex = 0
        '
        'txtEstimated
        '
        Me.txtEstimated.Location = New System.Drawing.Point(125, 108)
        Me.txtEstimated.Name = "txtEstimated"
        Me.txtEstimated.Size = New System.Drawing.Size(126, 20)
        Me.txtEstimated.TabIndex = 1
        '
        'txtClaimed
        '
        Me.txtClaimed.Location = New System.Drawing.Point(125, 136)
        Me.txtClaimed.Name = "txtClaimed"
        Me.txtClaimed.Size = New System.Drawing.Size(126, 20)
        Me.txtClaimed.TabIndex = 2
        '
        'txtAgreed
        '
        Me.txtAgreed.Location = New System.Drawing.Point(125, 164)
        Me.txtAgreed.Name = "txtAgreed"
        Me.txtAgreed.Size = New System.Drawing.Size(126, 20)
        Me.txtAgreed.TabIndex = 3
        '
        'lblCurrenySymbol1
        '
        Me.lblCurrenySymbol1.AutoSize = True
        Me.lblCurrenySymbol1.Location = New System.Drawing.Point(109, 111)
        Me.lblCurrenySymbol1.Name = "lblCurrenySymbol1"
        Me.lblCurrenySymbol1.Size = New System.Drawing.Size(13, 13)
        Me.lblCurrenySymbol1.TabIndex = 24
        Me.lblCurrenySymbol1.Text = "£"
        '
        'lblCurrenySymbol2
        '
        Me.lblCurrenySymbol2.AutoSize = True
        Me.lblCurrenySymbol2.Location = New System.Drawing.Point(109, 139)
        Me.lblCurrenySymbol2.Name = "lblCurrenySymbol2"
        Me.lblCurrenySymbol2.Size = New System.Drawing.Size(13, 13)
        Me.lblCurrenySymbol2.TabIndex = 25
        Me.lblCurrenySymbol2.Text = "£"
        '
        'lblCurrenySymbol3
        '
        Me.lblCurrenySymbol3.AutoSize = True
        Me.lblCurrenySymbol3.Location = New System.Drawing.Point(109, 167)
        Me.lblCurrenySymbol3.Name = "lblCurrenySymbol3"
        Me.lblCurrenySymbol3.Size = New System.Drawing.Size(13, 13)
        Me.lblCurrenySymbol3.TabIndex = 26
        Me.lblCurrenySymbol3.Text = "£"
        '
        'frmItemDetailsWithCost
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(272, 266)
        Me.Controls.Add(Me.lblCurrenySymbol3)
        Me.Controls.Add(Me.lblCurrenySymbol2)
        Me.Controls.Add(Me.lblCurrenySymbol1)
        Me.Controls.Add(Me.txtAgreed)
        Me.Controls.Add(Me.txtClaimed)
        Me.Controls.Add(Me.txtEstimated)
        Me.Controls.Add(Me.txtTitle)
        Me.Controls.Add(Me.lblenterAgreed)
        Me.Controls.Add(Me.lblEnterClaimed)
        Me.Controls.Add(Me.lblEnterEstimated)
        Me.Controls.Add(Me.lblEnterTitle)
        Me.Controls.Add(Me.llblHelpLink1)
        Me.Controls.Add(Me.picBHelpIcon1)
        Me.Controls.Add(Me.lblTitle)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmItemDetailsWithCost"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Instruction Item Details"
        CType(Me.picBHelpIcon1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents llblHelpLink1 As System.Windows.Forms.LinkLabel
    Friend WithEvents picBHelpIcon1 As System.Windows.Forms.PictureBox
    Friend WithEvents lblEnterTitle As System.Windows.Forms.Label
    Friend WithEvents lblEnterEstimated As System.Windows.Forms.Label
    Friend WithEvents lblEnterClaimed As System.Windows.Forms.Label
    Friend WithEvents lblenterAgreed As System.Windows.Forms.Label
    Friend WithEvents txtTitle As System.Windows.Forms.TextBox
    Friend WithEvents txtEstimated As System.Windows.Forms.TextBox
    Friend WithEvents txtClaimed As System.Windows.Forms.TextBox
    Friend WithEvents txtAgreed As System.Windows.Forms.TextBox
    Friend WithEvents lblCurrenySymbol1 As System.Windows.Forms.Label
    Friend WithEvents lblCurrenySymbol2 As System.Windows.Forms.Label
    Friend WithEvents lblCurrenySymbol3 As System.Windows.Forms.Label
End Class
