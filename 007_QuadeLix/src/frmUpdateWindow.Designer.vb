<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUpdateWindow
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblTitle = New System.Windows.Forms.Label
        Me.lblVersion = New System.Windows.Forms.Label
        Me.linkInfo = New System.Windows.Forms.LinkLabel
        Me.linkDownload = New System.Windows.Forms.LinkLabel
        Me.btnClose = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.Location = New System.Drawing.Point(12, 12)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Text = "An update is available for QUAVOVEX Tools."
        '
        'lblVersion
        '
        Me.lblVersion.AutoSize = True
        Me.lblVersion.Location = New System.Drawing.Point(12, 36)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Text = "The latest version is {0}."
        '
        'linkInfo
        '
        Me.linkInfo.AutoSize = True
        Me.linkInfo.Location = New System.Drawing.Point(12, 64)
        Me.linkInfo.Name = "linkInfo"
        Me.linkInfo.TabIndex = 0
        Me.linkInfo.Text = "What is new in this update"
        '
        'linkDownload
        '
        Me.linkDownload.AutoSize = True
        Me.linkDownload.Location = New System.Drawing.Point(12, 86)
        Me.linkDownload.Name = "linkDownload"
        Me.linkDownload.TabIndex = 1
        Me.linkDownload.Text = "Download the update"
        '
        'btnClose
        '
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(217, 116)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 2
        Me.btnClose.Text = "Close"
        '
        'frmUpdateWindow
        '
        Me.AcceptButton = Me.btnClose
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(304, 151)
        Me.Controls.Add(Me.lblTitle)
        Me.Controls.Add(Me.lblVersion)
        Me.Controls.Add(Me.linkInfo)
        Me.Controls.Add(Me.linkDownload)
        Me.Controls.Add(Me.btnClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmUpdateWindow"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Software Update"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents linkInfo As System.Windows.Forms.LinkLabel
    Friend WithEvents linkDownload As System.Windows.Forms.LinkLabel
    Friend WithEvents btnClose As System.Windows.Forms.Button
End Class
