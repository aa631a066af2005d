<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRevisionsPublish
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents pnlRevisions As System.Windows.Forms.Panel
    Friend WithEvents btnCreateNewRevisionNow As System.Windows.Forms.Button
    Friend WithEvents lvSectionsRequiringRevision As System.Windows.Forms.ListView
    Friend WithEvents txtPurpose As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtCode As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblCreateNewTitle As System.Windows.Forms.Label
    Friend WithEvents chCSLRWS As System.Windows.Forms.ColumnHeader
    Friend WithEvents chCSLRSection As System.Windows.Forms.ColumnHeader
    Friend WithEvents chCSLRRevision As System.Windows.Forms.ColumnHeader
    Friend WithEvents chCSLRPurpose As System.Windows.Forms.ColumnHeader
    Friend WithEvents chCSLRDate As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.pnlRevisions = New System.Windows.Forms.Panel
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnCreateNewRevisionNow = New System.Windows.Forms.Button
        Me.lvSectionsRequiringRevision = New System.Windows.Forms.ListView
        Me.chCSLRWS = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.chCSLRSection = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.chCSLRRevision = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.chCSLRPurpose = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.chCSLRDate = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.txtPurpose = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtCode = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.lblCreateNewTitle = New System.Windows.Forms.Label
        Me.cmdClose = New System.Windows.Forms.Button
        Me.pnlRevisions.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlRevisions
        '
        Me.pnlRevisions.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlRevisions.Controls.Add(Me.Label6)
        Me.pnlRevisions.Controls.Add(Me.Label1)
        Me.pnlRevisions.Controls.Add(Me.btnCreateNewRevisionNow)
        Me.pnlRevisions.Controls.Add(Me.lvSectionsRequiringRevision)
        Me.pnlRevisions.Controls.Add(Me.txtPurpose)
        Me.pnlRevisions.Controls.Add(Me.Label5)
        Me.pnlRevisions.Controls.Add(Me.txtCode)
        Me.pnlRevisions.Controls.Add(Me.Label4)
        Me.pnlRevisions.Controls.Add(Me.lblCreateNewTitle)
        Me.pnlRevisions.Location = New System.Drawing.Point(8, 8)
        Me.pnlRevisions.Name = "pnlRevisions"
        Me.pnlRevisions.Size = New System.Drawing.Size(536, 336)
        Me.pnlRevisions.TabIndex = 7
        '
        'Label6
        '
        Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.Label6.Location = New System.Drawing.Point(8, 40)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(232, 16)
        Me.Label6.TabIndex = 18
        Me.Label6.Text = "Current revision status"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(8, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(520, 1)
        Me.Label1.TabIndex = 16
        '
        'btnCreateNewRevisionNow
        '
        Me.btnCreateNewRevisionNow.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(247, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnCreateNewRevisionNow.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCreateNewRevisionNow.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCreateNewRevisionNow.ForeColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.btnCreateNewRevisionNow.Location = New System.Drawing.Point(376, 304)
        Me.btnCreateNewRevisionNow.Name = "btnCreateNewRevisionNow"
        Me.btnCreateNewRevisionNow.Size = New System.Drawing.Size(152, 24)
        Me.btnCreateNewRevisionNow.TabIndex = 15
        Me.btnCreateNewRevisionNow.Text = "Create new revision now"
        Me.btnCreateNewRevisionNow.UseVisualStyleBackColor = False
        '
        'lvSectionsRequiringRevision
        '
        Me.lvSectionsRequiringRevision.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chCSLRWS, Me.chCSLRSection, Me.chCSLRRevision, Me.chCSLRPurpose, Me.chCSLRDate})
        Me.lvSectionsRequiringRevision.FullRowSelect = True
        Me.lvSectionsRequiringRevision.HideSelection = False
        Me.lvSectionsRequiringRevision.Location = New System.Drawing.Point(8, 56)
        Me.lvSectionsRequiringRevision.Name = "lvSectionsRequiringRevision"
        Me.lvSectionsRequiringRevision.Size = New System.Drawing.Size(520, 168)
        Me.lvSectionsRequiringRevision.TabIndex = 14
        Me.lvSectionsRequiringRevision.UseCompatibleStateImageBehavior = False
        Me.lvSectionsRequiringRevision.View = System.Windows.Forms.View.Details
        '
        'chCSLRWS
        '
        Me.chCSLRWS.Text = "No."
        Me.chCSLRWS.Width = 35
        '
        'chCSLRSection
        '
        Me.chCSLRSection.Text = "Section"
        Me.chCSLRSection.Width = 212
        '
        'chCSLRRevision
        '
        Me.chCSLRRevision.Text = "Rev."
        Me.chCSLRRevision.Width = 47
        '
        'chCSLRPurpose
        '
        Me.chCSLRPurpose.Text = "Purpose"
        Me.chCSLRPurpose.Width = 137
        '
        'chCSLRDate
        '
        Me.chCSLRDate.Text = "Dated"
        Me.chCSLRDate.Width = 87
        '
        'txtPurpose
        '
        Me.txtPurpose.BackColor = System.Drawing.Color.White
        Me.txtPurpose.Location = New System.Drawing.Point(64, 272)
        Me.txtPurpose.MaxLength = 64
        Me.txtPurpose.Name = "txtPurpose"
        Me.txtPurpose.Size = New System.Drawing.Size(464, 20)
        Me.txtPurpose.TabIndex = 12
        '
        'Label5
        '
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.Label5.Location = New System.Drawing.Point(8, 272)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(48, 16)
        Me.Label5.TabIndex = 11
        Me.Label5.Text = "Purpose:"
        '
        'txtCode
        '
        Me.txtCode.BackColor = System.Drawing.Color.White
        Me.txtCode.Location = New System.Drawing.Point(64, 240)
        Me.txtCode.MaxLength = 16
        Me.txtCode.Name = "txtCode"
        Me.txtCode.Size = New System.Drawing.Size(72, 20)
        Me.txtCode.TabIndex = 2
        '
        'Label4
        '
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(8, 240)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(40, 16)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "Label:"
        '
        'lblCreateNewTitle
        '
        Me.lblCreateNewTitle.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCreateNewTitle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.lblCreateNewTitle.Location = New System.Drawing.Point(8, 8)
        Me.lblCreateNewTitle.Name = "lblCreateNewTitle"
        Me.lblCreateNewTitle.Size = New System.Drawing.Size(512, 16)
        Me.lblCreateNewTitle.TabIndex = 0
        Me.lblCreateNewTitle.Text = "Sections Requiring Revision Update"
        '
        'cmdClose
        '
        Me.cmdClose.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(247, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmdClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdClose.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClose.ForeColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.cmdClose.Location = New System.Drawing.Point(456, 352)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(88, 24)
        Me.cmdClose.TabIndex = 18
        Me.cmdClose.Text = "Close"
        Me.cmdClose.UseVisualStyleBackColor = False
        '
        'frmRevisionsPublish
        '
        Me.AcceptButton = Me.btnCreateNewRevisionNow
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(554, 391)
        Me.Controls.Add(Me.pnlRevisions)
        Me.Controls.Add(Me.cmdClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRevisionsPublish"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Revisions"
        Me.pnlRevisions.ResumeLayout(False)
        Me.pnlRevisions.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
