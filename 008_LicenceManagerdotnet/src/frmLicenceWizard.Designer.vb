Partial Class frmLicenceWizard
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

    Friend WithEvents SaveFileDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents lblSubscriptionMessage As System.Windows.Forms.Label
    Friend WithEvents Wizard1 As ActiproSoftware.Wizard.Wizard
    Friend WithEvents WizardPage1 As ActiproSoftware.Wizard.WizardPage
    Friend WithEvents WizardPage2 As ActiproSoftware.Wizard.WizardPage
    Friend WithEvents WizardPage3 As ActiproSoftware.Wizard.WizardPage
    Friend WithEvents radNew As System.Windows.Forms.RadioButton
    Friend WithEvents radExisting As System.Windows.Forms.RadioButton
    Friend WithEvents lblLocationOfLicenceFile As System.Windows.Forms.Label
    Friend WithEvents txtLocation As System.Windows.Forms.TextBox
    Friend WithEvents cmdBrowse As System.Windows.Forms.Button
    Friend WithEvents lblUnlockText As System.Windows.Forms.Label
    Friend WithEvents txtUnlockCode As System.Windows.Forms.TextBox
    Friend WithEvents txtLicCode As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmdUnlock As System.Windows.Forms.Button
    Friend WithEvents chkBackup As System.Windows.Forms.CheckBox
    Friend WithEvents txtBackupFile As System.Windows.Forms.TextBox
    Friend WithEvents cmdBrowseBackup As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents OpenFileDialog As System.Windows.Forms.OpenFileDialog

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLicenceWizard))
        Me.SaveFileDialog = New System.Windows.Forms.SaveFileDialog
        Me.lblSubscriptionMessage = New System.Windows.Forms.Label
        Me.Wizard1 = New ActiproSoftware.Wizard.Wizard
        Me.WizardPage1 = New ActiproSoftware.Wizard.WizardPage
        Me.radExisting = New System.Windows.Forms.RadioButton
        Me.radNew = New System.Windows.Forms.RadioButton
        Me.WizardPage2 = New ActiproSoftware.Wizard.WizardPage
        Me.Label3 = New System.Windows.Forms.Label
        Me.cmdBrowseBackup = New System.Windows.Forms.Button
        Me.txtBackupFile = New System.Windows.Forms.TextBox
        Me.chkBackup = New System.Windows.Forms.CheckBox
        Me.lblLocationOfLicenceFile = New System.Windows.Forms.Label
        Me.txtLocation = New System.Windows.Forms.TextBox
        Me.cmdBrowse = New System.Windows.Forms.Button
        Me.WizardPage3 = New ActiproSoftware.Wizard.WizardPage
        Me.lblUnlockText = New System.Windows.Forms.Label
        Me.txtUnlockCode = New System.Windows.Forms.TextBox
        Me.txtLicCode = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.cmdUnlock = New System.Windows.Forms.Button
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog
        Me.Wizard1.SuspendLayout()
        Me.WizardPage1.SuspendLayout()
        Me.WizardPage2.SuspendLayout()
        Me.WizardPage3.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblSubscriptionMessage
        '
        Me.lblSubscriptionMessage.Location = New System.Drawing.Point(0, 0)
        Me.lblSubscriptionMessage.Name = "lblSubscriptionMessage"
        Me.lblSubscriptionMessage.Size = New System.Drawing.Size(312, 216)
        Me.lblSubscriptionMessage.TabIndex = 3
        Me.lblSubscriptionMessage.Text = "Label3"
        '
        'Wizard1
        '
        Me.Wizard1.ButtonAreaBackColor = System.Drawing.Color.White
        Me.Wizard1.ButtonAreaHeight = 30
        Me.Wizard1.ButtonFlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Wizard1.Controls.Add(Me.WizardPage1)
        Me.Wizard1.Controls.Add(Me.WizardPage2)
        Me.Wizard1.Controls.Add(Me.WizardPage3)
        Me.Wizard1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Wizard1.FormAcceptButton = CType(2, ActiproSoftware.Wizard.WizardAcceptButtonDefault)
        Me.Wizard1.FormCancelButton = CType(1, ActiproSoftware.Wizard.WizardCancelButtonDefault)
        Me.Wizard1.HeaderBackColor = System.Drawing.Color.LightSteelBlue
        Me.Wizard1.HeaderImage = CType(resources.GetObject("Wizard1.HeaderImage"), System.Drawing.Image)
        Me.Wizard1.HelpButtonWidth = 0
        Me.Wizard1.Location = New System.Drawing.Point(0, 0)
        Me.Wizard1.Name = "Wizard1"
        Me.Wizard1.PageCaptionFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Wizard1.PageDescriptionFont = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Wizard1.Pages.AddRange(New ActiproSoftware.Wizard.WizardPage() {Me.WizardPage1, Me.WizardPage2, Me.WizardPage3})
        Me.Wizard1.Size = New System.Drawing.Size(346, 408)
        Me.Wizard1.TabIndex = 6
        '
        'WizardPage1
        '
        Me.WizardPage1.Controls.Add(Me.radExisting)
        Me.WizardPage1.Controls.Add(Me.radNew)
        Me.WizardPage1.Controls.Add(Me.lblSubscriptionMessage)
        Me.WizardPage1.Location = New System.Drawing.Point(17, 76)
        Me.WizardPage1.Name = "WizardPage1"
        Me.WizardPage1.PageCaption = "Software Subscription Security"
        Me.WizardPage1.PageDescription = "Choose between a new or an existing licence."
        Me.WizardPage1.Size = New System.Drawing.Size(312, 281)
        Me.WizardPage1.TabIndex = 13
        '
        'radExisting
        '
        Me.radExisting.Location = New System.Drawing.Point(8, 248)
        Me.radExisting.Name = "radExisting"
        Me.radExisting.Size = New System.Drawing.Size(104, 20)
        Me.radExisting.TabIndex = 5
        Me.radExisting.Text = "Existing "
        '
        'radNew
        '
        Me.radNew.Location = New System.Drawing.Point(8, 224)
        Me.radNew.Name = "radNew"
        Me.radNew.Size = New System.Drawing.Size(104, 16)
        Me.radNew.TabIndex = 4
        Me.radNew.Text = "New "
        '
        'WizardPage2
        '
        Me.WizardPage2.Controls.Add(Me.Label3)
        Me.WizardPage2.Controls.Add(Me.cmdBrowseBackup)
        Me.WizardPage2.Controls.Add(Me.txtBackupFile)
        Me.WizardPage2.Controls.Add(Me.chkBackup)
        Me.WizardPage2.Controls.Add(Me.lblLocationOfLicenceFile)
        Me.WizardPage2.Controls.Add(Me.txtLocation)
        Me.WizardPage2.Controls.Add(Me.cmdBrowse)
        Me.WizardPage2.Location = New System.Drawing.Point(17, 76)
        Me.WizardPage2.Name = "WizardPage2"
        Me.WizardPage2.Size = New System.Drawing.Size(312, 281)
        Me.WizardPage2.TabIndex = 14
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 168)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(192, 16)
        Me.Label3.TabIndex = 13
        Me.Label3.Text = "Choose Licence Location:"
        '
        'cmdBrowseBackup
        '
        Me.cmdBrowseBackup.BackColor = System.Drawing.Color.LightSteelBlue
        Me.cmdBrowseBackup.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdBrowseBackup.Location = New System.Drawing.Point(272, 247)
        Me.cmdBrowseBackup.Name = "cmdBrowseBackup"
        Me.cmdBrowseBackup.Size = New System.Drawing.Size(26, 22)
        Me.cmdBrowseBackup.TabIndex = 12
        Me.cmdBrowseBackup.Text = "..."
        Me.cmdBrowseBackup.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdBrowseBackup.UseVisualStyleBackColor = False
        Me.cmdBrowseBackup.Visible = False
        '
        'txtBackupFile
        '
        Me.txtBackupFile.BackColor = System.Drawing.Color.White
        Me.txtBackupFile.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtBackupFile.Location = New System.Drawing.Point(8, 248)
        Me.txtBackupFile.Name = "txtBackupFile"
        Me.txtBackupFile.ReadOnly = True
        Me.txtBackupFile.Size = New System.Drawing.Size(256, 20)
        Me.txtBackupFile.TabIndex = 11
        Me.txtBackupFile.Visible = False
        '
        'chkBackup
        '
        Me.chkBackup.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkBackup.Location = New System.Drawing.Point(8, 232)
        Me.chkBackup.Name = "chkBackup"
        Me.chkBackup.Size = New System.Drawing.Size(168, 16)
        Me.chkBackup.TabIndex = 10
        Me.chkBackup.Text = "  Create Backup?"
        Me.chkBackup.Visible = False
        '
        'lblLocationOfLicenceFile
        '
        Me.lblLocationOfLicenceFile.Location = New System.Drawing.Point(8, 8)
        Me.lblLocationOfLicenceFile.Name = "lblLocationOfLicenceFile"
        Me.lblLocationOfLicenceFile.Size = New System.Drawing.Size(296, 144)
        Me.lblLocationOfLicenceFile.TabIndex = 9
        Me.lblLocationOfLicenceFile.Text = "Label3"
        '
        'txtLocation
        '
        Me.txtLocation.BackColor = System.Drawing.Color.White
        Me.txtLocation.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtLocation.Location = New System.Drawing.Point(8, 184)
        Me.txtLocation.Name = "txtLocation"
        Me.txtLocation.ReadOnly = True
        Me.txtLocation.Size = New System.Drawing.Size(256, 20)
        Me.txtLocation.TabIndex = 6
        '
        'cmdBrowse
        '
        Me.cmdBrowse.BackColor = System.Drawing.Color.LightSteelBlue
        Me.cmdBrowse.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdBrowse.Location = New System.Drawing.Point(272, 183)
        Me.cmdBrowse.Name = "cmdBrowse"
        Me.cmdBrowse.Size = New System.Drawing.Size(26, 22)
        Me.cmdBrowse.TabIndex = 5
        Me.cmdBrowse.Text = "..."
        Me.cmdBrowse.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdBrowse.UseVisualStyleBackColor = False
        '
        'WizardPage3
        '
        Me.WizardPage3.Controls.Add(Me.lblUnlockText)
        Me.WizardPage3.Controls.Add(Me.txtUnlockCode)
        Me.WizardPage3.Controls.Add(Me.txtLicCode)
        Me.WizardPage3.Controls.Add(Me.Label2)
        Me.WizardPage3.Controls.Add(Me.Label1)
        Me.WizardPage3.Controls.Add(Me.cmdUnlock)
        Me.WizardPage3.Location = New System.Drawing.Point(17, 76)
        Me.WizardPage3.Name = "WizardPage3"
        Me.WizardPage3.PageCaption = "Unlock Licence"
        Me.WizardPage3.PageDescription = "Unlock a licence for this machine."
        Me.WizardPage3.Size = New System.Drawing.Size(312, 281)
        Me.WizardPage3.TabIndex = 15
        '
        'lblUnlockText
        '
        Me.lblUnlockText.Location = New System.Drawing.Point(8, 8)
        Me.lblUnlockText.Name = "lblUnlockText"
        Me.lblUnlockText.Size = New System.Drawing.Size(296, 128)
        Me.lblUnlockText.TabIndex = 15
        Me.lblUnlockText.Text = "Label3"
        '
        'txtUnlockCode
        '
        Me.txtUnlockCode.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtUnlockCode.Location = New System.Drawing.Point(8, 224)
        Me.txtUnlockCode.Name = "txtUnlockCode"
        Me.txtUnlockCode.Size = New System.Drawing.Size(288, 20)
        Me.txtUnlockCode.TabIndex = 9
        '
        'txtLicCode
        '
        Me.txtLicCode.BackColor = System.Drawing.Color.White
        Me.txtLicCode.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtLicCode.Location = New System.Drawing.Point(8, 168)
        Me.txtLicCode.Name = "txtLicCode"
        Me.txtLicCode.ReadOnly = True
        Me.txtLicCode.Size = New System.Drawing.Size(288, 20)
        Me.txtLicCode.TabIndex = 8
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 208)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(192, 24)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "Unlock Code:"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 152)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(192, 24)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "Request Code:"
        '
        'cmdUnlock
        '
        Me.cmdUnlock.BackColor = System.Drawing.Color.LightSteelBlue
        Me.cmdUnlock.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdUnlock.Location = New System.Drawing.Point(224, 248)
        Me.cmdUnlock.Name = "cmdUnlock"
        Me.cmdUnlock.Size = New System.Drawing.Size(72, 24)
        Me.cmdUnlock.TabIndex = 12
        Me.cmdUnlock.Text = "Unlock"
        Me.cmdUnlock.UseVisualStyleBackColor = False
        '
        'frmLicenceWizard
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(346, 408)
        Me.Controls.Add(Me.Wizard1)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmLicenceWizard"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Licence Wizard"
        Me.Wizard1.ResumeLayout(False)
        Me.Wizard1.PerformLayout()
        Me.WizardPage1.ResumeLayout(False)
        Me.WizardPage2.ResumeLayout(False)
        Me.WizardPage2.PerformLayout()
        Me.WizardPage3.ResumeLayout(False)
        Me.WizardPage3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
