' Loads the embedded proxy settings control when the form opens; Save stores its values and then
' closes the form.
Imports QuadeLix.ucProxySettings

Public Class frmOptions

    Private Sub frmOptions_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        UcProxySettings1.LoadSettings()
    End Sub

    Private Sub btnSave_Click(sender As System.Object, e As System.EventArgs) Handles btnSave.Click
        UcProxySettings1.SaveProxySettings()
        Me.Close()
    End Sub
End Class
