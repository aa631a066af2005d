''' <summary>
''' The print preview of a cost tracking report: the ActiveReports viewer showing the document.
''' </summary>
Public Class frmPrintPreview
    Inherits System.Windows.Forms.Form

    Friend WithEvents Viewer1 As New DataDynamics.ActiveReports.Viewer.Viewer

    Public Sub New(ByVal arDoc As DataDynamics.ActiveReports.Document.Document)
        Me.Text = "Print Preview - " & My.Settings.NBSCT_APPLICATION_TITLE
        Me.ClientSize = New Size(800, 600)
        Me.StartPosition = FormStartPosition.WindowsDefaultLocation
        Viewer1.Dock = DockStyle.Fill
        Me.Controls.Add(Viewer1)
        Viewer1.Document = arDoc
    End Sub

End Class
