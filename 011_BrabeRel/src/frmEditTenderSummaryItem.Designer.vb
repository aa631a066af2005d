<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditTenderSummaryItem
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblCode As System.Windows.Forms.Label
    Friend WithEvents txtCode As System.Windows.Forms.TextBox
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents txtTitle As System.Windows.Forms.TextBox
    Friend WithEvents lblRevision As System.Windows.Forms.Label
    Friend WithEvents txtRevision As System.Windows.Forms.TextBox
    Friend WithEvents lblCost As System.Windows.Forms.Label
    Friend WithEvents txtCost As System.Windows.Forms.TextBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblCode = New System.Windows.Forms.Label
        Me.txtCode = New System.Windows.Forms.TextBox
        Me.lblTitle = New System.Windows.Forms.Label
        Me.txtTitle = New System.Windows.Forms.TextBox
        Me.lblRevision = New System.Windows.Forms.Label
        Me.txtRevision = New System.Windows.Forms.TextBox
        Me.lblCost = New System.Windows.Forms.Label
        Me.txtCost = New System.Windows.Forms.TextBox
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        Me.lblCode.Name = "lblCode"
        Me.lblCode.Location = New System.Drawing.Point(12, 15)
        Me.lblCode.Size = New System.Drawing.Size(70, 20)
        Me.lblCode.Text = "Code:"
        Me.txtCode.Name = "txtCode"
        Me.txtCode.Location = New System.Drawing.Point(90, 12)
        Me.txtCode.Size = New System.Drawing.Size(80, 20)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Location = New System.Drawing.Point(12, 43)
        Me.lblTitle.Size = New System.Drawing.Size(70, 20)
        Me.lblTitle.Text = "Title:"
        Me.txtTitle.Name = "txtTitle"
        Me.txtTitle.Location = New System.Drawing.Point(90, 40)
        Me.txtTitle.Size = New System.Drawing.Size(280, 20)
        Me.lblRevision.Name = "lblRevision"
        Me.lblRevision.Location = New System.Drawing.Point(12, 71)
        Me.lblRevision.Size = New System.Drawing.Size(70, 20)
        Me.lblRevision.Text = "Revision:"
        Me.txtRevision.Name = "txtRevision"
        Me.txtRevision.Location = New System.Drawing.Point(90, 68)
        Me.txtRevision.Size = New System.Drawing.Size(80, 20)
        Me.lblCost.Name = "lblCost"
        Me.lblCost.Location = New System.Drawing.Point(12, 99)
        Me.lblCost.Size = New System.Drawing.Size(70, 20)
        Me.lblCost.Text = "Cost:"
        Me.txtCost.Name = "txtCost"
        Me.txtCost.Location = New System.Drawing.Point(90, 96)
        Me.txtCost.Size = New System.Drawing.Size(120, 20)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Location = New System.Drawing.Point(214, 130)
        Me.cmdOK.Size = New System.Drawing.Size(75, 23)
        Me.cmdOK.Text = "OK"
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Location = New System.Drawing.Point(295, 130)
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.Text = "Cancel"
        Me.AcceptButton = Me.cmdOK
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(384, 165)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblCode, Me.txtCode, Me.lblTitle, Me.txtTitle, _
            Me.lblRevision, Me.txtRevision, Me.lblCost, Me.txtCost, Me.cmdOK, Me.cmdCancel})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Name = "frmEditTenderSummaryItem"
        Me.Text = "Edit Financial Summary Item"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
End Class
