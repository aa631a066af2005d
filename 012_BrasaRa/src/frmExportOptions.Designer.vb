<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmExportOptions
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
        Dim Label1 As System.Windows.Forms.Label
        Dim Panel1 As System.Windows.Forms.Panel
        Me.rbPDF = New System.Windows.Forms.RadioButton
        Me.cbPDFpassword = New System.Windows.Forms.CheckBox
        Me.rbRTF = New System.Windows.Forms.RadioButton
        Me.tbPassword1 = New System.Windows.Forms.TextBox
        Me.tbPassword2 = New System.Windows.Forms.TextBox
        Me.rbPlainText = New System.Windows.Forms.RadioButton
        Me.btnHelp = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.radExportKNSpc = New System.Windows.Forms.RadioButton
        Me.radExportKNMdb = New System.Windows.Forms.RadioButton
        Me.radExportKNTxt = New System.Windows.Forms.RadioButton
        Label1 = New System.Windows.Forms.Label
        Panel1 = New System.Windows.Forms.Panel
        Me.SuspendLayout()
        '
        'Label1
        '
        Label1.AutoSize = True
        Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Label1.Location = New System.Drawing.Point(18, 18)
        Label1.Name = "Label1"
        Label1.Size = New System.Drawing.Size(180, 13)
        Label1.TabIndex = 0
        Label1.Text = "Select the format to export to:"
        '
        'Panel1
        '
        Panel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Panel1.Location = New System.Drawing.Point(21, 281)
        Panel1.Name = "Panel1"
        Panel1.Size = New System.Drawing.Size(280, 1)
        Panel1.TabIndex = 7
        '
        'rbPDF
        '
        Me.rbPDF.AutoSize = True
        Me.rbPDF.Checked = True
        Me.rbPDF.Location = New System.Drawing.Point(21, 79)
        Me.rbPDF.Name = "rbPDF"
        Me.rbPDF.Size = New System.Drawing.Size(183, 17)
        Me.rbPDF.TabIndex = 1
        Me.rbPDF.TabStop = True
        Me.rbPDF.Text = "Portable Document Format (PDF)"
        Me.rbPDF.UseVisualStyleBackColor = True
        '
        'cbPDFpassword
        '
        Me.cbPDFpassword.AutoSize = True
        Me.cbPDFpassword.Location = New System.Drawing.Point(42, 105)
        Me.cbPDFpassword.Name = "cbPDFpassword"
        Me.cbPDFpassword.Size = New System.Drawing.Size(114, 17)
        Me.cbPDFpassword.TabIndex = 2
        Me.cbPDFpassword.Text = "Password protect:"
        Me.cbPDFpassword.UseVisualStyleBackColor = True
        '
        'rbRTF
        '
        Me.rbRTF.AutoSize = True
        Me.rbRTF.Location = New System.Drawing.Point(21, 157)
        Me.rbRTF.Name = "rbRTF"
        Me.rbRTF.Size = New System.Drawing.Size(137, 17)
        Me.rbRTF.TabIndex = 5
        Me.rbRTF.Text = "Rich Text Format (RTF)"
        Me.rbRTF.UseVisualStyleBackColor = True
        '
        'tbPassword1
        '
        Me.tbPassword1.Enabled = False
        Me.tbPassword1.Location = New System.Drawing.Point(162, 103)
        Me.tbPassword1.Name = "tbPassword1"
        Me.tbPassword1.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.tbPassword1.Size = New System.Drawing.Size(139, 21)
        Me.tbPassword1.TabIndex = 3
        '
        'tbPassword2
        '
        Me.tbPassword2.Enabled = False
        Me.tbPassword2.Location = New System.Drawing.Point(162, 131)
        Me.tbPassword2.Name = "tbPassword2"
        Me.tbPassword2.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.tbPassword2.Size = New System.Drawing.Size(139, 21)
        Me.tbPassword2.TabIndex = 4
        '
        'rbPlainText
        '
        Me.rbPlainText.AutoSize = True
        Me.rbPlainText.Location = New System.Drawing.Point(21, 180)
        Me.rbPlainText.Name = "rbPlainText"
        Me.rbPlainText.Size = New System.Drawing.Size(101, 17)
        Me.rbPlainText.TabIndex = 6
        Me.rbPlainText.Text = "Plain Text (TXT)"
        Me.rbPlainText.UseVisualStyleBackColor = True
        '
        'btnHelp
        '
        Me.btnHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnHelp.Location = New System.Drawing.Point(21, 288)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(75, 23)
        Me.btnHelp.TabIndex = 8
        Me.btnHelp.Text = "Help"
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(226, 288)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 10
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(145, 288)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 9
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(18, 43)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(283, 33)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "Please note that only exported PDF documents will retain all of the advanced publ" & _
            "ishing features."
        '
        'radExportKNSpc
        '
        Me.radExportKNSpc.AutoSize = True
        Me.radExportKNSpc.Location = New System.Drawing.Point(21, 249)
        Me.radExportKNSpc.Name = "radExportKNSpc"
        Me.radExportKNSpc.Size = New System.Drawing.Size(194, 17)
        Me.radExportKNSpc.TabIndex = 8
        Me.radExportKNSpc.TabStop = True
        Me.radExportKNSpc.Text = "Bentley Microstation keynote (SPC)"
        Me.radExportKNSpc.UseVisualStyleBackColor = True
        Me.radExportKNSpc.Visible = False
        '
        'radExportKNMdb
        '
        Me.radExportKNMdb.AutoSize = True
        Me.radExportKNMdb.Location = New System.Drawing.Point(21, 226)
        Me.radExportKNMdb.Name = "radExportKNMdb"
        Me.radExportKNMdb.Size = New System.Drawing.Size(253, 17)
        Me.radExportKNMdb.TabIndex = 7
        Me.radExportKNMdb.TabStop = True
        Me.radExportKNMdb.Text = "Autodesk AutoCAD Architecture keynote (MDB)"
        Me.radExportKNMdb.UseVisualStyleBackColor = True
        Me.radExportKNMdb.Visible = False
        '
        'radExportKNTxt
        '
        Me.radExportKNTxt.AutoSize = True
        Me.radExportKNTxt.Location = New System.Drawing.Point(21, 203)
        Me.radExportKNTxt.Name = "radExportKNTxt"
        Me.radExportKNTxt.Size = New System.Drawing.Size(169, 17)
        Me.radExportKNTxt.TabIndex = 6
        Me.radExportKNTxt.TabStop = True
        Me.radExportKNTxt.Text = "Autodesk Revit keynote (TXT)"
        Me.radExportKNTxt.UseVisualStyleBackColor = True
        Me.radExportKNTxt.Visible = False
        '
        'frmExportOptions
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(325, 328)
        Me.Controls.Add(Me.radExportKNSpc)
        Me.Controls.Add(Me.radExportKNMdb)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.radExportKNTxt)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Panel1)
        Me.Controls.Add(Me.rbPlainText)
        Me.Controls.Add(Me.tbPassword2)
        Me.Controls.Add(Me.tbPassword1)
        Me.Controls.Add(Me.rbRTF)
        Me.Controls.Add(Me.cbPDFpassword)
        Me.Controls.Add(Me.rbPDF)
        Me.Controls.Add(Label1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmExportOptions"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Export"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents rbPDF As System.Windows.Forms.RadioButton
    Friend WithEvents cbPDFpassword As System.Windows.Forms.CheckBox
    Friend WithEvents rbRTF As System.Windows.Forms.RadioButton
    Friend WithEvents tbPassword1 As System.Windows.Forms.TextBox
    Friend WithEvents tbPassword2 As System.Windows.Forms.TextBox
    Friend WithEvents rbPlainText As System.Windows.Forms.RadioButton
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents radExportKNSpc As System.Windows.Forms.RadioButton
    Friend WithEvents radExportKNMdb As System.Windows.Forms.RadioButton
    Friend WithEvents radExportKNTxt As System.Windows.Forms.RadioButton
End Class
