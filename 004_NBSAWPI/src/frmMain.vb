''' <summary>
''' The main form when a command file holds a command this program has no action for: it names
''' the command and the document, and closing it ends the program.
''' </summary>
Public Class frmMain

    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        lblMessage.Text = "The command '" & g_strCommandElementName & "' for '" & g_strNBSLocation & "' has no action in this program."
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
End Class
