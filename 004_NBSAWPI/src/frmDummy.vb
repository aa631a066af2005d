Public Class frmDummy

    Private Sub frmDummy_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Closing on load ends the application, since it shuts down when the main form closes.
        ' The close is queued so that the form is shown first, as Mono requires of a main form.
        Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close))

    End Sub
End Class
