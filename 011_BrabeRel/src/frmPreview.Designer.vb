Partial Class frmPreview
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents arvDocumentViewer As DataDynamics.ActiveReports.Viewer.Viewer


    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.arvDocumentViewer = New DataDynamics.ActiveReports.Viewer.Viewer
        Me.SuspendLayout()
        '
        'arvDocumentViewer
        '
        Me.arvDocumentViewer.BackColor = System.Drawing.SystemColors.Control
        Me.arvDocumentViewer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.arvDocumentViewer.Location = New System.Drawing.Point(0, 0)
        Me.arvDocumentViewer.Name = "arvDocumentViewer"
        Me.arvDocumentViewer.ReportViewer.AllowSplitter = False
        Me.arvDocumentViewer.ReportViewer.CurrentPage = 0
        Me.arvDocumentViewer.ReportViewer.MultiplePageCols = 3
        Me.arvDocumentViewer.ReportViewer.MultiplePageRows = 2
        Me.arvDocumentViewer.ReportViewer.ViewType = DataDynamics.ActiveReports.Viewer.ViewType.Normal
        Me.arvDocumentViewer.Size = New System.Drawing.Size(920, 606)
        Me.arvDocumentViewer.TabIndex = 0
        Me.arvDocumentViewer.TableOfContents.SelectedIndex = 1
        Me.arvDocumentViewer.TableOfContents.Text = "Contents"
        Me.arvDocumentViewer.TableOfContents.Visible = True
        Me.arvDocumentViewer.TableOfContents.Width = 200
        Me.arvDocumentViewer.Toolbar.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'frmPreview
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(920, 606)
        Me.Controls.Add(Me.arvDocumentViewer)
        Me.Name = "frmPreview"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Print Preview"
        Me.ResumeLayout(False)

    End Sub

End Class
