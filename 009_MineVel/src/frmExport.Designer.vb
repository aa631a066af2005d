<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmExport
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.rbXml = New System.Windows.Forms.RadioButton()
        Me.rbText = New System.Windows.Forms.RadioButton()
        Me.txtPath = New System.Windows.Forms.TextBox()
        Me.btnBrowse = New System.Windows.Forms.Button()
        Me.btnExport = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        Me.rbXml.Checked = True
        Me.rbXml.Location = New System.Drawing.Point(12, 12)
        Me.rbXml.Name = "rbXml"
        Me.rbXml.Size = New System.Drawing.Size(120, 20)
        Me.rbXml.Text = "XML"
        Me.rbText.Location = New System.Drawing.Point(140, 12)
        Me.rbText.Name = "rbText"
        Me.rbText.Size = New System.Drawing.Size(120, 20)
        Me.rbText.Text = "Text"
        Me.txtPath.Location = New System.Drawing.Point(12, 40)
        Me.txtPath.Name = "txtPath"
        Me.txtPath.Size = New System.Drawing.Size(300, 20)
        Me.btnBrowse.Location = New System.Drawing.Point(318, 38)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(75, 23)
        Me.btnBrowse.Text = "Browse..."
        Me.btnExport.Location = New System.Drawing.Point(237, 74)
        Me.btnExport.Name = "btnExport"
        Me.btnExport.Size = New System.Drawing.Size(75, 23)
        Me.btnExport.Text = "Export"
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(318, 74)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.Text = "Cancel"
        Me.AcceptButton = Me.btnExport
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(405, 109)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.rbXml, Me.rbText, Me.txtPath, Me.btnBrowse, Me.btnExport, Me.btnCancel})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmExport"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Export As"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents rbXml As System.Windows.Forms.RadioButton
    Friend WithEvents rbText As System.Windows.Forms.RadioButton
    Friend WithEvents txtPath As System.Windows.Forms.TextBox
    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents btnExport As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
