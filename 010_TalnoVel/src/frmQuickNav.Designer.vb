<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmQuickNav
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
        Me.wbQuickNav = New System.Windows.Forms.WebBrowser()
        Me.lblNavTitle = New System.Windows.Forms.Label()
        Me.lblScrollBottom = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'wbQuickNav
        '
        Me.wbQuickNav.AllowWebBrowserDrop = False
        Me.wbQuickNav.IsWebBrowserContextMenuEnabled = False
        Me.wbQuickNav.Location = New System.Drawing.Point(3, 25)
        Me.wbQuickNav.MinimumSize = New System.Drawing.Size(20, 20)
        Me.wbQuickNav.Name = "wbQuickNav"
        Me.wbQuickNav.ScriptErrorsSuppressed = True
        Me.wbQuickNav.Size = New System.Drawing.Size(339, 278)
        Me.wbQuickNav.TabIndex = 0
        Me.wbQuickNav.WebBrowserShortcutsEnabled = False
        '
        'lblNavTitle
        '
        Me.lblNavTitle.BackColor = System.Drawing.Color.FromArgb(CType(CType(71, Byte), Integer), CType(CType(164, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.lblNavTitle.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.lblNavTitle.ForeColor = System.Drawing.Color.White
        Me.lblNavTitle.Location = New System.Drawing.Point(3, 3)
        Me.lblNavTitle.Name = "lblNavTitle"
        Me.lblNavTitle.Size = New System.Drawing.Size(339, 18)
        Me.lblNavTitle.TabIndex = 1
        Me.lblNavTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblScrollBottom
        '
        Me.lblScrollBottom.BackColor = System.Drawing.Color.FromArgb(CType(CType(71, Byte), Integer), CType(CType(164, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.lblScrollBottom.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblScrollBottom.Location = New System.Drawing.Point(3, 305)
        Me.lblScrollBottom.Name = "lblScrollBottom"
        Me.lblScrollBottom.Size = New System.Drawing.Size(339, 12)
        Me.lblScrollBottom.TabIndex = 2
        '
        'frmQuickNav
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(344, 319)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblScrollBottom)
        Me.Controls.Add(Me.lblNavTitle)
        Me.Controls.Add(Me.wbQuickNav)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frmQuickNav"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents wbQuickNav As System.Windows.Forms.WebBrowser
    Friend WithEvents lblNavTitle As System.Windows.Forms.Label
    Friend WithEvents lblScrollBottom As System.Windows.Forms.Label
End Class
