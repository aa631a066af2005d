''' <summary>
''' Options dialog that loads the proxy settings control when shown, and on Save has it store those
''' settings before closing.
''' </summary>
Public Class frmOptions

    Private Sub frmOptions_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        'Loading ucProxySettings control
        UcProxySettings1.LoadSettings()

    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click

        'Saving proxy settings
        UcProxySettings1.SaveProxySettings()
        Me.Close()

    End Sub

End Class
