<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSendTo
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSendTo))
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.radFormat_Spread = New System.Windows.Forms.RadioButton()
        Me.radFormat_CSV = New System.Windows.Forms.RadioButton()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnEmail = New System.Windows.Forms.Button()
        Me.MAPIMessages1 = New AxMSMAPI.AxMAPIMessages()
        Me.MAPISession1 = New AxMSMAPI.AxMAPISession()
        CType(Me.MAPIMessages1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MAPISession1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitle.Location = New System.Drawing.Point(13, 13)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(228, 13)
        Me.lblTitle.TabIndex = 0
        Me.lblTitle.Text = "Send Spreadsheet as email attachment"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 40)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(366, 26)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "You can send the Spreadsheet as a Cost Tracking file or an Excel readable CSV fil" & _
            "e:"
        '
        'radFormat_Spread
        '
        Me.radFormat_Spread.AutoSize = True
        Me.radFormat_Spread.Checked = True
        Me.radFormat_Spread.Location = New System.Drawing.Point(19, 78)
        Me.radFormat_Spread.Name = "radFormat_Spread"
        Me.radFormat_Spread.Size = New System.Drawing.Size(107, 17)
        Me.radFormat_Spread.TabIndex = 1
        Me.radFormat_Spread.TabStop = True
        Me.radFormat_Spread.Text = "Cost Tracking file"
        Me.radFormat_Spread.UseVisualStyleBackColor = True
        '
        'radFormat_CSV
        '
        Me.radFormat_CSV.AutoSize = True
        Me.radFormat_CSV.Location = New System.Drawing.Point(19, 101)
        Me.radFormat_CSV.Name = "radFormat_CSV"
        Me.radFormat_CSV.Size = New System.Drawing.Size(196, 17)
        Me.radFormat_CSV.TabIndex = 2
        Me.radFormat_CSV.Text = "Comma Seperated Values file (*.csv)"
        Me.radFormat_CSV.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(307, 132)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnEmail
        '
        Me.btnEmail.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnEmail.Location = New System.Drawing.Point(217, 132)
        Me.btnEmail.Name = "btnEmail"
        Me.btnEmail.Size = New System.Drawing.Size(84, 23)
        Me.btnEmail.TabIndex = 3
        Me.btnEmail.Text = "Launch Email"
        Me.btnEmail.UseVisualStyleBackColor = True
        '
        'MAPIMessages1
        '
        Me.MAPIMessages1.Enabled = True
        Me.MAPIMessages1.Location = New System.Drawing.Point(1, 132)
        Me.MAPIMessages1.Name = "MAPIMessages1"
        Me.MAPIMessages1.OcxState = CType(resources.GetObject("MAPIMessages1.OcxState"), System.Windows.Forms.AxHost.State)
        Me.MAPIMessages1.Size = New System.Drawing.Size(38, 38)
        Me.MAPIMessages1.TabIndex = 0
        '
        'MAPISession1
        '
        Me.MAPISession1.Enabled = True
        Me.MAPISession1.Location = New System.Drawing.Point(45, 132)
        Me.MAPISession1.Name = "MAPISession1"
        Me.MAPISession1.OcxState = CType(resources.GetObject("MAPISession1.OcxState"), System.Windows.Forms.AxHost.State)
        Me.MAPISession1.Size = New System.Drawing.Size(38, 38)
        Me.MAPISession1.TabIndex = 0
        '
        'frmSendTo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(394, 170)
        Me.Controls.Add(Me.MAPISession1)
        Me.Controls.Add(Me.MAPIMessages1)
        Me.Controls.Add(Me.btnEmail)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.radFormat_CSV)
        Me.Controls.Add(Me.radFormat_Spread)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblTitle)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSendTo"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        CType(Me.MAPIMessages1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MAPISession1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents radFormat_Spread As System.Windows.Forms.RadioButton
    Friend WithEvents radFormat_CSV As System.Windows.Forms.RadioButton
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnEmail As System.Windows.Forms.Button
    Friend WithEvents MAPIMessages1 As AxMSMAPI.AxMAPIMessages
    Friend WithEvents MAPISession1 As AxMSMAPI.AxMAPISession
End Class
