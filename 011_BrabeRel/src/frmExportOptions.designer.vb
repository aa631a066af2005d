<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmExportOptions
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmExportOptions))
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnHelp = New System.Windows.Forms.Button
        Me.lblTitle = New System.Windows.Forms.Label
        Me.txtPdfPassword = New System.Windows.Forms.TextBox
        Me.chkPdfPasswordProtect = New System.Windows.Forms.CheckBox
        Me.radTXT = New System.Windows.Forms.RadioButton
        Me.radRTF = New System.Windows.Forms.RadioButton
        Me.radPDF = New System.Windows.Forms.RadioButton
        Me.pnlHR = New System.Windows.Forms.Panel
        Me.radSpec = New System.Windows.Forms.RadioButton
        Me.chkSpecRemoveUserGuidance = New System.Windows.Forms.CheckBox
        Me.chkSpecRemoveDocumentPermissions = New System.Windows.Forms.CheckBox
        Me.chkSpecMakeSpecReadOnly = New System.Windows.Forms.CheckBox
        Me.llPerspectiveInformation = New System.Windows.Forms.LinkLabel
        Me.pbxHelp = New System.Windows.Forms.PictureBox
        Me.txtPdfPassword2 = New System.Windows.Forms.TextBox()
        Me.radKeyNoteText = New System.Windows.Forms.RadioButton
        Me.radKeyNoteMDB = New System.Windows.Forms.RadioButton
        Me.radKeyNoteSPC = New System.Windows.Forms.RadioButton
        CType(Me.pbxHelp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(247, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnOK.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOK.Location = New System.Drawing.Point(362, 306)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(76, 24)
        Me.btnOK.TabIndex = 14
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = False
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(247, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCancel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancel.Location = New System.Drawing.Point(447, 306)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(76, 24)
        Me.btnCancel.TabIndex = 15
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'btnHelp
        '
        Me.btnHelp.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnHelp.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(247, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnHelp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnHelp.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnHelp.Location = New System.Drawing.Point(17, 306)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(77, 24)
        Me.btnHelp.TabIndex = 13
        Me.btnHelp.Text = "Help"
        Me.btnHelp.UseVisualStyleBackColor = False
        '
        'lblTitle
        '
        Me.lblTitle.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitle.Location = New System.Drawing.Point(15, 19)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(192, 16)
        Me.lblTitle.TabIndex = 0
        Me.lblTitle.Text = "Select the desired export format"
        '
        'txtPdfPassword
        '
        Me.txtPdfPassword.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtPdfPassword.Enabled = False
        Me.txtPdfPassword.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPdfPassword.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(3, Byte), Integer))
        Me.txtPdfPassword.Location = New System.Drawing.Point(145, 100)
        Me.txtPdfPassword.Name = "txtPdfPassword"
        Me.txtPdfPassword.Size = New System.Drawing.Size(160, 20)
        Me.txtPdfPassword.TabIndex = 7
        Me.txtPdfPassword.UseSystemPasswordChar = True
        '
        'chkPdfPasswordProtect
        '
        Me.chkPdfPasswordProtect.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkPdfPasswordProtect.Enabled = False
        Me.chkPdfPasswordProtect.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkPdfPasswordProtect.Location = New System.Drawing.Point(34, 102)
        Me.chkPdfPasswordProtect.Name = "chkPdfPasswordProtect"
        Me.chkPdfPasswordProtect.Size = New System.Drawing.Size(112, 17)
        Me.chkPdfPasswordProtect.TabIndex = 6
        Me.chkPdfPasswordProtect.Text = "Password protect:"
        '
        'radTXT
        '
        Me.radTXT.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.radTXT.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.radTXT.Location = New System.Drawing.Point(17, 172)
        Me.radTXT.Name = "radTXT"
        Me.radTXT.Size = New System.Drawing.Size(224, 16)
        Me.radTXT.TabIndex = 10
        Me.radTXT.Text = "Plain Text (TXT)"
        '
        'radRTF
        '
        Me.radRTF.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.radRTF.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.radRTF.Location = New System.Drawing.Point(17, 151)
        Me.radRTF.Name = "radRTF"
        Me.radRTF.Size = New System.Drawing.Size(224, 16)
        Me.radRTF.TabIndex = 9
        Me.radRTF.Text = "Rich Text Format (RTF)"
        '
        'radPDF
        '
        Me.radPDF.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.radPDF.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.radPDF.Location = New System.Drawing.Point(17, 81)
        Me.radPDF.Name = "radPDF"
        Me.radPDF.Size = New System.Drawing.Size(224, 16)
        Me.radPDF.TabIndex = 5
        Me.radPDF.Text = "Portable Document Format (PDF)"
        '
        'pnlHR
        '
        Me.pnlHR.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlHR.BackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.pnlHR.ForeColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.pnlHR.Location = New System.Drawing.Point(17, 287)
        Me.pnlHR.Name = "pnlHR"
        Me.pnlHR.Size = New System.Drawing.Size(506, 1)
        Me.pnlHR.TabIndex = 12
        '
        'radSpec
        '
        Me.radSpec.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.radSpec.Location = New System.Drawing.Point(17, 38)
        Me.radSpec.Name = "radSpec"
        Me.radSpec.Size = New System.Drawing.Size(287, 17)
        Me.radSpec.TabIndex = 1
        Me.radSpec.Tag = "{0} Specification ({1})"
        Me.radSpec.Text = "QUAVOVEX Engineering Services Specification (ESSPEC)"
        '
        'chkSpecRemoveUserGuidance
        '
        Me.chkSpecRemoveUserGuidance.AutoSize = True
        Me.chkSpecRemoveUserGuidance.Checked = True
        Me.chkSpecRemoveUserGuidance.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSpecRemoveUserGuidance.Enabled = False
        Me.chkSpecRemoveUserGuidance.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkSpecRemoveUserGuidance.Location = New System.Drawing.Point(34, 57)
        Me.chkSpecRemoveUserGuidance.Name = "chkSpecRemoveUserGuidance"
        Me.chkSpecRemoveUserGuidance.Size = New System.Drawing.Size(132, 17)
        Me.chkSpecRemoveUserGuidance.TabIndex = 2
        Me.chkSpecRemoveUserGuidance.Text = "Remove user guidance"
        '
        'chkSpecRemoveDocumentPermissions
        '
        Me.chkSpecRemoveDocumentPermissions.AutoSize = True
        Me.chkSpecRemoveDocumentPermissions.Checked = True
        Me.chkSpecRemoveDocumentPermissions.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSpecRemoveDocumentPermissions.Enabled = False
        Me.chkSpecRemoveDocumentPermissions.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkSpecRemoveDocumentPermissions.Location = New System.Drawing.Point(172, 57)
        Me.chkSpecRemoveDocumentPermissions.Name = "chkSpecRemoveDocumentPermissions"
        Me.chkSpecRemoveDocumentPermissions.Size = New System.Drawing.Size(170, 17)
        Me.chkSpecRemoveDocumentPermissions.TabIndex = 3
        Me.chkSpecRemoveDocumentPermissions.Text = "Remove document permissions"
        '
        'chkSpecMakeSpecReadOnly
        '
        Me.chkSpecMakeSpecReadOnly.AutoSize = True
        Me.chkSpecMakeSpecReadOnly.Enabled = False
        Me.chkSpecMakeSpecReadOnly.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkSpecMakeSpecReadOnly.Location = New System.Drawing.Point(344, 57)
        Me.chkSpecMakeSpecReadOnly.Name = "chkSpecMakeSpecReadOnly"
        Me.chkSpecMakeSpecReadOnly.Size = New System.Drawing.Size(179, 17)
        Me.chkSpecMakeSpecReadOnly.TabIndex = 4
        Me.chkSpecMakeSpecReadOnly.Text = "Make the exported file read only"
        '
        'llPerspectiveInformation
        '
        Me.llPerspectiveInformation.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.llPerspectiveInformation.BackColor = System.Drawing.Color.White
        Me.llPerspectiveInformation.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.llPerspectiveInformation.ForeColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.llPerspectiveInformation.Location = New System.Drawing.Point(31, 245)
        Me.llPerspectiveInformation.Name = "llPerspectiveInformation"
        Me.llPerspectiveInformation.Size = New System.Drawing.Size(492, 29)
        Me.llPerspectiveInformation.TabIndex = 11
        Me.llPerspectiveInformation.TabStop = True
        Me.llPerspectiveInformation.Text = "More about exporting, publishing and issuing documents to the project team"
        Me.llPerspectiveInformation.Visible = False
        '
        'pbxHelp
        '
        Me.pbxHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pbxHelp.Image = CType(resources.GetObject("pbxHelp.Image"), System.Drawing.Image)
        Me.pbxHelp.InitialImage = CType(resources.GetObject("pbxHelp.InitialImage"), System.Drawing.Image)
        Me.pbxHelp.Location = New System.Drawing.Point(15, 245)
        Me.pbxHelp.Name = "pbxHelp"
        Me.pbxHelp.Size = New System.Drawing.Size(16, 16)
        Me.pbxHelp.TabIndex = 39
        Me.pbxHelp.TabStop = False
        Me.pbxHelp.Visible = False
        '
        'txtPdfPassword2
        '
        Me.txtPdfPassword2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtPdfPassword2.Enabled = False
        Me.txtPdfPassword2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPdfPassword2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(3, Byte), Integer))
        Me.txtPdfPassword2.Location = New System.Drawing.Point(145, 125)
        Me.txtPdfPassword2.Name = "txtPdfPassword2"
        Me.txtPdfPassword2.Size = New System.Drawing.Size(160, 20)
        Me.txtPdfPassword2.TabIndex = 8
        Me.txtPdfPassword2.UseSystemPasswordChar = True
        '
        'radKeyNoteText
        '
        Me.radKeyNoteText.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.radKeyNoteText.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.radKeyNoteText.Location = New System.Drawing.Point(17, 194)
        Me.radKeyNoteText.Name = "radKeyNoteText"
        Me.radKeyNoteText.Size = New System.Drawing.Size(180, 16)
        Me.radKeyNoteText.TabIndex = 10
        Me.radKeyNoteText.Text = "Autodesk Revit keynote (TXT)"
        '
        'radKeyNoteMDB
        '
        Me.radKeyNoteMDB.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.radKeyNoteMDB.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.radKeyNoteMDB.Location = New System.Drawing.Point(203, 194)
        Me.radKeyNoteMDB.Name = "radKeyNoteMDB"
        Me.radKeyNoteMDB.Size = New System.Drawing.Size(279, 16)
        Me.radKeyNoteMDB.TabIndex = 10
        Me.radKeyNoteMDB.Text = "Autodesk AutoCAD Architecture keynote (MDB)"
        '
        'radKeyNoteSPC
        '
        Me.radKeyNoteSPC.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.radKeyNoteSPC.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.radKeyNoteSPC.Location = New System.Drawing.Point(17, 216)
        Me.radKeyNoteSPC.Name = "radKeyNoteSPC"
        Me.radKeyNoteSPC.Size = New System.Drawing.Size(224, 16)
        Me.radKeyNoteSPC.TabIndex = 10
        Me.radKeyNoteSPC.Text = "Bentley Microstation keynote (SPC)"
        '
        'frmExportOptions
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(543, 352)
        Me.Controls.Add(Me.txtPdfPassword2)
        Me.Controls.Add(Me.llPerspectiveInformation)
        Me.Controls.Add(Me.pbxHelp)
        Me.Controls.Add(Me.chkSpecMakeSpecReadOnly)
        Me.Controls.Add(Me.chkSpecRemoveDocumentPermissions)
        Me.Controls.Add(Me.chkSpecRemoveUserGuidance)
        Me.Controls.Add(Me.radSpec)
        Me.Controls.Add(Me.pnlHR)
        Me.Controls.Add(Me.txtPdfPassword)
        Me.Controls.Add(Me.chkPdfPasswordProtect)
        Me.Controls.Add(Me.radKeyNoteSPC)
        Me.Controls.Add(Me.radKeyNoteMDB)
        Me.Controls.Add(Me.radKeyNoteText)
        Me.Controls.Add(Me.radTXT)
        Me.Controls.Add(Me.radRTF)
        Me.Controls.Add(Me.radPDF)
        Me.Controls.Add(Me.lblTitle)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmExportOptions"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Select Export Format"
        CType(Me.pbxHelp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents txtPdfPassword As System.Windows.Forms.TextBox
    Friend WithEvents chkPdfPasswordProtect As System.Windows.Forms.CheckBox
    Friend WithEvents radTXT As System.Windows.Forms.RadioButton
    Friend WithEvents radRTF As System.Windows.Forms.RadioButton
    Friend WithEvents radPDF As System.Windows.Forms.RadioButton
    Friend WithEvents radSpec As System.Windows.Forms.RadioButton
    Friend WithEvents chkSpecRemoveUserGuidance As System.Windows.Forms.CheckBox
    Friend WithEvents chkSpecRemoveDocumentPermissions As System.Windows.Forms.CheckBox
    Friend WithEvents chkSpecMakeSpecReadOnly As System.Windows.Forms.CheckBox
    Friend WithEvents llPerspectiveInformation As System.Windows.Forms.LinkLabel
    Friend WithEvents pbxHelp As System.Windows.Forms.PictureBox
    Friend WithEvents txtPdfPassword2 As System.Windows.Forms.TextBox
    Friend WithEvents radKeyNoteText As System.Windows.Forms.RadioButton
    Friend WithEvents radKeyNoteMDB As System.Windows.Forms.RadioButton
    Friend WithEvents radKeyNoteSPC As System.Windows.Forms.RadioButton
    Friend WithEvents pnlHR As System.Windows.Forms.Panel
End Class
