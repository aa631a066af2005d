''' <summary>
''' The annotations report of a displayReport command: MineVel's report, filled from the
''' command file's document, model and annotations when it is shown.
''' </summary>
Public Class frmReport
    Inherits MineVel.frmReport

    Private Sub frmReport_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Init(g_strNBSLocation, g_strModelLocation, g_objAnnotations)
    End Sub
End Class
