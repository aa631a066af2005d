<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAbout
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAbout))
        Me.lblMailLink = New System.Windows.Forms.LinkLabel
        Me.lblWebLink = New System.Windows.Forms.LinkLabel
        Me.btnOK = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.lblProduct = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.lblText = New System.Windows.Forms.Label
        Me.lblNoUpdate = New System.Windows.Forms.Label
        Me.linkUpdateAvailable = New System.Windows.Forms.LinkLabel
        Me.pbImage = New System.Windows.Forms.PictureBox
        CType(Me.pbImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblMailLink
        '
        Me.lblMailLink.AutoSize = True
        Me.lblMailLink.Location = New System.Drawing.Point(168, 261)
        Me.lblMailLink.Name = "lblMailLink"
        Me.lblMailLink.Size = New System.Drawing.Size(95, 13)
        Me.lblMailLink.TabIndex = 2
        Me.lblMailLink.TabStop = True
        Me.lblMailLink.Text = "info@toolsvendor.example"
        '
        'lblWebLink
        '
        Me.lblWebLink.AutoSize = True
        Me.lblWebLink.Location = New System.Drawing.Point(168, 278)
        Me.lblWebLink.Name = "lblWebLink"
        Me.lblWebLink.Size = New System.Drawing.Size(94, 13)
        Me.lblWebLink.TabIndex = 3
        Me.lblWebLink.TabStop = True
        Me.lblWebLink.Text = "www.toolsvendor.example"
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnOK.Location = New System.Drawing.Point(298, 321)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 4
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox1.Location = New System.Drawing.Point(16, 305)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(371, 1)
        Me.GroupBox1.TabIndex = 5
        Me.GroupBox1.TabStop = False
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox2.Location = New System.Drawing.Point(16, 206)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(371, 1)
        Me.GroupBox2.TabIndex = 6
        Me.GroupBox2.TabStop = False
        '
        'GroupBox3
        '
        Me.GroupBox3.BackColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox3.Location = New System.Drawing.Point(16, 81)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(371, 1)
        Me.GroupBox3.TabIndex = 7
        Me.GroupBox3.TabStop = False
        '
        'lblProduct
        '
        Me.lblProduct.AutoSize = True
        Me.lblProduct.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProduct.Location = New System.Drawing.Point(104, 19)
        Me.lblProduct.Name = "lblProduct"
        Me.lblProduct.Size = New System.Drawing.Size(53, 13)
        Me.lblProduct.TabIndex = 8
        Me.lblProduct.Text = "{0} - {1}"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(104, 62)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(147, 13)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "© BRIROVIO Enterprises Ltd. 2010"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 220)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(111, 65)
        Me.Label3.TabIndex = 12
        Me.Label3.Text = "QUAVOVEX Customer Centre" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Example House" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "1 Sample Street" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Sample" & _
            "town" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "AB1 2CD"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(166, 220)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(178, 39)
        Me.Label4.TabIndex = 13
        Me.Label4.Text = "T 0800 000 0000" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(+44 100 000 0000 from outside UK)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "F +44 (0)100 000 0001"
        '
        'lblText
        '
        Me.lblText.AutoSize = True
        Me.lblText.Location = New System.Drawing.Point(12, 99)
        Me.lblText.Name = "lblText"
        Me.lblText.Size = New System.Drawing.Size(380, 91)
        Me.lblText.TabIndex = 14
        Me.lblText.Text = resources.GetString("lblText.Text")
        '
        'lblNoUpdate
        '
        Me.lblNoUpdate.AutoSize = True
        Me.lblNoUpdate.Location = New System.Drawing.Point(12, 326)
        Me.lblNoUpdate.Name = "lblNoUpdate"
        Me.lblNoUpdate.Size = New System.Drawing.Size(117, 13)
        Me.lblNoUpdate.TabIndex = 16
        Me.lblNoUpdate.Text = "Checking for updates..."
        '
        'linkUpdateAvailable
        '
        Me.linkUpdateAvailable.AutoSize = True
        Me.linkUpdateAvailable.Location = New System.Drawing.Point(13, 326)
        Me.linkUpdateAvailable.Name = "linkUpdateAvailable"
        Me.linkUpdateAvailable.Size = New System.Drawing.Size(59, 13)
        Me.linkUpdateAvailable.TabIndex = 17
        Me.linkUpdateAvailable.TabStop = True
        Me.linkUpdateAvailable.Text = "LinkLabel1"
        Me.linkUpdateAvailable.Visible = False
        '
        'pbImage
        '
        Me.pbImage.Image = My.Resources.Resources.annotator_48
        Me.pbImage.Location = New System.Drawing.Point(30, 19)
        Me.pbImage.Name = "pbImage"
        Me.pbImage.Size = New System.Drawing.Size(58, 50)
        Me.pbImage.TabIndex = 15
        Me.pbImage.TabStop = False
        '
        'frmAbout
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnOK
        Me.ClientSize = New System.Drawing.Size(403, 356)
        Me.Controls.Add(Me.linkUpdateAvailable)
        Me.Controls.Add(Me.lblNoUpdate)
        Me.Controls.Add(Me.pbImage)
        Me.Controls.Add(Me.lblText)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lblProduct)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.lblWebLink)
        Me.Controls.Add(Me.lblMailLink)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAbout"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "About Annotator"
        CType(Me.pbImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblMailLink As System.Windows.Forms.LinkLabel
    Friend WithEvents lblWebLink As System.Windows.Forms.LinkLabel
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents lblProduct As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblText As System.Windows.Forms.Label
    Friend WithEvents pbImage As System.Windows.Forms.PictureBox
    Friend WithEvents lblNoUpdate As System.Windows.Forms.Label
    Friend WithEvents linkUpdateAvailable As System.Windows.Forms.LinkLabel
End Class
