<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewAdditionalPayment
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
        Me.lblCurrenySymbol1 = New System.Windows.Forms.Label
        Me.txtCost = New System.Windows.Forms.TextBox
        Me.txtTitle = New System.Windows.Forms.TextBox
        Me.lblEnterCost = New System.Windows.Forms.Label
        Me.lblEnterTitle = New System.Windows.Forms.Label
        Me.lblTitle = New System.Windows.Forms.Label
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.SuspendLayout()
        '
        'lblCurrenySymbol1
        '
        Me.lblCurrenySymbol1.AutoSize = True
        Me.lblCurrenySymbol1.Location = New System.Drawing.Point(108, 90)
        Me.lblCurrenySymbol1.Name = "lblCurrenySymbol1"
        Me.lblCurrenySymbol1.Size = New System.Drawing.Size(13, 13)
        Me.lblCurrenySymbol1.TabIndex = 32
        Me.lblCurrenySymbol1.Text = "£"
        '
        'txtCost
        '
        Me.txtCost.Location = New System.Drawing.Point(124, 87)
        Me.txtCost.Name = "txtCost"
        Me.txtCost.Size = New System.Drawing.Size(126, 20)
        Me.txtCost.TabIndex = 1
        '
        'txtTitle
        '
        Me.txtTitle.Location = New System.Drawing.Point(21, 56)
        Me.txtTitle.Name = "txtTitle"
        Me.txtTitle.Size = New System.Drawing.Size(229, 20)
        Me.txtTitle.TabIndex = 0
        '
        'lblEnterCost
        '
        Me.lblEnterCost.AutoSize = True
        Me.lblEnterCost.Location = New System.Drawing.Point(18, 90)
        Me.lblEnterCost.Name = "lblEnterCost"
        Me.lblEnterCost.Size = New System.Drawing.Size(31, 13)
        Me.lblEnterCost.TabIndex = 29
        Me.lblEnterCost.Text = "Cost:"
        '
        'lblEnterTitle
        '
        Me.lblEnterTitle.AutoSize = True
        Me.lblEnterTitle.Location = New System.Drawing.Point(18, 40)
        Me.lblEnterTitle.Name = "lblEnterTitle"
        Me.lblEnterTitle.Size = New System.Drawing.Size(118, 13)
        Me.lblEnterTitle.TabIndex = 28
        Me.lblEnterTitle.Text = "Additional payment title:"
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitle.Location = New System.Drawing.Point(18, 14)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(188, 13)
        Me.lblTitle.TabIndex = 27
        Me.lblTitle.Text = "Enter additional payment details"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(175, 152)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(94, 152)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Black
        Me.GroupBox1.Location = New System.Drawing.Point(21, 133)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(230, 1)
        Me.GroupBox1.TabIndex = 33
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "GroupBox1"
        '
        'frmNewAdditionalPayment
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(272, 193)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.lblCurrenySymbol1)
        Me.Controls.Add(Me.txtCost)
        Me.Controls.Add(Me.txtTitle)
        Me.Controls.Add(Me.lblEnterCost)
        Me.Controls.Add(Me.lblEnterTitle)
        Me.Controls.Add(Me.lblTitle)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmNewAdditionalPayment"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Add Additional Payment"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblCurrenySymbol1 As System.Windows.Forms.Label
    Friend WithEvents txtCost As System.Windows.Forms.TextBox
    Friend WithEvents txtTitle As System.Windows.Forms.TextBox
    Friend WithEvents lblEnterCost As System.Windows.Forms.Label
    Friend WithEvents lblEnterTitle As System.Windows.Forms.Label
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
End Class
