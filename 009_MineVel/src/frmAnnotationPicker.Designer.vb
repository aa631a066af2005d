<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAnnotationPicker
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAnnotationPicker))
        Me.acQuavovexMain = New MineVel.ucAnnotationControl()
        Me.SuspendLayout()
        '
        'acQuavovexMain
        '
        Me.acQuavovexMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.acQuavovexMain.Location = New System.Drawing.Point(0, 0)
        Me.acQuavovexMain.Name = "acQuavovexMain"
        Me.acQuavovexMain.Size = New System.Drawing.Size(442, 481)
        Me.acQuavovexMain.TabIndex = 0
        '
        'frmAnnotationPicker
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(442, 481)
        Me.Controls.Add(Me.acQuavovexMain)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(450, 500)
        Me.Name = "frmAnnotationPicker"
        Me.Text = "Annotator - an QUAVOVEX Tool"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents acQuavovexMain As MineVel.ucAnnotationControl

End Class
