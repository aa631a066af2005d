''' <summary>
''' On load, sets the window title from the application title setting and shows the system
''' Information icon as a bitmap.
''' </summary>
Public Class frmExceedWarning
    Private Sub frmExceedWarning_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = My.Settings.NBSCT_APPLICATION_TITLE
        picIcon.Image = System.Drawing.SystemIcons.Information.ToBitmap()
    End Sub
End Class
