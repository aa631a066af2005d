Partial Class frmPrintScheduleOptions
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents lvSchedules As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents imlSpecNav As System.Windows.Forms.ImageList
    Friend WithEvents lblInfo As System.Windows.Forms.Label
    Friend WithEvents radNone As System.Windows.Forms.RadioButton
    Friend WithEvents radTOC As System.Windows.Forms.RadioButton
    Friend WithEvents radAppendix As System.Windows.Forms.RadioButton
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblSelectAll As System.Windows.Forms.LinkLabel
    Friend WithEvents lblSelectNone As System.Windows.Forms.LinkLabel
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPrintScheduleOptions))
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.lvSchedules = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.imlSpecNav = New System.Windows.Forms.ImageList(Me.components)
        Me.lblInfo = New System.Windows.Forms.Label
        Me.radNone = New System.Windows.Forms.RadioButton
        Me.radTOC = New System.Windows.Forms.RadioButton
        Me.radAppendix = New System.Windows.Forms.RadioButton
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.lblSelectAll = New System.Windows.Forms.LinkLabel
        Me.lblSelectNone = New System.Windows.Forms.LinkLabel
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(247, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.cmdOK.Location = New System.Drawing.Point(240, 280)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(64, 23)
        Me.cmdOK.TabIndex = 41
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(247, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.cmdCancel.Location = New System.Drawing.Point(312, 280)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(56, 24)
        Me.cmdCancel.TabIndex = 42
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'lvSchedules
        '
        Me.lvSchedules.BackColor = System.Drawing.SystemColors.Window
        Me.lvSchedules.CheckBoxes = True
        Me.lvSchedules.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.lvSchedules.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvSchedules.ForeColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.lvSchedules.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lvSchedules.Location = New System.Drawing.Point(24, 40)
        Me.lvSchedules.Name = "lvSchedules"
        Me.lvSchedules.Size = New System.Drawing.Size(344, 128)
        Me.lvSchedules.SmallImageList = Me.imlSpecNav
        Me.lvSchedules.TabIndex = 43
        Me.lvSchedules.UseCompatibleStateImageBehavior = False
        Me.lvSchedules.View = System.Windows.Forms.View.Details
        '
        'imlSpecNav
        '
        Me.imlSpecNav.ImageStream = CType(resources.GetObject("imlSpecNav.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlSpecNav.TransparentColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.imlSpecNav.Images.SetKeyName(0, "")
        Me.imlSpecNav.Images.SetKeyName(1, "")
        Me.imlSpecNav.Images.SetKeyName(2, "")
        Me.imlSpecNav.Images.SetKeyName(3, "")
        Me.imlSpecNav.Images.SetKeyName(4, "")
        Me.imlSpecNav.Images.SetKeyName(5, "")
        Me.imlSpecNav.Images.SetKeyName(6, "")
        Me.imlSpecNav.Images.SetKeyName(7, "")
        Me.imlSpecNav.Images.SetKeyName(8, "")
        Me.imlSpecNav.Images.SetKeyName(9, "")
        Me.imlSpecNav.Images.SetKeyName(10, "")
        Me.imlSpecNav.Images.SetKeyName(11, "")
        Me.imlSpecNav.Images.SetKeyName(12, "")
        Me.imlSpecNav.Images.SetKeyName(13, "")
        Me.imlSpecNav.Images.SetKeyName(14, "")
        Me.imlSpecNav.Images.SetKeyName(15, "")
        Me.imlSpecNav.Images.SetKeyName(16, "")
        Me.imlSpecNav.Images.SetKeyName(17, "")
        Me.imlSpecNav.Images.SetKeyName(18, "")
        Me.imlSpecNav.Images.SetKeyName(19, "")
        Me.imlSpecNav.Images.SetKeyName(20, "")
        Me.imlSpecNav.Images.SetKeyName(21, "")
        Me.imlSpecNav.Images.SetKeyName(22, "")
        Me.imlSpecNav.Images.SetKeyName(23, "")
        Me.imlSpecNav.Images.SetKeyName(24, "")
        Me.imlSpecNav.Images.SetKeyName(25, "")
        Me.imlSpecNav.Images.SetKeyName(26, "")
        Me.imlSpecNav.Images.SetKeyName(27, "")
        Me.imlSpecNav.Images.SetKeyName(28, "")
        Me.imlSpecNav.Images.SetKeyName(29, "")
        Me.imlSpecNav.Images.SetKeyName(30, "")
        '
        'lblInfo
        '
        Me.lblInfo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInfo.Location = New System.Drawing.Point(24, 16)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(328, 16)
        Me.lblInfo.TabIndex = 44
        Me.lblInfo.Text = "Please select the schedules you wish to print below:"
        '
        'radNone
        '
        Me.radNone.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.radNone.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.radNone.Location = New System.Drawing.Point(8, 24)
        Me.radNone.Name = "radNone"
        Me.radNone.Size = New System.Drawing.Size(224, 24)
        Me.radNone.TabIndex = 0
        Me.radNone.Text = " Display no schedule summary"
        '
        'radTOC
        '
        Me.radTOC.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.radTOC.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.radTOC.Location = New System.Drawing.Point(8, 44)
        Me.radTOC.Name = "radTOC"
        Me.radTOC.Size = New System.Drawing.Size(272, 24)
        Me.radTOC.TabIndex = 1
        Me.radTOC.Text = " Display schedule summary on Table of Contents"
        '
        'radAppendix
        '
        Me.radAppendix.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.radAppendix.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.radAppendix.Location = New System.Drawing.Point(8, 64)
        Me.radAppendix.Name = "radAppendix"
        Me.radAppendix.Size = New System.Drawing.Size(280, 24)
        Me.radAppendix.TabIndex = 2
        Me.radAppendix.Text = " Display schedule summary on an Appendix"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.radAppendix)
        Me.Panel1.Controls.Add(Me.radNone)
        Me.Panel1.Controls.Add(Me.radTOC)
        Me.Panel1.Location = New System.Drawing.Point(24, 176)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(344, 88)
        Me.Panel1.TabIndex = 48
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(0, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(272, 16)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Schedule summary options:"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(260, 168)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 16)
        Me.Label2.TabIndex = 49
        Me.Label2.Text = "Select:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblSelectAll
        '
        Me.lblSelectAll.ActiveLinkColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.lblSelectAll.DisabledLinkColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.lblSelectAll.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelectAll.LinkColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.lblSelectAll.Location = New System.Drawing.Point(316, 168)
        Me.lblSelectAll.Name = "lblSelectAll"
        Me.lblSelectAll.Size = New System.Drawing.Size(20, 16)
        Me.lblSelectAll.TabIndex = 52
        Me.lblSelectAll.TabStop = True
        Me.lblSelectAll.Text = "All"
        Me.lblSelectAll.VisitedLinkColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        '
        'lblSelectNone
        '
        Me.lblSelectNone.ActiveLinkColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.lblSelectNone.DisabledLinkColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.lblSelectNone.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelectNone.LinkColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.lblSelectNone.Location = New System.Drawing.Point(336, 168)
        Me.lblSelectNone.Name = "lblSelectNone"
        Me.lblSelectNone.Size = New System.Drawing.Size(32, 16)
        Me.lblSelectNone.TabIndex = 53
        Me.lblSelectNone.TabStop = True
        Me.lblSelectNone.Text = "None"
        Me.lblSelectNone.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblSelectNone.VisitedLinkColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        '
        'frmPrintScheduleOptions
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(394, 319)
        Me.Controls.Add(Me.lblSelectNone)
        Me.Controls.Add(Me.lblSelectAll)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.lblInfo)
        Me.Controls.Add(Me.lvSchedules)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPrintScheduleOptions"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Print Schedules"
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
