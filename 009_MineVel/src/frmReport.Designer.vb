<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmReport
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
        Me.lblFiles = New System.Windows.Forms.Label()
        Me.lvReport = New System.Windows.Forms.ListView()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblFiles
        '
        Me.lblFiles.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblFiles.Name = "lblFiles"
        Me.lblFiles.Size = New System.Drawing.Size(684, 24)
        Me.lblFiles.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lvReport
        '
        Me.lvReport.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvReport.Columns.Add("Section", 60)
        Me.lvReport.Columns.Add("Code", 60)
        Me.lvReport.Columns.Add("Number", 60)
        Me.lvReport.Columns.Add("Model title", 140)
        Me.lvReport.Columns.Add("Annotation", 140)
        Me.lvReport.Columns.Add("Document title", 140)
        Me.lvReport.Columns.Add("Status", 80)
        Me.lvReport.FullRowSelect = True
        Me.lvReport.Location = New System.Drawing.Point(0, 26)
        Me.lvReport.Name = "lvReport"
        Me.lvReport.Size = New System.Drawing.Size(684, 300)
        Me.lvReport.View = System.Windows.Forms.View.Details
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(597, 334)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.Text = "Close"
        '
        'frmReport
        '
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(684, 366)
        Me.Controls.Add(Me.lvReport)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.lblFiles)
        Me.Name = "frmReport"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Annotations Report"
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents lblFiles As System.Windows.Forms.Label
    Friend WithEvents lvReport As System.Windows.Forms.ListView
    Friend WithEvents btnClose As System.Windows.Forms.Button
End Class
