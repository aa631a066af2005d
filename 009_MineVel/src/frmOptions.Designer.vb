<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOptions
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
        Me.gbFormat = New System.Windows.Forms.GroupBox()
        Me.rbAsSource = New System.Windows.Forms.RadioButton()
        Me.rbCamelCase = New System.Windows.Forms.RadioButton()
        Me.rbUpperCase = New System.Windows.Forms.RadioButton()
        Me.rbLowerCase = New System.Windows.Forms.RadioButton()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.gbFormat.SuspendLayout()
        Me.SuspendLayout()
        Me.gbFormat.Controls.AddRange(New System.Windows.Forms.Control() {Me.rbAsSource, Me.rbCamelCase, Me.rbUpperCase, Me.rbLowerCase})
        Me.gbFormat.Location = New System.Drawing.Point(12, 12)
        Me.gbFormat.Name = "gbFormat"
        Me.gbFormat.Size = New System.Drawing.Size(260, 124)
        Me.gbFormat.Text = "Annotation text"
        Me.rbAsSource.Location = New System.Drawing.Point(12, 20)
        Me.rbAsSource.Name = "rbAsSource"
        Me.rbAsSource.Size = New System.Drawing.Size(230, 20)
        Me.rbAsSource.Text = "As in the source document"
        Me.rbCamelCase.Location = New System.Drawing.Point(12, 44)
        Me.rbCamelCase.Name = "rbCamelCase"
        Me.rbCamelCase.Size = New System.Drawing.Size(230, 20)
        Me.rbCamelCase.Text = "Capitalise Each Word"
        Me.rbUpperCase.Location = New System.Drawing.Point(12, 68)
        Me.rbUpperCase.Name = "rbUpperCase"
        Me.rbUpperCase.Size = New System.Drawing.Size(230, 20)
        Me.rbUpperCase.Text = "UPPER CASE"
        Me.rbLowerCase.Location = New System.Drawing.Point(12, 92)
        Me.rbLowerCase.Name = "rbLowerCase"
        Me.rbLowerCase.Size = New System.Drawing.Size(230, 20)
        Me.rbLowerCase.Text = "lower case"
        Me.btnOK.Location = New System.Drawing.Point(116, 146)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.Text = "OK"
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(197, 146)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.Text = "Cancel"
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(284, 181)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.gbFormat, Me.btnOK, Me.btnCancel})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmOptions"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Options"
        Me.gbFormat.ResumeLayout(False)
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents gbFormat As System.Windows.Forms.GroupBox
    Friend WithEvents rbAsSource As System.Windows.Forms.RadioButton
    Friend WithEvents rbCamelCase As System.Windows.Forms.RadioButton
    Friend WithEvents rbUpperCase As System.Windows.Forms.RadioButton
    Friend WithEvents rbLowerCase As System.Windows.Forms.RadioButton
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
