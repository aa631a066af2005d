<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOptions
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
        Me.btnSave = New System.Windows.Forms.Button()
        Me.tbControl = New System.Windows.Forms.TabControl()
        Me.tbProxy = New System.Windows.Forms.TabPage()
        Me.UcProxySettings1 = New QuadeLix.ucProxySettings()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.tbControl.SuspendLayout()
        Me.tbProxy.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(200, 336)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(75, 23)
        Me.btnSave.TabIndex = 4
        Me.btnSave.Text = "OK"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'tbControl
        '
        Me.tbControl.Controls.Add(Me.tbProxy)
        Me.tbControl.Location = New System.Drawing.Point(12, 6)
        Me.tbControl.Name = "tbControl"
        Me.tbControl.SelectedIndex = 0
        Me.tbControl.Size = New System.Drawing.Size(357, 324)
        Me.tbControl.TabIndex = 3
        '
        'tbProxy
        '
        Me.tbProxy.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.tbProxy.Controls.Add(Me.UcProxySettings1)
        Me.tbProxy.Location = New System.Drawing.Point(4, 22)
        Me.tbProxy.Name = "tbProxy"
        Me.tbProxy.Padding = New System.Windows.Forms.Padding(3)
        Me.tbProxy.Size = New System.Drawing.Size(349, 298)
        Me.tbProxy.TabIndex = 0
        Me.tbProxy.Text = "Proxy Settings"
        '
        'UcProxySettings1
        '
        Me.UcProxySettings1.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.UcProxySettings1.Location = New System.Drawing.Point(9, 3)
        Me.UcProxySettings1.Name = "UcProxySettings1"
        Me.UcProxySettings1.Size = New System.Drawing.Size(327, 289)
        Me.UcProxySettings1.TabIndex = 0
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(281, 336)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'frmOptions
        '
        Me.AcceptButton = Me.btnSave
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(378, 370)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.tbControl)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmOptions"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Options"
        Me.tbControl.ResumeLayout(False)
        Me.tbProxy.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents tbControl As System.Windows.Forms.TabControl
    Friend WithEvents tbProxy As System.Windows.Forms.TabPage
    Friend WithEvents UcProxySettings1 As QuadeLix.ucProxySettings
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
