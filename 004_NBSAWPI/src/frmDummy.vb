Public Class frmDummy

    Private Sub frmDummy_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Closing on load ends the application, since it shuts down when the main form closes.
        Me.Close()

    End Sub
End Class
